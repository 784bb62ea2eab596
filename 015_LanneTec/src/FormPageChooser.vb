' Lets the user pick a page from a folder list, create a new page, and confirm or cancel, while
' keeping the dialog's size, position and window state in the current user's registry between
' sessions. The constructor restores the saved window state before any save can run, then sets up
' the selection control and the app utility. NewPageAction supplies the page path and web
' extension for a new page, and butNew_Click stores that extension in the page file. The OK,
' Cancel, double-click and Escape/Enter paths all go through the two button handlers, which save
' the window state before setting DialogResult.
Imports LMWebCreatorCommon

Public Class FormPageChooser
    ''' <summary>
    ''' Starts True so that SizeChanged events raised during InitializeComponent and LoadWindowState
    ''' do not write partly restored bounds back to the registry.
    ''' </summary>
    Private m_loadingReg As Boolean = True
    Private util As New Util
    <CLSCompliant(False)> Public m_apputil As New LMHypAppWRP11.CLMAppUtil
    ''' <summary>
    ''' Returns True only when a page was created; pagename comes back as a full path under the
    ''' kernel's ScnPath, and newPageWebExtension as the extension to store in that page.
    ''' </summary>
    <CLSCompliant(False)> Public Delegate Function NewPageActionDelegate(ByVal parent As System.Windows.Forms.Control, ByRef pagename As String, ByRef newPageWebExtension As String) As Boolean
    <CLSCompliant(False)> Public NewPageAction As NewPageActionDelegate

    <CLSCompliant(False)> Public Sub New()
        MyBase.New()
        InitializeComponent()
        If Context.CoreCtx.IsMobile Then
            Dim f As New IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
            Me.Icon = New Icon(f.Directory.FullName & "\mobile.ico")
        End If

        LoadWindowState()
        Me.m_loadingReg = False

        Me.UcPageSelection1.Init()

        ' ValidQuicktimeAndOS is called before Init, through the interface, in this order.
        CType(m_apputil, LMHypAppWRP11.ILMAppUtil).ValidQuicktimeAndOS()
        CType(m_apputil, LMHypAppWRP11.ILMAppUtil).Init(System.Windows.Forms.Application.ExecutablePath)
        LMInitControls(Me.Controls)

        ' Default handler for the New button; callers may replace this public field with their own
        ' delegate or set it to Nothing, which turns the New button into a no-op.
        Me.NewPageAction = AddressOf Me.util.GetNewPageFromLibrairie
    End Sub

    Public Property PageName() As String
        Get
            Return Me.UcPageSelection1.PageName
        End Get
        Set(ByVal Value As String)
            ' Any exception from the selection control, for example for a name it cannot select,
            ' is swallowed and the previous selection stays.
            Try
                Me.UcPageSelection1.PageName = Value
            Catch ex As Exception
            End Try
        End Set
    End Property

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Me.SaveWindowState()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.SaveWindowState()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub butNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNew.Click
        Dim pagename As String = Nothing
        Dim newPageWebExtension As String = Nothing
        If Not Me.NewPageAction Is Nothing Then
            If Me.NewPageAction.Invoke(Me, pagename, newPageWebExtension) Then
                ' The new page is opened in a temporary kernel only to set its web extension and
                ' save it, and that kernel is destroyed right after saving.
                Dim tkern As LMHypKernelWrp11.CLMKernel = Context.AppCtx.Kernel.GetTempKernel(pagename)
                Dim obj As Object = Nothing
                tkern.GetObjectFromName(tkern.GetPageObjectName, obj)
                DirectCast(obj, LMHypPageWRP11.CLMPage).SetWebExtension(newPageWebExtension)
                Context.DocumentContext.SavePage(tkern)
                Context.AppCtx.KernCtx.DestroyTempKernel(tkern)
                ' Turns the page path into the relative folder form used by the combo box, e.g.
                ' ScnPath "C:\scn\" and page "C:\scn\sub\p1" give "C:\scn\sub\" and then ".\sub\".
                Dim newfldr As String = pagename
                newfldr = newfldr.Substring(0, newfldr.LastIndexOf("\") + 1)
                newfldr = ".\" & newfldr.Remove(0, Context.AppCtx.Kernel.ScnPath.Length)
                If CStr(Me.UcPageSelection1.ComboBoxFolder.SelectedItem) <> newfldr Then
                    Me.UcPageSelection1.ComboBoxFolder.SelectedIndex = Me.UcPageSelection1.ComboBoxFolder.FindStringExact(newfldr)
                    ' A folder not yet listed is added, then selected by searching again.
                    If Me.UcPageSelection1.ComboBoxFolder.SelectedIndex = -1 Then
                        Me.UcPageSelection1.ComboBoxFolder.Items.Add(newfldr)
                        Me.UcPageSelection1.ComboBoxFolder.SelectedIndex = Me.UcPageSelection1.ComboBoxFolder.FindStringExact(newfldr)
                    End If
                End If
                ' The list is refreshed before PageName is set so that the new page exists in the
                ' list and can be selected.
                Me.UcPageSelection1.UpdateListView()
                Me.UcPageSelection1.PageName = pagename
            End If
        End If
    End Sub

    Private Sub UcPageSelection1_DoubleClick() Handles UcPageSelection1.DoubleClick
        Me.butOK_Click(Nothing, Nothing)
    End Sub

    Public Sub SaveWindowState()
        ' Skipped while LoadWindowState is applying values, so restoring Width, Height and
        ' Location does not overwrite the stored values mid-load.
        If Not Context.AppCtx.Kernel Is Nothing AndAlso Not Me.m_loadingReg Then
            Dim regKeyBase As String = Nothing
            Context.AppCtx.Kernel.GetRegKeyBase(regKeyBase)
            regKeyBase = regKeyBase & "Environnement\PageChooser"
            Dim regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regKeyBase, True)
            If regkey Is Nothing Then
                regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(regKeyBase)
                If regkey Is Nothing Then Exit Sub
            End If
            ' StartPosition is always stored as Manual so that on the next load the stored X and Y
            ' are used instead of centering.
            regkey.SetValue("StartPosition", CInt(FormStartPosition.Manual))
            regkey.SetValue("WindowState", CInt(Me.WindowState))
            ' Bounds are written only in the Normal state, so a maximized or minimized window
            ' keeps the last restored size and position.
            If Me.WindowState = FormWindowState.Normal Then
                regkey.SetValue("Width", Me.Width)
                regkey.SetValue("Height", Me.Height)
                regkey.SetValue("X", Me.Location.X)
                regkey.SetValue("Y", Me.Location.Y)
            End If
            regkey.Close()
        End If
    End Sub

    Public Sub LoadWindowState()
        If Not Context.AppCtx.Kernel Is Nothing Then
            Me.m_loadingReg = True
            Dim regKeyBase As String = Nothing
            Context.AppCtx.Kernel.GetRegKeyBase(regKeyBase)
            regKeyBase = regKeyBase & "Environnement\PageChooser"
            Dim regkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regKeyBase, True)
            ' On first use there is no key, so the dialog is centered and an empty key is created;
            ' every read below then falls back to its default, which is the current value.
            If regkey Is Nothing Then
                Me.StartPosition = FormStartPosition.CenterParent
                regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(regKeyBase)
                If regkey Is Nothing Then
                    Me.m_loadingReg = False
                    Exit Sub
                End If
            End If
            Me.StartPosition = DirectCast(regkey.GetValue("StartPosition", FormStartPosition.CenterParent), FormStartPosition)
            Me.Width = CType(regkey.GetValue("Width", Me.Width), Integer)
            Me.Height = CType(regkey.GetValue("Height", Me.Height), Integer)
            Me.Location = New Point(CType(regkey.GetValue("X", Me.Location.X), Integer), _
                             CType(regkey.GetValue("Y", Me.Location.Y), Integer))
            Me.WindowState = DirectCast(regkey.GetValue("WindowState", FormWindowState.Normal), FormWindowState)
            regkey.Close()
            ' Called after all stored bounds are applied, so it sees the final position.
            LanneTec.VBHelpers.ForceOnScreen(Me)
            Me.m_loadingReg = False
        End If
    End Sub

    Private Sub FormSelectPage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Me.SaveWindowState()
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = System.Windows.Forms.Keys.Escape Then
            Me.butCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = System.Windows.Forms.Keys.Enter Then
            Me.butOK_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function 'ProcessDialogKey

End Class
