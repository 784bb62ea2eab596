' Runs a multi-step wizard that picks a page template (style), one of its pages, an optional theme
' and a colour palette, then writes a new .pag page into the project folder. Init reads the .lml
' library files under the executable's Lib folder into Categorie collections, fills the style and
' theme list views from them and preselects entries from application data; the Set... methods then
' adapt the control for a new project, a new page or a given set of pages. The tab control's
' SelectedIndexChanged handler drives each step: it refills the page list, chooses which theme
' list to show, and on the colour tab builds a live preview by generating the page into a
' temporary folder with a second kernel. CreatePage and CreatePages copy the template through the
' shared kernel, localize it and rewrite theme image references. The Enabled flags of the four
' style lists are the shared state that tells GetCurrentStyle which list is active.
Imports System.IO
Imports LMWebCreatorCommon
Imports LMWebCreatorCommon.Context

Public Class UCCreatePage

#Region "Declarations"

    ''' <summary>
    ''' Executable folder with a trailing backslash, set in Init; every library path is resolved
    ''' against it, so Init must run before any loader.
    ''' </summary>
    Private m_apppath As String

    ''' <summary>
    ''' One LibStyle per valid library file, in load order. LoadProjectFiles loads default.lml
    ''' first, so item 1 of this 1-based Collection is the default style that FillListViewStyle and
    ''' FillListViewTheme read directly.
    ''' </summary>
    Public catStyles As Categorie
    ''' <summary>
    ''' Themes read from Lib\Themes.lml; stays Nothing on mobile because the loader exits early
    ''' there.
    ''' </summary>
    Public catThemesColorFix As Categorie
    ''' <summary>
    ''' Themes read from Lib\ThemesAbstract.lml, with the same layout and the same mobile rule.
    ''' </summary>
    Public catThemesAbstract As Categorie
    ''' <summary>
    ''' True when building the first page of a project; CreatePage then uses "index" for an empty
    ''' name, and enablePageSelectionButtons hides the navigation buttons.
    ''' </summary>
    Private bNewProject As Boolean
    ''' <summary>
    ''' Second kernel instance that renders the preview inside PanelPreview; created by
    ''' CreatePreview and released only by DestroyPreview.
    ''' </summary>
    Private m_kernelPreview As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Temporary folder holding the preview page; empty when no preview exists, and deleted with
    ''' its contents by DestroyPreview.
    ''' </summary>
    Private m_pathpreview As String = ""
    ''' <summary>
    ''' Library name from application data with everything from its first dot removed; Init compares
    ''' it with each style's library file name to preselect a style.
    ''' </summary>
    Private m_fromlib As String
    ''' <summary>
    ''' Set while FillListViewPage rebuilds the page list, so owner drawing and name regeneration
    ''' are skipped until the list is complete.
    ''' </summary>
    Private m_DontDrawListView As Boolean = False
    ''' <summary>
    ''' Localizes each generated page and the project's menu files in CreateSpecificPage.
    ''' </summary>
    Private m_localizer As New ClassLocalizeProject
    ''' <summary>
    ''' True when the wizard is opened from the new-project flow; Finish and Create stay hidden and
    ''' Next is disabled on the later tabs.
    ''' </summary>
    Private m_calledFromNewProject As Boolean = False
    ''' <summary>
    ''' Public so that LangItem can fetch its localized display names through its owning control.
    ''' </summary>
    Public m_ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    Private m_skipRegen As Boolean = False

    Private paletteStyles As Collection

    ''' <summary>
    ''' Window message numbers handled by the nested LMPanel, which can read these private constants
    ''' because it is nested in this class.
    ''' </summary>
    Private Const WM_LBUTTONDOWN As Int32 = &H201
    Private Const WM_MOUSEACTIVATE As Int32 = &H21
    Private Const WM_SETFOCUS As Int32 = &H7
    Private Const WM_QUERYUISTATE As Int32 = &H129
    Private Const WM_GETDLGCODE As Int32 = &H87

    ''' <summary>
    ''' Panel that hosts a kernel view. Its WndProc answers UI-state queries with 0, focuses the
    ''' panel's grandparent on mouse activation before default handling, passes focus on to m_kernel
    ''' when one is set, and answers WM_GETDLGCODE with DLGC_WANTALLKEYS so the panel receives every
    ''' key, arrows and Tab included.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Class LMPanel
        Inherits System.Windows.Forms.Panel
        ''' <summary>
        ''' Set by CreatePreview to the preview kernel so focus can be forwarded to it; Nothing
        ''' before the first preview.
        ''' </summary>
        Public m_kernel As LMHypKernelWrp11.CLMKernel

        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            Const DLGC_WANTALLKEYS As Int32 = &H4
            Select Case (m.Msg)
                ' The result is set directly and the base procedure is not called for this
                ' message.
                Case WM_QUERYUISTATE
                    m.Result = New System.IntPtr(0)
                ' Requires the panel to sit two levels below a control; Parent.Parent is focused
                ' without a Nothing check.
                Case WM_MOUSEACTIVATE
                    Dim parentpanel As Control
                    parentpanel = Me.Parent
                    parentpanel = parentpanel.Parent
                    parentpanel.Focus()
                    MyBase.WndProc(m)
                Case WM_SETFOCUS
                    ' Focus arriving here is forwarded to the hosted kernel when one exists.
                    If m_kernel Is Nothing = False Then m_kernel.SetFocus()
                    MyBase.WndProc(m)

                ' Returning this code without the base call makes the dialog manager hand every
                ' keystroke to this panel instead of using it for navigation.
                Case WM_GETDLGCODE
                    m.Result = New System.IntPtr(DLGC_WANTALLKEYS)
                Case Else
                    MyBase.WndProc(m)
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' One style read from a library file: display text, thumbnail, template file and the pages it
    ''' offers. LibFilename is the .lml it came from, and its name prefix (default, wc7_st, wc6_st,
    ''' v5, modele) decides which list shows it. IndexPageSelect is the 0-based position of the
    ''' chosen page in the 1-based ListPages collection.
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
    ''' A page template: display text, thumbnail path and the .pag template that
    ''' CreatePageFromTemplate copies.
    ''' </summary>
    Public Class LibPage
        Public Description As String
        Public Thumbnail As String
        Public Filename As String
    End Class

    ''' <summary>
    ''' One theme entry. Path is the folder whose TH files CreateSpecificPage copies into the
    ''' project's Images folder; Theme is the name matched against the stored LWCTheme value.
    ''' </summary>
    Public Class LibTheme
        Public Description As String
        Public Path As String
        Public Theme As String
        Public Thumbnail As String
    End Class

    ''' <summary>
    ''' A group of library objects; ListObjects is a 1-based VB Collection, which is why the loops
    ''' below read item i + 1.
    ''' </summary>
    Public Class Categorie
        Public name As String
        Public Filename As String
        Public ListObjects As New Collection
    End Class

    ''' <summary>
    ''' Combo item that keeps the language key in m_lang, read by CreateSpecificPage, while the
    ''' combo shows a localized name.
    ''' </summary>
    Public Class LangItem
        Public m_lang As String
        Private m_ctrl As UCCreatePage

        Public Sub New(ByVal ctrl As UCCreatePage, ByVal lang As String)
            m_lang = lang
            m_ctrl = ctrl
        End Sub

        ''' <summary>
        ''' Maps the six known keys to their resource strings; any other key falls back to the
        ''' English resource string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case m_lang
                Case "Dutch"
                    Return m_ctrl.m_ResMan.GetString("RES_DUTCH")
                Case "English"
                    Return m_ctrl.m_ResMan.GetString("RES_ENGLISH")
                Case "French"
                    Return m_ctrl.m_ResMan.GetString("RES_FRENCH")
                Case "German"
                    Return m_ctrl.m_ResMan.GetString("RES_GERMAN")
                Case "Spanish"
                    Return m_ctrl.m_ResMan.GetString("RES_SPANISH")
                Case "Vietnamese"
                    Return m_ctrl.m_ResMan.GetString("RES_VIETNAMESE")
                Case Else
                    Return m_ctrl.m_ResMan.GetString("RES_ENGLISH")
            End Select
        End Function
    End Class

#End Region
#Region "Events"
    ''' <summary>
    ''' Raised by Finish, by a double-click when neither Next nor Create is usable, and by Create
    ''' when the first V7 style item is selected.
    ''' </summary>
    Public Event FinishClick(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Raised by Create when any item other than the first V7 style is selected.
    ''' </summary>
    Public Event GenerateClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CreateClick(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Returns the position of the first item whose LibTheme.Theme equals the given name, or -1;
    ''' Init clamps -1 to 0.
    ''' </summary>
    Public Function GetThemeColorFixIndex(ByVal theme As String) As Integer
        For i As Integer = 0 To Me.ListViewThemeColorFix.Items.Count - 1
            Dim liv As LibTheme = Me.ListViewThemeColorFix.Items(i).Tag
            If theme = liv.Theme Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Same lookup as GetThemeColorFixIndex over the abstract theme list.
    ''' </summary>
    Public Function GetThemeAbstractIndex(ByVal theme As String) As Integer
        For i As Integer = 0 To Me.ListViewThemeAbstract.Items.Count - 1
            Dim liv As LibTheme = Me.ListViewThemeAbstract.Items(i).Tag
            If theme = liv.Theme Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Must run once after construction and before any Set... method. Loading comes before filling
    ''' because the Fill methods read catStyles and the theme categories, and filling comes before
    ''' selection because selection indexes list items.
    ''' </summary>
    Public Sub Init(ByVal originIsNewProject As Boolean)
        m_calledFromNewProject = originIsNewProject
        Dim bStyleSelected As Boolean = False

        Dim finf As System.IO.FileInfo = New System.IO.FileInfo(Application.ExecutablePath)
        m_apppath = finf.Directory.FullName & "\"

        ' The order of these six items matches the SelectedIndex values chosen from
        ' LabelIndexLangage below.
        Me.cboLanguage.Items.Add(New LangItem(Me, "Dutch"))
        Me.cboLanguage.Items.Add(New LangItem(Me, "English"))
        Me.cboLanguage.Items.Add(New LangItem(Me, "French"))
        Me.cboLanguage.Items.Add(New LangItem(Me, "German"))
        Me.cboLanguage.Items.Add(New LangItem(Me, "Spanish"))
        Me.cboLanguage.Items.Add(New LangItem(Me, "Vietnamese"))

        ' "foo.lml" becomes "foo"; a value without a dot is kept whole and untrimmed.
        AppCtx.Kernel.GetApplicationData("LMLFilename", m_fromlib)
        Dim i As Integer = InStr(m_fromlib, ".")
        If i > 0 Then
            m_fromlib = Mid(m_fromlib, 1, i - 1)
            m_fromlib = m_fromlib.Trim()
        End If

        LoadProjectFiles()
        LoadThemeFileColorFix()
        LoadThemeFileAbstract()
        FillListViewStyle()
        FillListViewTheme()
        If m_calledFromNewProject Then
            Me.ButFinish.Visible = False
            BtnCreate.Visible = False
        End If

        ' In each of the four style lists the first item whose library file name, cut at its first
        ' dot, equals m_fromlib is selected; for a stored name "wc6_st_blue" the file
        ' "wc6_st_blue.lml" matches. A match in any list sets bStyleSelected; with no stored name,
        ' item 0 of every list is selected instead.
        Dim j As Integer, curitem As ListViewItem, curstyle As LibStyle, curname As String
        If m_fromlib <> "" Then
            For j = 0 To Me.ListViewStyleV7.Items.Count - 1
                curstyle = Me.ListViewStyleV7.Items(j).Tag
                curname = Nothing
                ' A library file name without a dot leaves curname Nothing, so it cannot equal the
                ' non-empty m_fromlib.
                finf = New System.IO.FileInfo(curstyle.LibFilename)
                i = InStr(finf.Name, ".")

                If i > 0 Then
                    curname = Mid(finf.Name, 1, i - 1)
                    curname = curname.Trim()
                End If
                If m_fromlib = curname Then
                    Me.ListViewStyleV7.Items(j).Selected = True
                    bStyleSelected = True
                    Exit For
                End If
            Next
        Else
            ' Selecting item 0 needs each list to hold at least one item, which the default style
            ' provides.
            Me.ListViewStyleV7.Items(0).Selected = True
        End If

        If Me.m_fromlib <> "" Then
            For j = 0 To Me.ListViewStyleV6.Items.Count - 1
                curstyle = Me.ListViewStyleV6.Items(j).Tag
                curname = Nothing
                finf = New System.IO.FileInfo(curstyle.LibFilename)
                i = InStr(finf.Name, ".")

                If i > 0 Then
                    curname = Mid(finf.Name, 1, i - 1)
                    curname = curname.Trim()
                End If
                If m_fromlib = curname Then
                    Me.ListViewStyleV6.Items(j).Selected = True
                    bStyleSelected = True
                    Exit For
                End If
            Next
        Else
            Me.ListViewStyleV6.Items(0).Selected = True
        End If

        If Me.m_fromlib <> "" Then
            For j = 0 To Me.ListViewStyleV5.Items.Count - 1
                curstyle = Me.ListViewStyleV5.Items(j).Tag
                curname = Nothing
                finf = New System.IO.FileInfo(curstyle.LibFilename)
                i = InStr(finf.Name, ".")

                If i > 0 Then
                    curname = Mid(finf.Name, 1, i - 1)
                    curname = curname.Trim()
                End If
                If m_fromlib = curname Then
                    Me.ListViewStyleV5.Items(j).Selected = True
                    bStyleSelected = True
                    Exit For
                End If
            Next
        Else
            Me.ListViewStyleV5.Items(0).Selected = True
        End If

        If Me.m_fromlib <> "" Then
            For j = 0 To Me.ListViewStyleVx.Items.Count - 1
                curstyle = Me.ListViewStyleVx.Items(j).Tag
                curname = Nothing
                finf = New System.IO.FileInfo(curstyle.LibFilename)
                i = InStr(finf.Name, ".")

                If i > 0 Then
                    curname = Mid(finf.Name, 1, i - 1)
                    curname = curname.Trim()
                End If
                If m_fromlib = curname Then
                    Me.ListViewStyleVx.Items(j).Selected = True
                    bStyleSelected = True
                    Exit For
                End If
            Next
        Else
            Me.ListViewStyleVx.Items(0).Selected = True
        End If

        ' All four lists share one area; only the enabled one is visible at a time.
        Me.ListViewStyleV7.Dock = DockStyle.Fill
        Me.ListViewStyleV6.Dock = DockStyle.Fill
        Me.ListViewStyleV5.Dock = DockStyle.Fill
        Me.ListViewStyleVx.Dock = DockStyle.Fill

        Dim ithemesColorFix As Integer = 0
        Dim ithemesAbstract As Integer = 0

        Dim workstr As String = Nothing

        ' A stored theme containing "Abstract" selects the abstract list and checks its radio; any
        ' other stored theme is looked up in the colour list. An unknown name falls back to the
        ' first item of that list.
        AppCtx.Kernel.GetApplicationData("LWCTheme", workstr)
        If workstr <> "" Then
            If InStr(workstr, "Abstract") > 0 Then
                ithemesAbstract = GetThemeAbstractIndex(workstr)
                If ithemesAbstract < 0 Then ithemesAbstract = 0
                ithemesColorFix = 0
                RadioThemeAbstract.Checked = True
            Else
                ithemesColorFix = GetThemeColorFixIndex(workstr)
                If ithemesColorFix < 0 Then ithemesColorFix = 0
                ithemesAbstract = 0
            End If
        Else
            ithemesColorFix = 0
            ithemesAbstract = 0
        End If
        ' A list with no item at the chosen index throws and the empty Catch absorbs it; the
        ' selections after the failing one are then not made.
        Try
            ListViewThemeColorFix.Items(ithemesColorFix).Selected = True
            ListViewThemeAbstract.Items(ithemesAbstract).Selected = True
            ListViewThemeEmpty.Items(0).Selected = True
        Catch

        End Try

        Me.ListViewThemeColorFix.Dock = DockStyle.Fill
        Me.ListViewThemeAbstract.Dock = DockStyle.Fill
        Me.ListViewThemeEmpty.Dock = DockStyle.Fill

        ' Picks the combo entry from the label's text; any other text leaves the combo without a
        ' selection.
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
        ButFinish.Enabled = False
        ButNext.Enabled = True
        ' Finish starts enabled only when the theme and colour tabs have been removed, so the
        ' wizard ends at the page tab.
        If Not m_calledFromNewProject Then ButFinish.Enabled = Not AllTabControlsAreVisible()
        LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP1")
        LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP1b")

        ' No stored library matched, so the V7 radio is checked, and its handler makes the V7 list
        ' the active one.
        If bStyleSelected = False Then Me.RadioStyleV7.Checked = True

        Me.Update()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Releases the preview kernel and its temporary folder; call it when the control is discarded.
    ''' </summary>
    Public Sub UCDispose()
        DestroyPreview()
    End Sub

    ''' <summary>
    ''' Prepares the wizard for the first page of a project: the page is named "index", the style
    ''' tab is shown, and enablePageSelectionButtons hides navigation because bNewProject is now
    ''' True.
    ''' </summary>
    Public Sub SetForNewProject()
        Me.bNewProject = True
        Me.TextPageName.Text = "index"
        TabControl.Visible = True
        Me.TabControl.SelectedTab = TabStyle
        enablePageSelectionButtons()
    End Sub

    ''' <summary>
    ''' Replaces the Vx style list with one style per dictionary entry, each holding a single page,
    ''' then jumps straight to the page tab with the style tab hidden. Keys become page
    ''' descriptions, values are page paths relative to the executable folder. It reuses the Vx
    ''' list's image list, so Init must have run first.
    ''' </summary>
    Public Sub SetForSpecificNewPage(pagePathByDescription As Dictionary(Of String, String))
        Me.bNewProject = False
        Me.cboFolders.Enabled = True
        Me.butNewFolder.Enabled = True
        Me.LabelSubFolder.Enabled = True
        ' The root entry ".\" is added first, so SelectedIndex 0 below means the project root;
        ' qualifying subfolders follow as ".\name".
        Me.cboFolders.Items.Add(".\")
        Dim rootFolder As New IO.DirectoryInfo(AppCtx.Kernel.ScnPath)
        Dim subdir As IO.DirectoryInfo() = rootFolder.GetDirectories()
        Dim i As Integer
        For i = 0 To UBound(subdir)
            ' A subfolder qualifies when it holds at least one .pag file or has no files at all,
            ' so empty folders can still receive pages.
            If ((subdir(i).GetFiles("*.pag").Length >= 1) Or (subdir(i).GetFiles("*.*").Length = 0)) Then
                Me.cboFolders.Items.Add(".\" & subdir(i).Name)
            End If
        Next
        cboFolders.SelectedIndex = 0

        Dim curitem As ListViewItem, curstyle As LibStyle, curPage As LibPage
        ListViewStyleVx.BeginUpdate()
        ListViewStyleVx.Items.Clear()
        For Each pageName As String In pagePathByDescription.Keys
            ' i still holds the folder loop's final value, the number of subfolders, and that
            ' becomes the initial text of every item.
            curitem = New ListViewItem(Convert.ToString(i))
            curstyle = New LibStyle
            curPage = New LibPage
            Dim pagefile As New IO.FileInfo(Application.ExecutablePath)
            pagefile = New IO.FileInfo(IO.Path.Combine(pagefile.DirectoryName, pagePathByDescription(pageName)))
            curPage.Description = pageName
            ' The thumbnail sits next to the page as "~tn_" plus the file name without its last
            ' extension plus ".png"; "Pages\home.pag" gives "Pages\~tn_home.png". A file name
            ' without a dot makes LastIndexOf return -1 and Substring throw.
            curPage.Thumbnail = IO.Path.Combine(pagefile.DirectoryName, "~tn_" & pagefile.Name.Substring(0, pagefile.Name.LastIndexOf(".")) & ".png")
            curPage.Filename = pagefile.FullName
            curstyle.ListPages.Add(curPage)
            ' These styles get no LibFilename, which later makes CreateSpecificPage return before
            ' the theme-file step.
            curitem.Tag = curstyle
            ' Image.FromFile throws when the thumbnail is missing, unlike FillListViewPage, which
            ' substitutes notfound.bmp.
            ListViewStyleVx.LargeImageList.Images.Add("Temp" & pageName, Image.FromFile(curPage.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
            curitem.ImageIndex = ListViewStyleVx.LargeImageList.Images.IndexOfKey("Temp" & pageName)
            ListViewStyleVx.Items.Add(curitem)
        Next

        ListViewStyleVx.SelectedIndices.Clear()
        ' Selecting item 0 gives CreatePages and CreatePage a defined style without relying on
        ' GetCurrentStyle's fallback.
        ListViewStyleVx.SelectedIndices.Add(0)
        ListViewStyleVx.EndUpdate()
        ' Called directly so the Vx list becomes the enabled one, which is what GetCurrentStyle
        ' reads.
        Me.RadioStyleVx_CheckedChanged(Me, EventArgs.Empty)
        ' The tab control is undocked and moved to x = 2000 while the page tab is selected, then
        ' docked to fill again.
        Me.TabControl.Dock = DockStyle.None
        Me.TabControl.Left = 2000
        Me.TabControl.Visible = True
        Me.TabControl.SelectedTab = Me.TabPage
        Me.TabControl.Dock = DockStyle.Fill
        Me.TabStyle.Visible = False
        ' Runs after the page tab is selected, so the name comes from the selected page and the
        ' root folder.
        GeneratePageName()
    End Sub

    ''' <summary>
    ''' Prepares the wizard for adding a page to an existing project. GeneratePageName runs before
    ''' the folder list is filled; setting SelectedIndex to 0 below raises
    ''' cboFolders_SelectedIndexChanged, which generates the name again for the root folder.
    ''' </summary>
    Public Sub SetForNewPage()
        Me.bNewProject = False
        GeneratePageName()

        Me.cboFolders.Enabled = True
        Me.butNewFolder.Enabled = True
        Me.LabelSubFolder.Enabled = True
        Me.cboFolders.Items.Add(".\")
        Dim rootFolder As New IO.DirectoryInfo(AppCtx.Kernel.ScnPath)
        Dim subdir As IO.DirectoryInfo() = rootFolder.GetDirectories()
        For i As Integer = 0 To UBound(subdir)
            If ((subdir(i).GetFiles("*.pag").Length >= 1) Or (subdir(i).GetFiles("*.*").Length = 0)) Then
                Me.cboFolders.Items.Add(".\" & subdir(i).Name)
            End If
        Next
        cboFolders.SelectedIndex = 0
        Me.TabControl.Dock = DockStyle.None
        Me.TabControl.Left = 2000
        Me.TabControl.Visible = True
        Me.TabControl.SelectedTab = Me.TabPage
        Me.TabControl.Dock = DockStyle.Fill
    End Sub

#End Region
#Region "Private functions"
    ''' <summary>
    ''' Parses one .lml library and appends at most one LibStyle to catStyles. Expected layout:
    ''' "Description {", a skipped line, a line containing "Projects,Pages", a flags line, then
    ''' after "Projects {" three lines for description, thumbnail and template, and after "Pages {"
    ''' groups of description, thumbnail, file and one separator line until "}". A file failing a
    ''' marker check adds nothing.
    ''' </summary>
    Private Sub LoadProjectFile(ByVal libfilename As String)
        Dim trd As StreamReader
        Dim line As String
        Dim lstyle As LibStyle
        Dim lpage As LibPage
        Dim fpath As String

        ' The reader is opened before the Try, so a missing or locked file throws to the caller.
        trd = New StreamReader(libfilename, System.Text.Encoding.UTF8)
        Try
            ' ReadLine returns Nothing at end of file, so Trim then throws; the outer Catch ends
            ' parsing and keeps whatever was already added.
            line = trd.ReadLine.Trim
            If line.Trim <> "Description {" Then
                trd.Close()
                Exit Sub
            End If
            line = trd.ReadLine.Trim
            line = trd.ReadLine.Trim
            If InStr(line, "Projects,Pages") <= 0 Then
                trd.Close()
                Exit Sub
            End If
            Dim bReadOnly As Boolean = True
            Dim bRemovable As Boolean = False
            line = trd.ReadLine.Trim
            ' InStr returns a position, and any non-zero position counts as True: "Read_Write"
            ' clears read-only, "Removable" sets removable.
            If InStr(line, "Read_Write") Then bReadOnly = False
            If InStr(line, "Removable") Then bRemovable = True

            While Not trd.EndOfStream
                line = trd.ReadLine.Trim
                If line.Trim = "Projects {" Then Exit While
            End While
            If trd.EndOfStream Then
                trd.Close()
                Exit Sub
            End If
            ' The category is created by the first file that reaches this point; LoadProjectFiles
            ' resets it to Nothing before loading.
            If catStyles Is Nothing Then
                catStyles = New Categorie
                catStyles.name = "Web Creator Project"
                catStyles.Filename = libfilename
                catStyles.ListObjects = New Collection
            End If
            lstyle = New LibStyle
            lstyle.LibFilename = libfilename
            lstyle.read_only = bReadOnly
            lstyle.removable = bRemovable

            ' "NULL" stands for an empty value; relative paths are then resolved against the
            ' application folder.
            line = trd.ReadLine.Trim
            lstyle.Description = line
            If lstyle.Description = "NULL" Then
                lstyle.Description = ""
            End If
            line = trd.ReadLine.Trim
            lstyle.Thumbnail = line
            If lstyle.Thumbnail = "NULL" Then
                lstyle.Thumbnail = ""
            End If
            lstyle.Thumbnail = PathUtilities.FileToAbsolutePath(m_apppath, lstyle.Thumbnail)
            Dim t As String
            t = trd.ReadLine.Trim
            lstyle.Filename = t
            lstyle.Filename = PathUtilities.FileToAbsolutePath(m_apppath, lstyle.Filename)
            lstyle.IndexPageSelect = 0
            ' The style is added before its pages are read, so a file whose page section is
            ' missing or broken still contributes a style with fewer pages.
            catStyles.ListObjects.Add(lstyle)

            While Not trd.EndOfStream
                line = trd.ReadLine.Trim
                If line.Trim = "Pages {" Then Exit While
            End While

            If trd.EndOfStream Then
                trd.Close()
                Exit Sub
            End If

            While Not trd.EndOfStream
                lpage = New LibPage
                ' A "}" in place of a description or thumbnail ends the list without adding that
                ' page.
                line = trd.ReadLine.Trim
                If line = "}" Then Exit While
                lpage.Description = line
                If lpage.Description = "NULL" Then
                    lpage.Description = ""
                End If
                line = trd.ReadLine.Trim
                If line = "}" Then Exit While
                lpage.Thumbnail = line
                If lpage.Thumbnail = "NULL" Then
                    lpage.Thumbnail = ""
                End If
                lpage.Thumbnail = PathUtilities.FileToAbsolutePath(m_apppath, lpage.Thumbnail)
                t = trd.ReadLine.Trim
                lpage.Filename = t
                lpage.Filename = PathUtilities.FileToAbsolutePath(m_apppath, lpage.Filename)
                lstyle.ListPages.Add(lpage)
                ' The line after each page's file is either "}", which ends the list, or a
                ' separator that is discarded; end of file makes Trim throw and the loop stop.
                Try
                    fpath = trd.ReadLine.Trim
                    If fpath = "}" Then Exit While
                Catch ex As Exception
                    Exit While
                End Try
            End While

        Catch ex As Exception

        End Try
        trd.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds catStyles from every *.lml in Lib. default.lml is loaded first, and the folder scan
    ''' skips any file whose lower-cased name ends in "default.lml", so the default style is item 1
    ''' when its markers are valid.
    ''' </summary>
    Private Sub LoadProjectFiles()
        Me.catStyles = Nothing

        Me.LoadProjectFile(m_apppath & "Lib\default.lml")

        ' Folder errors are swallowed, leaving only the default style.
        Try
            Dim filename As String
            For Each filename In System.IO.Directory.GetFiles(m_apppath & "Lib\", "*.lml")
                If Not filename.ToLower.EndsWith("default.lml") Then
                    Me.LoadProjectFile(filename)
                End If
            Next
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Reads the colour-fixed theme list with the same header checks as LoadProjectFile, but with a
    ''' "Themes" marker and a "Themes {" section. Each theme is a description, a thumbnail and a
    ''' path line, followed by a separator or "}". Nothing is loaded on mobile.
    ''' </summary>
    Private Sub LoadThemeFileColorFix()
        If Context.CoreCtx.IsMobile Then
            Exit Sub
        End If
        Dim trd As StreamReader
        Dim lspr As String

        Dim line As String, theme As LibTheme
        Dim lthemefilename As String

        lthemefilename = m_apppath & "Lib\Themes.lml"

        trd = New StreamReader(lthemefilename, System.Text.Encoding.UTF8)
        Try
            line = trd.ReadLine.Trim
            If line.Trim <> "Description {" Then
                trd.Close()
                Exit Sub
            End If
            line = trd.ReadLine.Trim
            line = trd.ReadLine.Trim
            If InStr(line, "Themes") <= 0 Then
                trd.Close()
                Exit Sub
            End If
            line = trd.ReadLine.Trim
            If InStr(line, "Read_Write") Then
            End If

            While Not trd.EndOfStream
                line = trd.ReadLine.Trim
                If line.Trim = "Themes {" Then Exit While
            End While
            If trd.EndOfStream Then
                trd.Close()
                Exit Sub
            End If
            If catThemesColorFix Is Nothing Then
                catThemesColorFix = New Categorie
                catThemesColorFix.name = "Web Creator Theme"
                catThemesColorFix.Filename = lthemefilename
                catThemesColorFix.ListObjects = New Collection
            End If
            While Not trd.EndOfStream
                theme = New LibTheme
                line = trd.ReadLine.Trim
                If line = "}" Then Exit While
                theme.Description = line
                If theme.Description = "NULL" Then
                    theme.Description = ""
                End If
                line = trd.ReadLine.Trim
                If line = "}" Then Exit While
                theme.Thumbnail = line
                If theme.Thumbnail = "NULL" Then
                    theme.Thumbnail = ""
                End If
                theme.Thumbnail = PathUtilities.FileToAbsolutePath(m_apppath, theme.Thumbnail)
                line = trd.ReadLine.Trim
                If line = "}" Then Exit While
                ' Theme drops the first six and the last character of the path line: a
                ' 20-character line gives characters 7 to 19. The full line, made absolute,
                ' becomes Path.
                theme.Theme = Mid(line, 7, line.Length - 7)
                theme.Path = line
                theme.Path = PathUtilities.FileToAbsolutePath(m_apppath, theme.Path)
                catThemesColorFix.ListObjects.Add(theme)
                Try
                    lspr = trd.ReadLine.Trim
                    If lspr = "}" Then Exit While
                Catch ex As Exception
                    Exit While
                End Try
            End While

        Catch ex As Exception

        End Try
        trd.Close()

    End Sub

    ''' <summary>
    ''' Same parser as LoadThemeFileColorFix for Lib\ThemesAbstract.lml, filling catThemesAbstract.
    ''' </summary>
    Private Sub LoadThemeFileAbstract()
        If Context.CoreCtx.IsMobile Then
            Exit Sub
        End If
        Dim trd As StreamReader
        Dim lspr As String

        Dim line As String, theme As LibTheme
        Dim lthemefilename As String

        lthemefilename = m_apppath & "Lib\ThemesAbstract.lml"

        trd = New StreamReader(lthemefilename, System.Text.Encoding.UTF8)
        Try
            line = trd.ReadLine.Trim
            If line.Trim <> "Description {" Then
                trd.Close()
                Exit Sub
            End If
            line = trd.ReadLine.Trim
            line = trd.ReadLine.Trim
            If InStr(line, "Themes") <= 0 Then
                trd.Close()
                Exit Sub
            End If
            line = trd.ReadLine.Trim
            If InStr(line, "Read_Write") Then
            End If

            While Not trd.EndOfStream
                line = trd.ReadLine.Trim
                If line.Trim = "Themes {" Then Exit While
            End While
            If trd.EndOfStream Then
                trd.Close()
                Exit Sub
            End If
            If catThemesAbstract Is Nothing Then
                catThemesAbstract = New Categorie
                catThemesAbstract.name = "Web Creator Theme"
                catThemesAbstract.Filename = lthemefilename
                catThemesAbstract.ListObjects = New Collection
            End If
            While Not trd.EndOfStream
                theme = New LibTheme
                line = trd.ReadLine.Trim
                If line = "}" Then Exit While
                theme.Description = line
                If theme.Description = "NULL" Then
                    theme.Description = ""
                End If
                line = trd.ReadLine.Trim
                If line = "}" Then Exit While
                theme.Thumbnail = line
                If theme.Thumbnail = "NULL" Then
                    theme.Thumbnail = ""
                End If
                theme.Thumbnail = PathUtilities.FileToAbsolutePath(m_apppath, theme.Thumbnail)
                line = trd.ReadLine.Trim
                If line = "}" Then Exit While
                ' Theme is derived as in the colour list, so names from both files are matched the
                ' same way by the two index lookups.
                theme.Theme = Mid(line, 7, line.Length - 7)
                theme.Path = line
                theme.Path = PathUtilities.FileToAbsolutePath(m_apppath, theme.Path)
                catThemesAbstract.ListObjects.Add(theme)
                Try
                    lspr = trd.ReadLine.Trim
                    If lspr = "}" Then Exit While
                Catch ex As Exception
                    Exit While
                End Try
            End While

        Catch ex As Exception

        End Try
        trd.Close()

    End Sub

    ''' <summary>
    ''' Builds the four style lists from catStyles, each with its own image list keyed by the
    ''' style's template file name. Every list starts with the first style whose library name begins
    ''' with "default", then adds its own group: "wc7_st" for V7, "wc6_st" for V6, "v5" for V5, and
    ''' for Vx the "modele" styles labelled "V4 : " followed by all others labelled "V3 : ".
    ''' </summary>
    Public Sub FillListViewStyle()
        Dim curitem As ListViewItem, curstyle As LibStyle
        Dim imglist As ImageList, i As Integer
        Dim width As Integer = 255, height As Integer = 255

        width = 250
        height = 250
        imglist = New ImageList
        ' Image slots are 250 by 256 pixels, six rows taller than wide.
        imglist.ImageSize = New Drawing.Size(width, height + 6)
        imglist.ColorDepth = ColorDepth.Depth24Bit
        ' Item 1 is the default style, whose thumbnail goes into every image list; the loop then
        ' covers items 2 to Count.
        curstyle = catStyles.ListObjects(1)
        imglist.Images.Add(curstyle.Filename, Image.FromFile(curstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        For i = 1 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("wc7_st") Then imglist.Images.Add(curstyle.Filename, Image.FromFile(curstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        Next

        ListViewStyleV7.BeginUpdate()
        ListViewStyleV7.View = View.LargeIcon
        ListViewStyleV7.Items.Clear()
        ListViewStyleV7.LargeImageList = imglist


        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("default") Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                curitem.Text = curstyle.Description
                ' IndexOfKey finds the image by template file name, so styles sharing a template
                ' file share one image.
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleV7.Items.Add(curitem)
                ' Only the first default-prefixed style is listed.
                Exit For
            End If
        Next

        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("wc7_st") Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                curitem.Text = curstyle.Description
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleV7.Items.Add(curitem)
            End If
        Next
        ListViewStyleV7.EndUpdate()

        width = 250
        height = 250
        imglist = New ImageList
        imglist.ImageSize = New Drawing.Size(width, height + 6)
        imglist.ColorDepth = ColorDepth.Depth24Bit
        curstyle = catStyles.ListObjects(1)
        imglist.Images.Add(curstyle.Filename, Image.FromFile(curstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        For i = 1 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("wc6_st") Then imglist.Images.Add(curstyle.Filename, Image.FromFile(curstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        Next

        ListViewStyleV6.BeginUpdate()
        ListViewStyleV6.View = View.LargeIcon
        ListViewStyleV6.Items.Clear()
        ListViewStyleV6.LargeImageList = imglist


        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("default") Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                curitem.Text = curstyle.Description
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleV6.Items.Add(curitem)
                Exit For
            End If
        Next

        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("wc6_st") Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                curitem.Text = curstyle.Description
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleV6.Items.Add(curitem)
            End If
        Next
        ListViewStyleV6.EndUpdate()

        ' The V5 list uses smaller 225 by 231 slots.
        width = 225
        height = 225
        imglist = New ImageList
        imglist.ImageSize = New Drawing.Size(width, height + 6)
        imglist.ColorDepth = ColorDepth.Depth24Bit
        curstyle = catStyles.ListObjects(1)
        imglist.Images.Add(curstyle.Filename, Image.FromFile(curstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        For i = 1 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("v5") Then imglist.Images.Add(curstyle.Filename, Image.FromFile(curstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        Next

        ListViewStyleV5.BeginUpdate()
        ListViewStyleV5.View = View.LargeIcon
        ListViewStyleV5.Items.Clear()
        ListViewStyleV5.LargeImageList = imglist


        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("default") Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                curitem.Text = curstyle.Description
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleV5.Items.Add(curitem)
                Exit For
            End If
        Next

        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("v5") Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                ' V5 entries append " + " and the theme tab caption, e.g. "Blue + Theme" when the
                ' tab text is "Theme".
                curitem.Text = curstyle.Description + " + " + Me.TabTheme.Text
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleV5.Items.Add(curitem)
            End If
        Next
        ListViewStyleV5.EndUpdate()

        ' The Vx image list holds every style except wc6_st and v5 ones, in 100 by 130 slots.
        width = 100
        height = 100
        imglist = New ImageList
        imglist.ImageSize = New Drawing.Size(width, height + 30)
        imglist.ColorDepth = ColorDepth.Depth24Bit

        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If Not (finf.Name.ToLower.StartsWith("wc6_st") Or finf.Name.ToLower.StartsWith("v5")) Then
                imglist.Images.Add(curstyle.Filename, Image.FromFile(curstyle.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
            End If
        Next

        ListViewStyleVx.BeginUpdate()
        ListViewStyleVx.View = View.LargeIcon
        ListViewStyleVx.Items.Clear()
        ListViewStyleVx.LargeImageList = imglist

        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("default") Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                curitem.Text = curstyle.Description
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleVx.Items.Add(curitem)
                Exit For
            End If
        Next

        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            If finf.Name.ToLower.StartsWith("modele") Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                curitem.Text = "V4 : " + curstyle.Description
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleVx.Items.Add(curitem)
            End If
        Next

        For i = 0 To catStyles.ListObjects.Count - 1
            curstyle = catStyles.ListObjects(i + 1)
            Dim finf As System.IO.FileInfo = New System.IO.FileInfo(curstyle.LibFilename)
            ' Names beginning with "wc7_st" are not excluded by this test, so those styles also
            ' appear here with the "V3 : " label.
            If Not (finf.Name.ToLower.StartsWith("default") Or finf.Name.ToLower.StartsWith("wc6_st") Or finf.Name.ToLower.StartsWith("v5") Or finf.Name.ToLower.StartsWith("modele")) Then
                curitem = New ListViewItem(Convert.ToString(i))
                curitem.Tag = curstyle
                curitem.Text = "V3 : " & curstyle.Description
                curitem.ImageIndex = imglist.Images.IndexOfKey(curstyle.Filename)
                ListViewStyleVx.Items.Add(curitem)
            End If
        Next

        ListViewStyleVx.EndUpdate()

    End Sub

    ''' <summary>
    ''' Refills the page list from the current style. Items are added only for pages whose template
    ''' file exists, but ImageIndex is the page's 0-based position in ListPages;
    ''' ListViewPage_ItemSelectionChanged stores that ImageIndex, so IndexPageSelect points into
    ''' ListPages even when earlier pages were skipped.
    ''' </summary>
    Public Sub FillListViewPage()
        Dim curlibstyle As LibStyle = GetCurrentStyle()
        Dim pag As Collection = curlibstyle.ListPages
        Dim curItem As ListViewItem
        Dim i As Integer, lvwidth As Integer, lvheight As Integer
        Dim imglist As New ImageList

        ' V6 and V7 pages get 250 by 256 slots, all other styles 100 by 106.
        If Me.RadioStyleV6.Checked Or Me.RadioStyleV7.Checked Then
            lvwidth = 250
            lvheight = 256
        Else
            lvwidth = 100
            lvheight = 106
        End If

        imglist.ImageSize = New Drawing.Size(lvwidth, lvheight)
        imglist.ColorDepth = ColorDepth.Depth24Bit
        For i = 0 To pag.Count - 1
            Dim curlibpage As LibPage = pag(i + 1)
            ' A missing thumbnail is replaced by Lib\Materials\Images\notfound.bmp so each page
            ' still has an image at its index.
            If System.IO.File.Exists(curlibpage.Thumbnail) Then
                imglist.Images.Add(curlibpage.Filename, Image.FromFile(curlibpage.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
            Else
                imglist.Images.Add(curlibpage.Filename, Image.FromFile((m_apppath & "Lib\Materials\Images\notfound.bmp").Replace("\", IO.Path.DirectorySeparatorChar)))
            End If
        Next

        ListViewPage.BeginUpdate()
        ' Suppresses owner drawing and the name regeneration in GeneratePageName while items are
        ' cleared and added.
        m_DontDrawListView = True
        ListViewPage.View = View.LargeIcon
        ListViewPage.Items.Clear()
        ListViewPage.LargeImageList = imglist

        For i = 0 To pag.Count - 1
            curItem = New ListViewItem(Convert.ToString(i))
            Dim curlibpage As LibPage = pag(i + 1)
            If System.IO.File.Exists(curlibpage.Filename) Then
                curItem.Text = curlibpage.Description
                curItem.ImageIndex = i
                ' Restores the page previously chosen for this style.
                If i = curlibstyle.IndexPageSelect Then curItem.Selected = True
                ListViewPage.Items.Add(curItem)
            End If
        Next
        ListViewPage.EndUpdate()
        m_DontDrawListView = False

    End Sub

    ''' <summary>
    ''' Fills the two theme lists, skipped on mobile where their categories are Nothing, and the
    ''' single-item empty list shown when themes do not apply. Theme items carry their LibTheme in
    ''' Tag and have no text.
    ''' </summary>
    Public Sub FillListViewTheme()
        Dim curItem As ListViewItem
        Dim i As Integer
        If Not Context.CoreCtx.IsMobile Then

            Dim imglist As New ImageList
            imglist.ImageSize = New Drawing.Size(100, 100)
            imglist.ColorDepth = ColorDepth.Depth24Bit
            For i = 0 To catThemesColorFix.ListObjects.Count - 1
                Dim currTheme As LibTheme = catThemesColorFix.ListObjects(i + 1)
                imglist.Images.Add(currTheme.Thumbnail, Image.FromFile(currTheme.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
            Next

            ListViewThemeColorFix.BeginUpdate()
            ListViewThemeColorFix.View = View.LargeIcon
            ListViewThemeColorFix.Items.Clear()
            ListViewThemeColorFix.LargeImageList = imglist

            For i = 0 To catThemesColorFix.ListObjects.Count - 1
                curItem = New ListViewItem(Convert.ToString(i))
                Dim currTheme As LibTheme = catThemesColorFix.ListObjects(i + 1)
                curItem.Text = ""
                curItem.Tag = currTheme
                curItem.ImageIndex = i
                ListViewThemeColorFix.Items.Add(curItem)
            Next
            ListViewThemeColorFix.EndUpdate()

            imglist = New ImageList
            imglist.ImageSize = New Drawing.Size(100, 100)
            imglist.ColorDepth = ColorDepth.Depth24Bit
            For i = 0 To catThemesAbstract.ListObjects.Count - 1
                Dim currTheme As LibTheme = catThemesAbstract.ListObjects(i + 1)
                imglist.Images.Add(currTheme.Thumbnail, Image.FromFile(currTheme.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
            Next

            ListViewThemeAbstract.BeginUpdate()
            ListViewThemeAbstract.View = View.LargeIcon
            ListViewThemeAbstract.Items.Clear()
            ListViewThemeAbstract.LargeImageList = imglist

            For i = 0 To catThemesAbstract.ListObjects.Count - 1
                curItem = New ListViewItem(Convert.ToString(i))
                Dim currTheme As LibTheme = catThemesAbstract.ListObjects(i + 1)
                curItem.Text = ""
                curItem.Tag = currTheme
                curItem.ImageIndex = i
                ListViewThemeAbstract.Items.Add(curItem)
            Next
            ListViewThemeAbstract.EndUpdate()
        End If

        ' The empty list shows the first page of the default style (item 1), so that style needs
        ' at least one page.
        Dim pag As Collection = CType(catStyles.ListObjects(1), LibStyle).ListPages
        Dim imglistempty As New ImageList
        imglistempty.ImageSize = New Drawing.Size(100, 100)
        imglistempty.ColorDepth = ColorDepth.Depth24Bit
        Dim curlibpage As LibPage = pag(1)
        If System.IO.File.Exists(curlibpage.Thumbnail) Then
            imglistempty.Images.Add(curlibpage.Filename, Image.FromFile(curlibpage.Thumbnail.Replace("\", IO.Path.DirectorySeparatorChar)))
        Else
            ' For a missing thumbnail, "~tn_Empty.gif" in its path is swapped for "notfound.bmp";
            ' for any other thumbnail name the path is unchanged and FromFile fails.
            Dim strnotfound As String = curlibpage.Thumbnail.Replace("~tn_Empty.gif", "notfound.bmp")
            imglistempty.Images.Add(curlibpage.Filename, Image.FromFile(strnotfound.Replace("\", IO.Path.DirectorySeparatorChar)))
        End If

        ListViewThemeEmpty.View = View.LargeIcon
        ListViewThemeEmpty.Items.Clear()
        ListViewThemeEmpty.LargeImageList = imglistempty
        curItem = New ListViewItem(Convert.ToString(0))
        curItem.Text = ""
        curItem.ImageIndex = 0
        ListViewThemeEmpty.Items.Add(curItem)
    End Sub

    ''' <summary>
    ''' Builds a page name that does not clash in the chosen folder. The selected page's text is
    ''' used, or "page" when none is selected. Mid(..., 3) strips ".\" from the folder entry. If
    ''' "Home.pag" exists, Home2, Home3 and so on are tried: with Home and Home2 present the result
    ''' is "Home3".
    ''' </summary>
    Private Function GetGenaratedPageName() As String
        Dim extfilename As String
        extfilename = "page"
        If Me.ListViewPage.SelectedItems.Count = 1 Then
            extfilename = Me.ListViewPage.SelectedItems(0).Text
            Dim dpos As Integer = extfilename.IndexOf("(")
            ' Substring(0, dpos - 1) also drops the character before "(": "Home (wide)" gives
            ' "Home". A "(" at position 0 is left alone.
            If dpos > 0 Then extfilename = extfilename.Substring(0, dpos - 1)
        End If
        Dim filename As String = AppCtx.Kernel.ScnPath & Mid(cboFolders.Text, 3) & "\" & extfilename & ".pag"
        If System.IO.File.Exists(filename) Then
            Dim iextension As Integer = 2
            While System.IO.File.Exists(AppCtx.Kernel.ScnPath & Mid(cboFolders.Text, 3) & "\" & extfilename & iextension & ".pag")
                iextension = iextension + 1
            End While
            extfilename = extfilename & iextension
        End If

        Return extfilename
    End Function

    ''' <summary>
    ''' Keeps an existing name while the page list is being refilled. The file name passes through
    ''' ValidateNameForFTP, while the title keeps the unvalidated text.
    ''' </summary>
    Private Sub GeneratePageName()
        If TextPageName.Text <> "" And m_DontDrawListView Then Exit Sub
        Dim extfilename = GetGenaratedPageName()
        Me.TextPageName.Text = PathUtilities.ValidateNameForFTP("", extfilename)
        Me.TextTitle.Text = extfilename
    End Sub

#End Region
#Region "Private Events"
    ''' <summary>
    ''' Name uniqueness is checked per folder, so a folder change needs a new name.
    ''' </summary>
    Private Sub cboFolders_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFolders.SelectedIndexChanged
        GeneratePageName()
    End Sub

    ''' <summary>
    ''' Moves one tab forward. In the new-project flow Next is disabled once the page tab is
    ''' reached; otherwise TabControl_SelectedIndexChanged sets the buttons for the new tab.
    ''' </summary>
    Private Sub ButNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButNext.Click
        Select Case TabControl.SelectedIndex
            Case 0
                TabControl.SelectedIndex = 1
                If m_calledFromNewProject Then
                    ButPrevious.Enabled = True
                    ButNext.Enabled = False
                End If
            Case 1
                TabControl.SelectedIndex = 2
                If m_calledFromNewProject Then
                    ButNext.Enabled = False
                End If
            Case 2
                TabControl.SelectedIndex = 3
                If m_calledFromNewProject Then
                    ButNext.Enabled = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Moves one tab back; in the new-project flow Next is enabled again and Previous is disabled
    ''' on the first tab.
    ''' </summary>
    Private Sub ButPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButPrevious.Click
        Select Case TabControl.SelectedIndex
            Case 3
                TabControl.SelectedIndex = 2
                If m_calledFromNewProject Then
                    ButPrevious.Enabled = True
                    ButNext.Enabled = True
                End If
            Case 2
                TabControl.SelectedIndex = 1
                If m_calledFromNewProject Then
                    ButPrevious.Enabled = True
                    ButNext.Enabled = True
                End If
            Case 1
                TabControl.SelectedIndex = 0
                If m_calledFromNewProject Then
                    ButPrevious.Enabled = False
                    ButNext.Enabled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds the preview: generates the chosen page into a fresh temporary folder, starts a second
    ''' kernel on PanelPreview, applies the style's TagH values, loads the page and sizes the panel
    ''' to it. The previous preview is destroyed first, so one kernel and one folder exist at a
    ''' time.
    ''' </summary>
    Private Sub CreatePreview()
        Me.Cursor = Cursors.WaitCursor
        Me.Update()

        Dim generateWaitingDialog As New FormGeneratePage
        generateWaitingDialog.Show()
        generateWaitingDialog.Update()

        DestroyPreview()

        Dim prefix As String = System.IO.Path.GetTempPath & "DALSATIX Web Creator\"
        System.IO.Directory.CreateDirectory(prefix)
        Dim workstr As String, strfilename As String
        ' Uses the first folder among tmp1 to tmp1000 under the temp prefix that does not exist
        ' yet; if all exist, m_pathpreview ends as tmp1000.
        For i As Integer = 1 To 1000
            Try
                m_pathpreview = prefix & "tmp" & i & "\"
                If Not System.IO.Directory.Exists(m_pathpreview) Then
                    System.IO.Directory.CreateDirectory(m_pathpreview)
                    Exit For
                End If
            Catch ex As Exception

            End Try
        Next

        ' The shared kernel's ScnPath is redirected so CreatePage writes into the preview folder;
        ' the Finally restores it even when page creation throws.
        workstr = AppCtx.Kernel.ScnPath
        AppCtx.Kernel.ScnPath = m_pathpreview
        Try
            AppCtx.Kernel.SetupjQTempDir()
            strfilename = CreatePage()
        Finally
            AppCtx.Kernel.ScnPath = workstr
        End Try
        ' For an existing project its palette files are copied into the preview folder, skipping
        ' identical ones.
        If Not bNewProject Then CopyPalettes(AppCtx.Kernel.ScnPath, m_pathpreview)

        m_kernelPreview = New LMHypKernelWrp11.CLMKernel
        ' The kernel is bound to the panel's window handle; the mobile flag is passed as CInt of a
        ' Boolean, which is -1 for True and 0 for False.
        m_kernelPreview.Initialise(PanelPreview.Handle, "", "", Application.ExecutablePath, "", "", "", 0, CInt(Context.CoreCtx.IsMobile), Nothing, 0)
        ' Lets LMPanel forward focus to the preview kernel.
        PanelPreview.m_kernel = m_kernelPreview

        Dim curlibstyle As LibStyle = GetCurrentStyle()
        ' Scans the style template for the first "TagH {" line; the next six lines are values 1 to
        ' 6, and a "NULL" leaves that value unset.
        Dim tr As New StreamReader(curlibstyle.Filename, System.Text.Encoding.UTF8)
        Do Until tr.EndOfStream
            If tr.ReadLine.TrimEnd() = "TagH {" Then

                Dim Value1 As String = tr.ReadLine.TrimEnd()
                Dim Value2 As String = tr.ReadLine.TrimEnd()
                Dim Value3 As String = tr.ReadLine.TrimEnd()
                Dim Value4 As String = tr.ReadLine.TrimEnd()
                Dim Value5 As String = tr.ReadLine.TrimEnd()
                Dim Value6 As String = tr.ReadLine.TrimEnd()

                If Value1 <> "NULL" Then m_kernelPreview.SetGlobalHn(1, Value1)
                If Value2 <> "NULL" Then m_kernelPreview.SetGlobalHn(2, Value2)
                If Value3 <> "NULL" Then m_kernelPreview.SetGlobalHn(3, Value3)
                If Value4 <> "NULL" Then m_kernelPreview.SetGlobalHn(4, Value4)
                If Value5 <> "NULL" Then m_kernelPreview.SetGlobalHn(5, Value5)
                If Value6 <> "NULL" Then m_kernelPreview.SetGlobalHn(6, Value6)

                Exit Do
            End If
        Loop
        tr.Close()

        m_kernelPreview.ScnPath = m_pathpreview
        m_kernelPreview.SetSilent(-1)
        m_kernelPreview.LoadFile(strfilename)
        Dim rw As Integer, rh As Integer
        ' The panel is the page size plus 4 pixels each way: an 800 by 600 page gives an 804 by
        ' 604 panel.
        m_kernelPreview.GetWH(rw, rh)
        Me.PanelPreview.Width = rw + 4
        Me.PanelPreview.Height = rh + 4
        m_kernelPreview.SetExtent(0, 0, rw, rh)

        Me.PanelPreview.Refresh()
        ' The palette control works on the preview kernel, which is why SavePalette and
        ' SavePaletteToPage need a preview.
        UcPalette1.Init(m_kernelPreview)

        generateWaitingDialog.Close()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Tears down in order: palette control, kernel events, selection, kernel, then the temporary
    ''' folder with its contents. Any failure is absorbed, and m_pathpreview is cleared either way,
    ''' so a folder left behind is not deleted later.
    ''' </summary>
    Private Sub DestroyPreview()
        If m_kernelPreview IsNot Nothing Then
            Try
                UcPalette1.Clean()
                m_kernelPreview.DeactivateEvent()
                m_kernelPreview.UnSelectAll()
                m_kernelPreview.Dispose()
                m_kernelPreview = Nothing
                System.IO.Directory.Delete(m_pathpreview, True)
            Catch ex As Exception

            End Try
            m_pathpreview = ""
        End If
    End Sub

    ''' <summary>
    ''' Saves the preview's template colours under the palette name typed in the palette control;
    ''' does nothing without a preview.
    ''' </summary>
    Public Sub SavePalette()
        If m_kernelPreview Is Nothing Then Exit Sub
        m_kernelPreview.SaveTemplateColors(UcPalette1.txtPaletteName.Text)
    End Sub

    ''' <summary>
    ''' Copies changed palette files from the preview folder back into the project folder; needs a
    ''' live preview.
    ''' </summary>
    Public Sub CopyPalettes()
        If m_kernelPreview Is Nothing Then Exit Sub
        If m_pathpreview = "" Then Exit Sub
        CopyPalettes(m_pathpreview, AppCtx.Kernel.ScnPath)
    End Sub

    ''' <summary>
    ''' Rewrites a page file so the line after "MASKCOLOR {" names the current palette as ".\" plus
    ''' the part of the palette name after its last backslash: "Palettes\Blue" becomes ".\Blue".
    ''' Other lines are copied with trailing spaces removed. The result goes to a "tmp" sibling that
    ''' then replaces the original.
    ''' </summary>
    Public Sub SavePaletteToPage(ByVal pagename As String)
        If m_kernelPreview Is Nothing Then Exit Sub

        Dim trd As New StreamReader(pagename, System.Text.Encoding.UTF8)
        Dim twr As New StreamWriter(pagename & "tmp", False, System.Text.Encoding.UTF8)
        While Not trd.EndOfStream
            Dim line As String = trd.ReadLine.TrimEnd
            If line = "MASKCOLOR {" Then
                Dim key As String
                twr.WriteLine(line)
                line = trd.ReadLine.Trim
                key = UcPalette1.txtPaletteName.Text
                Dim i As Integer = InStrRev(key, "\")
                If i > 0 Then
                    key = Mid(key, i + 1)
                    key = key.Trim()
                End If
                twr.WriteLine(".\" & key)
            Else
                twr.WriteLine(line)
            End If

        End While
        trd.Close()
        twr.Close()

        ' The original is deleted and the temporary file renamed only after both streams are
        ' closed and their files released.
        Kill(pagename)
        Rename(pagename & "tmp", pagename)

    End Sub

    ''' <summary>
    ''' Copies each *.LMPAL from src to dst unless dst already holds a file with the same lines. dst
    ''' is joined directly with the file name, so it must end with a separator. Any error stops the
    ''' remaining copies silently.
    ''' </summary>
    Private Sub CopyPalettes(ByVal src As String, ByVal dst As String)
        Try
            Dim descfile As String
            For Each descfile In System.IO.Directory.GetFiles(src, "*.LMPAL")
                Dim trd1 As StreamReader, trd2 As StreamReader
                Dim line1 As String, line2 As String
                Dim dofile As Boolean = True
                Dim fin As System.IO.FileInfo = New System.IO.FileInfo(descfile)
                Dim newfile As String = dst & fin.Name
                If System.IO.File.Exists(descfile) And System.IO.File.Exists(newfile) Then
                    trd1 = New StreamReader(descfile, System.Text.Encoding.Default)
                    trd2 = New StreamReader(newfile, System.Text.Encoding.Default)
                    ' Both files end together means identical and the copy is skipped; one file
                    ' ending first or two differing lines leaves dofile True. "a,b" against "a,b"
                    ' copies nothing; "a" against "a,c" copies the file.
                    Do
                        If trd1.EndOfStream And trd2.EndOfStream Then
                            trd1.Close()
                            trd2.Close()
                            dofile = False
                            Exit Do
                        End If
                        If trd1.EndOfStream OrElse trd2.EndOfStream Then Exit Do
                        line1 = trd1.ReadLine()
                        line2 = trd2.ReadLine()
                    Loop While line1 = line2
                    trd1.Close()
                    trd2.Close()
                End If
                If dofile Then
                    ' FileCopy overwrites the existing target.
                    FileCopy(descfile, dst & fin.Name)
                End If
            Next
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Sets labels, button states and list visibility for the newly selected tab. Entering the page
    ''' tab refills the page list, entering the theme tab chooses which theme list is shown, and
    ''' entering the colour tab builds the preview.
    ''' </summary>
    Private Sub TabControl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl.SelectedIndexChanged

        If TabControl.SelectedTab Is TabStyle Then
            LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP1")
            LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP1b")

            ButPrevious.Enabled = False
            ButNext.Enabled = True

            ' Shows and enables only the list matching the checked radio; the Enabled flag is what
            ' GetCurrentStyle reads.
            If Me.RadioStyleV7.Checked Then
                ListViewStyleV7.Visible = True
                ListViewStyleV7.Enabled = True
                ListViewStyleV6.Visible = False
                ListViewStyleV6.Enabled = False
                ListViewStyleV5.Visible = False
                ListViewStyleV5.Enabled = False
                ListViewStyleVx.Visible = False
                ListViewStyleVx.Enabled = False
            ElseIf Me.RadioStyleV6.Checked Then
                ListViewStyleV7.Visible = False
                ListViewStyleV7.Enabled = False
                ListViewStyleV6.Visible = True
                ListViewStyleV6.Enabled = True
                ListViewStyleV5.Visible = False
                ListViewStyleV5.Enabled = False
                ListViewStyleVx.Visible = False
                ListViewStyleVx.Enabled = False
            ElseIf Me.RadioStyleV5.Checked Then
                ListViewStyleV7.Visible = False
                ListViewStyleV7.Enabled = False
                ListViewStyleV6.Visible = False
                ListViewStyleV6.Enabled = False
                ListViewStyleV5.Visible = True
                ListViewStyleV5.Enabled = True
                ListViewStyleVx.Visible = False
                ListViewStyleVx.Enabled = False
            Else
                ListViewStyleV7.Visible = False
                ListViewStyleV7.Enabled = False
                ListViewStyleV6.Visible = False
                ListViewStyleV6.Enabled = False
                ListViewStyleV5.Visible = False
                ListViewStyleV5.Enabled = False
                ListViewStyleVx.Visible = True
                ListViewStyleVx.Enabled = True
            End If

        ElseIf TabControl.SelectedTab Is TabPage Then
            If m_calledFromNewProject Then
                ButNext.Enabled = False
                ButPrevious.Enabled = True
            Else
                ButPrevious.Enabled = True
                ' Next is offered only when more than the style and page tabs are present.
                ButNext.Enabled = TabControl.TabCount > 2
            End If
            LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP2")
            If bNewProject Then
                LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP2b")
            Else
                LabelStep2.Text = ""
            End If

            FillListViewPage()

        ElseIf TabControl.SelectedTab Is TabTheme Then
            LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP3")
            LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP3b")
            ButPrevious.Enabled = True
            ButNext.Enabled = True
            ' Themes are offered only for a V5 style whose selected page is not the first (index
            ' 0); every other case shows the single empty list with both theme radios disabled.
            If ListViewStyleV7.Enabled Then
                Me.ListViewThemeColorFix.Visible = False
                Me.ListViewThemeAbstract.Visible = False
                Me.ListViewThemeEmpty.Visible = True
                Me.RadioThemeColorFix.Enabled = False
                Me.RadioThemeAbstract.Enabled = False
            ElseIf ListViewStyleV6.Enabled Then
                Me.ListViewThemeColorFix.Visible = False
                Me.ListViewThemeAbstract.Visible = False
                Me.ListViewThemeEmpty.Visible = True
                Me.RadioThemeColorFix.Enabled = False
                Me.RadioThemeAbstract.Enabled = False
            ElseIf (ListViewStyleV5.Enabled = True And Me.GetCurrentPageIndex > 0) Then
                Me.RadioThemeColorFix.Enabled = True
                Me.RadioThemeAbstract.Enabled = True
                If Me.RadioThemeColorFix.Checked Then
                    Me.ListViewThemeColorFix.Visible = True
                    Me.ListViewThemeAbstract.Visible = False
                Else
                    Me.ListViewThemeColorFix.Visible = False
                    Me.ListViewThemeAbstract.Visible = True
                End If

                Me.ListViewThemeEmpty.Visible = False
            Else
                Me.ListViewThemeColorFix.Visible = False
                Me.ListViewThemeAbstract.Visible = False
                Me.ListViewThemeEmpty.Visible = True
                Me.RadioThemeColorFix.Enabled = False
                Me.RadioThemeAbstract.Enabled = False

            End If
        ElseIf TabControl.SelectedTab Is TabColor Then
            LabelStep.Text = m_ResMan.GetString("RES_LABELSTEP4")
            LabelStep2.Text = m_ResMan.GetString("RES_LABELSTEP4b")
            ButPrevious.Enabled = True
            ButNext.Enabled = False
            If Not m_calledFromNewProject Then ButFinish.Enabled = True
            CreatePreview()
        End If
        ' When neither new-project flag is set, Finish is enabled on every tab.
        If Not (bNewProject Or m_calledFromNewProject) Then ButFinish.Enabled = True

    End Sub

    ''' <summary>
    ''' Owner draw shared by all eight list views. The image is centred and drawn square, width by
    ''' width, 2 pixels below the item top; a selected item is then covered with the highlight
    ''' colour at alpha 150 and its text uses the highlight text brush. Text up to 96 pixels wide is
    ''' one centred line under the image; longer text is split at " - " or " – " into two lines.
    ''' </summary>
    Private Sub ListViewDraw_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles ListViewThemeColorFix.DrawItem, ListViewThemeAbstract.DrawItem, ListViewStyleV7.DrawItem, ListViewStyleV6.DrawItem, ListViewStyleV5.DrawItem, ListViewStyleVx.DrawItem, ListViewThemeEmpty.DrawItem, ListViewPage.DrawItem
        ' Skips drawing while FillListViewPage repopulates the page list.
        If m_DontDrawListView Then Exit Sub


        Dim graph As Graphics, img As Image, item As ListViewItem
        Dim brushfont As Brush, fsize As SizeF
        Dim str1 As String, str2 As String

        graph = e.Graphics
        item = e.Item

        img = item.ImageList.Images(item.ImageIndex)

        graph.DrawImage(img, e.Bounds.X + CInt((e.Bounds.Width - img.Width) / 2), e.Bounds.Y + 2, img.Width, img.Width)

        If item.Selected Then
            brushfont = SystemBrushes.HighlightText
            Dim selectionBrush As System.Drawing.SolidBrush
            Dim transparentSelectionColor As Color = Color.FromArgb(150, SystemColors.Highlight.R, SystemColors.Highlight.G, SystemColors.Highlight.B)
            selectionBrush = New System.Drawing.SolidBrush(transparentSelectionColor)
            graph.FillRectangle(selectionBrush, e.Bounds)
            selectionBrush.Dispose()
        Else
            brushfont = SystemBrushes.WindowText
        End If
        fsize = graph.MeasureString(item.Text, item.Font)

        If fsize.Width <= 96 Then
            Dim ytext As Integer
            ytext = img.Height + 3
            graph.DrawString(item.Text, item.Font, brushfont, e.Bounds.X + CInt((e.Bounds.Width - fsize.Width) / 2) + 3, e.Bounds.Y + ytext)
            Exit Sub
        End If

        ' InStr gives the 1-based position of the three-character separator: for "Classic - Blue
        ' sky" i is 8, str1 is "Classic" and str2 is "Blue sky".
        Dim i As Integer = InStr(item.Text, " - ")
        If i = 0 Then
            i = InStr(item.Text, " – ")
        End If
        If i > 0 Then
            str1 = Mid(item.Text, 1, i - 1)
            str2 = Mid(item.Text, i + 3)
            fsize = graph.MeasureString(str2, item.Font)
            ' The second part is shortened one character at a time, starting one character short,
            ' until it plus "..." fits in the item width minus 10.
            If fsize.Width > (e.Bounds.Width - 10) Then
                Dim tmp As String = Mid(str2, 1, str2.Length - 1)
                While graph.MeasureString(tmp & "...", item.Font).Width > (e.Bounds.Width - 10)
                    tmp = Mid(tmp, 1, tmp.Length - 1)
                End While
                str2 = tmp & "..."
            End If
        Else
            str1 = item.Text
            str2 = ""
        End If
        Dim ypos As Integer
        If str1 <> "" And str2 <> "" Then
            ' Two-line text starts 15 pixels above the image's bottom edge, overlapping the
            ' picture; the second line follows at the first line's height plus 3.
            ypos = img.Height - 15
            fsize = graph.MeasureString(str1, item.Font)
            graph.DrawString(str1, item.Font, brushfont, e.Bounds.X + CInt((e.Bounds.Width - fsize.Width) / 2) + 3, e.Bounds.Y + ypos)
            ypos = ypos + CInt(fsize.Height + 3)
            fsize = graph.MeasureString(str2, item.Font)
            graph.DrawString(str2, item.Font, brushfont, e.Bounds.X + CInt((e.Bounds.Width - fsize.Width) / 2) + 3, e.Bounds.Y + ypos)
            Exit Sub
        End If

        ' Long text without a separator is drawn as a single line and is not shortened.
        ypos = img.Height + 3
        fsize = graph.MeasureString(str1, item.Font)
        graph.DrawString(str1, item.Font, brushfont, e.Bounds.X + CInt((e.Bounds.Width - fsize.Width) / 2) + 3, e.Bounds.Y + ypos)


    End Sub

    ''' <summary>
    ''' Records the chosen page on the current style; ImageIndex equals the page's position in
    ''' ListPages, as FillListViewPage sets it.
    ''' </summary>
    Private Sub ListViewPage_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewPage.ItemSelectionChanged
        Dim curstyle As LibStyle
        curstyle = GetCurrentStyle()
        Try
            If Me.ListViewPage.SelectedItems.Count > 0 Then
                curstyle.IndexPageSelect = Me.ListViewPage.SelectedItems(0).ImageIndex
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the style selected in the first enabled list, tried in the order V7, V6, V5, then
    ''' Vx. With nothing selected it selects item 0 and returns that, a visible side effect; an
    ''' empty list throws.
    ''' </summary>
    Public Function GetCurrentStyle() As LibStyle
        Dim listview As ListView
        If Me.ListViewStyleV7.Enabled = True Then
            listview = ListViewStyleV7
        ElseIf Me.ListViewStyleV6.Enabled Then
            listview = ListViewStyleV6
        ElseIf Me.ListViewStyleV5.Enabled Then
            listview = ListViewStyleV5
        Else
            listview = ListViewStyleVx
        End If
        If listview.SelectedItems.Count = 0 Then
            Dim curItem As ListViewItem
            curItem = listview.Items(0)
            curItem.Selected = True
            GetCurrentStyle = curItem.Tag
        Else
            GetCurrentStyle = listview.SelectedItems(0).Tag
        End If
    End Function

    ''' <summary>
    ''' 0-based index of the chosen page within the current style's ListPages.
    ''' </summary>
    Public Function GetCurrentPageIndex() As Integer
        Dim [lib] As LibStyle
        [lib] = GetCurrentStyle()
        GetCurrentPageIndex = [lib].IndexPageSelect
    End Function

    ''' <summary>
    ''' On mobile returns a blank LibTheme whose Path is Nothing. Otherwise returns the Tag of the
    ''' item chosen in the abstract list when RadioThemeAbstract is checked, else in the colour
    ''' list.
    ''' </summary>
    Public Function GetCurrentTheme() As LibTheme
        If Context.CoreCtx.IsMobile Then
            GetCurrentTheme = New LibTheme
        Else
            If Not Me.RadioThemeAbstract.Checked Then
                Dim icurTheme = GetCurrentThemeColorFixIndex()
                Dim curTheme As LibTheme = Me.ListViewThemeColorFix.Items(icurTheme).Tag
                Return curTheme
            Else
                Dim icurTheme = GetCurrentThemeAbstractIndex()
                Dim curTheme As LibTheme = Me.ListViewThemeAbstract.Items(icurTheme).Tag
                Return curTheme
            End If
        End If
    End Function

    ''' <summary>
    ''' 0-based index in the list the theme radios select; CreateSpecificPage adds 1 to build "TH"
    ''' file names.
    ''' </summary>
    Public Function GetCurrentThemeIndex() As Integer
        If Not Me.RadioThemeAbstract.Checked Then
            Return GetCurrentThemeColorFixIndex()
        Else
            Return GetCurrentThemeAbstractIndex()
        End If
    End Function

    ''' <summary>
    ''' Only a v5 style uses this list, so any other style yields 0. For a v5 style with no
    ''' selection, item 0 is selected and 0 returned.
    ''' </summary>
    Public Function GetCurrentThemeColorFixIndex() As Integer
        Dim finf As System.IO.FileInfo
        Dim curstyle As LibStyle = GetCurrentStyle()
        finf = New System.IO.FileInfo(curstyle.LibFilename)
        If finf.Name.ToLower.StartsWith("v5") Then
            If ListViewThemeColorFix.SelectedItems.Count = 0 Then
                Me.ListViewThemeColorFix.Items(0).Selected = True
                Return 0
            Else
                Return Me.ListViewThemeColorFix.SelectedItems(0).Index
            End If
        Else
            Return 0
        End If
    End Function

    Public Function GetCurrentThemeAbstractIndex() As Integer
        Dim finf As System.IO.FileInfo
        Dim curstyle As LibStyle = GetCurrentStyle()
        finf = New System.IO.FileInfo(curstyle.LibFilename)
        If finf.Name.ToLower.StartsWith("v5") Then
            If ListViewThemeAbstract.SelectedItems.Count = 0 Then
                Me.ListViewThemeAbstract.Items(0).Selected = True
                Return 0
            Else
                Return Me.ListViewThemeAbstract.SelectedItems(0).Index
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Creates one project page per template page of the current style whose file exists, each
    ''' named after its template file. An entry is Nothing where the user declined to overwrite an
    ''' existing page.
    ''' </summary>
    Public Function CreatePages() As String()
        Dim curlibstyle = Me.GetCurrentStyle()

        Dim pages As New List(Of String)
        For Each curlibPage As LibPage In curlibstyle.ListPages
            If System.IO.File.Exists(curlibPage.Filename) Then
                Dim descfile As String = (New System.IO.FileInfo(curlibPage.Filename)).Name
                pages.Add(CreateSpecificPage(curlibstyle, curlibPage, descfile))
            End If
        Next
        Return pages.ToArray
    End Function


    ''' <summary>
    ''' Creates the single chosen page. An empty name box becomes "index" for a new project;
    ''' otherwise GeneratePageName fills it and the loop reads it again.
    ''' </summary>
    Public Function CreatePage() As String
        Dim extfilename As String = cboExtention.Text
        Dim pagename As String

        Do
            pagename = Me.TextPageName.Text.Trim
            If pagename <> "" Then Exit Do
            If bNewProject Then
                pagename = "index"
                Exit Do
            Else
                GeneratePageName()
            End If
        Loop

        Dim curlibstyle = GetCurrentStyle()

        ' The index is 0-based and ListPages is a 1-based Collection, hence the + 1.
        Return CreateSpecificPage(curlibstyle, curlibstyle.ListPages(Me.GetCurrentPageIndex + 1), pagename)
    End Function

    ''' <summary>
    ''' Writes one page into the project: resolves target paths in the chosen folder, asks before
    ''' overwriting, copies the template through the kernel along with its thumbnail, localizes page
    ''' and menus, rewrites theme image references, and for v5 styles copies the theme's TH files.
    ''' Returns the page path, or Nothing when overwrite is declined.
    ''' </summary>
    Private Function CreateSpecificPage(ByVal style As LibStyle, ByVal libpage As LibPage, ByVal pagename As String) As String
        Dim trd As IO.StreamReader
        Dim lstr As String = pagename
        Dim finf As IO.FileInfo
        ' Keeps the name up to its first dot: "home.pag" gives "home".
        Dim i As Integer = InStr(lstr, ".")
        If i > 0 Then
            lstr = Mid(lstr, 1, i - 1)
            lstr = lstr.Trim()
        End If

        finf = New IO.FileInfo(libpage.Filename)

        Dim strpage As String
        Dim thumb As String
        Dim path As String
        Dim tnextension As String
        Dim toogle As Boolean

        ' Ensures ScnPath ends with a backslash before paths are appended; this changes the shared
        ' kernel setting.
        If AppCtx.Kernel.ScnPath(AppCtx.Kernel.ScnPath.Length - 1) <> "\" Then
            AppCtx.Kernel.ScnPath &= "\"
        End If

        path = ""
        tnextension = ""
        If cboFolders.SelectedIndex <> -1 Then
            ' ".\sub" gives "sub\" and ".\" gives "", the project root; doubled backslashes are
            ' collapsed and the folder is created when missing.
            path = Mid(cboFolders.Text, 3)
            If path <> "" Then
                path &= "\"
                path = path.Replace("\\", "\")
            End If
            IO.Directory.CreateDirectory(AppCtx.Kernel.ScnPath & path)

            strpage = AppCtx.Kernel.ScnPath & path & lstr & ".pag"
            thumb = AppCtx.Kernel.ScnPath & path & "~tn_" & lstr & ".png"
            ' The thumbnail extension follows the destination. It is .png only when a .png
            ' thumbnail for this name is already there, otherwise .gif. The template thumbnail
            ' with the same extension is copied below, or its .png one when it has no .gif.
            If IO.File.Exists(thumb) Then
                tnextension = ".png"
            Else
                tnextension = ".gif"
                thumb = AppCtx.Kernel.ScnPath & path & "~tn_" & lstr & ".gif"
            End If
        Else
            ' Without a folder selection the page goes to the project root.
            strpage = AppCtx.Kernel.ScnPath & lstr & ".pag"
            thumb = AppCtx.Kernel.ScnPath & "~tn_" & lstr & ".png"
            If IO.File.Exists(thumb) Then
                tnextension = ".png"
            Else
                tnextension = ".gif"
                thumb = AppCtx.Kernel.ScnPath & "~tn_" & lstr & ".gif"
            End If
        End If

        If IO.File.Exists(strpage) Then
            ' Answering No leaves the existing page untouched and returns Nothing.
            If MsgBox(m_ResMan.GetString("RES_PAGE_EXISTS"), MsgBoxStyle.YesNo, m_ResMan.GetString("RES_ERROR")) = MsgBoxResult.No Then
                Return Nothing
            End If
        End If

        AppCtx.Kernel.CreatePageFromTemplate(AppCtx.Kernel, strpage, libpage.Filename, TextTitle.Text, 1)

        Try
            ' Source thumbnail base is the template folder plus "~tn_" plus the template name
            ' without its extension: "Pages\home.pag" gives "Pages\~tn_home". A copy failure, for
            ' example when the target thumbnail already exists, is ignored.
            Dim srcthumb As String = finf.DirectoryName & "\" & "~tn_" & Mid(finf.Name, 1, Len(finf.Name) - Len(finf.Extension))
            If tnextension = ".gif" AndAlso Not IO.File.Exists(srcthumb & ".gif") AndAlso IO.File.Exists(srcthumb & ".png") Then
                tnextension = ".png"
                thumb = thumb.Substring(0, thumb.Length - 4) & ".png"
            End If
            IO.File.Copy(srcthumb & tnextension, thumb)
        Catch ex As Exception

        End Try

        ' The language combo must have a selection; its key picks the target language for the page
        ' and for every *.MNU under the project folder.
        Dim lang As String = DirectCast(Me.cboLanguage.SelectedItem, LangItem).m_lang
        Select Case lang
            Case "Dutch"
                m_localizer.LocalizeFile(strpage, ClassLocalizeProject.LM_LANG.DUTCH)
                m_localizer.LocalizeBranch(AppCtx.Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.DUTCH)
            Case "English"
                m_localizer.LocalizeFile(strpage, ClassLocalizeProject.LM_LANG.ENGLISH)
                m_localizer.LocalizeBranch(AppCtx.Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.ENGLISH)
            Case "French"
                m_localizer.LocalizeFile(strpage, ClassLocalizeProject.LM_LANG.FRENCH)
                m_localizer.LocalizeBranch(AppCtx.Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.FRENCH)
            Case "German"
                m_localizer.LocalizeFile(strpage, ClassLocalizeProject.LM_LANG.GERMAN)
                m_localizer.LocalizeBranch(AppCtx.Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.GERMAN)
            Case "Spanish"
                m_localizer.LocalizeFile(strpage, ClassLocalizeProject.LM_LANG.SPANISH)
                m_localizer.LocalizeBranch(AppCtx.Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.SPANISH)
            Case "Vietnamese"
                m_localizer.LocalizeFile(strpage, ClassLocalizeProject.LM_LANG.VIETNAMESE)
                m_localizer.LocalizeBranch(AppCtx.Kernel.ScnPath, "*.MNU", ClassLocalizeProject.LM_LANG.VIETNAMESE)
        End Select

        ' toogle is True when the abstract theme radio is checked.
        toogle = True
        If RadioThemeAbstract.Checked = False Then toogle = False

        trd = New System.IO.StreamReader(strpage, System.Text.Encoding.UTF8)
        Dim str As String, lstrdone As String = String.Empty
        Dim asubstitute As String
        asubstitute = ""
        ' In a subfolder the extra "." turns ".\" into "..\", so image paths lead back to the
        ' project's Images folder.
        If path <> "" Then asubstitute = "."

        Try
        While Not trd.EndOfStream
            str = trd.ReadLine()
            ' A colour theme only rewrites ".\TH1" on that line: with theme index 2 it becomes
            ' ".\Images\TH3", or "..\Images\TH3" in a subfolder.
            If InStr(str, ".\TH") Then
                If toogle = False Then
                    lstrdone = lstrdone & Replace(str, ".\TH1", asubstitute & ".\Images\TH" & (GetCurrentThemeIndex() + 1).ToString, 1, -1, vbBinaryCompare) & vbCrLf
                Else
                    ' The abstract branch drops the next two lines, cuts the previous output at
                    ' its last "1" and puts "2" there, then replaces this line by five lines
                    ' naming the theme's "a" and "b" .msk images. The character after the last
                    ' "_IMG" must be a digit for CInt: for "..._IMG3..." with theme index 0 the
                    ' masks are ".\Images\TH1_IMG3a.msk" and ".\Images\TH1_IMG3b.msk".
                    Dim str2 As String
                    str2 = ""
                    Dim tmps As String
                    tmps = trd.ReadLine()
                    tmps = trd.ReadLine()

                    Dim ixpos As Integer = InStrRev(lstrdone, "1")
                    lstrdone = Mid(lstrdone, 1, ixpos - 1) & "2" & vbCrLf
                    ixpos = InStrRev(str, "_IMG")
                    str2 = Mid(str, ixpos + 4, 1)
                    Dim ixposi As Integer = CInt(str2)
                    str2 = asubstitute & ".\Images\TH" & (GetCurrentThemeIndex() + 1).ToString & "_IMG" & ixposi.ToString & "a.msk" & vbCrLf
                    str2 = str2 & "ARGB:00FFFFFF" & vbCrLf
                    str2 = str2 & asubstitute & ".\Images\TH" & (GetCurrentThemeIndex() + 1).ToString & "_IMG" & ixposi.ToString & "b.msk" & vbCrLf
                    str2 = str2 & "ARGB:80DDDDDD" & vbCrLf
                    str2 = str2 & "Value:127" & vbCrLf
                    lstrdone = lstrdone & str2
                End If
            ElseIf str = "PAGE {" And Context.CoreCtx.IsMobile Then
                lstrdone = lstrdone & str & vbCrLf
                str = trd.ReadLine()
                lstrdone = lstrdone & str & vbCrLf
                str = trd.ReadLine()
                Dim tmp() As Char
                tmp = str.ToCharArray
                tmp(20) = "3"c
                tmp(21) = "2"c
                tmp(22) = "0"c
                tmp(23) = "."c
                tmp(24) = "0"c
                tmp(25) = "0"c
                str = New String(tmp)
                lstrdone = lstrdone & str & vbCrLf
            Else
                lstrdone = lstrdone & str & vbCrLf
            End If
        End While
        Finally
            trd.Close()
        End Try
        ' The whole rewritten text replaces the page file.
        Dim trw As System.IO.StreamWriter
        trw = New System.IO.StreamWriter(strpage, False, System.Text.Encoding.UTF8)
        trw.Write(lstrdone)
        trw.Close()

        ' Styles built by SetForSpecificNewPage have no library file, so no theme files are copied
        ' for them.
        If String.IsNullOrEmpty(style.LibFilename) Then Return strpage

        finf = New System.IO.FileInfo(style.LibFilename)

        If finf.Name.ToLower.StartsWith("v5") Then
            Dim curTheme As LibTheme, file As String, pattern, patterns() As String
            Try
                curTheme = Me.GetCurrentTheme()
                ' Copies files named "TH" plus the 1-based theme index, e.g. "TH2*", from the
                ' theme folder into the project's Images folder, skipping ones already there;
                ' errors in this step are ignored.
                pattern = "TH" + (GetCurrentThemeIndex() + 1).ToString + "*"
                patterns = System.IO.Directory.GetFiles(curTheme.Path, pattern)
                For Each file In patterns
                    finf = New System.IO.FileInfo(file)
                    If Not (New IO.FileInfo(AppCtx.Kernel.ScnPath & "Images\" & finf.Name)).Exists Then
                        System.IO.Directory.CreateDirectory(AppCtx.Kernel.ScnPath & "Images\")
                        FileCopy(file, AppCtx.Kernel.ScnPath & "Images\" & finf.Name)
                    End If
                Next
            Catch
            End Try

            ' Then deletes files matching "TH1*" from the page's own folder, reporting each
            ' failure in a message box.
            pattern = "TH1*"
            patterns = System.IO.Directory.GetFiles(AppCtx.Kernel.ScnPath & path, pattern)
            For Each file In patterns
                Try
                    IO.File.Delete(file)
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            Next

        End If
        Return strpage
    End Function

    Private Sub ButFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButFinish.Click
        RaiseEvent FinishClick(sender, e)
    End Sub

    ''' <summary>
    ''' Adjusts buttons and tabs while the style tab is showing. enabled is False for a V7 style or
    ''' a new project. In new-project mode that hides Previous and Next, shows Create instead of
    ''' Finish unless opened from the new-project flow, and shrinks the tab headers to fixed flat
    ''' one-pixel buttons. Otherwise the theme and colour tabs are removed for V7 and added back for
    ''' other styles.
    ''' </summary>
    Public Sub enablePageSelectionButtons()
        Dim enabled As Boolean = Not (RadioStyleV7.Checked Or bNewProject)

        If TabControl.SelectedTab Is TabStyle Then
            If bNewProject Then
                ButPrevious.Visible = enabled
                ButNext.Visible = enabled
                If Not m_calledFromNewProject Then
                    ButFinish.Visible = enabled
                    BtnCreate.Visible = Not enabled
                End If
                If enabled Then
                    TabControl.Appearance = TabAppearance.Normal
                    TabControl.ItemSize = New System.Drawing.Size(0, 0)
                    TabControl.SizeMode = Windows.Forms.TabSizeMode.Normal
                Else
                    TabControl.Appearance = TabAppearance.FlatButtons
                    TabControl.ItemSize = New System.Drawing.Size(0, 1)
                    TabControl.SizeMode = Windows.Forms.TabSizeMode.Fixed
                End If
            Else
                If enabled AndAlso Not AllTabControlsAreVisible() Then
                    TabControl.Controls.Add(TabTheme)
                    TabControl.Controls.Add(TabColor)
                ElseIf Not enabled AndAlso AllTabControlsAreVisible() Then
                    TabControl.Controls.Remove(TabTheme)
                    TabControl.Controls.Remove(TabColor)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Four pages means both the theme and colour tabs are present.
    ''' </summary>
    Private Function AllTabControlsAreVisible() As Boolean
        Return TabControl.Controls.Count = 4
    End Function

    ''' <summary>
    ''' Asks for a folder name, removes backslashes from it, creates the folder under the project
    ''' and selects it, which regenerates the page name.
    ''' </summary>
    Private Sub butNewFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butNewFolder.Click
        Dim folder As New FormNewPageFolder
        Dim txt As String
        folder.ShowDialog()
        If folder.DialogResult = DialogResult.OK Then
            txt = folder.TextBox1.Text.Replace("\", "")
            Me.cboFolders.Items.Add(".\" & txt)
            System.IO.Directory.CreateDirectory(AppCtx.Kernel.ScnPath & txt)
            cboFolders.SelectedIndex = cboFolders.Items.Count - 1
        End If

    End Sub

    ''' <summary>
    ''' Only switches which theme list is visible; the radio state itself is read later by
    ''' GetCurrentTheme and CreateSpecificPage.
    ''' </summary>
    Private Sub RadioThemeColorFix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioThemeColorFix.CheckedChanged
        Me.ListViewThemeColorFix.Visible = True
        Me.ListViewThemeAbstract.Visible = False
    End Sub

    Private Sub RadioThemeAbstract_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioThemeAbstract.CheckedChanged
        Me.ListViewThemeColorFix.Visible = False
        Me.ListViewThemeAbstract.Visible = True
    End Sub

    ''' <summary>
    ''' Each style radio handler shows and enables only its own list, then re-evaluates buttons and
    ''' tabs; GetCurrentStyle depends on these Enabled flags. The handlers do not test Checked, so
    ''' they also run for the radio being cleared.
    ''' </summary>
    Private Sub RadioStyleV7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioStyleV7.CheckedChanged
        Me.ListViewStyleV7.Visible = True
        Me.ListViewStyleV7.Enabled = True
        Me.ListViewStyleV6.Visible = False
        Me.ListViewStyleV6.Enabled = False
        Me.ListViewStyleV5.Visible = False
        Me.ListViewStyleV5.Enabled = False
        Me.ListViewStyleVx.Visible = False
        Me.ListViewStyleVx.Enabled = False
        Me.enablePageSelectionButtons()
    End Sub

    Private Sub RadioStyleV6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioStyleV6.CheckedChanged
        Me.ListViewStyleV7.Visible = False
        Me.ListViewStyleV7.Enabled = False
        Me.ListViewStyleV6.Visible = True
        Me.ListViewStyleV6.Enabled = True
        Me.ListViewStyleV5.Visible = False
        Me.ListViewStyleV5.Enabled = False
        Me.ListViewStyleVx.Visible = False
        Me.ListViewStyleVx.Enabled = False
        Me.enablePageSelectionButtons()
    End Sub

    Private Sub RadioStyleV5_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioStyleV5.CheckedChanged
        Me.ListViewStyleV7.Visible = False
        Me.ListViewStyleV7.Enabled = False
        Me.ListViewStyleV6.Visible = False
        Me.ListViewStyleV6.Enabled = False
        Me.ListViewStyleV5.Visible = True
        Me.ListViewStyleV5.Enabled = True
        Me.ListViewStyleVx.Visible = False
        Me.ListViewStyleVx.Enabled = False
        Me.enablePageSelectionButtons()
    End Sub


    Private Sub RadioStyleVx_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioStyleVx.CheckedChanged
        Me.ListViewStyleV7.Visible = False
        Me.ListViewStyleV7.Enabled = False
        Me.ListViewStyleV6.Visible = False
        Me.ListViewStyleV6.Enabled = False
        Me.ListViewStyleV5.Visible = False
        Me.ListViewStyleV5.Enabled = False
        Me.ListViewStyleVx.Visible = True
        Me.ListViewStyleVx.Enabled = True
        Me.enablePageSelectionButtons()
    End Sub

    ''' <summary>
    ''' Skips the event raised with no selection and regenerates the name from the newly selected
    ''' page.
    ''' </summary>
    Private Sub ListViewPage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewPage.SelectedIndexChanged
        If Me.ListViewPage.SelectedItems.Count = 0 Then Exit Sub
        GeneratePageName()
    End Sub


    ''' <summary>
    ''' Follows the same path as the visible button: Next when usable, otherwise Create, otherwise
    ''' Finish.
    ''' </summary>
    Private Sub ListViewStyle_DoubleClick(sender As Object, e As EventArgs) Handles ListViewStyleV7.DoubleClick, ListViewStyleV6.DoubleClick, ListViewStyleV5.DoubleClick, ListViewStyleVx.DoubleClick, ListViewThemeColorFix.DoubleClick, ListViewThemeAbstract.DoubleClick, ListViewThemeEmpty.DoubleClick, ListViewPage.DoubleClick
        'Action for the double click (to create a new page)
        If ButNext.Visible And ButNext.Enabled Then
            ButNext_Click(Nothing, Nothing)
        ElseIf BtnCreate.Visible Then
            BtnCreate_Click(Nothing, Nothing)
        Else
            RaiseEvent FinishClick(Nothing, Nothing)
        End If


    End Sub

    Private Sub BtnCreate_Click(sender As Object, e As EventArgs) Handles BtnCreate.Click
        If Me.ListViewStyleV7.Items(0).Selected Then        'This is when the WC style is selected. The page selection wizard will not be shown. Also when NO PAGE is selected (first item).
            RaiseEvent FinishClick(sender, e)
        Else
            ' Any other selection raises GenerateClick for the host to handle.
            RaiseEvent GenerateClick(sender, e)
        End If
    End Sub

#End Region

End Class
