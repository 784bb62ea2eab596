Imports System.IO
Imports System.Reflection
Imports KernelManageObject
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The web code object's page-object jobs, through the host example's own joining of the part.</summary>
Public Class OWebTests
    Implements IDisposable

    Private Const CODE_A As String = "<h1>A</h1>" & vbLf & "<script>document.title='a\b';</script>"
    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, ending in a separator so that
    ''' m_dir &amp; "index.pag" and m_dir &amp; "web" name paths inside it.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "lmoweb-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly m_kernel As CLMKernel

    ''' <summary>
    ''' xUnit builds a new instance before each test and disposes it after, so every test starts
    ''' from a fresh kernel and folder.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_dir)
        ' OBJOWeb.Init and GetDefaultWH both read IsMobile, and this shared flag outlives the
        ' instance, so it is set to desktop before each test.
        CoreCtx.IsMobile = False
        m_kernel = New CLMKernel With {.ScnPath = m_dir, .PageFilename = m_dir & "index.pag", .WebPath = m_dir & "web" & Path.DirectorySeparatorChar}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        CLMKernel.ObjectFactory = AddressOf Host.PageObjects.Create
        ' The cached tab keeps the kernel it was made with.
        CLMManageObject.m_tabelems.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The mobile test sets the shared flag to True, so Dispose sets it back before the next
        ' test.
        CoreCtx.IsMobile = False
        Directory.Delete(m_dir, True)
    End Sub

    ''' <summary>
    ''' The fields are assigned straight on the new object rather than through its tab.
    ''' </summary>
    Private Function InsertWeb(Optional code As String = "", Optional cookies As Boolean = False) As OBJOWeb
        Dim web = CType(Host.Program.Insert(m_kernel, "LMOWEB.DLL").ManageObject, OBJOWeb)
        web.m_code = code
        web.m_requireCookies = cookies
        Return web
    End Function

    ''' <summary>
    ''' ShowTabElement adds the tab as the page's only control, so Controls(0) is the TabObjWeb,
    ''' whether newly made or taken from the cache.
    ''' </summary>
    Private Shared Function ShowTab(web As OBJOWeb) As TabObjWeb
        Dim page As New TabPage()
        web.ShowTabElement(page)
        Return CType(page.Controls(0), TabObjWeb)
    End Function

    ''' <summary>
    ''' The event handlers are private instance methods taking sender and event arguments, so
    ''' reflection calls them by name with both arguments Nothing.
    ''' </summary>
    Private Shared Sub Handler(tab As TabObjWeb, name As String)
        GetType(TabObjWeb).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tab, {Nothing, Nothing})
    End Sub

    <Fact>
    Public Sub InsertGivesAnEmptyBlockOfTheDefaultSize()
        Dim obj = Host.Program.Insert(m_kernel, "LMOWEB.DLL")
        ' 300 by 150 is the desktop size from GetDefaultWH.
        Assert.Equal(300, obj.w)
        Assert.Equal(150, obj.h)
        Assert.Equal("", CType(obj.ManageObject, OBJOWeb).m_code)
    End Sub

    <Fact>
    Public Sub OnMobileTheBlockSpansThePageAndFloats()
        CoreCtx.IsMobile = True
        Dim obj = Host.Program.Insert(m_kernel, "LMOWEB.DLL")
        ' On mobile GetDefaultWH takes the width from the kernel's GetWH, which the test expects
        ' to be the page object's width; Init sets floating to 1 and the top margin to 3.
        Assert.Equal(m_kernel.PageObject.w, obj.w)
        Assert.Equal(1, obj.floating)
        Assert.Equal(3, obj.margin_top)
    End Sub

    <Fact>
    Public Sub CodeCommittedInTheTabIsUndone()
        Dim web = InsertWeb()
        Dim tab = ShowTab(web)
        CType(tab.Controls.Find("TextCode", True)(0), TextBox).Text = CODE_A
        ' Losing focus is what commits the box's text to m_code, as one undo step.
        Handler(tab, "TextCode_LostFocus")
        Assert.Equal(CODE_A, web.m_code)
        Assert.True(m_kernel.Undo())
        Assert.Equal("", web.m_code)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheCodeWithUndoAndTheCookiesBoxSetsTheRequirement()
        Dim web = InsertWeb(CODE_A)
        Dim tab = ShowTab(web)
        Handler(tab, "ButClear_Click")
        Assert.Equal("", web.m_code)
        CType(tab.Controls.Find("chkRequireCookies", True)(0), CheckBox).Checked = True
        Assert.True(web.m_requireCookies)
        ' Clearing the code and ticking the box each record one undo step, so two undos bring back
        ' the code and the unticked requirement.
        Assert.Equal(2, m_kernel.UndoCount)
        m_kernel.Undo()
        m_kernel.Undo()
        Assert.Equal(CODE_A, web.m_code)
        Assert.False(web.m_requireCookies)
    End Sub

    <Fact>
    Public Sub TheCachedTabShowsTheNextObjectWithoutPushingUndo()
        ' The first ShowTab creates and caches the tab; the second reuses it through Reset.
        ShowTab(InsertWeb(CODE_A))
        Dim undo = m_kernel.UndoCount
        Dim tab = ShowTab(InsertWeb("<p>B</p>", True))
        Assert.Equal("<p>B</p>", CType(tab.Controls.Find("TextCode", True)(0), TextBox).Text)
        Assert.True(CType(tab.Controls.Find("chkRequireCookies", True)(0), CheckBox).Checked)
        ' Reset fills the controls from the second object without adding to the undo count.
        Assert.Equal(undo, m_kernel.UndoCount)
    End Sub

    <Fact>
    Public Sub DrawPaintsTheBlock()
        Dim web = InsertWeb(CODE_A)
        Using bmp As New Bitmap(300, 150)
            Using g = Graphics.FromImage(bmp)
                web.Draw(g, 0, 0, 300, 150)
                web.DrawThumbnail(g, 48, 48)
            End Using
            ' The point (150, 140) lies outside the 48 by 48 thumbnail, so its red channel is the
            ' 240 of Draw's grey fill.
            Assert.Equal(240, bmp.GetPixel(150, 140).R)
        End Using
    End Sub

    <Fact>
    Public Sub SavedPageOpensToTheSameBlocks()
        InsertWeb(CODE_A, True)
        InsertWeb()
        m_kernel.SavePage(m_kernel.PageFilename)

        ' A second kernel reads the file, so the values come through Save and Load rather than
        ' from memory.
        Dim other As New CLMKernel With {.ScnPath = m_dir}
        Assert.Empty(other.LoadPage(m_kernel.PageFilename))
        Dim a = CType(other.Objects(0).ManageObject, OBJOWeb)
        Dim b = CType(other.Objects(1).ManageObject, OBJOWeb)
        Assert.Equal(CODE_A, a.m_code)
        Assert.True(a.m_requireCookies)
        Assert.Equal("", b.m_code)
        Assert.False(b.m_requireCookies)
    End Sub

    <Fact>
    Public Sub APageWithTheCodeAloneLoadsWithoutCookiesAndNoRecordIsRefused()
        Dim web = InsertWeb("old", True)
        ' With one record, the second LoadStringW leaves cookies as Nothing, which is not "1", so
        ' the requirement becomes False.
        Assert.True(web.Load(KernFileIO.KernFileIO.FromRecords("<p>x</p>" & vbLf)))
        Assert.Equal("<p>x</p>", web.m_code)
        Assert.False(web.m_requireCookies)
        ' With no record, the first read fails and Load returns False before assigning anything,
        ' so m_code keeps its value.
        Assert.False(web.Load(KernFileIO.KernFileIO.FromRecords("")))
        Assert.Equal("<p>x</p>", web.m_code)
    End Sub

    <Fact>
    Public Sub ExportWritesTheCodeInItsDivOrHoldsItBackForCookies()
        InsertWeb("<p id='free'>free</p>")
        InsertWeb("<p id='held'>held</p>", True)
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' The free code stands in its own div; going by this assertion, the frame start and end
        ' are line breaks here.
        Assert.Contains("<div id='LMOWEB1'>" & vbLf & "<p id='free'>free</p>" & vbLf & "</div>", html)
        Assert.Contains("<template id='LMOWEB2Code'><p id='held'>held</p></template>", html)
        Assert.Contains("id='LMOWEB2Accept'", html)
        Assert.Contains(OBJOWeb.COOKIE_CONSENT & "=1", html)
        ' Only the object that waits for cookies gets an accept button.
        Assert.DoesNotContain("LMOWEB1Accept", html)
    End Sub

    <Fact>
    Public Sub PasteGivesAnEqualBlock()
        Dim src = InsertWeb(CODE_A, True)
        Dim copy = InsertWeb()
        copy.CopyFrom(src)
        Assert.Equal(CODE_A, copy.m_code)
        Assert.True(copy.m_requireCookies)
    End Sub

    <Fact>
    Public Sub PropertyBagSetsTheCodeAndCookiesAndNullLeavesThem()
        Dim web = InsertWeb("old")
        ' X is applied by the base class and moves the object, while the two other keys are
        ' handled by OBJOWeb.
        web.ApplyPropertyBag("{""TextText"":""<b>bag</b>"",""RequireCookies"":""True"",""X"":""40""}")
        Assert.Equal("<b>bag</b>", web.m_code)
        Assert.True(web.m_requireCookies)
        Assert.Equal(40, m_kernel.Objects(0).x)
        ' "NULL" leaves the code unchanged, and CBool("0") gives False, so the requirement is
        ' cleared.
        web.ApplyPropertyBag("{""TextText"":""NULL"",""RequireCookies"":""0""}")
        Assert.Equal("<b>bag</b>", web.m_code)
        Assert.False(web.m_requireCookies)
    End Sub
End Class
