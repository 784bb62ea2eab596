' Shows a dialog for picking an image from libraries under the application's Lib folder, each
' either a UTF-8 .lml text file or a folder named WC8-*. On first activation LoadLibFiles fills
' m_Categories and UpdateListCategories fills the category list. Each category selection rebuilds
' the thumbnail ImageList and the ListView in the same item order, so image indices match. OK
' copies the chosen image and its masks through VBHelpers into m_ImageSelect. Label edits change
' the shared LibImage objects, and SaveLibFiles writes writable libraries back on close or when a
' timer sees the .lml file count change; window bounds and splitter position are kept in the
' current user's registry.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports LMWebCreatorCommon
Imports LMHypKernelWrp11

Public Class FormSelectImage
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts True so SizeChanged events raised while the constructor builds and restores the
    ''' window do not write half-set bounds to the registry; it is cleared once LoadWindowState has
    ''' run.
    ''' </summary>
    Private m_loadingReg As Boolean = True
    ''' <summary>
    ''' UBound of the last .lml listing, so one less than the file count (3 files give 2);
    ''' Timer1_Tick compares against it to spot added or removed libraries.
    ''' </summary>
    Private NbLML As Integer

    ''' <summary>
    ''' A mask file path plus the color text that followed the last comma of its line in the library
    ''' file.
    ''' </summary>
    Public Class Mask
        Public Filename As String
        Public Color As String
    End Class

    ''' <summary>
    ''' An empty Description or Thumbnail stands for NULL in the file; Masks holds Mask objects and,
    ''' as a VB Collection, is indexed from 1.
    ''' </summary>
    Public Class LibImage
        Public Description As String
        Public Thumbnail As String
        Public Filename As String
        Public Masks As New Collection
    End Class

    ''' <summary>
    ''' ListObjects holds LibImage items in file order; Filename is the .lml path for file libraries
    ''' but only the folder name for WC8 folders.
    ''' </summary>
    Public Class Categorie
        Public name As String
        Public read_only As Boolean
        Public removable As Boolean
        Public Filename As String
        Public Thumbnail As String
        Public ListObjects As New Collection
    End Class

    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' Keyed by category name, so a second library with the same description cannot be added (VB
    ''' Collection keys ignore case); its order is the list box row order.
    ''' </summary>
    Public m_Categories As Collection
    ''' <summary>
    ''' Set only by a successful OK, holding the paths of the copied image and masks.
    ''' </summary>
    Public m_ImageSelect As LibImage
    ''' <summary>
    ''' When True, the default category is one whose library file name contains "tile", in any case.
    ''' </summary>
    Public m_Tile As Boolean = False

    Dim m_apppath As String
    Dim m_ResMan As System.Resources.ResourceManager = New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

#Region " Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            Dim finf As New FileInfo(Application.ExecutablePath)
            Me.Icon = New Icon(finf.Directory.FullName + "\mobile.ico")
        End If
        LoadWindowState()
        m_loadingReg = False

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        VBHelpers.LMInitControls(Me.Controls)

    End Sub

    Declare Function DeleteObject Lib "gdi32.dll" (ByVal hObject As IntPtr) As Boolean
    Const FILE_GIF = 2
    Const FILE_JFIF = 10
#End Region

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' Loading waits for the first activation and runs once; m_apppath is set here, before
        ' LoadLibFiles and the timer, which both build paths from it.
        If Not m_blnInitDone Then
            Dim info As FileInfo = New FileInfo(Application.ExecutablePath)
            m_apppath = info.Directory.FullName + "\"
            LoadLibFiles()
            ' Setting the selection inside UpdateListCategories raises SelectedIndexChanged, which
            ' fills the thumbnails and the list view.
            UpdateListCategories()
            m_blnInitDone = True
        End If
    End Sub

    ''' <summary>
    ''' Reloads everything from disk; BuildImageList and UpdateListView are also called directly so
    ''' the views are rebuilt even if the selection events leave them stale.
    ''' </summary>
    Private Sub RefreshDlg()
        LoadLibFiles()
        UpdateListCategories()
        BuildImageList()
        UpdateListView()
    End Sub

    Private Sub BuildImageList()
        Dim i As Integer
        Dim cat As Categorie
        ImageList.Images.Clear()

        If ListBoxCategories.SelectedIndex < 0 Then Exit Sub

        ' The Collection is 1-based while SelectedIndex is 0-based, hence the +1.
        cat = CType(m_Categories.Item(ListBoxCategories.SelectedIndex + 1), Categorie)

        For i = 1 To cat.ListObjects.Count
            Dim img As LibImage = CType(cat.ListObjects.Item(i), LibImage)
            Dim bmp As Bitmap
            ' A missing thumbnail or one that fails to load is replaced by notfound.bmp, so each
            ' item gets exactly one image and ListView indices stay aligned.
            If img.Thumbnail = "" Then
                bmp = Image.FromFile((m_apppath & "Lib\Materials\Images\notfound.bmp").Replace("\", IO.Path.DirectorySeparatorChar))
            Else
                Try
                    bmp = Image.FromFile(img.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar))
                Catch
                    bmp = Image.FromFile((m_apppath & "Lib\Materials\Images\notfound.bmp").Replace("\", IO.Path.DirectorySeparatorChar))
                End Try
            End If

            ' Image.FromFile keeps its file locked until disposed; adding a same-size copy lets
            ' bmp be disposed at once, releasing the thumbnail file.
            ImageList.Images.Add(bmp.GetThumbnailImage(bmp.Size.Width, bmp.Size.Height, Nothing, (IntPtr.Zero)))
            bmp.Dispose()
            bmp = Nothing
        Next i
    End Sub

    Private Sub UpdateListCategories()
        Dim cat As Categorie
        Dim i As Integer = 0
        Dim s As String
        Dim idxDefault As Integer = 0
        ListBoxCategories.Items.Clear()

        ListBoxCategories.BeginUpdate()
        ' The last category that matches a rule wins, since idxDefault is overwritten on each
        ' match.
        For Each cat In m_Categories
            ListBoxCategories.Items.Add(cat.name)
            If m_Tile Then
                If cat.Filename.ToLower.IndexOf("tile") >= 0 Then
                    idxDefault = i
                End If
            End If
            If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
                ' On mobile, MC_Image is the default for plain images and MC_Pattern for tiles;
                ' these matches are case-sensitive, unlike the tile test.
                If cat.Filename.IndexOf("MC_Image") >= 0 And Not m_Tile Then idxDefault = i
                If cat.Filename.IndexOf("MC_Pattern") >= 0 And m_Tile Then idxDefault = i
            End If
            i += 1
        Next

        ListBoxCategories.EndUpdate()

        'restitution memorisee de la derniere categorie choisie
        s = Nothing
        ' The remembered category name; if it matches no row, SelectedIndex stays -1 and the
        ' default index below applies.
        Context.AppCtx.Kernel.GetApplicationData("LMLDescription", s)
        ListBoxCategories.SelectedItem = s
        If ListBoxCategories.Items.Count > 0 And ListBoxCategories.SelectedIndex < 0 Then
            ListBoxCategories.SelectedIndex = idxDefault
        End If

    End Sub

    Private Sub UpdateListView()
        Dim LvItm As ListViewItem
        Dim obj As LibImage
        Dim cat As Categorie
        Dim i As Integer

        ListView.Items.Clear()
        If ListBoxCategories.SelectedIndex < 0 Then Exit Sub

        cat = CType(m_Categories.Item(ListBoxCategories.SelectedIndex + 1), Categorie)

        ListView.BeginUpdate()
        ' ImageIndex i - 1 relies on BuildImageList having added one thumbnail per item in this
        ' same order.
        For i = 1 To cat.ListObjects.Count
            obj = CType(cat.ListObjects.Item(i), LibImage)
            LvItm = ListView.Items.Add(obj.Description)
            LvItm.Tag = obj
            LvItm.ImageIndex = i - 1
        Next
        ListView.EndUpdate()
    End Sub

    ''' <summary>
    ''' Reads the source line, either "path" or "path,N" followed by N lines of "maskpath,color".
    ''' For "img\a.jpg,2" the filename is "img\a.jpg", nbmask is 1 and the loop reads two mask
    ''' lines; for "a,b.jpg" the text after the last comma is not numeric, so the whole line is the
    ''' filename. Paths are made absolute against m_apppath.
    ''' </summary>
    Private Sub LoadSrcMask(ByVal ficIn As StreamReader, ByVal img As LibImage)
        Dim s As String
        Dim pos As Integer
        Dim i As Integer
        Dim msk As Mask
        Dim nbmask As Integer

        s = ficIn.ReadLine.Trim
        ' InStrRev and Mid$ are 1-based, so Mid$(s, pos + 1) is the text after the last comma.
        pos = InStrRev(s, ",")
        If pos <= 0 OrElse Not IsNumeric(Mid$(s, pos + 1)) Then
            img.Filename = s
            img.Filename = PathUtilities.FileToAbsolutePath(m_apppath, img.Filename)
            Exit Sub
        End If

        img.Filename = Mid$(s, 1, pos - 1)
        img.Filename = PathUtilities.FileToAbsolutePath(m_apppath, img.Filename)
        nbmask = CInt(Mid$(s, pos + 1)) - 1
        For i = 0 To nbmask
            msk = New Mask
            s = ficIn.ReadLine.Trim
            pos = InStrRev(s, ",")
            ' Splitting on the last comma lets a mask path itself contain commas.
            msk.Filename = Mid$(s, 1, pos - 1)
            msk.Filename = PathUtilities.FileToAbsolutePath(m_apppath, msk.Filename)
            msk.Color = Mid$(s, pos + 1)
            img.Masks.Add(msk)
        Next
    End Sub

    ''' <summary>
    ''' Parses one .lml library: "Description {", the description, a line containing "Images", a
    ''' flags line, the library thumbnail, then it skips to "Images {" and reads records of
    ''' description, thumbnail and source/mask lines, each followed by one separator line, until
    ''' "}". A file failing the header checks adds nothing.
    ''' </summary>
    Private Sub LoadFile(ByVal libfilename As String)
        Dim s As String
        Dim LibDesc As String
        Dim Thumbnail As String
        Dim read_only As Boolean
        Dim removable As Boolean
        Dim cat As Categorie = Nothing
        Dim img As LibImage

        If Not File.Exists(libfilename) Then Exit Sub
        Dim ficIn As StreamReader = New StreamReader(libfilename, Encoding.UTF8)

        Try
            'first line "Description {"
            If ficIn.ReadLine.Trim <> "Description {" Then
                ficIn.Close()
                Exit Sub
            End If
            'second line library description
            LibDesc = ficIn.ReadLine.Trim
            'third line "Images" then ["read_only"] ["removable"]
            s = ficIn.ReadLine.Trim
            If InStr(s, "Images") <= 0 Then
                ficIn.Close()
                Exit Sub
            End If
            ' A library is read-only unless its flags line contains "Read_Write" (case-sensitive);
            ' InStr gives 0 when absent, which converts to False.
            read_only = True
            removable = False
            s = ficIn.ReadLine.Trim
            If InStr(s, "Read_Write") Then
                read_only = False
            End If
            If InStr(s, "Removable") Then
                removable = True
            End If
            'fourth line thumbnail of library ou NULL for none
            Thumbnail = ficIn.ReadLine.Trim
            ' "}" here means the description block ended with no library thumbnail.
            If Thumbnail = "}" Then Thumbnail = "NULL"
            Thumbnail = PathUtilities.FileToAbsolutePath(m_apppath, Thumbnail)
            'search beginning of "Images {"
            While Not ficIn.EndOfStream
                If ficIn.ReadLine.Trim = "Images {" Then Exit While
            End While
            If ficIn.EndOfStream Then
                ficIn.Close()
                Exit Sub
            End If

            cat = New Categorie
            cat.name = LibDesc
            cat.read_only = read_only
            cat.removable = removable
            cat.Filename = libfilename
            cat.ListObjects = New Collection
            cat.Thumbnail = Thumbnail
            ' A duplicate key makes Add throw; the Catch below then leaves this library out of
            ' m_Categories.
            m_Categories.Add(cat, LibDesc)

            While Not ficIn.EndOfStream
                img = New LibImage
                s = ficIn.ReadLine.Trim
                ' A "}" in place of a description or thumbnail ends the list without adding a
                ' partial record.
                If s = "}" Then Exit While
                img.Description = s
                If img.Description = "NULL" Then img.Description = ""
                s = ficIn.ReadLine.Trim
                If s = "}" Then Exit While
                img.Thumbnail = s
                If img.Thumbnail = "NULL" Then img.Thumbnail = ""
                img.Thumbnail = PathUtilities.FileToAbsolutePath(m_apppath, img.Thumbnail)
                LoadSrcMask(ficIn, img)
                cat.ListObjects.Add(img)
                ' The line after each record is the blank separator SaveLibFiles writes, or the
                ' closing "}"; at end of file ReadLine returns Nothing and Trim throws, which also
                ' ends the loop.
                Try
                    s = ficIn.ReadLine.Trim
                    If s = "}" Then Exit While
                Catch ex As Exception
                    Exit While
                End Try
            End While
        Catch ex As Exception
            ' A partly read library is not rewritten on close.
            If cat IsNot Nothing Then cat.read_only = True
        End Try

        ' The early exits close the reader themselves; this close covers the normal end and caught
        ' exceptions.
        ficIn.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds m_Categories from scratch: WC8 folders first, then default.lml, then every other
    ''' .lml in Lib (name compared case-insensitively), which fixes the list box order. Errors while
    ''' listing the folder are swallowed, keeping what was already loaded.
    ''' </summary>
    Private Sub LoadLibFiles()
        m_Categories = New Collection
        LoadWC8Folders()
        LoadFile(m_apppath & "Lib\default.lml")
        Dim files As String() = Nothing
        Try
            files = Directory.GetFiles(m_apppath & "Lib\", "*.lml")
            For Each s As String In files
                If Path.GetFileName(s).ToLower <> "default.lml" Then
                    LoadFile(s)
                End If
            Next
        Catch
        End Try
        NbLML = UBound(files)
    End Sub

    ''' <summary>
    ''' Loads image libraries from folders matching pattern "WC8-*"
    ''' </summary>
    Private Sub LoadWC8Folders()
        ' A folder "WC8-Stone-Dark" becomes category "Stone-Dark", the text after the first
        ' hyphen. Thumbnails are expected in its Thumbnails subfolder under the same file name;
        ' GetFiles lists only top-level files, so that subfolder's contents do not appear as
        ' images.
        Try
            Dim dirs As String() = Directory.GetDirectories(m_apppath & "Lib\")
            For Each s As String In dirs
                Dim folderName As String = Path.GetFileName(s)
                If folderName.ToLower.StartsWith("wc8-") Then
                    Dim cat As New Categorie
                    cat.name = folderName.Substring(folderName.IndexOf("-") + 1)
                    ' Read-only plus a Filename holding only the folder name keep SaveLibFiles
                    ' from writing these categories.
                    cat.read_only = True
                    cat.removable = True
                    cat.Filename = folderName
                    cat.ListObjects = New Collection
                    cat.Thumbnail = folderName
                    ' If listing the files fails, the category is still added, with no images.
                    Try
                        For Each f As String In Directory.GetFiles(s)
                            Dim img As New LibImage
                            Dim fname = Path.GetFileName(f)
                            img.Description = fname
                            img.Thumbnail = s + "\Thumbnails\" + fname
                            img.Filename = s + "\" + fname
                            cat.ListObjects.Add(img)
                        Next
                    Catch ex As Exception

                    End Try
                    m_Categories.Add(cat, cat.name)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes the inverse of LoadSrcMask, with paths made relative to m_apppath: a single "path"
    ''' line when there are no masks, otherwise for two masks "path,2" followed by two
    ''' "maskpath,color" lines.
    ''' </summary>
    Private Sub PrintSrcMask(ByVal ficOut As StreamWriter, ByVal img As LibImage)
        If img Is Nothing Then Exit Sub
        Dim s As String
        Dim i As Integer
        Dim nbmask As Integer = img.Masks.Count
        If nbmask <= 0 Then
            s = PathUtilities.FileToRelatifPath(m_apppath, img.Filename)
            ficOut.Write(s & Chr(13) & Chr(10))
            Exit Sub
        End If
        s = PathUtilities.FileToRelatifPath(m_apppath, img.Filename)
        ficOut.Write(s & "," & nbmask & Chr(13) & Chr(10))
        For i = 1 To nbmask
            Dim msk As Mask
            msk = img.Masks.Item(i)
            s = PathUtilities.FileToRelatifPath(m_apppath, msk.Filename)
            ficOut.Write(s & "," & msk.Color & Chr(13) & Chr(10))
        Next
    End Sub

    ''' <summary>
    ''' Rewrites each writable library whose file exists, in UTF-8 with CRLF lines, in the layout
    ''' LoadFile expects; this is how label edits reach disk. Read-only, partly read and WC8
    ''' categories are skipped.
    ''' </summary>
    Private Sub SaveLibFiles()
        Dim cat As Categorie
        Dim img As LibImage
        Dim s As String

        If m_Categories Is Nothing Then Exit Sub

        'parcours tab lib et sauve fichier si non read-only
        For Each cat In m_Categories
            If cat.read_only OrElse Not File.Exists(cat.Filename) Then Continue For

            Dim ficOut As StreamWriter = New StreamWriter(cat.Filename, False, System.Text.Encoding.UTF8)
            ficOut.Write("Description {" & Chr(13) & Chr(10))
            ficOut.Write(cat.name & Chr(13) & Chr(10))
            ficOut.Write("Images" & Chr(13) & Chr(10))
            ' Only writable libraries get this far, so the flags line is written as Read_Write.
            ficOut.Write("Read_Write" & Chr(13) & Chr(10))
            ficOut.Write(PathUtilities.FileToRelatifPath(m_apppath, cat.Thumbnail) & Chr(13) & Chr(10))
            ficOut.Write("}" & Chr(13) & Chr(10))
            ficOut.Write(Chr(13) & Chr(10))
            ' LoadFile skips the blank line and "}" above until it finds this marker.
            ficOut.Write("Images {" & Chr(13) & Chr(10))
            Dim i As Integer
            For i = 1 To cat.ListObjects.Count
                img = CType(cat.ListObjects.Item(i), LibImage)
                ' Empty values are written as NULL, which LoadFile turns back into "".
                If img.Description = "" Then
                    ficOut.Write("NULL" & Chr(13) & Chr(10))
                Else
                    ficOut.Write(img.Description & Chr(13) & Chr(10))
                End If
                If img.Thumbnail = "" Then
                    ficOut.Write("NULL" & Chr(13) & Chr(10))
                Else
                    s = PathUtilities.FileToRelatifPath(m_apppath, img.Thumbnail)
                    ficOut.Write(s & Chr(13) & Chr(10))
                End If
                PrintSrcMask(ficOut, img)
                ' The separator line that LoadFile's record loop reads and discards after each
                ' record.
                ficOut.Write(Chr(13) & Chr(10))
            Next
            ficOut.Write("}" & Chr(13) & Chr(10))
            ficOut.Close()
        Next
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        SaveWindowState()
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' Exactly one item must be selected; Enter and double-click also arrive here.
        If ListView.SelectedIndices.Count <> 1 Then
            MsgBox(m_ResMan.GetString("RES_MUST_SINGLE_SEL"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        SaveWindowState()
        Dim lvi As ListViewItem = ListView.SelectedItems(0)
        If Not lvi Is Nothing Then

            Dim img As LibImage
            img = CType(lvi.Tag, LibImage)

            Dim dst As String = Nothing
            Dim vHelpers As New VBHelpers

            ' Paths containing "Value:" are used as they are; others are copied by
            ' CopyFileSrcToDest, which supplies dst. A failed copy of the image or of any mask
            ' clears m_ImageSelect and keeps the dialog open.
            If InStr(img.Filename, "Value:") Then
                dst = img.Filename
            Else
                If Not vHelpers.CopyFileSrcToDest(Me.Parent, Context.AppCtx.Kernel, "Images", img.Filename, dst) Then
                    m_ImageSelect = Nothing
                    Exit Sub
                End If
            End If

            ' The result keeps the library description and thumbnail but takes the copied paths.
            m_ImageSelect = New LibImage
            m_ImageSelect.Filename = dst
            m_ImageSelect.Description = img.Description
            m_ImageSelect.Thumbnail = img.Thumbnail
            Dim i As Integer
            For i = 1 To img.Masks.Count
                Dim msk As New Mask
                If InStr(img.Masks.Item(i).Filename, "Value:") Then
                    dst = img.Masks.Item(i).Filename
                Else
                    If Not vHelpers.CopyFileSrcToDest(Me.Parent, Context.AppCtx.Kernel, "Images", img.Masks.Item(i).Filename, dst) Then
                        m_ImageSelect = Nothing
                        Exit Sub
                    End If
                End If
                msk.Filename = dst
                msk.Color = img.Masks.Item(i).Color
                m_ImageSelect.Masks.Add(msk)
            Next
        End If
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The poll is stopped before saving, so pending label edits are written once to the library
    ''' files.
    ''' </summary>
    Private Sub FormSelectImage_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Timer1.Stop()
        SaveLibFiles()
    End Sub

    Private Sub ListBoxCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxCategories.SelectedIndexChanged
        BuildImageList()
        UpdateListView()
    End Sub

    Private Sub ListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView.SelectedIndexChanged
        Dim lvi As ListViewItem = ListView.FocusedItem
        Dim n As Integer = ListView.SelectedItems.Count
    End Sub

    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.DoubleClick
        butOK_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' e.Label is Nothing when the edit is cancelled; Tag is the same LibImage held in
    ''' m_Categories, so the new description is saved on close if its library is writable.
    ''' </summary>
    Private Sub ListView_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles ListView.AfterLabelEdit
        Dim lvi As ListViewItem
        If e.Label Is Nothing Then Exit Sub
        lvi = ListView.Items.Item(e.Item)
        Dim img As LibImage = lvi.Tag
        img.Description = e.Label
    End Sub

    ''' <summary>
    ''' Ctrl+A selects every item in the list.
    ''' </summary>
    Private Sub ListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView.KeyDown
        Select Case e.KeyCode
            Case Keys.A
                If e.Control = True Then
                    Dim lvi As ListViewItem
                    For Each lvi In ListView.Items
                        lvi.Selected = True
                    Next
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Escape and Enter are routed to Cancel and OK and reported handled by returning True.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Escape
                butCancel_Click(Nothing, Nothing)
                Return True
            Case Keys.Enter
                butOK_Click(Nothing, Nothing)
                Return True
        End Select

        Return MyBase.ProcessDialogKey(keyData)
    End Function

#Region "RegistryBackup"
    ''' <summary>
    ''' Writes under HKCU at the kernel's base key plus "Environnement\LibImage", and does nothing
    ''' while LoadWindowState runs. StartPosition 0 is FormStartPosition.Manual, so the stored X and
    ''' Y are used next time. Size and location are stored only in Normal state, so maximized or
    ''' minimized bounds never replace them.
    ''' </summary>
    Public Sub SaveWindowState()
        If Context.AppCtx.Kernel Is Nothing Then Exit Sub
        If m_loadingReg Then Exit Sub
        Dim regPath As String = Nothing
        Context.AppCtx.Kernel.GetRegKeyBase(regPath)
        regPath &= "Environnement\LibImage"
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(regPath, True)
        If key Is Nothing Then
            key = Registry.CurrentUser.CreateSubKey(regPath)
            If key Is Nothing Then Exit Sub
        End If
        key.SetValue("StartPosition", 0)
        key.SetValue("WindowState", CInt(Me.WindowState))
        If WindowState = FormWindowState.Normal Then
            key.SetValue("Width", Me.Width)
            key.SetValue("Height", Me.Height)
            key.SetValue("X", Me.Location.X)
            key.SetValue("Y", Me.Location.Y)
        End If
        key.SetValue("SplitPosition", Me.Splitter1.SplitPosition)
        key.Close()
    End Sub

    ''' <summary>
    ''' With no key the window centres on its parent and an empty key is created, so every GetValue
    ''' below returns its default. Setting Width, Height and WindowState raises SizeChanged, which
    ''' m_loadingReg turns into a no-op; ForceOnScreen runs after all values are applied.
    ''' </summary>
    Public Sub LoadWindowState()
        If Context.AppCtx.Kernel Is Nothing Then Exit Sub
        m_loadingReg = True
        Dim regPath As String = Nothing
        Context.AppCtx.Kernel.GetRegKeyBase(regPath)
        regPath &= "Environnement\LibImage"
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(regPath, True)
        If key Is Nothing Then
            Me.StartPosition = FormStartPosition.CenterParent
            key = Registry.CurrentUser.CreateSubKey(regPath)
            If key Is Nothing Then
                m_loadingReg = False
                Exit Sub
            End If
        End If
        Me.StartPosition = CInt(key.GetValue("StartPosition", FormStartPosition.CenterParent))
        Me.Width = CInt(key.GetValue("Width", Me.Width))
        Me.Height = CInt(key.GetValue("Height", Me.Height))
        Me.Location = New Point(CInt(key.GetValue("X", Me.Location.X)), CInt(key.GetValue("Y", Me.Location.Y)))
        ' Mono's splitter answers -1 until it is laid out: that position is not restored, it would
        ' shrink the left panel to its minimum.
        Dim split As Integer = CInt(key.GetValue("SplitPosition", -1))
        If split > 0 Then Me.Splitter1.SplitPosition = split
        Me.WindowState = CInt(key.GetValue("WindowState", FormWindowState.Normal))
        key.Close()
        VBHelpers.ForceOnScreen(Me)
        m_loadingReg = False
    End Sub


    ''' <summary>
    ''' Every resize is saved once loading has finished.
    ''' </summary>
    Private Sub FormSelectImage_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        SaveWindowState()
    End Sub
#End Region

    ''' <summary>
    ''' Polls Lib for .lml files; when their count changes, pending edits are saved before
    ''' RefreshDlg reloads, since reloading replaces m_Categories. Only a change in count triggers
    ''' this, so swapping one file for another keeps the current list.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Context.AppCtx.Kernel Is Nothing Then Exit Sub
        If m_apppath = "" Then Exit Sub
        Dim files As String() = Directory.GetFiles(m_apppath & "Lib\", "*.lml")
        If NbLML <> UBound(files) Then
            NbLML = UBound(files)
            SaveLibFiles()
            RefreshDlg()
        End If
    End Sub
End Class
