' Supplies the fixed list of menu item style names offered in the property grid, taken from
' LM_WBC_MENUITEM_STYLE.
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.ComponentModel

Public Class CMenuItemStyleChoice
    Inherits CMenuPropertiesStyleChoice

    Public Sub New()
        MyBase.New()


    End Sub


    Public Overloads Overrides Function GetStandardValues(context As ITypeDescriptorContext) As StandardValuesCollection
        Return New StandardValuesCollection(LanneTec.CMenuConst.LM_WBC_MENUITEM_STYLE)

    End Function

End Class
