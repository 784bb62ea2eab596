''' <summary>
''' Link editor dialog. It hosts the branch tab that LMFactoryTabBranch picks (jQ on mobile, WC
''' otherwise); the tab writes each edit straight into the branch it was given, so callers that
''' want Cancel to leave a link untouched pass a copy and take it back on OK.
''' </summary>
<System.CLSCompliant(False)> Public Class FormBranch

    Public Sub New(ByVal lang As String, ByVal kernel As LMHypKernelWrp11.CLMKernel)
        MyBase.New()
        InitializeComponent()
        LmTabBranch1.SetKernel(kernel)
        ' The dialog takes the size of the tab it hosts, plus the button bar.
        Me.ClientSize = New Size(Math.Max(LmTabBranch1.Width, 360), LmTabBranch1.Height + pnlButtons.Height)
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    ''' <summary>
    ''' The kernel is set before the branch, because SetBranch fills the tab's controls at once and
    ''' they read the kernel (frames, pages, anchors).
    ''' </summary>
    Public Sub SetKernelBranch(ByVal kernel As LMHypKernelWrp11.CLMKernel, ByVal branch As LMHypKernelWrp11.CLMBranch)
        LmTabBranch1.SetKernel(kernel)
        LmTabBranch1.SetBranch(branch)
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
