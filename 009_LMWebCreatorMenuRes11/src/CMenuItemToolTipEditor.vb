' Modal property-grid editor for a menu item's tooltip that hands back the item's current tooltip
' message.
Imports System
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel


Public Class CMenuItemToolTipEditor
    Inherits UITypeEditor

    Dim linkeditor As UITypeEditor
    '------------------------------------------------------------------------------
    ' EditValue
    '------------------------------------------------------------------------------					
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
                                                  ByVal provider As IServiceProvider, ByVal value As Object) As Object

        ' The incoming value is treated as the whole NETComClassMenuItem, not a string; its
        ' ToolTip getter reads the message from the item's CLMToolTip, and that text is returned
        ' as the edited value.
        Dim netclassmenuitem As NETComClassMenuItem
        netclassmenuitem = value
        Return netclassmenuitem.ToolTip

    End Function

    '------------------------------------------------------------------------------
    ' GetEditStyle
    '------------------------------------------------------------------------------					
    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle

        ' Modal makes the grid show an ellipsis button that calls EditValue.
        Return UITypeEditorEditStyle.Modal

    End Function

End Class
