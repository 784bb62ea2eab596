' Shows the menu files (*.MNU) in a page folder, together with menu names added in this session,
' and lets the user pick one, add one, duplicate one or delete one. It also stores its window
' position and size in the current user's registry. UpdateListBox rebuilds the list box and
' m_fullNames side by side, so the two always hold entries in the same order. The Filename
' property and the button handlers turn the list box selection back into a full path through that
' shared order. The list is filled and the caller's file is selected on first activation, not in
' the constructor.
Imports System.IO
Imports Microsoft.Win32
Imports LMWebCreatorCommon

Public Class FormSelectMenu
    Private m_pagePath As String
    Private m_initialFilename As String
    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' Message box texts and titles are read from the "LanneTec.strings" resources embedded in this
    ''' assembly.
    ''' </summary>
    Private m_ResMan As Resources.ResourceManager = New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    ''' <summary>
    ''' Starts True so that SizeChanged events raised by InitializeComponent and LoadWindowState do
    ''' not write a half-restored size back to the registry.
    ''' </summary>
    Private m_loadingReg As Boolean = True

    ''' <summary>
    ''' Holds full paths in the same order as ListBoxMenus.Items, but the Collection is 1-based, so
    ''' list index n maps to m_fullNames(n + 1).
    ''' </summary>
    Private m_fullNames As Collection
    ''' <summary>
    ''' Holds names accepted through Add that have no file on disk yet; they are kept here so each
    ''' rebuild of the list still shows them.
    ''' </summary>
    Private m_newNames As Collection = New Collection()

    Public Sub New(ByVal pagePath As String, ByVal initialFilename As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Restore the last window position/size
        LoadWindowState()
        ' From here on, resizes are saved by SaveWindowState.
        m_loadingReg = False

        butImport.Visible = False

        ' Add any initialization after the InitializeComponent() call
        m_pagePath = pagePath
        m_initialFilename = initialFilename

        ' Call this helper to init the controls in order to use the controls accesibility and verification properties
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    ''' <summary>
    ''' With no selection, SelectedIndex is -1, so m_fullNames(0) throws and the Catch returns "".
    ''' Otherwise the path is normalized through FileInfo.FullName.
    ''' </summary>
    Public ReadOnly Property Filename() As String
        Get
            Try
                Return New FileInfo(CStr(m_fullNames(ListBoxMenus.SelectedIndex + 1))).FullName
            Catch
                Return ""
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs on every activation, but the flag limits list building and initial selection to the
    ''' first one.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        If Not m_blnInitDone Then
            UpdateListBox()

            For i As Integer = 1 To m_fullNames.Count()
                ' This is an exact, case-sensitive string compare, so the caller's filename only
                ' gets selected if it is given as a full path in the same form FileInfo produces.
                If New FileInfo(CStr(m_fullNames(i))).FullName = m_initialFilename Then
                    ListBoxMenus.SelectedIndex = i - 1
                    Exit For
                End If
            Next

            m_blnInitDone = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds from scratch in a fixed order: files found on disk, then unsaved new names, then
    ''' the caller's file if neither source already contains it.
    ''' </summary>
    Private Sub UpdateListBox()
        m_fullNames = New Collection()

        ListBoxMenus.Items.Clear()

        ListBoxMenus.BeginUpdate()

        Dim pageDir As DirectoryInfo = New DirectoryInfo(m_pagePath)
        For Each fileMenu As FileInfo In pageDir.GetFiles("*.MNU")
            ListBoxMenus.Items.Add(fileMenu.Name())
            m_fullNames.Add(fileMenu.FullName())
        Next

        For Each strNewName As String In m_newNames
            Dim fileMenu As FileInfo = New FileInfo(strNewName)
            ListBoxMenus.Items.Add(fileMenu.Name())
            m_fullNames.Add(fileMenu.FullName())
        Next

        ' The caller's file is appended even when it is not in the folder, so it can still be
        ' chosen.
        If m_initialFilename <> "" Then
            Dim blnFound = False
            For i As Integer = 1 To m_fullNames.Count()
                If New FileInfo(CStr(m_fullNames(i))).FullName = m_initialFilename Then
                    blnFound = True
                End If
            Next

            If Not (blnFound) Then
                Dim fileMenu As FileInfo = New FileInfo(m_initialFilename)
                ListBoxMenus.Items.Add(fileMenu.Name())
                m_fullNames.Add(m_initialFilename)
            End If
        End If

        ListBoxMenus.EndUpdate()

        ' Clearing the items drops the selection, so the handler is called directly to bring the
        ' Duplicate and Delete buttons in line with the rebuilt list.
        ListBoxMenus_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        SaveWindowState()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' SelectedIndices is checked rather than SelectedIndex, so both an empty selection and a
        ' multiple selection are refused.
        If ListBoxMenus.SelectedIndices.Count <> 1 Then
            MsgBox(m_ResMan.GetString("RES_MUST_SINGLE_SEL"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        SaveWindowState()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelete.Click
        ' This check is needed because the Delete key calls this handler directly, bypassing the
        ' button's disabled state.
        If butDelete.Enabled Then
            ' Asks for confirmation once per selected item; answering anything but Yes stops the
            ' loop.
            For i As Integer = ListBoxMenus.SelectedIndices.Count() - 1 To 0 Step -1
                Dim nResult As MsgBoxResult = MsgBox(m_ResMan.GetString("RES_DELETE_MENU"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, m_ResMan.GetString("RES_WARNING"))
                If nResult <> MsgBoxResult.Yes Then
                    Exit For
                End If

                ' The entry acted on is SelectedIndex, which is the lowest selected index.
                Dim curFileInfo As FileInfo = New FileInfo(CStr(m_fullNames(ListBoxMenus.SelectedIndex + 1)))
                ' An entry with a real file is deleted from disk. Otherwise it is an unsaved name,
                ' and only its m_newNames entry is removed.
                If curFileInfo.Exists Then
                    curFileInfo.Delete()
                Else
                    For j As Integer = 1 To m_newNames.Count()
                        If m_newNames(j) = curFileInfo.FullName Then
                            m_newNames.Remove(j)
                            Exit For
                        End If
                    Next
                End If

                ' Clearing this makes the Closing handler refuse every close except through OK.
                If curFileInfo.FullName = m_initialFilename Then
                    m_initialFilename = ""
                End If

                UpdateListBox()
            Next
        End If
    End Sub

    Private Sub butAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd.Click
        ' On OK, the returned name is only recorded in m_newNames; no file is created here.
        Dim frmMenuName As FormMenuName = New FormMenuName(m_pagePath)
        frmMenuName.Text = m_ResMan.GetString("RES_ADD_MENU_TITLE")
        frmMenuName.ShowDialog(Me)

        If frmMenuName.DialogResult = DialogResult.OK Then
            m_newNames.Add(frmMenuName.Filename)
            UpdateListBox()
        End If
        frmMenuName.Dispose()
    End Sub

    Private Sub butDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDuplicate.Click
        Dim frmMenuName As FormMenuName = New FormMenuName(m_pagePath)

        frmMenuName.ShowDialog(Me)

        If frmMenuName.DialogResult = DialogResult.OK Then
            ' The copy exists on disk, so the rebuild finds it through GetFiles rather than
            ' through m_newNames.
            Dim curFileInfo As FileInfo = New FileInfo(CStr(m_fullNames(ListBoxMenus.SelectedIndex + 1)))
            curFileInfo.CopyTo(frmMenuName.Filename)

            UpdateListBox()
        End If
        frmMenuName.Dispose()
    End Sub

    Private Sub ListBoxMenus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxMenus.SelectedIndexChanged
        If ListBoxMenus.SelectedItems.Count = 0 Then
            butDuplicate.Enabled = False
            butDelete.Enabled = False
        Else
            Dim curFileInfo As FileInfo = New FileInfo(CStr(m_fullNames(ListBoxMenus.SelectedIndex + 1)))

            ' Duplicating needs a source file, so unsaved names can be deleted but not duplicated.
            butDuplicate.Enabled = curFileInfo.Exists
            butDelete.Enabled = True
        End If
    End Sub

    Private Sub ListBoxMenus_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxMenus.DoubleClick
        ' A double-click goes through the same single-selection check as the OK button.
        butOK_Click(Nothing, Nothing)
    End Sub

    Private Sub ListBoxMenus_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBoxMenus.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                butDelete_Click(Nothing, Nothing)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Escape and Enter are taken before the focused control sees them. Returning True marks the
    ''' key as handled.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Escape Then
            butCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Enter Then
            butOK_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    Public Sub SaveWindowState()
        ' Nothing is written without a kernel context or while LoadWindowState is applying values.
        If Not (Context.AppCtx.Kernel Is Nothing) AndAlso Not m_loadingReg Then
            Dim strKeyBase As String = Nothing
            ' GetRegKeyBase fills strKeyBase by reference, and the fixed suffix is appended
            ' without adding a separator.
            Context.AppCtx.Kernel.GetRegKeyBase(strKeyBase)
            strKeyBase &= "Environnement\LibMenu"

            Dim key As RegistryKey
            key = Registry.CurrentUser.OpenSubKey(strKeyBase, True)
            If key Is Nothing Then
                key = Registry.CurrentUser.CreateSubKey(strKeyBase)
                If key Is Nothing Then
                    Exit Sub
                End If
            End If

            ' Save size and position
            key.SetValue("StartPosition", 0)
            key.SetValue("WindowState", CInt(Me.WindowState))
            ' Bounds are saved only in Normal state, so a maximized or minimized window keeps its
            ' last normal bounds for the next restore.
            If Me.WindowState = FormWindowState.Normal Then
                key.SetValue("Width", Me.Width)
                key.SetValue("Height", Me.Height)
                key.SetValue("X", Me.Location.X)
                key.SetValue("Y", Me.Location.Y)
            End If
            key.Close()
        End If
    End Sub

    Public Sub LoadWindowState()
        If Not (Context.AppCtx.Kernel Is Nothing) Then
            ' Set again here because LoadWindowState is public and can be called after
            ' construction.
            m_loadingReg = True

            Dim strKeyBase As String = Nothing
            Context.AppCtx.Kernel.GetRegKeyBase(strKeyBase)
            strKeyBase &= "Environnement\LibMenu"

            Dim key As RegistryKey
            key = Registry.CurrentUser.OpenSubKey(strKeyBase, True)
            If key Is Nothing Then
                ' On a first run there is no key. The created key is empty, so every GetValue
                ' below falls back to its default.
                Me.StartPosition = FormStartPosition.CenterParent
                key = Registry.CurrentUser.CreateSubKey(strKeyBase)
                If key Is Nothing Then
                    m_loadingReg = False
                    Exit Sub
                End If
            End If

            ' Restore size and position
            Me.StartPosition = CInt(key.GetValue("StartPosition", FormStartPosition.CenterParent))
            Me.Width = CInt(key.GetValue("Width", Me.Width))
            Me.Height = CInt(key.GetValue("Height", Me.Height))
            Me.Location = New Point(CInt(key.GetValue("X", Me.Location.X)), CInt(key.GetValue("Y", Me.Location.Y)))
            Me.WindowState = CInt(key.GetValue("WindowState", FormWindowState.Normal))
            key.Close()

            VBHelpers.ForceOnScreen(Me)

            m_loadingReg = False
        End If
    End Sub

    Private Sub FormSelectMenu_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Every resize writes to the registry, and m_loadingReg suppresses these writes while
        ' loading.
        SaveWindowState()
    End Sub

    Private Sub FormSelectMenu_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Unless OK was chosen, closing is refused once the caller's menu file was deleted here
        ' (butDelete clears m_initialFilename). Cancel and Escape cannot leave the dialog then.
        If (Me.DialogResult <> DialogResult.OK) AndAlso m_initialFilename = "" Then
            MsgBox(m_ResMan.GetString("RES_MENU_DELETED"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            e.Cancel = True
        End If
    End Sub

    Private Sub butImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImport.Click

    End Sub

End Class
