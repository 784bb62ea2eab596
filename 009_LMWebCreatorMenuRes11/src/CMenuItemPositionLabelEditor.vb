' Property-grid editor for a menu item's position. It pulls the kernel and the item's placement
' out of the edited props object and passes the editing to its menu position editor base class.
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Design
Imports LanneTec

Public Class CMenuItemPositionLabelEditor
    Inherits CMenuPropertiesPositionLabelEditor
    '------------------------------------------------------------------------------
    ' EditValue
    '------------------------------------------------------------------------------					
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
                                                  ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim cprops As NETComClassMenuItem.CMenuProps
        cprops = value


        ' The base EditMenuPropertiesValue receives the props object's kernel and its item's
        ' Placement, and whatever it returns becomes the edited value.
        Return EditMenuPropertiesValue(cprops.m_kernel, cprops.m_menuitem.Placement)


    End Function

End Class
