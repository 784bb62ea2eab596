''' <summary>
''' Asks for the name of a new page folder under the project folder. The page wizards
''' (UCCreatePage, UCCreatePageMC) read TextBox1 after OK, drop its backslashes and create
''' ScnPath &amp; name. OK closes the dialog only for a name that is usable as one folder and not
''' yet there.
''' </summary>
Public Class FormNewPageFolder

    Private ResMan As New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
        ' The same name the callers use: backslashes removed.
        Dim name As String = TextBox1.Text.Replace("\", "")
        If name.Trim() = "" Then Exit Sub
        If name.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) >= 0 OrElse name.Contains("/") OrElse name.Contains(":") Then
            MsgBox(ResMan.GetString("RES_ERROR_CREATE_FOLDER"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        Dim kernel As LMHypKernelWrp11.CLMKernel = LMWebCreatorCommon.Context.AppCtx.Kernel
        If kernel IsNot Nothing AndAlso System.IO.Directory.Exists(kernel.ScnPath & name) Then
            MsgBox(ResMan.GetString("RES_FOLDER_ALREADY_EXISTS"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        ' Set only here, so after an error message the dialog stays open.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = System.Windows.Forms.Keys.Escape Then
            Me.ButCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = System.Windows.Forms.Keys.Enter Then
            Me.ButOk.Focus()
            Me.ButOk_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
End Class
