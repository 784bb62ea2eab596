Imports System.IO
Imports System.Reflection
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The host-level screens: new page and project wizards, template creator, web-service account, COM helpers.</summary>
Public Class WizardsTests
    Inherits PageFixture

    ''' <summary>
    ''' This runs after PageFixture's constructor, so m_kernel already exists; every wizard test
    ''' starts with this projects path and an invalid license.
    ''' </summary>
    Public Sub New()
        m_kernel.SetOpenFileInitialDirectory("Path_Projects", Path.Combine(m_dir, "projects", "_", "x"))
        CoreCtx.LicenseIsValid = False
    End Sub

    Private Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        ' The field is read as a private instance member; a wrong name makes GetField return
        ' Nothing and the call throw.
        Return CType(owner.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(owner), T)
    End Function

    ''' <summary>Runs a modal dialog; once it is up, answer runs on it (as the user would) and it is closed if still open.</summary>
    Private Shared Function Answering(Of TForm As Form, TResult)(ByVal answer As Action(Of TForm), ByVal show As Func(Of TResult)) As TResult
        ' The handler runs on each idle tick while show() blocks in a modal loop, so a dialog is
        ' answered as soon as it becomes visible.
        Dim handler As EventHandler = Sub(s, e)
                                          ' ToArray copies the list first, because closing a form
                                          ' removes it from Application.OpenForms, which would
                                          ' break the enumeration.
                                          For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                              If TypeOf f Is TForm AndAlso f.Visible Then
                                                  answer(CType(f, TForm))
                                                  ' Forms that the answer leaves open are closed so
                                                  ' that the blocking show() call can return.
                                                  If f.Visible Then f.Close()
                                              End If
                                          Next
                                      End Sub
        AddHandler Application.Idle, handler
        Try
            Return show()
        Finally
            ' Removing the handler in Finally keeps it from touching later tests' dialogs, even
            ' when show() throws.
            RemoveHandler Application.Idle, handler
        End Try
    End Function

    ''' <summary>Types the subfolder "sites" after the folder box's path, one key at a time.</summary>
    Private Shared Sub TypeNewFolder(ByVal box As TextBox)
        ' Worked example: a box holding "C:\p" gives typed "C:\p\sites", and n runs from 5 to 10,
        ' setting "C:\p\", "C:\p\s", "C:\p\si" and so on.
        Dim typed = box.Text & Path.DirectorySeparatorChar & "sites"
        For n = box.Text.Length + 1 To typed.Length
            box.Text = typed.Substring(0, n)
        Next
    End Sub

    Private Shared Sub PumpUntil(ByVal done As Func(Of Boolean))
        Dim deadline = DateTime.Now.AddSeconds(20)
        ' Pumping messages lets work queued on the UI thread run; after 20 seconds the loop gives
        ' up silently, and the caller's assert reports the failure.
        While Not done() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Function StandIn() As WebServices.StandIn
        ' The server takes a free port, and its address is published through the process
        ' environment; the caller owns the object and disposes it with Using.
        Dim s As New WebServices.StandIn(WebServices.StandIn.FreePort())
        Environment.SetEnvironmentVariable("WEBSERVICES_STANDIN", s.Address)
        Return s
    End Function

    <Fact>
    Public Sub NewPageWizardCreatesTheThemedPageWithItsPaletteAndRecordsTheTheme()
        Using form As New FormSelectPage2()
            form.Show()
            ' The Activated handler is run directly, before any control of the wizard is read.
            Raise(form, "FormSelectPage_Activated", EventArgs.Empty)
            Dim uc = Find(Of UCCreatePage)(form, "UCCreatePage")
            ' The wizard opens on the Page step; the Theme and Color steps come with a version 5 style.
            Dim tabs = Find(Of TabControl)(uc, "TabControl")
            ' Worked count: 2 tabs before a style is chosen, 4 once the version 5 radio button is
            ' checked.
            Assert.Equal(2, tabs.TabCount)
            tabs.SelectedIndex = 0
            Find(Of RadioButton)(uc, "RadioStyleV5").Checked = True
            Assert.Equal(4, tabs.TabCount)
            Find(Of ListView)(uc, "ListViewStyleV5").Items(1).Selected = True
            tabs.SelectedIndex = 1
            Find(Of ListView)(uc, "ListViewPage").Items(1).Selected = True
            tabs.SelectedIndex = 2
            Find(Of ListView)(uc, "ListViewThemeColorFix").Items(1).Selected = True
            tabs.SelectedIndex = 3
            ' The Color step previews the page in a kernel of its own; the palette is saved beside it.
            Dim preview As String = Field(Of String)(uc, "m_pathpreview")
            Assert.True(IO.File.Exists(preview & "News.pag"))
            ' The palette named inside the preview folder is expected to end up as classic.LMPAL
            ' in the project folder, as checked below.
            Find(Of LMUtilRes11.LMPathBox)(uc, "txtPaletteName").Text = preview & "classic.LMPAL"
            ' The theme is recorded when Finish is pressed with the theme list on show.
            tabs.SelectedIndex = 2
            Raise(uc, "ButFinish_Click", EventArgs.Empty)

            Assert.Equal(DialogResult.OK, form.DialogResult)
            Dim page = form.GetPageFilename()
            Dim created As New CLMKernel()
            created.LoadPage(page)
            ' The new page is loaded into a fresh kernel, and its objects are expected to be
            ' LMLINE1 and LMLINE2 in that order.
            Assert.Equal({"LMLINE1", "LMLINE2"}, created.Objects.Select(Function(o) o.objectname))
            Assert.True(IO.File.Exists(m_dir & "Images" & Path.DirectorySeparatorChar & "TH2_IMG1.png"))
            Assert.True(IO.File.Exists(m_dir & "classic.LMPAL"))
            Dim theme As String = Nothing
            ' The theme is read back from the kernel's application data under "LWCTheme", as a
            ' backslash path.
            m_kernel.GetApplicationData("LWCTheme", theme)
            Assert.Equal("Pages\ThemeGreen", theme)
        End Using
    End Sub

    <Fact>
    Public Sub NewPageFromGivenPagesCreatesTheChosenPage()
        ' The key is the label shown to the user, and the value is a library path; Finish is
        ' pressed without any choice being made.
        Dim pages As New Dictionary(Of String, String) From {{"Home page (one line)", "Lib\Pages\Default\home.pag"}}
        Using form As New FormCreateNewPage(pages)
            form.Show()
            Raise(form, "FormSelectPage_Activated", EventArgs.Empty)
            Raise(Find(Of UCCreatePage)(form, "UCCreatePage"), "ButFinish_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.OK, form.DialogResult)
            ' Worked example: the label "Home page (one line)" gives a file name ending in
            ' "Home_page.pag".
            Assert.EndsWith("Home_page.pag", form.GetPageFilename())
            Dim created As New CLMKernel()
            created.LoadPage(form.GetPageFilename())
            Assert.Single(created.Objects)
        End Using
    End Sub

    <Fact>
    Public Sub MobileNewPageWizardCreatesThePageOfTheMobileStyle()
        CoreCtx.IsMobile = True
        Using form As New FormSelectPageMC()
            form.Show()
            Raise(form, "FormSelectPage_Activated", EventArgs.Empty)
            Dim uc = Find(Of UCCreatePageMC)(form, "UCCreatePageMC")
            Dim styles = Find(Of ListView)(uc, "ListViewStyleV1")
            ' Exactly two styles are expected, in this order; item 1 is the mobile style used
            ' below.
            Assert.Equal({"Web Creator", "Mobile simple"}, styles.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            styles.Items(1).Selected = True
            Find(Of TabControl)(uc, "TabControl").SelectedIndex = 1
            Find(Of ListView)(uc, "ListViewPage").Items(1).Selected = True
            Raise(uc, "ButFinish_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Dim created As New CLMKernel()
            created.LoadPage(form.GetPageFilename())
            Assert.Equal(2, created.Objects.Count)
        End Using
    End Sub

    <Fact>
    Public Sub NewPageFromLibraryOpensTheMobileWizardOnMobileAndCancelCreatesNothing()
        CoreCtx.IsMobile = True
        ' page starts with a sentinel value, so the test can see that a cancel leaves it
        ' untouched.
        Dim page As String = "unchanged", ext As String = Nothing
        Dim shown As Type = Nothing
        Using owner As New Form()
            owner.Show()
            ' The answer only records the dialog's type; Answering then closes it, and that cancel
            ' makes the call return False.
            Dim ok = Answering(Of FormSelectPageMC, Boolean)(Sub(f) shown = f.GetType(), Function() New Util().GetNewPageFromLibrairie(owner, page, ext))
            Assert.False(ok)
        End Using
        Assert.Equal(GetType(FormSelectPageMC), shown)
        Assert.Equal("unchanged", page)
    End Sub

    <Fact>
    Public Sub NewEmptyProjectCreatesTheProjectFileAndItsPages()
        Using form As New FormSelectProject3(m_kernel)
            ' A new folder typed key by key is made with the project, not at each key.
            TypeNewFolder(Find(Of TextBox)(form, "TextBoxFolder"))
            ' empty_MouseDown stands for a left click on the empty-project choice.
            Raise(form, "empty_MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Dim project = form.GetProjectFilename()
            ' Both sides are normalised: backslashes become the platform separator, and doubled
            ' separators collapse into one.
            Assert.Equal(Path.Combine(m_dir, "projects", "sites", "Project1", "Project1.lwc"), project.Replace("\", Path.DirectorySeparatorChar).Replace(Path.DirectorySeparatorChar & Path.DirectorySeparatorChar, Path.DirectorySeparatorChar))
            ' "si" is one of the prefixes TypeNewFolder passes through; its absence shows that no
            ' folder was made while typing.
            Assert.False(Directory.Exists(Path.Combine(m_dir, "projects", "si")))
            Dim lines = IO.File.ReadAllLines(project)
            ' The second line of the project file is expected to name the page relative to the
            ' project folder.
            Assert.Equal(".\index.pag", lines(1))
            Assert.Contains("default.lml", lines)
            Assert.True(IO.File.Exists(Path.Combine(m_dir, "projects", "sites", "Project1", "home.pag")))
            Assert.False(form.GetOnlyCopiedProject())
        End Using
    End Sub

    <Fact>
    Public Sub NewProjectRefusesAFolderInsideAnotherProject()
        ' The search pattern is *.LWC: on this file system it finds only upper-case extensions.
        IO.File.WriteAllText(Path.Combine(m_dir, "outer.LWC"), "")
        Using form As New FormSelectProject3(m_kernel)
            ' The answer closes whatever visible form comes up, so a prompt raised by the refused
            ' folder cannot block the run.
            Answering(Of Form, Boolean)(Sub(f) f.Close(), Function()
                                                                   Raise(form, "empty_MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                                   Return True
                                                               End Function)
            Assert.NotEqual(DialogResult.OK, form.DialogResult)
            Assert.False(Directory.Exists(Path.Combine(m_dir, "projects", "Project1")))
            ' The legacy finish with a V7 style copies its images only into a project it created.
            form.Show()
            Raise(form, "legacy_MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            Dim uc = Find(Of UCCreatePage)(form, "m_UCCreatePage")
            Find(Of RadioButton)(uc, "RadioStyleV7").Checked = True
            ' Each item is selected or not by its caption, so only the V7 styles stay selected.
            For Each i As ListViewItem In Find(Of ListView)(uc, "ListViewStyleV7").Items : i.Selected = i.Text.StartsWith("V7") : Next
            Assert.StartsWith("V7", uc.GetCurrentStyle().Description)
            Answering(Of Form, Boolean)(Sub(f) f.Close(), Function()
                                                                   Raise(form, "next_MouseDown", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                                   Return True
                                                               End Function)
            Assert.False(Directory.Exists(Path.Combine(m_dir, "projects", "Project1")))
        End Using
    End Sub

    <Fact>
    Public Sub MobileNewProjectWritesTheLmcOfTheMobileStyle()
        CoreCtx.IsMobile = True
        Using form As New FormSelectProjectMC(m_kernel)
            form.Show()
            Raise(form, "FormSelectProjectMC_Activated", EventArgs.Empty)
            Dim uc = Find(Of UCCreatePageMC)(form, "UCCreatePageMC")
            Find(Of ListView)(uc, "ListViewStyleV1").Items(1).Selected = True
            TypeNewFolder(Find(Of TextBox)(form, "TextBoxFolder"))
            Raise(uc, "ButFinish_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.False(Directory.Exists(Path.Combine(m_dir, "projects", "si")))
            Dim lines = IO.File.ReadAllLines(form.GetProjectFilename())
            ' In the mobile flow the project file takes the .lmc extension.
            Assert.EndsWith("sites/Project1/Project1.lmc", form.GetProjectFilename().Replace("\", "/"))
            Assert.Equal(".\index.pag", lines(1))
            Assert.Contains("mc-simple.lml", lines)
        End Using
    End Sub

    <Fact>
    Public Sub ExplorerBrowserListsTheProjectsUnderTheChosenFolder()
        Directory.CreateDirectory(m_dir & "site")
        IO.File.WriteAllText(m_dir & "site" & Path.DirectorySeparatorChar & "site.lwc", "")
        IO.File.WriteAllText(m_dir & "top.lwc", "")
        Using browser As New UCExplorerBrowser()
            browser.Init(False)
            Dim tree = Find(Of TreeView)(browser, "TreeView1")
            ' On a file system whose root is "/", the last top-level node's children are expected
            ' to include a path starting with "/".
            Assert.Contains("/", tree.Nodes.Cast(Of UCExplorerBrowser.LMTreeNode).Last().Nodes.Cast(Of UCExplorerBrowser.LMTreeNode).Select(Function(n) n.m_fullPath.Substring(0, 1)))
            Dim selected As String = Nothing
            ' SelectionChanged passes the selected folder, which is captured when the added node
            ' is selected.
            AddHandler browser.SelectionChanged, Sub(folder) selected = folder
            Dim node As New UCExplorerBrowser.LMTreeNode("tmp", 0, UCExplorerBrowser.LM_ENTRY_LEVEL.FOLDER, m_dir)
            tree.Nodes.Add(node)
            tree.SelectedNode = node
            Assert.Equal(m_dir, selected)
            ' The expected order puts the project directly in the folder before the one in a
            ' subfolder; the Replace calls normalise separators first.
            Assert.Equal({m_dir & "top.lwc", m_dir & "site" & Path.DirectorySeparatorChar & "site.lwc"}, browser.GetProjects().Select(Function(p) p.Replace("\", "").Replace("//", "/")))
        End Using
    End Sub

    <Fact>
    Public Sub TemplateCreatorExtractsTheTemplateTheWebAppHandsOver()
        Using server = StandIn()
            Dim dest = m_dir & "fromtemplate"
            Using form As New FormTemplateCreator() With {.dest = dest, .kern = m_kernel}
                ' Reading Handle makes the form create its window handle without being shown.
                Assert.NotEqual(IntPtr.Zero, form.Handle)
                ' The web app hands the archive's address to the bound object, as the page's script does.
                Assert.True(New FormTemplateCreator.AppBridge(form).Generate("{""Download_url"":""wc-tc.vendor.example/upload/download/starter.zip""}"))
                ' The form is expected to reach OK only after Generate has returned, so messages
                ' are pumped until it does.
                PumpUntil(Function() form.DialogResult = DialogResult.OK)
                Assert.Equal(DialogResult.OK, form.DialogResult)
            End Using
            ' The server records each request line, so the assert sees the archive fetched by its
            ' path.
            Assert.Contains("GET /upload/download/starter.zip", server.Requests)
            Assert.True(IO.File.Exists(Path.Combine(dest, "starter.lwc")))
        End Using
    End Sub

    <Fact>
    Public Sub SignInStoresTheTokenAndEmailAndLogOutDropsThem()
        Using server = StandIn()
            Dim manager As New WebServicesManager(m_kernel)
            ' Removing any saved token first makes the IsConnected checks depend on this test's
            ' sign-in alone.
            manager.RemoveAccessToken()
            Using form As New WebServiceLoginForm(manager)
                form.Show()
                Assert.EndsWith("/resetting/request?locale=en", Find(Of LinkLabel)(form, "LinkLabelReset").Text)
                Find(Of TextBox)(form, "EmailTextBox").Text = "demo@example.com"
                Find(Of TextBox)(form, "PasswordTextBox").Text = "wrong"
                Raise(form, "Button1_Click", EventArgs.Empty)
                ' A wrong password leaves the manager signed out and puts the error in
                ' feedbackLabel, while the form stays up for the retry.
                Assert.False(manager.IsConnected())
                Assert.Equal("Invalid e-mail or password.", Find(Of Label)(form, "feedbackLabel").Text)
                Find(Of TextBox)(form, "PasswordTextBox").Text = "demo"
                Raise(form, "Button1_Click", EventArgs.Empty)
                Assert.True(manager.IsConnected())
                Assert.Equal("demo@example.com", manager.getEmail())
                Assert.Equal(DialogResult.OK, form.DialogResult)
            End Using
            ' Sign-in is expected to be a POST to the authenticate endpoint, with the locale in
            ' the query.
            Assert.Contains("POST /api/account/authenticate?locale=en", server.Requests)
            Using form As New WebServiceLoginForm(manager)
                form.Show()
                ' A second form on the same manager logs out, and the manager then reports it is
                ' not connected.
                Raise(form, "LogoutButton_Click", EventArgs.Empty)
                Assert.False(manager.IsConnected())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WebServicesBrowserRaisesTheParsedPageOrShowsTheError()
        Using server = StandIn()
            Dim title As String = Nothing
            Using form As New FormWebServicesBrowser(server.Address & "/")
                ' DocumentCompleted hands over a parsed document, and the title is taken with the
                ' XPath //title.
                AddHandler form.DocumentCompleted, Sub(s, e) title = e.Document.DocumentNode.SelectSingleNode("//title").InnerText
                form.Show()
                PumpUntil(Function() title IsNot Nothing)
            End Using
            Assert.Equal("Web services", title)
            ' A path the server does not serve is expected to put a 404 into lblError.
            Using form As New FormWebServicesBrowser(server.Address & "/nothing-here")
                form.Show()
                Dim err = Find(Of Label)(form, "lblError")
                PumpUntil(Function() err.Text.Contains("404"))
                Assert.Contains("404", err.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ApiClientReachesTheStandInWhichKeepsCrashReportsAndRefusesActivation()
        Using server = StandIn()
            Dim api As New ApiClient()
            ' .Result and .Wait() block on the tasks, so each call completes before its assert
            ' runs.
            Assert.True(api.CheckOk().Result)
            api.SendCrashReport(New NewCrashReportRequest()).Wait()
            Assert.Single(server.CrashReports)
            Dim activation = api.ActivateWebCreatorRequest("en", 0, "A", "B", "a@example.com", "SERIAL", "KEY", "M", "", "", "", "", "", "", "", False, "", "").Result
            Assert.False(activation.IsSuccess)
            ' The refusal comes back in the result as status 403 rather than as an exception.
            Assert.Equal(403, activation.StatusCode)
            ' Task.Wait wraps a failure in AggregateException, and ThrowsAny accepts any type
            ' derived from Exception, so the wrapper matches.
            Assert.ThrowsAny(Of Exception)(Sub() api.GetClientBySerialAndEmail("SERIAL", "a@example.com").Wait())
        End Using
    End Sub

    <Fact>
    Public Sub ComDeltaMapsTheChosenPublishing()
        Dim delta As New ComDelta()
        delta.SetScnPath(m_dir)
        Dim path As String = Nothing
        ' The answer reads the folder shown in lblPath and then presses butFull; CheckFTP is
        ' expected to return 2 for that choice.
        Dim result = Answering(Of FormDelta, Integer)(Sub(f)
                                                          path = Find(Of Label)(f, "lblPath").Text
                                                          Find(Of Button)(f, "butFull").PerformClick()
                                                      End Sub, Function() delta.CheckFTP("zh-TW", m_kernel))
        Assert.Equal(2, result)
        Assert.StartsWith(m_dir & "\", path)
    End Sub

    <Fact>
    Public Sub ComFileNotFoundAnswersIgnoreOrStop()
        Dim com As New ComFileNotFound()
        ' Choosing Ignore and pressing OK gives 1; closing the dialog without an answer gives -1.
        Assert.Equal(1L, Answering(Of FormFileNotFound, Long)(Sub(f)
                                                                  Find(Of RadioButton)(f, "radIgnore").Checked = True
                                                                  Find(Of Button)(f, "butOK").PerformClick()
                                                              End Sub, Function() com.Execute("a.png", "index.pag", "LMLINE1", "en-US")))
        Assert.Equal(-1L, Answering(Of FormFileNotFound, Long)(Sub(f) f.Close(), Function() com.Execute("a.png", "index.pag", "LMLINE1", "en-US")))
    End Sub

    <Fact>
    Public Sub ComBranchEditsTheBranchInTheLinkDialog()
        Dim branch As New CLMBranch()
        branch.SetKernel(m_kernel)
        ' The branch is passed as an Object, as Execute takes its parameter.
        Dim param As Object = branch
        Dim hosted As Object = Nothing
        Dim ok = Answering(Of FormBranch, Boolean)(Sub(f)
                                                       ' The link dialog is expected to host LmTabBranch1;
                                                       ' pressing its OK makes Execute return True.
                                                       hosted = Find(Of Control)(f, "LmTabBranch1")
                                                       Find(Of Button)(f, "butOK").PerformClick()
                                                   End Sub, Function() New ComBranch().Execute(param, "en-US"))
        Assert.True(ok)
        Assert.NotNull(hosted)
    End Sub

    <Fact>
    Public Sub ExplorerBrowserOpensTheFileSystemsRoot()
        ' The root "/" was made "/\", which the file system takes for a network path: it never opened.
        Using browser As New UCExplorerBrowser()
            Dim computer = Find(Of TreeView)(browser, "TreeView1").Nodes.Cast(Of UCExplorerBrowser.LMTreeNode).Last()
            ' The root node is the one whose full path equals the path root of the test folder,
            ' for example "/" on a Unix-like system.
            Dim root = computer.Nodes.Cast(Of UCExplorerBrowser.LMTreeNode).First(Function(n) n.m_fullPath = Path.GetPathRoot(m_dir))
            Assert.True(root.m_canExpand)
            root.RefreshNode(browser)
            ' Worked example: for "/tmp/lannetec-x/", Split gives "", "tmp" and so on, so index 1
            ' is "tmp", the first folder under the root, which the refreshed node must list.
            Assert.Contains(m_dir.Split(Path.DirectorySeparatorChar)(1), root.Nodes.Cast(Of UCExplorerBrowser.LMTreeNode).Select(Function(n) n.m_text))
        End Using
    End Sub
End Class
