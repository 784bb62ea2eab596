''' <summary>
''' "Did you know" tip shown before the colour dialog (LMColorPicker.RunDialog): while the dialog
''' is open, the pipette picks a colour from the page. "Do not show again" is kept in the
''' kernel's registry key, beside the colour dialog's own position (…\Environnement).
''' </summary>
<System.CLSCompliant(False)> Public Class FormDYK_Pipette

    Private Const REG_VALUE As String = "DYK_Pipette"
    Private m_kernel As LMHypKernelWrp11.CLMKernel

    Public Sub New(ByVal kern As LMHypKernelWrp11.CLMKernel)
        MyBase.New()
        InitializeComponent()
        m_kernel = kern
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    ''' <summary>
    ''' The registry key, or "" without a kernel (LMColorPicker.m_kernel may be left Nothing); then
    ''' the tip is always shown and the choice is not kept.
    ''' </summary>
    Private Function RegPath() As String
        If m_kernel Is Nothing Then Return ""
        Dim regkey As String = Nothing
        m_kernel.GetRegKeyBase(regkey)
        Return regkey & "Environnement"
    End Function

    ''' <summary>True once the user has ticked "Do not show again".</summary>
    Public ReadOnly Property DontShow() As Boolean
        Get
            Dim path As String = RegPath()
            If path = "" Then Return False
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(path, False)
            If key Is Nothing Then Return False
            Using key
                Return CInt(key.GetValue(REG_VALUE, 0)) <> 0
            End Using
        End Get
    End Property

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Dim path As String = RegPath()
        If chkDontShow.Checked AndAlso path <> "" Then
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(path)
                If key IsNot Nothing Then key.SetValue(REG_VALUE, 1)
            End Using
        End If
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
