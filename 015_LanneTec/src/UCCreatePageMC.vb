' A wizard control that creates a new page from a library template. Init reads the .lml library
' files into Categorie, LibStyle and LibPage objects and fills the style list. Changing tabs then
' rebuilds the page list for the chosen style, or builds a live preview. To build the preview,
' CreatePreview temporarily points Kernel.ScnPath at a temp folder, runs CreatePage there, and
' loads the result into a second kernel drawn on PanelPreview. The state shared between steps is
' catStyles, each style's IndexPageSelect, m_kernelPreview and m_pathpreview. SetForNewProject or
' SetForNewPage sets bNewProject, which changes page naming, folder choice and palette copying;
' Finish only raises FinishClick.
Imports LMWebCreatorCommon.PathUtilities
Imports LMWebCreatorCommon.Context.AppCtx
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.IO
Imports System.Drawing

Public Class UCCreatePageMC
    ''' <summary>
    ''' Folder of the running executable, always ending in a backslash; it is the base for every
    ''' Lib\ path and for FileToAbsolutePath.
    ''' </summary>
    Private m_apppath As String
    ''' <summary>
    ''' Holds one LibStyle per parsed project library. Collection indexes are 1-based, and
    ''' default.lml becomes item 1 when it parses.
    ''' </summary>
    Public catStyles As Categorie
    Public catThemesColorFix As Categorie
    Public catThemesAbstract As Categorie
    Private bNewProject As Boolean
    ''' <summary>
    ''' Separate kernel instance used only for the color preview. It is Nothing whenever no preview
    ''' exists, which SavePalette, CopyPalettes and DestroyPreview test for.
    ''' </summary>
    Private m_kernelPreview As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Temp folder the preview page was generated into. DestroyPreview deletes it and resets this
    ''' to empty.
    ''' </summary>
    Private m_pathpreview As String = ""
    ''' <summary>
    ''' Base name, up to the first dot, of the library named by the LMLFilename application data. It
    ''' is used to preselect the matching style.
    ''' </summary>
    Private m_fromlib As String
    ''' <summary>
    ''' True only while FillListViewPage rebuilds the page list. It makes DrawItem skip painting and
    ''' stops GeneratePageName from overwriting a name the user typed.
    ''' </summary>
    Private m_DontDrawListView As Boolean = False
    Private m_localizer As New ClassLocalizeProject
    Public m_ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    Private m_skipRegen As Boolean = False
    Private paletteStyles As Collection
    ''' <summary>
    ''' Raised by the Finish button only; this control does nothing else on Finish.
    ''' </summary>
    Public Event FinishClick(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Must run before the control is used. It loads the libraries and themes, fills the style
    ''' list, preselects a style and a language, and puts the wizard on its first step.
    ''' </summary>
    Public Sub Init()

        Dim info As New System.IO.FileInfo(Application.ExecutablePath)
        m_apppath = info.Directory.FullName & "\"


        'remplissage cbo style page
        cboLanguage.Items.Add(New LangItem(Me, "Dutch"))
        cboLanguage.Items.Add(New LangItem(Me, "English"))
        cboLanguage.Items.Add(New LangItem(Me, "French"))
        cboLanguage.Items.Add(New LangItem(Me, "German"))
        cboLanguage.Items.Add(New LangItem(Me, "Spanish"))
        cboLanguage.Items.Add(New LangItem(Me, "Vietnamese"))

        ' Keeps only the part before the first dot, so a value of "MyLib.lml" becomes "MyLib",
        ' which is then compared with each style's library file name.
        Kernel.GetApplicationData("LMLFilename", m_fromlib)
        Dim npos As Integer = InStr(m_fromlib, ".")
        If npos > 0 Then
            m_fromlib = Mid(m_fromlib, 1, npos - 1)
            m_fromlib = m_fromlib.Trim
        End If

        ' Order matters: FillListViewStyle reads catStyles, which LoadProjectFiles has just
        ' rebuilt.
        LoadProjectFiles()
        LoadThemeFileColorFix()
        LoadThemeFileAbstract()
        FillListViewStyle()

        'selectionner la libairy from
        If Not m_fromlib = "" Then
            Dim i As Integer
            ' Looks for the style whose .lml base name equals m_fromlib and selects the first
            ' match. If no style matches, nothing is selected here, and GetCurrentStyle later
            ' falls back to the first item.
            For i = 0 To Me.ListViewStyleV1.Items.Count - 1
                Dim libstylex As LibStyle = Me.ListViewStyleV1.Items.Item(i).Tag
                Dim name As String = Nothing
                info = New System.IO.FileInfo(libstylex.LibFilename)
                npos = InStr(info.Name, ".")
                If npos > 0 Then
                    name = Mid(info.Name, 1, npos - 1)
                    name = name.Trim
                End If

                If m_fromlib = name Then
                    Me.ListViewStyleV1.Items.Item(i).Selected = True
                    Exit For
                End If
            Next
        Else
            ' Assumes the style list has at least one item.
            Me.ListViewStyleV1.Items.Item(0).Selected = True
        End If
        Me.ListViewStyleV1.Dock = DockStyle.Fill


        'preselect intrerface language text
        Select Case LabelIndexLangage.Text
            Case "Dutch"
                cboLanguage.SelectedIndex = 0
            Case "English"
                cboLanguage.SelectedIndex = 1
            Case "French"
                cboLanguage.SelectedIndex = 2
            Case "German"
                cboLanguage.SelectedIndex = 3
            Case "Spanish"
                cboLanguage.SelectedIndex = 4
            Case "Vietnamese"
                cboLanguage.SelectedIndex = 5
        End Select

        cboExtention.SelectedIndex = 0
        cboExtention.Text = ".html"

        ButPrevious.Enabled = False
        ButNext.Enabled = True
        ButFinish.Enabled = False

        ' Every "4" in the resource text is replaced by "3"; a label reading "step 1 of 4" would
        ' show "step 1 of 3". The same replacement is done on every tab change.
        LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP1").Replace("4", "3")
        LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP1b").Replace("4", "3")
        Me.Update()
    End Sub

    Public Sub UCDispose()
        DestroyPreview()
    End Sub

    ''' <summary>
    ''' New project: the first page gets the default name "index", and the folder combo is left
    ''' untouched, so CreatePage writes to the project root.
    ''' </summary>
    Public Sub SetForNewProject()
        bNewProject = True
        TextPageName.Text = "index"
        TabControl.Visible = True
    End Sub
    ''' <summary>
    ''' Adding a page to an existing project: it proposes a free page name, lists the candidate
    ''' subfolders and jumps to the page tab.
    ''' </summary>
    Public Sub SetForNewPage()
        bNewProject = False

        GeneratePageName()

        'load folder
        cboFolders.Enabled = True
        butNewFolder.Enabled = True
        LabelSubFolder.Enabled = True
        ' Entry 0 stands for the project root; Mid(text, 3) elsewhere turns ".\" into an empty
        ' subfolder.
        cboFolders.Items.Add(".\")
        Dim dirInfo As New System.IO.DirectoryInfo(Kernel.ScnPath)
        Dim subfolder As DirectoryInfo() = dirInfo.GetDirectories()
        Dim x As Integer
        For x = 0 To UBound(subfolder)
            ' A subfolder is offered if it holds at least one .pag file or holds no files at all.
            ' Subfolders inside it are not counted by GetFiles.
            If subfolder(x).GetFiles("*.pag").Length >= 1 Or subfolder(x).GetFiles("*.*").Length = 0 Then
                cboFolders.Items.Add(".\" + subfolder(x).Name)
            End If
        Next
        ' Setting the index raises cboFolders_SelectedIndexChanged, which generates the page name
        ' again for the root folder.
        cboFolders.SelectedIndex = 0 'Main
        TabControl.Dock = DockStyle.None
        TabControl.Left = 2000
        TabControl.Visible = True
        ' Switching to the page tab raises TabControl_SelectedIndexChanged, which fills the page
        ' list.
        TabControl.SelectedTab = Me.TabPage
        TabControl.Dock = DockStyle.Fill

    End Sub
    ''' <summary>
    ''' Parses one project library, which holds one style with its pages. The file starts with a
    ''' "Description {" line, a title line, a line containing "Projects,Pages" and a flags line. A
    ''' "Projects {" block then gives three lines: description, thumbnail, location. A "Pages {"
    ''' block gives one triple per page, each followed by a separator line, and ends with "}". Files
    ''' that fail the header checks are skipped quietly.
    ''' </summary>
    Private Sub LoadProjectFile(ByVal libfilename As String)

        ' Opened outside the Try, so a file that cannot be opened raises to the caller.
        Dim Reader As New StreamReader(libfilename, System.Text.Encoding.UTF8)
        Try

            Dim title As String
            Dim line As String

            'load style
            line = Reader.ReadLine.Trim
            If Not line = "Description {" Then
                Reader.Close()
                Return
            End If

            title = Reader.ReadLine.Trim

            line = Reader.ReadLine.Trim
            If InStr(line, "Projects,Pages") <= 0 Then
                Reader.Close()
                Return
            End If

            Dim library_read_only As Boolean = True
            Dim library_removable As Boolean = False
            line = Reader.ReadLine.Trim
            ' InStr returns a position, so any nonzero result counts as True; a flags line
            ' "Read_Write,Removable" sets both flags.
            If InStr(line, "Read_Write") Then
                library_read_only = False
            End If
            If InStr(line, "Removable") Then
                library_removable = True
            End If


            While Not Reader.EndOfStream
                line = Reader.ReadLine.Trim()
                If line = "Projects {" Then Exit While
            End While

            If Reader.EndOfStream Then
                Reader.Close()
                Return
            End If

            ' The category is created lazily by the first valid file, so its name and Filename
            ' come from that file; later files only add styles.
            If catStyles Is Nothing Then
                catStyles = New Categorie
                catStyles.name = "Web Creator Project"
                catStyles.Filename = libfilename
                catStyles.ListObjects = New Collection
            End If

            Dim libstyle As LibStyle
            libstyle = New LibStyle()
            libstyle.LibFilename = libfilename
            libstyle.read_only = library_read_only
            libstyle.removable = library_removable

            'Style Description
            line = Reader.ReadLine.Trim
            libstyle.Description = line
            ' "NULL" in the file means an empty value.
            If libstyle.Description = "NULL" Then libstyle.Description = ""

            'Style Thumbnail
            line = Reader.ReadLine.Trim
            libstyle.Thumbnail = line
            If libstyle.Thumbnail = "NULL" Then libstyle.Thumbnail = ""
            ' Relative paths in the library are resolved against the executable folder.
            libstyle.Thumbnail = FileToAbsolutePath(m_apppath, libstyle.Thumbnail)

            'Style Location
            line = Reader.ReadLine.Trim
            libstyle.Filename = line
            libstyle.Filename = FileToAbsolutePath(m_apppath, libstyle.Filename)

            'add libpage object to paletteStyles
            libStyle.IndexPageSelect = 0
            ' The style is added before its pages are parsed, so a file whose Pages block is
            ' missing or damaged still shows up with fewer pages, or none.
            catStyles.ListObjects.Add(libstyle)

            'Page
            While Not Reader.EndOfStream
                line = Reader.ReadLine.Trim()
                If line = "Pages {" Then Exit While
            End While

            If Reader.EndOfStream Then
                Reader.Close()
                Return
            End If

            While Not Reader.EndOfStream

                'Page Description
                Dim libpage As New LibPage
                ' A "}" where a description or a thumbnail is expected ends the list. The location
                ' line is taken as it is.
                line = Reader.ReadLine.Trim
                If line = "}" Then Exit While
                libpage.Description = line
                If libpage.Description = "NULL" Then libpage.Description = ""

                'Page Thumbnail
                line = Reader.ReadLine.Trim
                If line = "}" Then Exit While
                libpage.Thumbnail = line
                If libpage.Thumbnail = "NULL" Then libpage.Thumbnail = ""
                libpage.Thumbnail = FileToAbsolutePath(m_apppath, libpage.Thumbnail)

                'Page Location
                line = Reader.ReadLine.Trim
                libpage.Filename = line
                libpage.Filename = FileToAbsolutePath(m_apppath, libpage.Filename)

                'add libpage object to listpage
                libstyle.ListPages.Add(libpage)

                ' This reads the separator line that follows each triple: "}" ends the list, and
                ' any other text is dropped. Past the end of the file, ReadLine gives Nothing and
                ' Trim throws, which also ends the loop.
                Try
                    line = Reader.ReadLine.Trim
                    If line = "}" Then Exit While
                Catch ex As Exception
                    Exit While
                End Try

            End While

        Catch ex As Exception
        End Try

        ' Reached on the normal path and after a swallowed parse error; the early returns above
        ' close the reader themselves.
        Reader.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds catStyles from scratch: default.lml first so it is item 1, then every other .lml in
    ''' Lib\. Files that fail to parse are left out.
    ''' </summary>
    Private Sub LoadProjectFiles()

        catStyles = Nothing

        'Add default Web Creator project
        LoadProjectFile(m_apppath & "Lib\default.lml")

        'Add project found into the Lib sub-folder
        Try
            Dim filename As String
            Dim aryFiles() As String = IO.Directory.GetFiles(m_apppath & "Lib\", "*.lml")
            For Each filename In aryFiles
                ' The test is case-insensitive and matches any name ending in "default.lml", for
                ' example "mydefault.lml", so such files are skipped as well.
                If filename.ToLower.EndsWith("default.lml") Then Continue For
                LoadProjectFile(filename)
            Next
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Loads the theme library Themes.lml into catThemesColorFix; this is not done on mobile. The
    ''' format matches the project libraries, but the header must contain "Themes", the list starts
    ''' at "Themes {", and each entry is description, thumbnail and location followed by a
    ''' separator.
    ''' </summary>
    Private Sub LoadThemeFileColorFix()
        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then Exit Sub

        Dim filename As String = m_apppath & "Lib\Themes.lml"
        Dim Reader As New StreamReader(filename, System.Text.Encoding.UTF8)
        Try

            Dim title As String
            Dim line As String


            'load theme
            line = Reader.ReadLine.Trim
            If Not line = "Description {" Then
                Reader.Close()
                Return
            End If

            title = Reader.ReadLine.Trim

            line = Reader.ReadLine.Trim
            If InStr(line, "Themes") <= 0 Then
                Reader.Close()
                Return
            End If

            line = Reader.ReadLine.Trim
            If InStr(line, "Read_Write") Then
            End If

            While Not Reader.EndOfStream
                line = Reader.ReadLine.Trim()
                If line = "Themes {" Then Exit While
            End While

            If Reader.EndOfStream Then
                Reader.Close()
                Return
            End If

            ' Reuses an existing category, so calling this again appends the themes a second time
            ' instead of replacing them.
            If Not catThemesColorFix Is Nothing Then
            Else
                catThemesColorFix = New Categorie
                catThemesColorFix.name = "Web Creator Theme"
                catThemesColorFix.Filename = filename
                catThemesColorFix.ListObjects = New Collection
            End If

            While Not Reader.EndOfStream
                Dim libtheme As New LibTheme

                'Theme Description
                line = Reader.ReadLine.Trim
                If line = "}" Then Exit While
                libtheme.Description = line
                If libtheme.Description = "NULL" Then libtheme.Description = ""

                'Page Thumbnail
                line = Reader.ReadLine.Trim
                If line = "}" Then Exit While
                libtheme.Thumbnail = line
                If libtheme.Thumbnail = "NULL" Then libtheme.Thumbnail = ""
                libtheme.Thumbnail = FileToAbsolutePath(m_apppath, libtheme.Thumbnail)

                'Page Location
                line = Reader.ReadLine.Trim
                If line = "}" Then Exit While
                ' Drops the first six characters and the last one of the location line; a
                ' 12-character line "abcdefghijkl" gives "ghijk".
                libtheme.Theme = Mid(line, 7, line.Length - 7)
                libtheme.Path = line
                libtheme.Path = FileToAbsolutePath(m_apppath, libtheme.Path)

                'add libTheme object to catThemesColorFix
                catThemesColorFix.ListObjects.Add(libtheme)

                Try
                    line = Reader.ReadLine.Trim
                    If line = "}" Then Exit While
                Catch ex As Exception
                    Exit While
                End Try
            End While
        Catch ex As Exception
        End Try

        Reader.Close()
    End Sub
    ''' <summary>
    ''' Same parser as LoadThemeFileColorFix, reading ThemesAbstract.lml into catThemesAbstract; it
    ''' is also skipped on mobile.
    ''' </summary>
    Private Sub LoadThemeFileAbstract()
        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then Exit Sub

        Dim filename As String = m_apppath & "Lib\ThemesAbstract.lml"
        Dim Reader As New StreamReader(filename, System.Text.Encoding.UTF8)
        Try

            Dim title As String
            Dim line As String


            'load theme
            line = Reader.ReadLine.Trim
            If Not line = "Description {" Then
                Reader.Close()
                Return
            End If

            title = Reader.ReadLine.Trim

            line = Reader.ReadLine.Trim
            If InStr(line, "Themes") <= 0 Then
                Reader.Close()
                Return
            End If

            line = Reader.ReadLine.Trim
            If InStr(line, "Read_Write") Then
            End If

            While Not Reader.EndOfStream
                line = Reader.ReadLine.Trim()
                If line = "Themes {" Then Exit While
            End While

            If Reader.EndOfStream Then
                Reader.Close()
                Return
            End If

            If Not catThemesAbstract Is Nothing Then
            Else
                catThemesAbstract = New Categorie
                catThemesAbstract.name = "Web Creator Theme"
                catThemesAbstract.Filename = filename
                catThemesAbstract.ListObjects = New Collection
            End If

            While Not Reader.EndOfStream
                Dim libtheme As New LibTheme

                'Theme Description
                line = Reader.ReadLine.Trim
                If line = "}" Then Exit While
                libtheme.Description = line
                If libtheme.Description = "NULL" Then libtheme.Description = ""

                'Page Thumbnail
                line = Reader.ReadLine.Trim
                If line = "}" Then Exit While
                libtheme.Thumbnail = line
                If libtheme.Thumbnail = "NULL" Then libtheme.Thumbnail = ""
                libtheme.Thumbnail = FileToAbsolutePath(m_apppath, libtheme.Thumbnail)

                'Page Location
                line = Reader.ReadLine.Trim
                If line = "}" Then Exit While
                ' Same slice as in the other theme loader: characters 7 to length-1 of the
                ' location line.
                libtheme.Theme = Mid(line, 7, line.Length - 7)
                libtheme.Path = line
                libtheme.Path = FileToAbsolutePath(m_apppath, libtheme.Path)

                'add libTheme object to catThemesAbstract
                catThemesAbstract.ListObjects.Add(libtheme)

                Try
                    line = Reader.ReadLine.Trim
                    If line = "}" Then Exit While
                Catch ex As Exception
                    Exit While
                End Try

            End While

        Catch ex As Exception
        End Try

        Reader.Close()
    End Sub

    ''' <summary>
    ''' Builds the style thumbnails and list items from catStyles. It needs at least one parsed
    ''' style, since item 1 is read without a check.
    ''' </summary>
    Public Sub FillListViewStyle()

        Dim w As Integer = 255
        Dim h As Integer = 255

        ' The thumbnail cells are 250x256: 6 pixels are added to the height.
        w = 250 'largeur souhaitee pour les thumbnails
        h = 250 'hauteur souhaitee pour les thumbnails

        Dim il As New ImageList
        il.ImageSize = New Size(w, h + 6)
        il.ColorDepth = ColorDepth.Depth24Bit

        'Load Thumbnail from each licence style into image list

        Dim libstyle As LibStyle


        ' Images are keyed by the style's Filename, and IndexOfKey below returns the first image
        ' with that key.
        libstyle = catStyles.ListObjects(1)
        il.Images.Add(libstyle.Filename, Bitmap.FromFile(libstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        Dim i As Integer
        ' With i running from 1 to Count-1 and index i+1, this covers Collection items 2 to Count,
        ' after item 1 above.
        For i = 1 To catStyles.ListObjects.Count - 1
            libstyle = catStyles.ListObjects(i + 1)
            Dim info As System.IO.FileInfo
            info = New System.IO.FileInfo(libstyle.LibFilename)
            il.Images.Add(libstyle.Filename, Bitmap.FromFile(libstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        Next

        ListViewStyleV1.BeginUpdate()

        ListViewStyleV1.View = View.LargeIcon
        ListViewStyleV1.Items.Clear()
        ListViewStyleV1.LargeImageList = il

        'loop on each object
        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            For i = 0 To catStyles.ListObjects.Count - 1
                libstyle = catStyles.ListObjects(i + 1)
                Dim info As System.IO.FileInfo
                info = New System.IO.FileInfo(libstyle.LibFilename)
                If info.Name.ToLower.StartsWith("mc-") Or info.Name.ToLower.StartsWith("default") Then
                    Dim item As ListViewItem
                    item = New ListViewItem(Convert.ToString(i))
                    item.Tag = libstyle
                    item.Text = libstyle.Description
                    item.ImageIndex = il.Images.IndexOfKey(libstyle.Filename)
                    ListViewStyleV1.Items.Add(item)
                End If
            Next
        End If

        ListViewStyleV1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Rebuilds the page list for the current style, with one thumbnail per page in the same order.
    ''' The item whose index equals the style's IndexPageSelect is selected again.
    ''' </summary>
    Public Sub FillListViewPage()
        Dim libstyle As LibStyle = GetCurrentStyle()
        Dim listpage As Collection = libstyle.ListPages

        'get thumbnail images
        Dim il As New ImageList
        il.ImageSize = New Size(250, 256)
        il.ColorDepth = ColorDepth.Depth24Bit
        Dim i As Integer
        Dim item As ListViewItem
        For i = 0 To listpage.Count - 1
            Dim libpage As LibPage = listpage(i + 1)
            ' A missing thumbnail is replaced by notfound.bmp in the same folder, but only when
            ' its path contains "~tn_Empty.gif"; otherwise the path is unchanged and loading it
            ' fails.
            If System.IO.File.Exists(libpage.Thumbnail) Then
                il.Images.Add(libpage.Filename, Bitmap.FromFile(libpage.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
            Else
                Dim path As String = libpage.Thumbnail.Replace("~tn_Empty.gif", "notfound.bmp")
                il.Images.Add(libpage.Filename, Bitmap.FromFile(path.Replace("\", IO.Path.DirectorySeparatorChar)))
            End If
        Next

        ListViewPage.BeginUpdate()
        ' This must be set before Items.Clear and before selecting an item, because both raise
        ' selection events that call GeneratePageName.
        m_DontDrawListView = True
        ListViewPage.View = View.LargeIcon
        ListViewPage.Items.Clear()
        ListViewPage.LargeImageList = il


        For i = 0 To listpage.Count - 1
            item = New ListViewItem(Convert.ToString(i))
            Dim libpage As LibPage = listpage(i + 1)
            item.Text = libpage.Description
            ' ImageIndex i is valid because the images were added in the same order as the pages.
            item.ImageIndex = i
            If i = libstyle.IndexPageSelect Then
                item.Selected = True
            End If
            ListViewPage.Items.Add(item)
        Next
        ListViewPage.EndUpdate()

        m_DontDrawListView = False
    End Sub
    ''' <summary>
    ''' Proposes a page name from the selected page's description, adding a number when a .pag with
    ''' that name already exists in the chosen folder.
    ''' </summary>
    Private Function GetGenaratedPageName() As String
        'generate page name
        Dim name As String = "page"
        If Me.ListViewPage.SelectedItems.Count = 1 Then
            name = Me.ListViewPage.SelectedItems(0).Text
            ' The description is cut before the "(" and one more character is dropped. For
            ' "Contact (form)", "(" is at index 8, so Substring(0, 7) gives "Contact". A "(" at
            ' index 0 is kept.
            Dim npos As Integer = name.IndexOf("(")
            If npos > 0 Then
                name = name.Substring(0, npos - 1)
            End If
        End If
        ' Mid(text, 3) removes the ".\" prefix, so the root folder gives ScnPath + "\" + name.
        If System.IO.File.Exists(Kernel.ScnPath + Mid(cboFolders.Text, 3) + "\" + name + ".pag") Then
            Dim toto As Integer = 2
            ' Tries name2, name3 and so on, keeping the first that is free. If "about.pag" and
            ' "about2.pag" exist, the result is "about3".
            While True
                If System.IO.File.Exists(Kernel.ScnPath + Mid(cboFolders.Text, 3) + "\" + name & toto & ".pag") Then
                    toto = toto + 1
                Else
                    Exit While
                End If
            End While

            name = name & toto
        End If
        Return name
    End Function
    ''' <summary>
    ''' Regenerates unless the name box already has text while the page list is being rebuilt. The
    ''' name box gets the FTP-validated form, and the title gets the raw name.
    ''' </summary>
    Private Sub GeneratePageName()
        If Not (TextPageName.Text <> "" And m_DontDrawListView) Then
            Dim name As String = GetGenaratedPageName()
            Me.TextPageName.Text = ValidateNameForFTP("", name)
            Me.TextTitle.Text = name
        End If
    End Sub
    Private Sub cboFolders_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFolders.SelectedIndexChanged
        GeneratePageName()
    End Sub

    ''' <summary>
    ''' Moves one tab forward (0 to 3). Enabling buttons and the work for each tab happen in
    ''' TabControl_SelectedIndexChanged.
    ''' </summary>
    Private Sub ButNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButNext.Click
        Select Case TabControl.SelectedIndex
            Case 0
                TabControl.SelectedIndex = 1
            Case 1
                TabControl.SelectedIndex = 2
            Case 2
                TabControl.SelectedIndex = 3
        End Select
    End Sub
    ''' <summary>
    ''' Moves one tab back; tab 0 stays where it is.
    ''' </summary>
    Private Sub ButPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPrevious.Click
        Select Case TabControl.SelectedIndex
            Case 3
                TabControl.SelectedIndex = 2
            Case 2
                TabControl.SelectedIndex = 1
            Case 1
                TabControl.SelectedIndex = 0
        End Select
    End Sub

    ''' <summary>
    ''' Regenerates the page in a fresh temp folder, loads it into a new preview kernel with the
    ''' style's TagH settings, sizes the panel to the page and binds the palette editor. A progress
    ''' form stays up meanwhile.
    ''' </summary>
    Private Sub CreatePreview()

        Me.Cursor = Cursors.WaitCursor
        Me.Update()

        Dim form As New FormGeneratePage()
        form.Show()
        form.Update()

        ' Releases any earlier preview kernel and deletes its temp folder before a new one is
        ' made.
        DestroyPreview()
        m_skipRegen = True

        Dim lmlpath As String = Path.GetTempPath()
        lmlpath = lmlpath + "DALSATIX Web Creator\"
        Directory.CreateDirectory(lmlpath)

        Dim i As Integer
        ' Uses the first folder name from tmp1 to tmp1000 that does not exist yet, and creates it.
        ' Errors on a candidate are swallowed, and the next number is tried.
        For i = 1 To 1000
            Try
                m_pathpreview = lmlpath & "tmp" & i & "\"

                If Directory.Exists(m_pathpreview) = False Then
                    Directory.CreateDirectory(m_pathpreview)
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next

        Dim sav_scnpath As String = Kernel.ScnPath

        ' CreatePage writes under Kernel.ScnPath, so it is pointed at the temp folder for this
        ' call. Finally puts the project path back even if CreatePage throws.
        Kernel.ScnPath = m_pathpreview
        Dim pagename As String
        Try
            pagename = CreatePage()
        Finally
            Kernel.ScnPath = sav_scnpath
        End Try


        ' When adding to an existing project, the project's palettes are copied into the temp
        ' folder so the preview kernel can find them.
        If bNewProject = False Then
            CopyPalettes(Kernel.ScnPath, m_pathpreview)
        End If


        'Create Kernel - 
        m_kernelPreview = New LMHypKernelWrp11.CLMKernelClass()
        m_kernelPreview.Initialise(PanelPreview.Handle, "", "", Application.ExecutablePath, "", "", "", 0, LMWebCreatorCommon.Context.CoreCtx.IsMobile, 0, 0)
        ' Lets LMPanel forward focus to this kernel.
        PanelPreview.m_kernel = m_kernelPreview

        Dim libstyle As LibStyle = GetCurrentStyle()

        Dim theme As String
        Dim color_nav As String
        Dim color_lnav1 As String
        Dim color_lnav2 As String
        Dim color_page As String
        Dim color_lpage As String

        Dim line As String
        ' Reads the first "TagH {" block of the style file. Its six following lines go to
        ' SetGlobalHn slots 1 to 6 in order, and a "NULL" line leaves that slot unset.
        Dim Reader As New StreamReader(libstyle.Filename, System.Text.Encoding.UTF8)
        While Not Reader.EndOfStream
            line = Reader.ReadLine.TrimEnd
            If line = "TagH {" Then
                theme = Reader.ReadLine.TrimEnd
                color_nav = Reader.ReadLine.TrimEnd
                color_lnav1 = Reader.ReadLine.TrimEnd
                color_lnav2 = Reader.ReadLine.TrimEnd
                color_page = Reader.ReadLine.TrimEnd
                color_lpage = Reader.ReadLine.TrimEnd
                If Not theme = "NULL" Then
                    m_kernelPreview.SetGlobalHn(1, theme)
                End If
                If Not color_nav = "NULL" Then
                    m_kernelPreview.SetGlobalHn(2, color_nav)
                End If
                If Not color_lnav1 = "NULL" Then
                    m_kernelPreview.SetGlobalHn(3, color_lnav1)
                End If
                If Not color_lnav2 = "NULL" Then
                    m_kernelPreview.SetGlobalHn(4, color_lnav2)
                End If
                If Not color_page = "NULL" Then
                    m_kernelPreview.SetGlobalHn(5, color_page)
                End If
                If Not color_lpage = "NULL" Then
                    m_kernelPreview.SetGlobalHn(6, color_lpage)
                End If
                Exit While
            End If
        End While
        Reader.Close()

        'Create Page - set as template
        m_kernelPreview.ScnPath = m_pathpreview
        m_kernelPreview.SetSilent(True)
        m_kernelPreview.LoadFile(pagename)
        Dim cx As Integer
        Dim cy As Integer
        ' The panel is made 4 pixels wider and taller than the page extent reported by the kernel.
        m_kernelPreview.GetWH(cx, cy)
        PanelPreview.Width = cx + 4
        PanelPreview.Height = cy + 4
        m_kernelPreview.SetExtent(0, 0, cx, cy)
        PanelPreview.Refresh()

        UcPalette1.Init(m_kernelPreview)

        form.Hide()
        form.Close()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Tears down the preview: palette editor first, then the kernel, then the temp folder. Once
    ''' one step throws, the rest are skipped, but m_pathpreview is still cleared.
    ''' </summary>
    Private Sub DestroyPreview()
        If Not m_kernelPreview Is Nothing Then
            Try
                UcPalette1.Clean()
                m_kernelPreview.DeactivateEvent()
                m_kernelPreview.UnSelectAll()
                m_kernelPreview.Dispose()
                m_kernelPreview = Nothing
                Directory.Delete(m_pathpreview, True)
            Catch ex As Exception
            End Try
            m_pathpreview = ""
        End If
    End Sub

    ''' <summary>
    ''' Stores the preview kernel's template colors under the name in the palette editor. It does
    ''' nothing if no preview exists.
    ''' </summary>
    Public Sub SavePalette()
        If Not m_kernelPreview Is Nothing Then
            m_kernelPreview.SaveTemplateColors(UcPalette1.txtPaletteName.Text)
        End If
    End Sub
    ''' <summary>
    ''' Copies palettes from the preview folder into the project. It has to run before
    ''' DestroyPreview, which deletes that folder and clears m_pathpreview.
    ''' </summary>
    Public Sub CopyPalettes()
        If Not m_kernelPreview Is Nothing Then
            If Not m_pathpreview = "" Then
                CopyPalettes(m_pathpreview, Kernel.ScnPath)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the page file so the line after each "MASKCOLOR {" becomes ".\" plus the palette's
    ''' file name. For "C:\p\Warm.LMPAL" this gives ".\Warm.LMPAL". It does nothing if no preview
    ''' exists.
    ''' </summary>
    Public Sub SavePaletteToPage(pagename As String)
        If Not m_kernelPreview Is Nothing Then


            Dim Reader As New StreamReader(pagename, System.Text.Encoding.UTF8)
            Dim writer As New StreamWriter(pagename + "tmp", False, System.Text.Encoding.UTF8)

            While Not Reader.EndOfStream
                Dim line As String

                ' Every copied line loses its trailing whitespace, not only the MASKCOLOR lines.
                line = Reader.ReadLine.TrimEnd
                If line = "MASKCOLOR {" Then
                    writer.WriteLine(line)
                    line = Reader.ReadLine.Trim
                    Dim result As String = UcPalette1.txtPaletteName.Text
                    Dim i As Integer = InStrRev(result, "\")
                    If i > 0 Then
                        result = Mid(result, i + 1)
                        result = result.Trim
                    End If


                    writer.WriteLine(".\" + result)
                Else
                    writer.WriteLine(line)
                End If


            End While

            Reader.Close()
            writer.Close()

            ' The new content is written to a side file "<page>tmp", then swapped in by deleting
            ' the original and renaming the side file.
            Kill(pagename)
            Rename(pagename + "tmp", pagename)


        End If
    End Sub
    ''' <summary>
    ''' Copies every *.LMPAL from src to dst unless dst already has a file of that name with the
    ''' same lines. dst is joined by plain concatenation, so it must end in a separator.
    ''' </summary>
    Private Sub CopyPalettes(src As String, dst As String)
        Try

            Dim aryFiles() As String = IO.Directory.GetFiles(src, "*.LMPAL")
            Dim filename As String

            Dim bNeedCopy As Boolean = True
            For Each filename In aryFiles
                bNeedCopy = True

                'Only copy palette that didn't exist on Kernel.ScnPath
                Dim f As FileInfo = New FileInfo(filename)
                Dim DstFilename As String = dst + f.Name
                If File.Exists(filename) = True And File.Exists(DstFilename) = True Then
                    Dim ReaderSrc As StreamReader = New StreamReader(filename, System.Text.Encoding.Default)
                    Dim ReaderDst As StreamReader = New StreamReader(DstFilename, System.Text.Encoding.Default)
                    Dim asrcline As String
                    Dim adstline As String
                    ' The loop stops at the first differing line or when either file ends. Only
                    ' when both end together are the files equal and the copy skipped. A source of
                    ' 3 lines against a target with the same 3 lines plus one more is copied.
                    Do
                        If ReaderSrc.EndOfStream = True And ReaderDst.EndOfStream = True Then
                            ReaderSrc.Close()
                            ReaderDst.Close()
                            bNeedCopy = False
                            Exit Do
                        ElseIf ReaderSrc.EndOfStream = True Then
                            Exit Do
                        ElseIf ReaderDst.EndOfStream = True Then
                            Exit Do
                        End If

                        asrcline = ReaderSrc.ReadLine()
                        adstline = ReaderDst.ReadLine()
                    Loop While asrcline = adstline

                    ReaderSrc.Close()
                    ReaderDst.Close()
                End If


                'Copy palette to Kernel.ScnPath
                If bNeedCopy = True Then
                    FileCopy(filename, dst + f.Name)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the step labels and buttons for the newly shown tab. The page tab rebuilds the page
    ''' list, and the color tab rebuilds the whole preview each time it is entered.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged
        If TabControl.SelectedTab Is TabStyle Then
            LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP1").Replace("4", "3")
            LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP1b").Replace("4", "3")
            ButPrevious.Enabled = False
            ButNext.Enabled = True
            ListViewStyleV1.Visible = True
            ListViewStyleV1.Enabled = True
        ElseIf TabControl.SelectedTab Is TabPage Then
            LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP2").Replace("4", "3")
            If bNewProject Then
                LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP2b").Replace("4", "3")
            Else
                LabelStep2.Text = ""
            End If
            ButPrevious.Enabled = True
            ButNext.Enabled = True
            FillListViewPage()
        ElseIf TabControl.SelectedTab Is TabColor Then
            LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP4").Replace("4", "3")
            LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP4b").Replace("4", "3")
            ButPrevious.Enabled = True
            ButNext.Enabled = False
            ' Once the color tab has been reached, Finish stays enabled when going back, because
            ' only Init disables it.
            ButFinish.Enabled = True
            CreatePreview()
        End If
        ' When adding to an existing project, Finish is enabled on every tab.
        If bNewProject = False Then ButFinish.Enabled = True
    End Sub

    ''' <summary>
    ''' Custom drawing for both lists. The thumbnail is drawn centered and square (its width is used
    ''' for both sides). A selected item gets a translucent highlight over the whole cell, then the
    ''' caption is drawn on one or two lines.
    ''' </summary>
    Private Sub ListViewDraw_DrawItem(ByVal sender As Object, ByVal e As DrawListViewItemEventArgs) Handles ListViewPage.DrawItem, ListViewStyleV1.DrawItem
        If m_DontDrawListView = True Then Exit Sub
        Dim g As Graphics = e.Graphics
        Dim item As ListViewItem = e.Item
        Dim thumbnail As Image = item.ImageList.Images(item.ImageIndex)
        g.DrawImage(thumbnail, e.Bounds.X + CInt((e.Bounds.Width - thumbnail.Width) / 2), e.Bounds.Y + 2, thumbnail.Width, thumbnail.Width)

        Dim textBrush As Brush
        If item.Selected Then
            textBrush = SystemBrushes.HighlightText
            Dim rgbColor As Color = Color.FromArgb(150, System.Drawing.SystemColors.Highlight.R, System.Drawing.SystemColors.Highlight.G, System.Drawing.SystemColors.Highlight.B)
            Dim backColor As SolidBrush = New SolidBrush(rgbColor)
            ' Drawn after the thumbnail, so the 150-alpha highlight tints the image as well.
            g.FillRectangle(backColor, e.Bounds)
            backColor.Dispose()
        Else
            textBrush = SystemBrushes.WindowText
        End If
        Dim size As SizeF
        size = g.MeasureString(item.Text, item.Font, -1)
        ' Captions up to 96 pixels wide go on one line, 3 pixels under the thumbnail height.
        If size.Width <= 96 Then
            Dim y As Integer = thumbnail.Height + 3
            g.DrawString(item.Text, item.Font, textBrush, e.Bounds.X + CInt((e.Bounds.Width - size.Width) / 2) + 3, e.Bounds.Y + y)
        Else
            Dim i As Integer
            Dim name1 As String
            Dim name2 As String
            ' Wider captions are split at the first " - ", or else at " – ". "Contact - Big form"
            ' gives "Contact" and "Big form". The 3-character separator is skipped.
            i = InStr(item.Text, " - ")
            If i = 0 Then
                i = InStr(item.Text, " – ")
            End If
            If i > 0 Then
                'One Line name+phone number
                name1 = Mid(item.Text, 1, i - 1)
                name2 = Mid(item.Text, i + 3)

                size = g.MeasureString(name2, item.Font, -1)
                ' The second part loses one character at a time until it fits, with "...", in the
                ' cell width minus 10 pixels.
                If size.Width > e.Bounds.Width - 10 Then
                    Dim result As String = Mid(name2, 1, name2.Length - 1)
                    Do
                        size = g.MeasureString(result & "...", item.Font, -1)
                        If size.Width <= e.Bounds.Width - 10 Then
                            Exit Do
                        Else
                            result = Mid(result, 1, result.Length - 1)
                        End If
                    Loop
                    name2 = result & "..."
                End If
            Else
                'Two lines name
                name1 = item.Text
                name2 = ""
            End If
            ' The two-line layout starts 15 pixels above the thumbnail's bottom edge, and the
            ' second line sits text height + 3 pixels lower.
            If name1 <> "" And name2 <> "" Then
                'two lines name
                Dim y As Integer = thumbnail.Height - 15

                'draw first line
                size = g.MeasureString(name1, item.Font, -1)
                g.DrawString(name1, item.Font, textBrush, e.Bounds.X + CInt((e.Bounds.Width - size.Width) / 2) + 3, e.Bounds.Y + y)

                'draw second line
                y = y + (size.Height + 3)
                size = g.MeasureString(name2, item.Font, -1)
                g.DrawString(name2, item.Font, textBrush, e.Bounds.X + CInt((e.Bounds.Width - size.Width) / 2) + 3, e.Bounds.Y + y)
            Else
                ' A wide caption with no separator, or with nothing after it, is drawn on one line
                ' without truncation.
                Dim y As Integer = thumbnail.Height + 3
                size = g.MeasureString(name1, item.Font, -1)
                g.DrawString(name1, item.Font, textBrush, e.Bounds.X + CInt((e.Bounds.Width - size.Width) / 2) + 3, e.Bounds.Y + y)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the selected page on the current style, which lets FillListViewPage select it again
    ''' and CreatePage find it through GetCurrentPageIndex. Clearing the selection keeps the
    ''' previous index.
    ''' </summary>
    Private Sub ListViewPage_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewPage.ItemSelectionChanged
        Dim libstyle As LibStyle = GetCurrentStyle()
        Try
            If ListViewPage.SelectedItems.Count > 0 Then
                libstyle.IndexPageSelect = ListViewPage.SelectedItems(0).Index
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the style behind the selected item. If the list is enabled and nothing is selected,
    ''' it selects the first item and returns that, which raises the list's selection events.
    ''' </summary>
    Public Function GetCurrentStyle() As LibStyle
        Dim l As ListView = Nothing
        If ListViewStyleV1.Enabled Then
            l = ListViewStyleV1
            If l.SelectedItems.Count = 0 Then
                Dim item As ListViewItem = l.Items(0)
                item.Selected = True
                GetCurrentStyle = item.Tag
                Exit Function
            End If
        End If

        GetCurrentStyle = l.SelectedItems(0).Tag
    End Function
    ''' <summary>
    ''' A 0-based index into the current style's pages, so Collection access needs +1.
    ''' </summary>
    Public Function GetCurrentPageIndex() As Integer
        Return GetCurrentStyle.IndexPageSelect
    End Function
    ''' <summary>
    ''' Creates the chosen template page under Kernel.ScnPath and returns its full .pag path, or
    ''' Nothing if the user refuses to overwrite. It also copies the template thumbnail, localizes
    ''' the page and the project's .MNU files, and on mobile patches the PAGE block.
    ''' </summary>
    Public Function CreatePage() As String
        Dim extention As String = cboExtention.Text

        Dim name As String
        ' An empty name becomes "index" for a new project. Otherwise GeneratePageName fills the
        ' box and the loop reads it again.
        Do
            name = TextPageName.Text.Trim
            If name = "" Then
                If bNewProject = True Then
                    name = "index"
                    Exit Do
                End If

                'generate page name
                GeneratePageName()
            Else
                Exit Do
            End If
        Loop
        Dim libstyle As LibStyle = GetCurrentStyle()
        Dim libpage As LibPage = libstyle.ListPages(GetCurrentPageIndex() + 1)
        Dim filename_noextention As String = name

        Dim i As Integer
        ' Everything from the first dot on is dropped, so "about.v2" becomes "about".
        i = InStr(filename_noextention, ".")
        If i > 0 Then
            filename_noextention = Mid(filename_noextention, 1, i - 1)
            filename_noextention = filename_noextention.Trim
        End If


        Dim f As New System.IO.FileInfo(libpage.Filename)

        ' This changes the shared Kernel.ScnPath itself so that every path below can be built by
        ' concatenation.
        If ((Kernel.ScnPath.Substring(Kernel.ScnPath.Length - 1, 1))) <> "\" Then
            Kernel.ScnPath = Kernel.ScnPath + "\"
        End If

        Dim subfolder As String = ""
        Dim pagename As String
        Dim thumbname As String
        Dim thumbext As String = ""
        ' With no folder selected, the page goes to the project root. Otherwise ".\sub" gives
        ' "sub\", and ".\" gives the root.
        If cboFolders.SelectedIndex = -1 Then
            pagename = Kernel.ScnPath + filename_noextention + ".pag"
            thumbname = Kernel.ScnPath + "~tn_" + filename_noextention + ".png"
            ' An existing .png thumbnail for this page name is targeted; otherwise a .gif name is
            ' used.
            If System.IO.File.Exists(thumbname) = True Then
                thumbext = ".png"
            Else
                thumbext = ".gif"
                thumbname = Kernel.ScnPath + "~tn_" + filename_noextention + ".gif"
            End If

        Else
            subfolder = Mid(cboFolders.Text, 3)
            If subfolder = "" Then
            Else
                subfolder = subfolder + "\"
                subfolder = subfolder.Replace("\\", "\")
            End If
            ' Does nothing if the folder already exists; this covers folders added by hand to the
            ' combo.
            IO.Directory.CreateDirectory(Kernel.ScnPath + subfolder)

            pagename = Kernel.ScnPath + subfolder + filename_noextention + ".pag"
            thumbname = Kernel.ScnPath + subfolder + "~tn_" + filename_noextention + ".png"
            If System.IO.File.Exists(thumbname) Then
                thumbext = ".png"
            Else
                thumbext = ".gif"
                thumbname = Kernel.ScnPath + subfolder + "~tn_" + filename_noextention + ".gif"
            End If
        End If

        'does page already exist?
        If System.IO.File.Exists(pagename) Then
            ' Answering No leaves the existing page untouched and returns Nothing.
            Dim ret As Integer = MsgBox(m_ResMan.GetString("RES_PAGE_EXISTS"), MsgBoxStyle.YesNo, m_ResMan.GetString("RES_ERROR"))
            If ret = MsgBoxResult.No Then
                Return Nothing
            End If
        End If

        If Kernel.CreatePageFromTemplate(Kernel, pagename, libpage.Filename, TextTitle.Text, 1) Then
            Try

                ' The source is the template's own thumbnail, e.g. template "P\contact.pag" gives
                ' "P\~tn_contact.gif", or its .png one when it has no .gif. File.Copy does not
                ' overwrite, so an existing thumbnail is kept and the error is ignored.
                Dim srcthumb As String = f.DirectoryName + "\" + "~tn_" + Mid(f.Name, 1, Len(f.Name) - Len(f.Extension))
                If thumbext = ".gif" AndAlso Not System.IO.File.Exists(srcthumb + ".gif") AndAlso System.IO.File.Exists(srcthumb + ".png") Then
                    thumbext = ".png"
                    thumbname = thumbname.Substring(0, thumbname.Length - 4) + ".png"
                End If
                System.IO.File.Copy(srcthumb + thumbext, thumbname)
            Catch ex As Exception
            End Try
        End If

        ' The page and every *.MNU found from the project root are localized to the selected combo
        ' language, keyed by LangItem.m_lang.
        Dim language As String = CType(cboLanguage.SelectedItem, LangItem).m_lang
        Select Case language
            Case "Dutch"
                m_localizer.LocalizeFile(pagename, ClassLocalizeProject.LM_LANG.DUTCH)
                m_localizer.LocalizeBranch(Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.DUTCH)
            Case "English"
                m_localizer.LocalizeFile(pagename, ClassLocalizeProject.LM_LANG.ENGLISH)
                m_localizer.LocalizeBranch(Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.ENGLISH)
            Case "French"
                m_localizer.LocalizeFile(pagename, ClassLocalizeProject.LM_LANG.FRENCH)
                m_localizer.LocalizeBranch(Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.FRENCH)
            Case "German"
                m_localizer.LocalizeFile(pagename, ClassLocalizeProject.LM_LANG.GERMAN)
                m_localizer.LocalizeBranch(Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.GERMAN)
            Case "Spanish"
                m_localizer.LocalizeFile(pagename, ClassLocalizeProject.LM_LANG.SPANISH)
                m_localizer.LocalizeBranch(Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.SPANISH)
            Case "Vietnamese"
                m_localizer.LocalizeFile(pagename, ClassLocalizeProject.LM_LANG.VIETNAMESE)
                m_localizer.LocalizeBranch(Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.VIETNAMESE)
        End Select

        ' The page is read back and rewritten in full as UTF-8, with CRLF after every line.
        Dim reader As New StreamReader(pagename, System.Text.Encoding.UTF8)
        Dim lines As String = ""
        If (subfolder = "") Then
        End If

        While Not reader.EndOfStream
            Dim line As String
            line = reader.ReadLine
            ' On mobile, the second line after "PAGE {" has its characters at 0-based positions 20
            ' to 25 overwritten with "320.00". That line must be at least 26 characters long.
            If line = "PAGE {" And LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
                lines = lines + line + vbCrLf
                line = reader.ReadLine
                lines = lines + line + vbCrLf
                line = reader.ReadLine
                Dim carray() As Char = line.ToCharArray()
                carray(20) = "3"c
                carray(21) = "2"c
                carray(22) = "0"c
                carray(23) = "."c
                carray(24) = "0"c
                carray(25) = "0"c
                line = New String(carray)
                lines = lines + line + vbCrLf

            Else
                lines = lines + line + vbCrLf
            End If
        End While
        reader.Close()

        Dim writer As New StreamWriter(pagename, False, System.Text.Encoding.UTF8)
        writer.Write(lines)
        writer.Close()

        Return pagename
    End Function

    Private Sub ButFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButFinish.Click
        RaiseEvent FinishClick(sender, e)
    End Sub

    ''' <summary>
    ''' Asks for a folder name, drops any backslashes so only one level is created, creates the
    ''' folder and selects it. The selection regenerates the page name. An existing name gets a
    ''' second combo entry.
    ''' </summary>
    Private Sub butNewFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butNewFolder.Click
        Dim form As New FormNewPageFolder
        form.ShowDialog()

        If form.DialogResult = DialogResult.OK Then
            Dim foldername As String = form.TextBox1.Text.Replace("\", "")
            Me.cboFolders.Items.Add(".\" & foldername)
            System.IO.Directory.CreateDirectory(Kernel.ScnPath + foldername)
            cboFolders.SelectedIndex = cboFolders.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' Ignores the moment when the selection is empty, so a name is only proposed once a page is
    ''' selected.
    ''' </summary>
    Private Sub ListViewPage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewPage.SelectedIndexChanged

        If ListViewPage.SelectedItems.Count = 0 Then
            Exit Sub
        End If

        GeneratePageName()

    End Sub

    ''' <summary>
    ''' Double-clicking either list acts like Next.
    ''' </summary>
    Private Sub ListViewStyleV1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewStyleV1.DoubleClick, ListViewPage.DoubleClick

        ButNext_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Repaints the kernel-drawn preview when the outer panel scrolls.
    ''' </summary>
    Private Sub PanelBackPreview_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles PanelBackPreview.Scroll

        PanelPreview.Refresh()

    End Sub

    Private Const WM_LBUTTONDOWN As Int32 = &H201             ' The user pressed the left mouse button
    Private Const WM_MOUSEACTIVATE As Int32 = &H21
    Private Const WM_SETFOCUS As Int32 = &H7
    Private Const WM_QUERYUISTATE As Int32 = &H129            ' Get the status of the last input event
    ''' <summary>
    ''' The handler below answers this message with 4 (DLGC_WANTALLKEYS), so the panel receives
    ''' every key, including Tab and the arrow keys.
    ''' </summary>
    Private Const WM_GETDLGCODE As Int32 = &H87               ' The control sends this message to the window procedure associated with a control. By default, the system handles all keyboard input to the control; 

    ''' <summary>
    ''' Panel hosting the preview kernel's drawing. It reports no UI state, passes mouse activation
    ''' to its grandparent, forwards focus to the kernel and asks for all keys. It needs a
    ''' grandparent control when clicked.
    ''' </summary>
    <CLSCompliant(False)> Public Class LMPanel
        Inherits Panel
        Public m_kernel As LMHypKernelWrp11.CLMKernel

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Select Case m.Msg
                Case WM_QUERYUISTATE
                    m.Result = New System.IntPtr(0)
                    Exit Sub

                Case WM_MOUSEACTIVATE
                    ' Focus goes to the grandparent before the default handling runs, so
                    ' Parent.Parent must exist.
                    Me.Parent.Parent.Focus()
                    MyBase.WndProc(m)
                    Exit Sub

                Case WM_SETFOCUS
                    ' The kernel gets focus only after CreatePreview has set m_kernel.
                    If Not m_kernel Is Nothing Then
                        m_kernel.SetFocus()
                    End If
                    MyBase.WndProc(m)
                    Exit Sub

                Case WM_GETDLGCODE
                    m.Result = New System.IntPtr(4)
                    Exit Sub

            End Select
            MyBase.WndProc(m)
        End Sub
    End Class
    ''' <summary>
    ''' One project style. Filename is the style file that CreatePreview searches for its TagH
    ''' block, and LibFilename is the .lml it came from. IndexPageSelect is a 0-based index into
    ''' ListPages, which is a 1-based Collection.
    ''' </summary>
    Public Class LibStyle
        Public Description As String
        Public Thumbnail As String
        Public Filename As String
        Public LibFilename As String
        Public read_only As Boolean
        Public removable As Boolean
        Public IndexPageSelect As Integer
        Public ListPages As New Collection
    End Class
    ''' <summary>
    ''' One page template. Filename is passed to CreatePageFromTemplate, and its folder and base
    ''' name locate the "~tn_" thumbnail.
    ''' </summary>
    Public Class LibPage
        Public Description As String
        Public Thumbnail As String
        Public Filename As String
    End Class
    ''' <summary>
    ''' One theme entry. Theme holds the location line without its first six characters and its last
    ''' one, and Path holds the resolved location.
    ''' </summary>
    Public Class LibTheme
        Public Description As String
        Public Path As String
        Public Theme As String
        Public Thumbnail As String
    End Class
    ''' <summary>
    ''' A named group from one library file. ListObjects holds LibStyle items in catStyles and
    ''' LibTheme items in the theme categories.
    ''' </summary>
    Public Class Categorie
        Public name As String
        Public Filename As String
        Public ListObjects As New Collection
    End Class
    ''' <summary>
    ''' Combo item whose m_lang is the fixed English key used by Init and CreatePage. ToString shows
    ''' the localized language name from the control's resources.
    ''' </summary>
    Public Class LangItem
        Public m_lang As String
        Private m_ctrl As UCCreatePageMC

        Public Sub New(ByVal ctrl As UCCreatePageMC, ByVal lang As String)
            m_lang = lang
            m_ctrl = ctrl
        End Sub

        Public Overrides Function ToString() As String
            Select Case m_lang
                Case "Dutch"
                    ToString = m_ctrl.m_ResMan.GetString("RES_DUTCH")
                Case "English"
                    ToString = m_ctrl.m_ResMan.GetString("RES_ENGLISH")
                Case "French"
                    ToString = m_ctrl.m_ResMan.GetString("RES_FRENCH")
                Case "German"
                    ToString = m_ctrl.m_ResMan.GetString("RES_GERMAN")
                Case "Spanish"
                    ToString = m_ctrl.m_ResMan.GetString("RES_SPANISH")
                Case "Vietnamese"
                    ToString = m_ctrl.m_ResMan.GetString("RES_VIETNAMESE")
                Case Else
                    ' Any unknown key is shown with the English label.
                    ToString = m_ctrl.m_ResMan.GetString("RES_ENGLISH")
            End Select

        End Function
    End Class
End Class
