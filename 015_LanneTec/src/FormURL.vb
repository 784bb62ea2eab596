Public Class FormURL

    ''' <summary>
    ''' Set on every OK attempt, even one that the format check then rejects.
    ''' </summary>
    Public blnOkPressed As Boolean = False
    Private m_branch As LMHypKernelWrp11.CLMBranch
    Public m_kernel As LMHypKernelWrp11.CLMKernel

    Dim ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

    Public Sub New(ByRef kern As LMHypKernelWrp11.CLMKernel)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        m_kernel = kern

        'Add any initialization after the InitializeComponent() call
        VBHelpers.LMInitControls(Me.Controls)

    End Sub

    Public Sub SetBranch(ByVal newBranch As LMHypKernelWrp11.CLMBranch)
        m_branch = newBranch
        FillControls()
    End Sub
    Private Sub FillControls()
        If VBHelpers.IsExternalLink(m_branch.LinkTo) Then
            txtURL.Text = m_branch.LinkTo
            txtURL.Focus()
        End If
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        blnOkPressed = True
        If UCase(Mid(txtURL.Text, 1, 4)) = "WWW." Then
            txtURL.Text = "https://" & txtURL.Text
        End If
        ' "site.org" is rejected and leaves the dialog open, while "site.org/page" passes.
        If InStr(txtURL.Text, "://", CompareMethod.Text) = 0 And txtURL.Text.IndexOf("/") = -1 Then
            MsgBox(ResMan.GetString("RES_URL_BAD_FORMAT"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean

        Select Case keyData
            Case Keys.Escape
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Return True
            Case Keys.Enter
                butOK_Click(Nothing, Nothing)
                Return True
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function

End Class
