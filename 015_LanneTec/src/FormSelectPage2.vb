' Hosts the UCCreatePage control as a modal dialog for creating a new page, and keeps the dialog's
' size, position and window state in the current user's registry. The constructor restores that
' state before the form is shown, and the control is set up once, on first activation. The state
' is written back on Cancel, Escape and Finish. Finish creates the page, writes its palette and
' sometimes the application theme, then closes with OK. Both registry methods build the key from
' the kernel's key base plus Environnement\LibPage, and they do nothing when no kernel exists.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports LMHypKernelWrp11
Imports LMUtilRes11
Imports Microsoft.VisualBasic
Imports System.ApplicationException
Imports Microsoft.Win32
Imports LMWebCreatorCommon
<CLSCompliant(False)> _
Public Class FormSelectPage2

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Limits control setup to the first Activated event, since the event repeats whenever the form
    ''' regains focus.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' True while LoadWindowState applies stored values, so SaveWindowState does not write
    ''' half-restored bounds in the meantime.
    ''' </summary>
    Private m_loadingReg As Boolean = False
    Private PageFilename As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        LoadWindowState()
    End Sub

    Private Sub FormSelectPage_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        If Not (m_blnInitDone) Then
            Me.Cursor = Cursors.WaitCursor
            UCCreatePage.Init(False)
            UCCreatePage.SetForNewPage()
            Me.Cursor = Cursors.Default
            m_blnInitDone = True
        End If
    End Sub

    Private Sub ButFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UCCreatePage.FinishClick
        If UCCreatePage.ListViewStyleV5.Items.Count = 0 Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        Else
            ' Saved before CreatePage, so the placement is kept even when creation fails and the
            ' dialog stays open.
            SaveWindowState()
            PageFilename = UCCreatePage.CreatePage()
            ' An empty name means no page was made, and the dialog then stays open for another
            ' try.
            If PageFilename <> "" Then
                'LibTheme
                UCCreatePage.SavePalette()
                UCCreatePage.CopyPalettes()
                UCCreatePage.SavePaletteToPage(PageFilename)
                If UCCreatePage.ListViewThemeColorFix.Visible Then
                    Dim objTheme As LanneTec.UCCreatePage.LibTheme = UCCreatePage.GetCurrentTheme()
                    LMWebCreatorCommon.Context.AppCtx.Kernel.SetApplicationData("LWCTheme", objTheme.Theme)
                End If
                'End LibTheme
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub FormSelectPage2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Me.UCCreatePage.UCDispose()
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Escape Then
            ' Escape follows the Cancel path, which also saves the window state, and True marks
            ' the key as handled.
            ButCancel_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        SaveWindowState()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Public Function GetPageFilename() As String
        Return PageFilename
    End Function
    '////////////////////////////////////////////////////////////////////////////////////////
    Public Sub SaveWindowState()
        If LMWebCreatorCommon.Context.AppCtx.Kernel Is Nothing OrElse m_loadingReg = True Then Exit Sub
        Dim strKeyBase As String = vbNullString
        LMWebCreatorCommon.Context.AppCtx.Kernel.GetRegKeyBase(strKeyBase)
        strKeyBase = strKeyBase & "Environnement\LibPage"
        Dim objRootKey As RegistryKey = Registry.CurrentUser.OpenSubKey(strKeyBase, True)
        If objRootKey Is Nothing Then
            objRootKey = Registry.CurrentUser.CreateSubKey(strKeyBase)
            If objRootKey Is Nothing Then Return
        End If
        ' Stored as Manual so the next load places the form at the saved X and Y instead of
        ' centring it.
        objRootKey.SetValue("StartPosition", CInt(FormStartPosition.Manual))
        objRootKey.SetValue("WindowState", CInt(Me.WindowState))
        ' Size and location are written only in Normal state, so maximized or minimized bounds do
        ' not replace the restored ones.
        If Me.WindowState = FormWindowState.Normal Then
            objRootKey.SetValue("Width", Me.Width)
            objRootKey.SetValue("Height", Me.Height)
            objRootKey.SetValue("X", Me.Location.X)
            objRootKey.SetValue("Y", Me.Location.Y)
        End If
        objRootKey.Close()
    End Sub
    '////////////////////////////////////////////////////////////////////////////////////////
    ' Description : Loads window state info from the registry
    '////////////////////////////////////////////////////////////////////////////////////////
    Public Sub LoadWindowState()
        If LMWebCreatorCommon.Context.AppCtx.Kernel Is Nothing Then Exit Sub
        m_loadingReg = True
        Dim strKeyBase As String = vbNullString
        LMWebCreatorCommon.Context.AppCtx.Kernel.GetRegKeyBase(strKeyBase)
        strKeyBase = strKeyBase & "Environnement\LibPage"
        Dim objRootKey As RegistryKey = Registry.CurrentUser.OpenSubKey(strKeyBase, True)
        If objRootKey Is Nothing Then
            ' On first use the form is centred on its parent, and the key is created so later
            ' saves find it.
            Me.StartPosition = FormStartPosition.CenterParent
            objRootKey = Registry.CurrentUser.CreateSubKey(strKeyBase)
            If objRootKey Is Nothing Then
                m_loadingReg = False
                Return
            End If
        End If
        ' GetValue returns Object, which is converted implicitly to each property. Missing values
        ' fall back to the defaults given here, so a fresh empty key keeps the designer size and
        ' the CenterParent start.
        Me.StartPosition = objRootKey.GetValue("StartPosition", FormStartPosition.CenterParent)
        Me.Width = objRootKey.GetValue("Width", Me.Width)
        Me.Height = objRootKey.GetValue("Height", Me.Height)
        Me.Location = New Point(objRootKey.GetValue("X", Me.Location.X), objRootKey.GetValue("Y", Me.Location.Y))
        Me.WindowState = objRootKey.GetValue("WindowState", FormWindowState.Normal)
        objRootKey.Close()
        ' Runs after all stored bounds are applied, so it works on the final location.
        VBHelpers.ForceOnScreen(Me)
        ' Cleared here and on the early return above, so later saves are not blocked.
        m_loadingReg = False
    End Sub

End Class
