''' <summary>
''' Lets the user choose the gadget a link opens. The branch tabs (LMTabWCBranch, LMTabjQBranch)
''' fill lbGadgets from the kernel's GetListGadget, preselect the branch's gadget, and read the
''' selected name back when blnOkPressed is set.
''' </summary>
<System.CLSCompliant(False)> Public Class FormGadget

    ''' <summary>True only after OK with a gadget selected; Cancel leaves it False.</summary>
    Public blnOkPressed As Boolean = False
    Public m_kernel As LMHypKernelWrp11.CLMKernel

    Private ResMan As New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

    Public Sub New(ByVal kern As LMHypKernelWrp11.CLMKernel)
        MyBase.New()
        InitializeComponent()
        m_kernel = kern
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        If lbGadgets.SelectedItem Is Nothing Then
            MsgBox(ResMan.GetString("RES_GADGET_MUST_CHOOSE"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        blnOkPressed = True
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub lbGadgets_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbGadgets.DoubleClick
        ' A double-click on a gadget acts as OK.
        butOK_Click(Nothing, Nothing)
    End Sub
End Class
