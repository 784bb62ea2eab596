''' <summary>
''' Edits a menu object supplied at construction through a properties button. The click records an
''' undo snapshot of the menu with the kernel, then opens a modal FormMenu in the application's
''' language. On Cancel it rolls back through undo; otherwise it recalculates the menu's size and
''' reports the new size to the kernel by object name.
''' </summary>
Public Class TabMenu

    Private m_menu As LMHYPMENUWRP11.CLMMenu

    Public Sub New(ByVal menu As LMHYPMENUWRP11.CLMMenu)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_menu = menu

    End Sub

    Private Sub butProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butProperties.Click
        Dim kernel As LMHypKernelWrp11.CLMKernel
        m_menu.GetKernel(kernel)
        Dim lang As String
        kernel.GetAppliactionLanguage(lang)
        ' The kernel's "cht-TW" code is turned into "zh-TW" before it is passed to the form.
        If lang = "cht-TW" Then
            lang = "zh-TW"
        End If

        ' The snapshot must be pushed before the dialog runs, so that UndoClick on Cancel restores
        ' the pre-edit menu.
        kernel.PushUndoModifyObject(m_menu)

        Dim frm As New FormMenu(m_menu, lang)
        Dim Top = System.Windows.Forms.Application.OpenForms(0)
        frm.ShowDialog(Top)
        If frm.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            kernel.UndoClick()
        Else
            m_menu.RecalcWH()
            kernel.ReflectSizeChange(m_menu.ObjectName)
        End If
        frm.Dispose()

    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub
End Class
