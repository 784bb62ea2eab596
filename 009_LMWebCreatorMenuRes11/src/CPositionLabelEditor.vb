' Adapts the LanneTec.CPositionEditor base class to menu properties by supplying the kernel and
' property grid, and stores the chosen value in Position after converting the text with CInt.
Option Explicit On 

Public Class CPositionLabelEditor
    Inherits LanneTec.CPositionEditor
    Public Overloads Overrides Function GetKernel(ByVal objet As Object) As Object
        Return CType(objet, NETComClass.CMenuProps).m_kernel
    End Function

    Public Overloads Overrides Function GetPropertygrid(ByVal objet As Object) As System.Windows.Forms.PropertyGrid
        Return CType(objet, NETComClass.CMenuProps).m_netclass.m_propertygrid
    End Function

    Public Overloads Overrides Sub SetValue(ByVal objet As Object, ByVal str As String)
        CType(objet, NETComClass.CMenuProps).Position = CInt(str)
    End Sub
End Class
