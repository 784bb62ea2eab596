''' <summary>
''' Builds a page's meta tags from a few plain fields. UCMetatagsEditor puts generatedtexte into
''' its text when blnOkPressed is set: one &lt;meta&gt; line per filled field, values HTML-encoded.
''' </summary>
Public Class FormMetaGenerator

    Public blnOkPressed As Boolean = False
    Public generatedtexte As String = ""

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        cboRobots.SelectedIndex = 0
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    Private Shared Function MetaLine(ByVal name As String, ByVal content As String) As String
        Return "<meta name=""" & name & """ content=""" & System.Net.WebUtility.HtmlEncode(content.Trim()) & """>" & vbCrLf
    End Function

    Private Function Generate() As String
        Dim s As String = ""
        If txtDescription.Text.Trim() <> "" Then s &= MetaLine("description", txtDescription.Text)
        If txtKeywords.Text.Trim() <> "" Then s &= MetaLine("keywords", txtKeywords.Text)
        If txtAuthor.Text.Trim() <> "" Then s &= MetaLine("author", txtAuthor.Text)
        s &= MetaLine("robots", CStr(cboRobots.SelectedItem))
        Return s
    End Function

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        generatedtexte = Generate()
        blnOkPressed = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
