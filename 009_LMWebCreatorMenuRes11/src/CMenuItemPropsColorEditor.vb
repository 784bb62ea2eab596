' Two colour editors plug into the CColorEditor base by telling it where the kernel and the owner
' form are and which property receives the chosen colour string. One editor stores that string in
' BGColor and the other in FrameColor. Both disable editing while a mouse-over look follows the
' normal look, and they check each selected props object for this.
Imports LanneTec
Imports System.Drawing.Design
Imports System.ComponentModel


Public Class CMenuItemPropsBGColorEditor
    Inherits CColorEditor

    ''' <summary>
    ''' Returns None as soon as any selected props is a mouse-over set bound to the normal look, so
    ''' if one of two selected objects meets that test, neither shows the button. Otherwise Modal
    ''' opens the base dialog.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle

        Dim props As NETComClassMenuItem.CMenuProps

        If TypeOf context.Instance Is Array Then
            Dim arProps As Array = CType(context.Instance, Array)
            For i = 0 To arProps.Length - 1
                props = CType(arProps(i), NETComClassMenuItem.CMenuProps)
                If props.IsMouseOver And props.UseNormalLook Then
                    Return UITypeEditorEditStyle.None
                End If
            Next
        Else
            props = CType(context.Instance, NETComClassMenuItem.CMenuProps)
            If props.IsMouseOver And props.UseNormalLook Then
                Return UITypeEditorEditStyle.None
            End If
        End If
        Return UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function GetKernel(ByVal objet As Object) As Object
        Return CType(objet, NETComClassMenuItem.CMenuProps).m_kernel
    End Function
    Public Overrides Function GetFormOwner(ByVal objet As Object) As System.Windows.Forms.Form
        ' The dialog is owned by the form that hosts the menu item's property grid.
        Return CType(objet, NETComClassMenuItem.CMenuProps).m_netclassmenuitem.m_propertygrid.ParentForm
    End Function
    Public Overrides Sub SetValue(ByVal objet As Object, ByVal str As String)
        ' The base editor calls this with the chosen colour string, which is assigned through the
        ' BGColor property.
        CType(objet, NETComClassMenuItem.CMenuProps).BGColor = str
    End Sub


End Class
Public Class CMenuItemPropsFrameColorEditor
    Inherits CColorEditor

    ''' <summary>
    ''' Same rule as the background editor, so both colours lock under the same condition.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle

        Dim props As NETComClassMenuItem.CMenuProps

        If TypeOf context.Instance Is Array Then
            Dim arProps As Array = CType(context.Instance, Array)
            For i = 0 To arProps.Length - 1
                props = CType(arProps(i), NETComClassMenuItem.CMenuProps)
                If props.IsMouseOver And props.UseNormalLook Then
                    Return UITypeEditorEditStyle.None
                End If
            Next
        Else
            props = CType(context.Instance, NETComClassMenuItem.CMenuProps)
            If props.IsMouseOver And props.UseNormalLook Then
                Return UITypeEditorEditStyle.None
            End If
        End If
        Return UITypeEditorEditStyle.Modal
    End Function
    Public Overrides Function GetKernel(ByVal objet As Object) As Object
        Return CType(objet, NETComClassMenuItem.CMenuProps).m_kernel
    End Function
    Public Overrides Function GetFormOwner(ByVal objet As Object) As System.Windows.Forms.Form
        Return CType(objet, NETComClassMenuItem.CMenuProps).m_netclassmenuitem.m_propertygrid.ParentForm
    End Function
    Public Overrides Sub SetValue(ByVal objet As Object, ByVal str As String)
        ' Stores the chosen string in FrameColor instead of BGColor.
        CType(objet, NETComClassMenuItem.CMenuProps).FrameColor = str
    End Sub

End Class
