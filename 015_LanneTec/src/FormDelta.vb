''' <summary>
''' Asks how the site is published over FTP. ComDelta.CheckFTP reads the result: OK (only the
''' changed files) gives 1, Yes (every file) gives 2, No (nothing) gives 0.
''' </summary>
<System.CLSCompliant(False)> Public Class FormDelta

    ''' <summary>Language and sub-language of the application, e.g. "zh" and "TW"; set by the caller.</summary>
    Public lang As String
    Public slang As String

    Public Sub New(ByVal language As String, ByVal delta As ComDelta, ByVal kernel As LMHypKernelWrp11.CLMKernel)
        MyBase.New()
        InitializeComponent()
        Dim path As String = ""
        delta.GetFullOutputPath(path)
        lblPath.Text = path
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    Private Sub butDelta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelta.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butFull_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFull.Click
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.No
    End Sub
End Class
