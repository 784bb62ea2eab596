''' <summary>
''' Tells that a file an object links to is missing and asks what to do. ComFileNotFound.Execute
''' reads the checked option after OK: delete the link, ignore and continue, or stop.
''' </summary>
Public Class FormFileNotFound

    Public Sub New(ByVal filename As String, ByVal pageName As String, ByVal objectName As String, ByVal lang As String)
        MyBase.New()
        InitializeComponent()
        txtFile.Text = filename
        txtPage.Text = pageName
        txtObject.Text = objectName
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
