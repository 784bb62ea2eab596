' Lets the user pick a sound from the .lml library files kept in the Lib folder beside the
' executable. On first activation, LoadLibFiles parses each library into a Categorie holding
' LibSound entries, all stored in the shared Categories collection. UpdateListCategories then
' fills the category list box, and UpdateListView fills the sound list for the selected category.
' OK copies the chosen file through VBHelpers and exposes the result in SoundSelect. A timer
' watches how many library files exist; when that changes, it writes editable categories back to
' disk and reloads. Window bounds and the splitter position are kept in the registry, with
' m_loadingReg blocking saves while they are being restored.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic

Imports LMHypKernelWrp11
Imports LMWebCreatorCommon

Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Drawing

Public Class FormSelectSound
    ''' <summary>
    ''' Set after the first activation so the libraries are parsed only once per dialog instance.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' Holds UBound of the .lml file array from the last scan, that is, the file count minus one;
    ''' Timer1_Tick compares a fresh scan against it.
    ''' </summary>
    Private NbLML As Integer
    Private m_sound As CLMPreviewSound = New CLMPreviewSound

    ''' <summary>
    ''' One library entry. Filename is absolute in memory and converted back to a path relative to
    ''' apppath when saved.
    ''' </summary>
    Public Class LibSound
        Public Description As String
        Public Filename As String
    End Class

    ''' <summary>
    ''' One Categorie per .lml file. name also serves as its key in Categories, and ListObjects is a
    ''' 1-based Collection of LibSound.
    ''' </summary>
    Public Class Categorie
        Public name As String
        Public read_only As Boolean
        Public removable As Boolean
        Public Filename As String
        Public LibFilename As String
        Public Thumbnail As String
        Public ListObjects As New Collection
    End Class

    ''' <summary>
    ''' Replaced wholesale by LoadLibFiles. Its order matches the list box rows, so row i maps to
    ''' Item(i + 1).
    ''' </summary>
    Public Categories As New Collection

    ''' <summary>
    ''' After OK, holds the path of the copied file. It is Nothing when the copy fails.
    ''' </summary>
    Public SoundSelect As LibSound
    Private apppath As String

    Private m_ResMan As New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    ''' <summary>
    ''' Starts True so the SizeChanged events raised inside InitializeComponent do not write
    ''' designer bounds to the registry.
    ''' </summary>
    Private m_loadingReg As Boolean = True

#Region "Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        LoadWindowState()
        ' Cleared only after LoadWindowState, so the restored bounds are not immediately saved
        ' back while they are being applied.
        m_loadingReg = False

        If Context.CoreCtx.IsMobile Then
            Dim fic As New IO.FileInfo(Application.ExecutablePath)
            Me.Icon = New Icon(fic.Directory.FullName & "\mobile.ico")
        End If

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

        VBHelpers.LMInitControls(Me.Controls)

    End Sub

#End Region

    ''' <summary>
    ''' apppath is set on the first activation only; the libraries are read from its Lib folder.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)
        If Not m_blnInitDone Then
            apppath = New FileInfo(Application.ExecutablePath).Directory.FullName & "\"
            LoadLibFiles()
            UpdateListCategories()
            m_blnInitDone = True
        End If
    End Sub

    Private Sub RefreshDlg()
        LoadLibFiles()
        UpdateListCategories()
        UpdateListView()
    End Sub

    Private Sub UpdateListCategories()
        Dim Cat As Categorie

        ListBoxCategories.Items.Clear()
        ListBoxCategories.BeginUpdate()

        For Each Cat In Categories
            ListBoxCategories.Items.Add(Cat.name)
        Next

        ListBoxCategories.EndUpdate()

        'Finir par selectionner la categorie courante

        Dim reg_desc As String = Nothing
        ' Reselects the category whose name the kernel stored as LMLDescription. If no row
        ' matches, SelectedIndex stays -1 and the first category is chosen. Changing the selection
        ' raises SelectedIndexChanged, which refills the sound list.
        CType(Context.AppCtx.Kernel, ILMKernel).GetApplicationData("LMLDescription", reg_desc)

        ListBoxCategories.SelectedItem = reg_desc
        If ListBoxCategories.Items.Count > 0 And ListBoxCategories.SelectedIndex < 0 Then
            ListBoxCategories.SelectedIndex = 0
        End If

    End Sub

    Private Sub UpdateListView()
        Dim t As Integer
        Dim Cat As Categorie
        Dim libsnd As LibSound
        Dim LItem As ListViewItem

        ListView.Items.Clear()

        If ListBoxCategories.SelectedIndex >= 0 Then

            ' Collection indices start at 1, while list box indices start at 0.
            Cat = Categories.Item(ListBoxCategories.SelectedIndex + 1)

            ListView.BeginUpdate()

            For t = 1 To Cat.ListObjects.Count
                libsnd = Cat.ListObjects.Item(t)
                LItem = ListView.Items.Add(libsnd.Description)
                ' The LibSound is kept in Tag so OK, Play and label editing can get the entry back
                ' from the row.
                LItem.Tag = libsnd
                LItem.ImageIndex = 0
            Next

            ListView.EndUpdate()

        End If

    End Sub

    ''' <summary>
    ''' Expects a header block ("Description {", name, a type line containing "Sounds", a
    ''' permissions line, then a thumbnail line or "}"), then a "Sounds {" line, then entries of a
    ''' description line, a path line and a blank line, closed by "}". Any other shape adds no
    ''' category.
    ''' </summary>
    Private Sub LoadFile(ByVal libfilename As String)
        Dim libsnd As LibSound
        Dim s As String
        Dim strDesc As String
        Dim strThumb As String

        If Not IO.File.Exists(libfilename) Then Return
        Dim iFile As New StreamReader(libfilename, System.Text.Encoding.UTF8)

        Try

            'Lecture de la Description du fichier
            s = iFile.ReadLine().Trim()
            If s <> "Description {" Then
                iFile.Close()
                Return
            End If

            strDesc = iFile.ReadLine().Trim()

            'Lecture du type du fichier
            s = iFile.ReadLine().Trim() ' Type
            ' InStr returns 0 when "Sounds" is absent, so only sound libraries are accepted.
            If InStr(s, "Sounds") <= 0 Then
                iFile.Close()
                Return
            End If

            'Lecture des proprietes du fichier
            Dim ro As Boolean = True
            ' Libraries are read-only and non-removable unless the permissions line says
            ' otherwise. InStr's non-zero position converts to True.
            Dim rm As Boolean = False

            s = iFile.ReadLine().Trim() ' Permissions
            If InStr(s, "Read_Write") Then ro = False
            If InStr(s, "Removable") Then rm = True

            'Lecture de la ressource icone
            strThumb = iFile.ReadLine().Trim()
            ' A "}" here means there is no thumbnail line; "NULL" is then passed through the path
            ' conversion.
            If strThumb = "}" Then
                strThumb = "NULL"
            End If
            strThumb = PathUtilities.FileToAbsolutePath(apppath, strThumb)

            'Positionnement sur le debut des objets
            While Not iFile.EndOfStream
                s = iFile.ReadLine().Trim()
                If s = "Sounds {" Then Exit While
            End While
            ' If the marker is missing, or "Sounds {" is the very last line, the file yields no
            ' category.
            If iFile.EndOfStream Then
                iFile.Close()
                Exit Sub
            End If


            'Creation de la categorie
            Dim Cat As New Categorie()
            Cat.name = strDesc
            Cat.read_only = ro
            Cat.removable = rm
            Cat.Filename = libfilename

            Cat.Thumbnail = strThumb

            Cat.ListObjects = New Collection()
            ' Keyed by the description, so a second file with the same name makes Add throw. The
            ' outer Catch swallows that, and the file is skipped.
            Categories.Add(Cat, strDesc)

            ' Lecture de la litse des objets
            While Not iFile.EndOfStream
                ' Lecture d'un objet
                libsnd = New LibSound
                s = iFile.ReadLine().Trim() 'Description
                If s = "}" Then
                    Exit While
                End If
                libsnd.Description = s
                ' "NULL" is how SaveLibFiles writes an empty description, so the round trip gives
                ' "" back.
                If libsnd.Description = "NULL" Then
                    libsnd.Description = ""
                End If

                ' If the file ends before this path line, ReadLine returns Nothing and Trim
                ' throws. The outer Catch ends parsing, but the category stays with the entries
                ' read so far.
                Dim strfile As String = PathUtilities.FileToAbsolutePath(apppath, iFile.ReadLine().Trim())
                libsnd.Filename = strfile

                'Ajoute l'objet à la liste
                Cat.ListObjects.Add(libsnd)

                ' Reads the blank separator. A "}" here instead ends the list early.
                Try 'Sauter la ligne vide
                    s = iFile.ReadLine().Trim() ' vide
                    If s = "}" Then
                        Exit While
                    End If
                Catch ex As Exception
                    Exit While
                End Try

            End While
        Catch ex As Exception
        End Try

        'Fermeture du Fichier    
        iFile.Close()

    End Sub

    ''' <summary>
    ''' default.lml is loaded first so it is always the first category if it exists. The others
    ''' follow in GetFiles order, and default.lml is skipped case-insensitively so it is not added
    ''' twice.
    ''' </summary>
    Private Sub LoadLibFiles()
        Categories = New Collection()

        LoadFile(apppath & "Lib\default.lml")
        Dim fs As String() = Nothing
        Try
            fs = IO.Directory.GetFiles(apppath & "Lib\", "*.lml")
            For Each f As String In fs
                If IO.Path.GetFileName(f).ToLower() <> "default.lml" Then
                    LoadFile(f)
                End If
            Next

        Catch ex As Exception
        End Try
        ' For example, three .lml files give fs upper bound 2, so NbLML becomes 2.
        NbLML = UBound(fs)

    End Sub

    ''' <summary>
    ''' Rewrites, in UTF-8 and in the layout LoadFile expects, every category that is not read-only
    ''' and whose file still exists. This is how label edits reach disk.
    ''' </summary>
    Private Sub SaveLibFiles()
        Dim t As Integer
        Dim Filename As String
        Dim Cat As Categorie
        Dim libsnd As LibSound

        ' Sauvegarde de chaque categorie
        If Not Categories Is Nothing Then

            For Each Cat In Categories
                If Not Cat.read_only AndAlso IO.File.Exists(Cat.Filename) Then
                    Filename = Cat.Filename

                    Dim oFile As New StreamWriter(Filename, False, System.Text.Encoding.UTF8)

                    'Ecriture du header
                    oFile.Write("Description {" & vbCrLf)
                    oFile.Write(Cat.name & vbCrLf)
                    oFile.Write("Sounds" + vbCrLf)
                    ' Only writable categories reach here, so Read_Write is always written. For
                    ' example, a removable one gives "Read_Write Removable".
                    oFile.Write("Read_Write" & If(Cat.removable, " Removable", "") & vbCrLf)

                    oFile.Write(PathUtilities.FileToRelatifPath(apppath, Cat.Thumbnail) & vbCrLf) ' Thumbnail
                    ' The blank line after the header is passed over by LoadFile's scan for
                    ' "Sounds {".
                    oFile.Write("}" & vbCrLf & vbCrLf)

                    ' Header Object rep
                    oFile.Write("Sounds {" & vbCrLf)
                    'Ecriture de la description
                    For t = 1 To Cat.ListObjects.Count

                        libsnd = Cat.ListObjects.Item(t)
                        If libsnd.Description = "" Then
                            oFile.Write("NULL" & vbCrLf)
                        Else
                            oFile.Write(libsnd.Description & vbCrLf)
                        End If
                        Dim rel As String = PathUtilities.FileToRelatifPath(apppath, libsnd.Filename)

                        oFile.Write(rel & vbCrLf)

                        ' The blank separator that LoadFile reads after each path line.
                        oFile.Write(vbCrLf)

                    Next
                    'Ecriture du footer
                    oFile.Write("}" & vbCrLf)

                    oFile.Close()
                End If
            Next
        End If

    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        SaveWindowState()
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub butOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' Ctrl+A can select several rows, so exactly one is required.
        If Me.ListView.SelectedIndices.Count <> 1 Then
            MsgBox(m_ResMan.GetString("RES_MUST_SINGLE_SEL"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        SaveWindowState()
        Dim lvitem As ListViewItem = Me.ListView.SelectedItems(0)

        If Not lvitem Is Nothing Then
            Dim libsnd As LibSound = CType(lvitem.Tag, LibSound)
            Dim destpath As String = Nothing
            Dim um As New VBHelpers
            ' Passes "Sounds" and the library file, and receives the copy's path in destpath. On
            ' failure the dialog stays open with SoundSelect cleared.
            If Not um.CopyFileSrcToDest(Me.Parent, Context.AppCtx.Kernel, "Sounds", libsnd.Filename, destpath) Then
                Me.SoundSelect = Nothing
                Exit Sub
            End If
            Me.SoundSelect = New LibSound
            Me.SoundSelect.Filename = destpath
            Me.SoundSelect.Description = libsnd.Description
        End If

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' No sound is selected after the list is refilled, so Play and Stop stay off until one is
    ''' chosen.
    ''' </summary>
    Private Sub ListBoxCategories_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBoxCategories.SelectedIndexChanged
        butPlay.Enabled = False
        butStop.Enabled = False

        UpdateListView()
    End Sub

    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.SelectedIndexChanged
        ' Any sound still playing is stopped before the selection moves.
        If butStop.Enabled Then
            butStop_Click(Nothing, Nothing)
        End If
        If Me.ListView.SelectedItems.Count = 0 Then
            butPlay.Enabled = False
            butStop.Enabled = False
            Return
        End If

        ' Play works on one item only, so a multi-selection leaves it disabled.
        butPlay.Enabled = (ListView.SelectedItems.Count = 1)
        butStop.Enabled = False

    End Sub

    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.DoubleClick
        ' A double-click behaves exactly like OK, including the single-selection check.
        butOK_Click(Nothing, Nothing)
    End Sub

    Private Sub butPlay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butPlay.Click
        If Me.ListView.SelectedItems.Count = 0 Then Exit Sub

        Dim lvitem As ListViewItem = Me.ListView.SelectedItems(0)
        If Not lvitem Is Nothing Then
            Dim libsnd As LibSound = CType(lvitem.Tag, LibSound)
            ' Stop stays enabled until the user stops playback or the selection changes.
            m_sound.LMPlaySound(libsnd.Filename)

            butPlay.Enabled = False
            butStop.Enabled = True
        End If

    End Sub
    Private Sub butStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butStop.Click
        m_sound.LMStopSound()
        butPlay.Enabled = True
        butStop.Enabled = False
    End Sub

    Private Sub OnSoundTerminate()
        m_sound.LMStopSound()

        butPlay.Enabled = True
        butStop.Enabled = False
    End Sub

    ''' <summary>
    ''' e.Label is Nothing when the edit is cancelled. The new text changes the LibSound in memory
    ''' only, until SaveLibFiles runs.
    ''' </summary>
    Private Sub ListView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView.AfterLabelEdit
        If e.Label IsNot Nothing Then
            Dim libsnd As LibSound = CType(ListView.Items.Item(e.Item).Tag, LibSound)
            libsnd.Description = e.Label
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+A selects every row, which disables Play through the selection handler.
    ''' </summary>
    Private Sub ListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView.KeyDown
        Select Case e.KeyCode
            Case Keys.A
                If e.Control Then
                    Dim item As ListViewItem
                    For Each item In Me.ListView.Items
                        item.Selected = True
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Escape and Enter go straight to the Cancel and OK handlers, so Enter also enforces the
    ''' single-selection rule.
    ''' </summary>
    Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If (keyData = Keys.Escape) Then
            butCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Enter Then
            butOK_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

    ''' <summary>
    ''' Writes to "Environnement\LibSon" under the kernel's base key, creating it if needed. Size
    ''' and position are saved only in Normal state, so a maximized window does not overwrite its
    ''' restore bounds. StartPosition is stored as Manual so the next load uses the saved location.
    ''' </summary>
    Public Sub SaveWindowState()
        If Context.AppCtx.Kernel Is Nothing Then Return
        ' In InitializeComponent and LoadWindowState, setting the size raises SizeChanged. Without
        ' this guard, designer or half-restored bounds would be written back.
        If m_loadingReg = True Then Return

        'Sauvegarde de l'etat de la boite de dialogue
        Dim regkeystr As String = Nothing
        CType(Context.AppCtx.Kernel, ILMKernel).GetRegKeyBase(regkeystr)
        regkeystr = regkeystr & "Environnement" & "\" & "LibSon"
        Dim regkey As RegistryKey = Registry.CurrentUser.OpenSubKey(regkeystr, True)
        If regkey Is Nothing Then
            regkey = Registry.CurrentUser.CreateSubKey(regkeystr)
            If regkey Is Nothing Then Return
        End If

        regkey.SetValue("StartPosition", CInt(FormStartPosition.Manual))
        regkey.SetValue("WindowState", CInt(WindowState))
        If WindowState = FormWindowState.Normal Then
            regkey.SetValue("Width", Me.Width)
            regkey.SetValue("Height", Me.Height)
            regkey.SetValue("X", Me.Location.X)
            regkey.SetValue("Y", Me.Location.Y)
        End If
        regkey.SetValue("SplitPosition", Me.Splitter1.SplitPosition)
        regkey.Close()

    End Sub

    Public Sub LoadWindowState()
        If Context.AppCtx.Kernel Is Nothing Then Return

        ' Set again here because this method can run while the form is resized by other code.
        m_loadingReg = True
        'Chargement de l'etat de la boite de dialogue
        Dim regkeystr As String = Nothing
        CType(Context.AppCtx.Kernel, ILMKernel).GetRegKeyBase(regkeystr)
        regkeystr = regkeystr & "Environnement" & "\" & "LibSon"
        Dim regkey As RegistryKey = Registry.CurrentUser.OpenSubKey(regkeystr, True)
        ' On the first run there is no key: the form is centred on its parent, and the current
        ' size and location serve as the defaults below.
        If regkey Is Nothing Then
            StartPosition = FormStartPosition.CenterParent
            regkey = Registry.CurrentUser.CreateSubKey(regkeystr)
            If regkey Is Nothing Then
                m_loadingReg = False
                Return
            End If
        End If

        ' The stored integer converts implicitly to FormStartPosition.
        StartPosition = CInt(regkey.GetValue("StartPosition", FormStartPosition.CenterParent))
        Me.Width = CInt(regkey.GetValue("Width", Me.Width))
        Me.Height = CInt(regkey.GetValue("Height", Me.Height))
        Me.Location = New Point(CInt(regkey.GetValue("X", Me.Location.X)), CInt(regkey.GetValue("Y", Me.Location.Y)))
        ' Mono's splitter answers -1 until it is laid out: that position is not restored, it would
        ' shrink the left panel to its minimum.
        Dim split As Integer = CInt(regkey.GetValue("SplitPosition", -1))
        If split > 0 Then Me.Splitter1.SplitPosition = split
        ' Applied after the bounds, so the Normal bounds are in place before any maximize.
        Me.WindowState = CType(CInt(regkey.GetValue("WindowState", FormWindowState.Normal)), FormWindowState)
        regkey.Close()
        m_loadingReg = False
    End Sub

    Private Sub FormSelectSound_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        ' Runs on every resize. SaveWindowState itself skips the save while m_loadingReg is set.
        SaveWindowState()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Context.AppCtx.Kernel Is Nothing Then Exit Sub
        ' apppath stays empty until the first activation, so the folder is not scanned before
        ' that.
        If Me.apppath = "" Then Return
        Dim fs As String()
        fs = IO.Directory.GetFiles(apppath & "Lib\", "*.lml")

        ' Only the file count is compared. For example, four files give NbLML 3; adding a fifth
        ' gives 4, so in-memory edits are saved and the dialog is reloaded.
        If NbLML <> UBound(fs) Then
            NbLML = UBound(fs)
            SaveLibFiles()
            RefreshDlg()
        End If

    End Sub

    Private Sub FormSelectSound_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Stops any playback that would otherwise keep running after the dialog closes.
        m_sound.LMStopSound()
    End Sub
End Class
