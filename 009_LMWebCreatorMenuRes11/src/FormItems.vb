Imports LMHYPMENUWRP11

''' <summary>
''' The items of a menu in a dialog of their own (CItemsEditor, FormMenu's items button): the
''' caller passes a duplicate of the menu and copies it back on OK.
''' </summary>
Public Class FormItems
    Inherits Form

    Friend UcItems1 As New UCItems With {.Dock = DockStyle.Fill}
    Friend WithEvents ButOk As New Button With {.Text = "OK", .Anchor = AnchorStyles.Right Or AnchorStyles.Bottom}
    Friend WithEvents ButCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Right Or AnchorStyles.Bottom}

    Public Sub New(ByVal menu As CLMMenu)
        Text = "Items (" & menu.ObjectName & ")"
        ClientSize = New Size(560, 360)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        Dim bar As New Panel With {.Dock = DockStyle.Bottom, .Height = 36}
        ButOk.Location = New Point(bar.Width - 170, 6)
        ButCancel.Location = New Point(bar.Width - 85, 6)
        bar.Controls.AddRange(New Control() {ButOk, ButCancel})
        Controls.Add(UcItems1)
        Controls.Add(bar)
        CancelButton = ButCancel
        UcItems1.Init(menu)
    End Sub

    Private Sub ButOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButOk.Click
        DialogResult = DialogResult.OK
    End Sub
End Class
