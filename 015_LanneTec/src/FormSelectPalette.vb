' Shows a dialog that lists the *.LMPAL palette files in the kernel's ScnPath folder and lets the
' user pick, add, duplicate, delete or import one. Each list entry is owner-drawn with up to four
' colour swatches read from the top of its file. The form's size, position and window state are
' kept in a per-user registry key under the kernel's base key. m_loadingReg stops saving while
' values are being applied, so SizeChanged events raised during setup or restore do not overwrite
' the stored values. The list is filled on first activation and rebuilt after every file change.
Imports Microsoft.Win32

Public Class FormSelectPalette
    ''' <summary>
    ''' Makes sure the list is filled only on the first activation, not each time the dialog regains
    ''' focus.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    Private m_ResMan As Resources.ResourceManager
    ''' <summary>
    ''' True while the constructor or LoadWindowState is applying bounds; SaveWindowState returns at
    ''' once while it is set.
    ''' </summary>
    Private m_loadingReg As Boolean
    Public Sub New()
        MyBase.New
        m_ResMan = New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
        ' Set before InitializeComponent because the designer's sizing raises SizeChanged, which
        ' would otherwise write default bounds to the registry.
        m_loadingReg = True
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        LoadWindowState()
        m_loadingReg = False
        ' In mobile mode the icon is loaded from mobile.ico next to the executable.
        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            Dim _fInfo As System.IO.FileInfo = New System.IO.FileInfo(Application.ExecutablePath)
            Me.Icon = New Icon(_fInfo.Directory.FullName & "\mobile.ico")
        End If
        ' Add any initialization after the InitializeComponent() call.
        Call VBHelpers.LMInitControls(Me.Controls)
    End Sub
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        If Not m_blnInitDone Then
            UpdateListBox()
            m_blnInitDone = True
        End If
    End Sub
    Private Sub UpdateListBox()
        ' Items are full file paths; DrawItem, delete and duplicate all treat the item text as a
        ' path.
        ListBoxPalettes.Items.Clear()
        ListBoxPalettes.BeginUpdate()
        Dim _dInfo As System.IO.DirectoryInfo
        Dim _fInfo As System.IO.FileInfo
        _dInfo = New System.IO.DirectoryInfo(LMWebCreatorCommon.Context.AppCtx.Kernel.ScnPath)
        For Each _fInfo In _dInfo.GetFiles("*.LMPAL")
            ListBoxPalettes.Items.Add(_fInfo.FullName)
        Next
        ListBoxPalettes.EndUpdate()
        ' Selection matches by exact string equality, so a kernel path that differs in case or
        ' form from the listed path leaves nothing selected.
        ListBoxPalettes.SelectedItem = LMWebCreatorCommon.Context.AppCtx.Kernel.PaletteFilename
    End Sub
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        SaveWindowState()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' Exactly one palette must be selected; zero or several shows an error and keeps the
        ' dialog open.
        If ListBoxPalettes.SelectedIndices.Count <> 1 Then
            MsgBox(m_ResMan.GetString("RES_MUST_SINGLE_SEL"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        SaveWindowState()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub butDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelete.Click
        Dim i As Integer
        Dim _fInfo As System.IO.FileInfo
        ' Checked here because the Delete key calls this handler directly, even when the button is
        ' disabled.
        If butDelete.Enabled Then
            ' Asks once per selected entry; answering No ends the loop without deleting the rest,
            ' and each deletion rebuilds the list.
            For i = ListBoxPalettes.SelectedIndices.Count - 1 To 0 Step -1
                If MsgBox(m_ResMan.GetString("RES_DELETE_PALETTE"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, m_ResMan.GetString("RES_WARNING")) <> MsgBoxResult.Yes Then
                    Exit For
                End If
                _fInfo = New System.IO.FileInfo(ListBoxPalettes.SelectedItem)
                _fInfo.Delete()
                UpdateListBox()
            Next
        End If
    End Sub
    Private Sub butAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAdd.Click
        Dim _PaletteName As FormPaletteName
        ' The name dialog is given the palette folder, and its Filename is used below as the
        ' target path.
        _PaletteName = New FormPaletteName(LMWebCreatorCommon.Context.AppCtx.Kernel.ScnPath)
        _PaletteName.Text = m_ResMan.GetString("RES_ADD_PALETTE_TITLE")
        _PaletteName.ShowDialog(Me)
        If _PaletteName.DialogResult = Windows.Forms.DialogResult.OK Then
            ' The new palette file is written from the kernel's current template colours.
            Call LMWebCreatorCommon.Context.AppCtx.Kernel.SaveTemplateColors(_PaletteName.Filename)
            UpdateListBox()
        End If
        _PaletteName.Dispose()
    End Sub
    Private Sub butDuplicate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDuplicate.Click
        Dim _ClrsOld As System.IO.FileInfo
        Dim _PaletteName As FormPaletteName
        _PaletteName = New FormPaletteName(LMWebCreatorCommon.Context.AppCtx.Kernel.ScnPath)
        _PaletteName.ShowDialog(Me)
        If _PaletteName.DialogResult = Windows.Forms.DialogResult.OK Then
            ' FileInfo.CopyTo without the overwrite flag raises an exception if the target file
            ' already exists.
            _ClrsOld = New System.IO.FileInfo(ListBoxPalettes.SelectedItem)
            _ClrsOld.CopyTo(_PaletteName.Filename)
            UpdateListBox()
        End If
        _PaletteName.Dispose()
    End Sub
    Private Sub ListBoxPalettes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxPalettes.SelectedIndexChanged
        ' Duplicate and Delete are only enabled while something is selected.
        If ListBoxPalettes.SelectedItems.Count = 0 Then
            butDuplicate.Enabled = False
            butDelete.Enabled = False
        Else
            butDuplicate.Enabled = True
            butDelete.Enabled = True
        End If
    End Sub

    Private Sub ListBoxPalettes_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxPalettes.DoubleClick
        ' A double-click goes through the same single-selection check as the OK button.
        Call Me.butOK_Click(Nothing, Nothing)
    End Sub

    Private Sub ListBoxPalettes_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBoxPalettes.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                Call Me.butDelete_Click(Nothing, Nothing)
        End Select
    End Sub


    ''' <summary>
    ''' Escape and Enter with no modifier keys are routed to Cancel and OK. Keys.None is zero, so
    ''' adding it leaves the key unchanged, and modified keys fall through to the base handler.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Escape + Keys.None
                Call Me.butCancel_Click(Nothing, Nothing)
                Return True
            Case Keys.Enter + Keys.None
                Call Me.butOK_Click(Nothing, Nothing)
                Return True
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function


    Public Sub SaveWindowState()
        Dim _KeyBase As String
        If LMWebCreatorCommon.Context.AppCtx.Kernel Is Nothing Then Exit Sub
        If m_loadingReg Then Exit Sub
        Call LMWebCreatorCommon.Context.AppCtx.Kernel.GetRegKeyBase(_KeyBase)
        _KeyBase = _KeyBase & "Environnement\LibPalette"

        Dim _RegKey As RegistryKey
        _RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_KeyBase, True)
        If _RegKey Is Nothing Then
            _RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(_KeyBase)
            If _RegKey Is Nothing Then Exit Sub
        End If

        ' Stored as Manual so the next LoadWindowState places the form at the saved X and Y
        ' instead of centring it.
        _RegKey.SetValue("StartPosition", CInt(System.Windows.Forms.FormStartPosition.Manual))
        _RegKey.SetValue("WindowState", CInt(Me.WindowState))
        ' Bounds are stored only in the Normal state, so a maximised or minimised size never
        ' replaces the restore size.
        If Me.WindowState = FormWindowState.Normal Then
            _RegKey.SetValue("Width", Me.Width)
            _RegKey.SetValue("Height", Me.Height)
            _RegKey.SetValue("X", Me.Location.X)
            _RegKey.SetValue("Y", Me.Location.Y)
        End If
        _RegKey.Close()
    End Sub
    Public Sub LoadWindowState()
        Dim _KeyBase As String
        If LMWebCreatorCommon.Context.AppCtx.Kernel Is Nothing Then Exit Sub
        ' Raised so that the Width, Height and WindowState assignments below do not trigger saving
        ' through SizeChanged.
        m_loadingReg = True
        Call LMWebCreatorCommon.Context.AppCtx.Kernel.GetRegKeyBase(_KeyBase)
        _KeyBase = _KeyBase & "Environnement\LibPalette"

        Dim _RegKey As RegistryKey
        _RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(_KeyBase, True)
        If _RegKey Is Nothing Then
            ' On the first run the key is created empty, so every GetValue below falls back to its
            ' default and the form centres on its parent.
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            _RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(_KeyBase)
            If _RegKey Is Nothing Then
                m_loadingReg = False
                Exit Sub
            End If

        End If

        Me.StartPosition = CInt(_RegKey.GetValue("StartPosition", System.Windows.Forms.FormStartPosition.CenterParent))
        Me.Width = CInt(_RegKey.GetValue("Width", Me.Width))
        Me.Height = CInt(_RegKey.GetValue("Height", Me.Height))
        Me.Location = New System.Drawing.Point(CInt(_RegKey.GetValue("X", Me.Location.X)), CInt(_RegKey.GetValue("Y", Me.Location.Y)))
        ' WindowState is applied after the bounds, so a saved maximised form still has the normal
        ' bounds to restore to.
        Me.WindowState = CInt(_RegKey.GetValue("WindowState", System.Windows.Forms.FormWindowState.Normal))
        _RegKey.Close()
        Call VBHelpers.ForceOnScreen(Me)
        m_loadingReg = False
    End Sub

    ''' <summary>
    ''' Every resize, including each step of a user drag, writes to the registry unless m_loadingReg
    ''' is set.
    ''' </summary>
    Private Sub FormSelectPalette_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        Call Me.SaveWindowState()
    End Sub

    Private Sub ListBoxPalettes_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBoxPalettes.DrawItem
        Dim g As Graphics
        Dim _Brush As SolidBrush
        Dim _StrReader As System.IO.StreamReader
        Dim _LineData As String()
        Dim _PalFile As System.IO.FileInfo

        g = e.Graphics
        e.DrawBackground()
        ' An index of -1 means there is no item to draw, so only the background is painted.
        If e.Index = -1 Then Exit Sub
        _PalFile = New System.IO.FileInfo(ListBoxPalettes.Items(e.Index))
        If _PalFile.Exists Then
            _StrReader = New System.IO.StreamReader(_PalFile.FullName, System.Text.Encoding.UTF8)
            Try
            ' The file must start with the line "MASKCOLOR {". Each of up to four following lines
            ' is split on single spaces and must give exactly five tokens, with tokens 2 to 4 read
            ' as red, green and blue; for example "a b 255 128 0" gives RGB(255,128,0). A double
            ' space adds an empty token, so that line and every line after it is skipped.
            If _StrReader.ReadLine.Trim = "MASKCOLOR {" Then
                _LineData = _StrReader.ReadLine.Trim.Split(New Char() {" "c})
                If _LineData.Length = 5 Then
                    _Brush = New SolidBrush(Color.FromArgb(CInt(_LineData(2)), CInt(_LineData(3)), CInt(_LineData(4))))
                    ' Large swatch, 32 by 48, at the left edge of the item.
                    g.FillRectangle(_Brush, e.Bounds.X + 1, e.Bounds.Y + 1, 32, 48)

                    _LineData = _StrReader.ReadLine.Trim.Split(New Char() {" "c})
                    If _LineData.Length = 5 Then
                        _Brush = New SolidBrush(Color.FromArgb(CInt(_LineData(2)), CInt(_LineData(3)), CInt(_LineData(4))))
                        ' The other three swatches form a 15-pixel column at x+34, at rows y+1
                        ' (height 32), y+34 (7) and y+42 (7), each separated by a one-pixel gap.
                        g.FillRectangle(_Brush, e.Bounds.X + 1 + 33, e.Bounds.Y + 1, 15, 32)

                        _LineData = _StrReader.ReadLine.Trim.Split(New Char() {" "c})
                        If _LineData.Length = 5 Then
                            _Brush = New SolidBrush(Color.FromArgb(CInt(_LineData(2)), CInt(_LineData(3)), CInt(_LineData(4))))
                            g.FillRectangle(_Brush, e.Bounds.X + 1 + 33, e.Bounds.Y + 1 + 33, 15, 7)


                            _LineData = _StrReader.ReadLine.Trim.Split(New Char() {" "c})
                            If _LineData.Length = 5 Then
                                _Brush = New SolidBrush(Color.FromArgb(CInt(_LineData(2)), CInt(_LineData(3)), CInt(_LineData(4))))
                                g.FillRectangle(_Brush, e.Bounds.X + 1 + 33, e.Bounds.Y + 1 + 41, 15, 7)

                            End If
                        End If
                    End If
                End If
            End If
            Catch ex As Exception
                ' A malformed file leaves its remaining swatches undrawn.
            Finally
                ' The reader is closed even when a bad number or a missing line throws.
                _StrReader.Close()
            End Try
        End If
        If (e.State And DrawItemState.Selected) <> 0 Then
            _Brush = SystemBrushes.HighlightText
        Else
            _Brush = SystemBrushes.WindowText
        End If
        ' When the form is disabled the text is drawn in fixed grey, replacing the selection-based
        ' brush.
        If Me.Enabled = False Then _Brush = New SolidBrush(Color.FromArgb(255, 192, 192, 192))
        ' Only the file name is drawn, starting at x+55, just past the 49-pixel-wide swatch block.
        g.DrawString(_PalFile.Name, ListBoxPalettes.Font, _Brush, e.Bounds.X + 55, e.Bounds.Y + 18)
    End Sub

    ''' <summary>
    ''' Leaving without OK is refused while the kernel's current palette file no longer exists, for
    ''' example after it was deleted in this dialog.
    ''' </summary>
    Private Sub FormSelectPalette_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            If Not New System.IO.FileInfo(LMWebCreatorCommon.Context.AppCtx.Kernel.PaletteFilename).Exists Then
                MsgBox(m_ResMan.GetString("RES_PALETTE_DELETED"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                e.Cancel = True
            End If
        End If
    End Sub

    Public Sub butImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImport.Click
        Dim openFileDlg As New OpenFileDialog()
        Dim _PalFile As System.IO.FileInfo
        Dim _NewFile As System.IO.FileInfo

        openFileDlg.Title = m_ResMan.GetString("RES_IMPORT_FILE")
        openFileDlg.InitialDirectory = LMWebCreatorCommon.Context.AppCtx.Kernel.ScnPath
        openFileDlg.RestoreDirectory = False

        openFileDlg.FileName = openFileDlg.FileName
        openFileDlg.CheckFileExists = True
        openFileDlg.CheckPathExists = True
        openFileDlg.Filter = m_ResMan.GetString("RES_IMPORT_FILTER")
        openFileDlg.FilterIndex = 1
        openFileDlg.Multiselect = False
        openFileDlg.ShowReadOnly = True
        openFileDlg.ValidateNames = True

        If openFileDlg.ShowDialog(Me) = DialogResult.Cancel Then
            Exit Sub
        End If

        ' The source is captured before the extension is appended below, so the file copied is the
        ' one actually chosen.
        _PalFile = New System.IO.FileInfo(openFileDlg.FileName)

        ' The .LMPAL extension is added only to the name used as the target and as the kernel's
        ' new palette name.
        If openFileDlg.FileName.ToUpper.EndsWith(".LMPAL") = False Then openFileDlg.FileName &= ".LMPAL"


        ' ScnPath ends with a separator, which Mid drops before the comparison; with ScnPath
        ' "C:\Pal\", the source folder is compared with "C:\PAL". A file already in that folder is
        ' not copied.
        If _PalFile.DirectoryName.ToUpper <> Mid(LMWebCreatorCommon.Context.AppCtx.Kernel.ScnPath, 1, LMWebCreatorCommon.Context.AppCtx.Kernel.ScnPath.Length - 1).ToUpper Then
            openFileDlg.FileName = LMWebCreatorCommon.Context.AppCtx.Kernel.ScnPath & System.IO.Path.GetFileName(openFileDlg.FileName)
            _NewFile = New System.IO.FileInfo(openFileDlg.FileName)
            ' Declining the replace prompt cancels the whole import, leaving the kernel's palette
            ' unchanged.
            If _NewFile.Exists AndAlso MsgBox(m_ResMan.GetString("RES_REPLACE_PALETTE"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, m_ResMan.GetString("RES_WARNING")) <> MsgBoxResult.Yes Then
                Exit Sub
            End If
            ' The existing file is deleted first because CopyTo cannot overwrite it.
            If System.IO.File.Exists(_NewFile.FullName) Then System.IO.File.Delete(_NewFile.FullName)
            _PalFile.CopyTo(_NewFile.FullName)
        End If


        ' Either the copied file in the palette folder or the chosen file with the extension added
        ' becomes the current palette.
        LMWebCreatorCommon.Context.AppCtx.Kernel.PaletteFilename = openFileDlg.FileName

        ' Rebuilding the list also selects the newly set palette, provided its path matches a
        ' listed item exactly.
        UpdateListBox()

    End Sub
End Class
