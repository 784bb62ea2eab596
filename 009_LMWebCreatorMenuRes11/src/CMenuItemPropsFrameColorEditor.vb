' Frame-color editor for a menu item's normal or mouse-over settings. It gathers the references
' the menu props frame-color editor base class needs and lets that base class do the editing.
Imports System
Imports System.Windows.Forms
Imports System.Drawing.Design
Imports System.ComponentModel
Imports LMHYPMENUWRP11
Imports LanneTec

Public Class CMenuItemPropsFrameColorEditor
    Inherits CMenuPropsFrameColorEditor

    '------------------------------------------------------------------------------
    ' EditValue
    '------------------------------------------------------------------------------					
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, _
                                                  ByVal provider As IServiceProvider, ByVal value As Object) As Object

        Dim cprops As NETComClassMenuItem.CMenuProps
        cprops = value

        ' Kernel and property grid come from the owning NETComClassMenuItem, while menu and item
        ' come from the props object itself; the base call's return is the new value.
        Return MyBase.EditMenuPropertiesValue(cprops.m_netclassmenuitem.m_kernel, _
                                              cprops.m_netclassmenuitem.m_propertygrid, _
                                              cprops.m_menu, cprops.m_menuitem)

    End Function

End Class
