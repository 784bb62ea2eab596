' A page-creation dialog built on the UCCreatePageMC control, which uses a mobile icon when
' CoreCtx.IsMobile is set. It follows the same sequence as FormSelectPage2. Window placement is
' restored from the registry in the constructor, the control is set up on first activation,
' placement is saved on Finish and Cancel, and the palette is written to the page that Finish
' creates. It reads and writes the same Environnement\LibPage registry key as FormSelectPage2, so
' the two dialogs share one stored placement. Unlike that dialog, Finish does not check for an
' empty style list and stores no theme.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data
Imports LMHypKernelWrp11
Imports LMUtilRes11
Imports Microsoft.VisualBasic
Imports System.IO
Imports System.ApplicationException

Imports Microsoft.Win32
Imports LMWebCreatorCommon
Imports LMWebCreatorCommon.utils

<CLSCompliant(False)> _
Public Class FormSelectPageMC

    Inherits System.Windows.Forms.Form

    Private m_blnInitDone As Boolean = False
    Private m_loadingReg As Boolean = False
    Private PageFilename As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            Dim fiApp As New System.IO.FileInfo(Application.ExecutablePath)
            ' The icon file is looked up in the folder that holds the running executable.
            Me.Icon = New Icon(fiApp.Directory.FullName & "\mobile.ico")
        End If
        'Add any initialization after the InitializeComponent() call
        LoadWindowState()
    End Sub

    Private Sub FormSelectPage_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ' Activated repeats whenever the form regains focus, and the flag keeps Init and
        ' SetForNewPage to the first time.
        If Not (m_blnInitDone) Then
            Me.Cursor = Cursors.WaitCursor
            UCCreatePageMC.Init()
            UCCreatePageMC.SetForNewPage()
            Me.Cursor = Cursors.Default
            m_blnInitDone = True
        End If
    End Sub

    Private Sub ButFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UCCreatePageMC.FinishClick
        ' Saved before CreatePage, so the placement is kept even if no page results.
        SaveWindowState()
        PageFilename = UCCreatePageMC.CreatePage()
        ' An empty name means no page was created, and the dialog stays open.
        If PageFilename <> "" Then
            'LibTheme
            UCCreatePageMC.SavePalette()
            UCCreatePageMC.CopyPalettes()
            UCCreatePageMC.SavePaletteToPage(PageFilename)
            'End LibTheme
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub FormSelectPageMC_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Me.UCCreatePageMC.UCDispose()
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Escape Then
            ' Escape takes the Cancel path, which saves the placement, and True stops further
            ' handling of the key.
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
        ' Skipped while LoadWindowState is applying values, and when no kernel is there to supply
        ' the key base.
        If LMWebCreatorCommon.Context.AppCtx.Kernel Is Nothing OrElse m_loadingReg = True Then Exit Sub
        Dim strKeyBase As String = vbNullString
        LMWebCreatorCommon.Context.AppCtx.Kernel.GetRegKeyBase(strKeyBase)
        strKeyBase = strKeyBase & "Environnement\LibPage"
        Dim objRootKey As RegistryKey = Registry.CurrentUser.OpenSubKey(strKeyBase, True)
        If objRootKey Is Nothing Then
            objRootKey = Registry.CurrentUser.CreateSubKey(strKeyBase)
            If objRootKey Is Nothing Then Return
        End If
        ' Manual makes the next load place the form at the saved X and Y.
        objRootKey.SetValue("StartPosition", CInt(FormStartPosition.Manual))
        objRootKey.SetValue("WindowState", CInt(Me.WindowState))
        ' Bounds are saved only in Normal state, which keeps the last restored size when the form
        ' closes maximized or minimized.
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
            ' Centred on the parent when nothing is stored yet, and the empty key then makes every
            ' GetValue below return its default.
            Me.StartPosition = FormStartPosition.CenterParent
            objRootKey = Registry.CurrentUser.CreateSubKey(strKeyBase)
            If objRootKey Is Nothing Then
                m_loadingReg = False
                Return
            End If
        End If
        ' The defaults are CenterParent, the current size and location, and Normal, so missing
        ' entries change little. The Object results convert implicitly.
        Me.StartPosition = objRootKey.GetValue("StartPosition", FormStartPosition.CenterParent)
        Me.Width = objRootKey.GetValue("Width", Me.Width)
        Me.Height = objRootKey.GetValue("Height", Me.Height)
        Me.Location = New Point(objRootKey.GetValue("X", Me.Location.X), objRootKey.GetValue("Y", Me.Location.Y))
        Me.WindowState = objRootKey.GetValue("WindowState", FormWindowState.Normal)
        objRootKey.Close()
        VBHelpers.ForceOnScreen(Me)
        ' Also cleared on the early return above, so later saves are not blocked.
        m_loadingReg = False
    End Sub

End Class
