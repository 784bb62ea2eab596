''' <summary>
''' Dialog code whose handlers close the form and report OK or Cancel to the caller through
''' DialogResult.
''' </summary>
Public Class FormGeneratePage
    Private Sub OK_Button_Click(sender As Object, e As EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
