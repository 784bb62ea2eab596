' Edits a menu's items in a modal dialog that works on a duplicate of the menu, so cancelling
' leaves the real menu untouched. On OK it pushes undo steps, copies the duplicate back, hides the
' rollover objects named in each item's mouse-enter script function and notifies the kernel. The
' kernel script is saved before the dialog opens because the dialog can change it.
Option Explicit On

Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms

Imports LMHYPMENUWRP11
Imports LanneTec.VBHelpers

Public Class CItemsEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        ' With a multiple selection no editor button is shown, so items are edited for one menu at
        ' a time.
        If TypeOf (context.Instance) Is Array Then
            Return System.Drawing.Design.UITypeEditorEditStyle.None
        Else
            Return UITypeEditorEditStyle.Modal
        End If
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim ncm As NETComClass, menu As CLMMenu, dupMenu As CLMMenu, frm As FormItems
        Dim scriptinit As String, scriptend As String, arritems() As String, objet As Object, i As Integer, cpt As Integer
        Dim item As CLMMenuItem

        ncm = CType(context.Instance, NETComClass)

        menu = CType(ncm.m_object, CLMMenu)

        'Duplication du menu
        dupMenu = CType(ncm.m_object.Duplicate, CLMMenu)

        'Création de la form pour l'édition des items
        frm = New FormItems(dupMenu)

        ' This snapshot serves both paths: on OK the old script is briefly put back so
        ' PushUndoScript records the pre-dialog state before the edited script is restored; on
        ' cancel it discards whatever the dialog changed.
        scriptinit = ncm.m_kernel.LMScript
        If frm.ShowDialog() = DialogResult.OK Then
            scriptend = ncm.m_kernel.LMScript
            ncm.m_kernel.LMScript = scriptinit
            ncm.m_kernel.PushUndoScript(True)
            ncm.m_kernel.LMScript = scriptend

            ' The undo entry for the menu must be pushed before CopyTo so that it captures the
            ' menu as it was before the edit.
            ncm.m_kernel.PushUndoModifyObject(menu, True)

            dupMenu.CopyTo(menu)

            menu.GetMenuItemsCount(cpt)

            For i = 0 To cpt - 1
                menu.GetMenuItem(i, item)
                ' The function name joins menu and item names, so menu "Menu1" with item "Item2"
                ' gives "Menu1_Item2_OnMouseEnter".
                objet = menu.ObjectName & "_" & item.LogicalName & "_OnMouseEnter"

                ncm.m_scriptparser.GetRollOverObjectsInFunction(ncm.m_kernel.LMScript, objet, arritems)
                ncm.m_kernel.HideVisibleStateToObjects(arritems)
            Next

            'Fin de l'undo
            ncm.m_kernel.UndoPropertyMarkEnd(True)

            ncm.m_kernel.ForceEventObjectModified()
            ncm.m_kernel.ReflectPropertyChange(ncm.m_object.objectname)
        Else
            ncm.m_kernel.LMScript = scriptinit
        End If

        ' The form and the duplicate are disposed on both paths; value is returned unchanged
        ' because the edits were applied directly to menu.
        frm.Dispose()
        dupMenu.Dispose()

        Return value
    End Function
End Class
