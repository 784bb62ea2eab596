' Edits a menu item's tooltip in a drop-down text control: it loads the current text, positions
' the control against the item's property grid, and on OK writes the text to ToolTip on every
' selected item.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports LanneTec
Public Class CMenuItemToolTipEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle

        Return UITypeEditorEditStyle.DropDown

    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim str As String
        Dim props As NETComClassMenuItem
        'Récupération de la chaine pour l'affecter à l'éditeur
        If TypeOf context.Instance Is Array Then
            ' The first selected item supplies the property grid used to position the control.
            props = CType(CType(context.Instance, Array)(0), NETComClassMenuItem)
            ' A multi-selection may pass Nothing, which is shown as an empty string.
            If value Is Nothing Then
                str = ""
            Else
                str = CStr(value)
            End If
        Else
            props = CType(context.Instance, NETComClassMenuItem)
            str = CStr(value)
        End If

        Dim es As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        Dim sr As New UCStringEditor
        sr.EditText = str
        ' Gives the text box a light yellow background.
        sr.TxtBackColor = System.Drawing.Color.FromArgb(255, 255, 225)

        sr.m_service = es
        Dim cls As New PositionDlgInPropertygrid
        cls.Position(props.m_propertygrid, sr)
        es.ShowDialog(sr)
        If sr.DialogResult = DialogResult.OK Then
            If TypeOf context.Instance Is Array Then
                Dim ar As Array = CType(context.Instance, Array)
                For i = 0 To ar.Length - 1
                    ' Each selected item gets the same text.
                    CType(ar(i), NETComClassMenuItem).ToolTip = sr.EditText
                Next
            Else
                props.ToolTip = sr.EditText
            End If
        End If
        CType(sr, System.ComponentModel.Component).Dispose()
        sr = Nothing
        ' The value is returned unchanged because ToolTip was already set directly on the items.
        Return (value)
    End Function


End Class
