' Connects the LanneTec.CColorEditor base class to a menu's frame colour by supplying the kernel
' and the property grid's parent form as owner, and writes the chosen colour text to FrameColor.
' The edit style follows the same rules as the background colour editor: no button for Style 1
' menus or for mouse-over properties when the normal look is on.
Option Explicit On 

Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class MenuPropsFrameColorEditor
    Inherits LanneTec.CColorEditor

    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Dim menuprops As NETComClass.CMenuProps
        Dim arr As Array
        Dim i As Object

        ' One object with Style 1 is enough to disable editing for the whole selection; if none
        ' has it, the last element is the one checked below.
        If TypeOf context.Instance Is Array Then
            arr = CType(context.Instance, Array)

            For i = 0 To arr.Length - 1
                menuprops = CType(arr(i), NETComClass.CMenuProps)
                If menuprops.m_menu.Style = 1 Then
                    Return UITypeEditorEditStyle.None
                End If
            Next
        Else
            menuprops = CType(context.Instance, NETComClass.CMenuProps)
            If menuprops.m_menu.Style = 1 Then
                Return UITypeEditorEditStyle.None
            End If
        End If

        If menuprops.IsMouseOver And menuprops.m_menu.UseNormalLook Then
            Return UITypeEditorEditStyle.None
        End If

        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function GetKernel(ByVal objet As Object) As Object
        Return CType(objet, NETComClass.CMenuProps).m_kernel
    End Function

    Public Overloads Overrides Function GetFormOwner(ByVal objet As Object) As System.Windows.Forms.Form
        Return CType(CType(objet, NETComClass.CMenuProps).m_netclass.m_propertygrid.ParentForm, Form)
    End Function

    Public Overloads Overrides Sub SetValue(ByVal objet As Object, ByVal str As String)
        CType(objet, NETComClass.CMenuProps).FrameColor = str
    End Sub

End Class
