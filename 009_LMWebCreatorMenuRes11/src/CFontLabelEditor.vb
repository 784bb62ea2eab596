' Lets a property grid edit a menu label's font through the LanneTec.CFontEditor base class, which
' is given the menu-specific pieces it needs: the kernel, the owner window handle, the current
' text colour and a way to write back the chosen font text. GetEditStyle decides whether the
' editor button appears at all.
Option Explicit On 

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel

Public Class CFontLabelEditor
    Inherits LanneTec.CFontEditor
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Dim menuprops As NETComClass.CMenuProps
        Dim arr As Array
        Dim i As Object


        ' With a multiple selection the loop only reassigns menuprops, so the last selected object
        ' alone decides the edit style below.
        If TypeOf context.Instance Is Array Then
            arr = CType(context.Instance, Array)
            For i = 0 To arr.Length - 1
                menuprops = CType(arr(i), NETComClass.CMenuProps)
            Next
        Else
            menuprops = CType(context.Instance, NETComClass.CMenuProps)
        End If

        ' Mouse-over properties of a menu that uses the normal style get no editor button.
        If menuprops.IsMouseOver And menuprops.m_menu.UseNormalStyle Then
            Return UITypeEditorEditStyle.None
        End If

        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function GetKernel(ByVal objet As Object) As Object
        Return CType(objet, NETComClass.CMenuProps).m_kernel
    End Function

    Public Overloads Overrides Function GetHWNDOwner(ByVal objet As Object) As IntPtr
        Dim handle As Object = CType(objet, NETComClass.CMenuProps).m_netclass.m_propertygrid.Handle
        If handle Is Nothing Then
            Return Nothing
        End If
        Return CType(handle, IntPtr)
    End Function

    Public Overloads Overrides Sub SetValue(ByVal objet As Object, ByVal str As String)
        CType(objet, NETComClass.CMenuProps).Font = str
    End Sub

    Public Overloads Overrides Function GetColor(ByVal objet As Object) As System.Drawing.Color
        Dim coul() As String

        ' GetTexteColor is split on commas and its first three parts are read as red, green and
        ' blue, so "255,128,0" gives Color.FromArgb(255, 128, 0).
        coul = Split(CType(objet, NETComClass.CMenuProps).GetTexteColor, ",")

        Return Color.FromArgb(CInt(coul(0)), CInt(coul(1)), CInt(coul(2)))
    End Function
End Class
