Imports System.IO
Imports System.Reflection
Imports KernelManageObject
Imports LMHypKernelWrp11
Imports LMPopup
Imports LMWebCreatorCommon.Context

''' <summary>The popup's jobs as the host runs them: insert, tab edits with undo, draw, save and open, export, copy.</summary>
Public Class PopupTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named with a GUID in "N" form
    ''' (32 hex digits, no dashes), so pages saved or exported by one test are never read by
    ''' another; Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "lmpopup-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_kernel As CLMKernel

    ''' <summary>
    ''' xUnit builds a new instance for every Fact, so this runs before each test and points the
    ''' shared AppCtx kernel at the fresh folder; ScnPath and WebPath end with a separator, so names
    ''' can be appended to them directly.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_dir)
        CoreCtx.IsMobile = False
        m_kernel = New CLMKernel With {
            .ScnPath = m_dir & Path.DirectorySeparatorChar,
            .PageFilename = Path.Combine(m_dir, "index.pag"),
            .WebPath = Path.Combine(m_dir, "web") & Path.DirectorySeparatorChar}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        ' Maps the dll name stored with an object back to a new OBJPopup; any other dll name gives
        ' Nothing, so only popups can be rebuilt through this factory.
        CLMKernel.ObjectFactory = Function(dll) If(dll = "LMPopup.DLL", New OBJPopup(), Nothing)
        ' The tab is cached per dllname; each test starts with none.
        CLMManageObject.m_tabelems.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes recursively, so the "web" folder and script files written by the export tests go
        ' too.
        Directory.Delete(m_dir, True)
    End Sub

    ''' <summary>
    ''' Inserts through the kernel, as the host does, and returns the kernel's ManageObject cast
    ''' back, so the tests work on the object the kernel holds.
    ''' </summary>
    Private Function Insert() As OBJPopup
        Return CType(m_kernel.AddObject("LMPopup.DLL", New OBJPopup()).ManageObject, OBJPopup)
    End Function

    ''' <summary>
    ''' The tab is expected as the page's first control after ShowTabElement; if anything else comes
    ''' first, the cast throws.
    ''' </summary>
    Private Function ShowTab(popup As OBJPopup) As TabPopup
        Dim page As New TabPage()
        popup.ShowTabElement(page)
        Return CType(page.Controls(0), TabPopup)
    End Function

    ''' <summary>
    ''' Searches all nested containers; indexing (0) throws when no control has that name, so a
    ''' renamed control fails the test at once.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(tab As Control, name As String) As T
        Return CType(tab.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Types text into a box and presses Enter, as a user does.</summary>
    Private Shared Sub Enter(box As TextBox, text As String)
        box.Text = text
        ' OnKeyUp is Protected, so it is invoked by reflection; the tab's key handling then sees
        ' Enter exactly as if it were typed.
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New KeyEventArgs(Keys.Enter)})
    End Sub

    <Fact>
    Public Sub Insert_PlacesAWindowOfTheDefaultSize()
        Dim popup As OBJPopup = Insert()
        Assert.Equal(400, popup.m_objectwrp.w)
        Assert.Equal(300, popup.m_objectwrp.h)
        Assert.Equal("LMPopup1", popup.ObjectName)
        Assert.Equal("Popup", popup.GetPresetName())
    End Sub

    ''' <summary>
    ''' Four edits: opacity, title, the modal box and the open effect. Each must record one undo
    ''' step (UndoCount 4). Unchecking modal must also disable PanelModal. Undo is called until it
    ''' returns False, which must bring back the defaults: opacity 50, title "Popup", modal on,
    ''' effect "fade".
    ''' </summary>
    <Fact>
    Public Sub TabEdits_ReachThePopup_AndUndoTakesThemBack()
        Dim popup As OBJPopup = Insert()
        Dim tab As TabPopup = ShowTab(popup)
        Enter(Find(Of TextBox)(tab, "TextOpacity"), "70")
        Enter(Find(Of TextBox)(tab, "TextTitle"), "Hello")
        Find(Of CheckBox)(tab, "CheckModal").Checked = False
        Find(Of ComboBox)(tab, "ComboOpenEffect").SelectedIndex = 1
        Assert.Equal(70, popup.m_modalopacity)
        Assert.Equal("Hello", popup.m_popuptitle)
        Assert.False(popup.m_modal)
        Assert.False(Find(Of Panel)(tab, "PanelModal").Enabled)
        Assert.Equal("blind", popup.m_EffectOpen)
        Assert.Equal(4, m_kernel.UndoCount)

        While m_kernel.Undo()
        End While
        Assert.Equal(50, popup.m_modalopacity)
        Assert.Equal("Popup", popup.m_popuptitle)
        Assert.True(popup.m_modal)
        Assert.Equal("fade", popup.m_EffectOpen)
    End Sub

    ''' <summary>
    ''' "abc" is not a number, and "400" is expected to leave the close duration as it is. Neither
    ''' may change a value or add an undo step, so min width stays at 150 and UndoCount at 0. "12.6"
    ''' is accepted and rounded to 13.
    ''' </summary>
    <Fact>
    Public Sub TabEdit_BadOrUnchangedNumber_IsIgnoredWithoutUndo()
        Dim popup As OBJPopup = Insert()
        Dim tab As TabPopup = ShowTab(popup)
        Enter(Find(Of TextBox)(tab, "TextMinWidth"), "abc")
        Enter(Find(Of TextBox)(tab, "TextCloseEffectDuration"), "400")
        Assert.Equal(150, popup.m_popopMinSize.Width)
        Assert.Equal(0, m_kernel.UndoCount)
        Enter(Find(Of TextBox)(tab, "TextMinWidth"), "12.6")
        Assert.Equal(13, popup.m_popopMinSize.Width)
    End Sub

    ''' <summary>
    ''' The tab is shared between popups, so showing it for the second popup must reload every
    ''' control from that popup. Loading must not record undo steps. A later edit must reach only
    ''' the popup shown last, which is why first.m_center stays True.
    ''' </summary>
    <Fact>
    Public Sub CachedTab_IsResetForTheNextPopup()
        Dim first As OBJPopup = Insert()
        Dim second As OBJPopup = Insert()
        second.m_popuptitle = "Second"
        second.m_EffectClose = "slide"
        ShowTab(first)
        Dim tab As TabPopup = ShowTab(second)
        Assert.Equal("Second", Find(Of TextBox)(tab, "TextTitle").Text)
        Assert.Equal("slide", CType(Find(Of ComboBox)(tab, "ComboCloseEffect").SelectedItem, OBJPopup.jQueryEffect).m_effect)
        Assert.Equal(0, m_kernel.UndoCount)
        Find(Of CheckBox)(tab, "CheckCenter").Checked = False
        Assert.False(second.m_center)
        Assert.True(first.m_center)
    End Sub

    ''' <summary>
    ''' Pixel (5, 90) lies in the body, so it must be the palette colour of m_BackgroundColor with
    ''' alpha forced to 255. Pixel (150, 5) lies in the title bar and must be ActiveCaption. After
    ''' m_caption is turned off, the second Draw on the same bitmap must paint that pixel with the
    ''' background colour.
    ''' </summary>
    <Fact>
    Public Sub Draw_PaintsBackgroundAndTitleBarOnlyWhenItHasOne()
        Dim popup As OBJPopup = Insert()
        Dim alpha As Double, r, g, b, lum As Integer
        m_kernel.FindColorInPalette(popup.m_BackgroundColor, alpha, r, g, b, lum, -1)
        Using bmp As New Bitmap(200, 100), gr As Graphics = Graphics.FromImage(bmp)
            popup.Draw(gr, 0, 0, 200, 100)
            Assert.Equal(Color.FromArgb(255, r, g, b).ToArgb(), bmp.GetPixel(5, 90).ToArgb())
            Assert.Equal(SystemColors.ActiveCaption.ToArgb(), bmp.GetPixel(150, 5).ToArgb())
            popup.m_caption = False
            popup.Draw(gr, 0, 0, 200, 100)
            Assert.Equal(Color.FromArgb(255, r, g, b).ToArgb(), bmp.GetPixel(150, 5).ToArgb())
        End Using
    End Sub

    ''' <summary>
    ''' The values test the page format: text with spaces, an ARGB colour string, an empty effect
    ''' and non-default sizes. LoadPage returns the names it left out, so an empty result means
    ''' every object was read back. NotSame shows a new object was built.
    ''' </summary>
    <Fact>
    Public Sub SaveAndOpen_GiveBackTheSamePopup()
        Dim popup As OBJPopup = Insert()
        popup.m_popuptitle = "Two words"
        popup.m_src = "https://example.org/a b"
        popup.m_modal = False
        popup.m_closeclickoutside = True
        popup.m_modalopacity = 30
        popup.m_popopMinSize = New Size(120, 80)
        popup.m_popopMaxSize = New Size(900, 700)
        popup.m_BackgroundColor = "ARGB:80FF0000"
        popup.m_EffectOpen = ""
        popup.m_EffectCloseDuration = 250
        m_kernel.SavePage(m_kernel.PageFilename)

        Assert.Empty(m_kernel.LoadPage(m_kernel.PageFilename))
        Dim back As OBJPopup = CType(m_kernel.Objects(0).ManageObject, OBJPopup)
        Assert.NotSame(popup, back)
        AssertSame(popup, back)
    End Sub

    ''' <summary>
    ''' The line before "POPUP {" is overwritten, and eight lines starting three after the tag are
    ''' removed, so the block ends early. LoadPage must report that popup by name instead of loading
    ''' it.
    ''' </summary>
    <Fact>
    Public Sub Open_ATruncatedPopup_IsLeftOut()
        Insert()
        m_kernel.SavePage(m_kernel.PageFilename)
        Dim lines As List(Of String) = File.ReadAllLines(m_kernel.PageFilename).ToList()
        Dim tag As Integer = lines.IndexOf("POPUP {")
        lines(tag - 1) = "3"
        lines.RemoveRange(tag + 3, 8)
        File.WriteAllLines(m_kernel.PageFilename, lines)
        Assert.Equal({"LMPopup1"}, m_kernel.LoadPage(m_kernel.PageFilename).ToArray())
    End Sub

    <Fact>
    Public Sub CopyFrom_GivesAnEqualPopup()
        Dim popup As OBJPopup = Insert()
        popup.m_src = "OBJ:Text1"
        popup.m_sizeable = False
        popup.m_popopMaxSize = New Size(500, 400)
        popup.m_EffectClose = "explode"
        Dim copy As OBJPopup = Insert()
        copy.CopyFrom(popup)
        AssertSame(popup, copy)
    End Sub

    ''' <summary>
    ''' Three popups cover the export cases. The first covers an "OBJ:" source, an uncentred
    ''' position (x 30), a max height of 0 and closing on a click outside. The second covers a .pag
    ''' source, not modal, not sizeable, no open effect and hidden at start. The third covers a URL
    ''' with "&amp;". Splitting on the jquery-ui tag and subtracting 1 counts its occurrences, which
    ''' must be exactly one. The expected text shows several rules: the apostrophe is escaped as \',
    ''' a max height of 0 is left out, the .pag becomes a relative .html path, and "&amp;" becomes
    ''' "&amp;amp;".
    ''' </summary>
    <Fact>
    Public Sub Export_WritesContainerCssAndDialog_AndCopiesTheScriptsOnce()
        Dim popup As OBJPopup = Insert()
        popup.m_popuptitle = "It's"
        popup.m_src = "OBJ:Line1"
        popup.m_center = False
        popup.m_popopMaxSize = New Size(600, 0)
        popup.m_closeclickoutside = True
        popup.m_objectwrp.x = 30
        Dim second As OBJPopup = Insert()
        second.m_src = Path.Combine(m_dir, "pages", "contact.pag")
        second.m_modal = False
        second.m_sizeable = False
        second.m_EffectOpen = ""
        second.m_objectwrp.IsInitialyVisible = False
        Dim third As OBJPopup = Insert()
        third.m_src = "https://example.org/?a=1&b=2"

        Dim html As String = File.ReadAllText(m_kernel.ExportPage())

        Assert.True(File.Exists(Path.Combine(m_dir, "web", "LMPopup", "jquery.min.js")))
        Assert.True(File.Exists(Path.Combine(m_dir, "web", "LMPopup", "jquery-ui.min.js")))
        Assert.Equal(1, html.Split({"<script src='LMPopup/jquery-ui.min.js'>"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("<div id='LMPopup1' style='display:none'>", html)
        Assert.Contains("popup.append($('#Line1')", html)
        Assert.Contains("title: 'It\'s'", html)
        Assert.Contains("position: { my: 'left top', at: 'left+30 top+10', of: window }", html)
        Assert.Contains("maxWidth: 600,", html)
        Assert.DoesNotContain("maxHeight", html)
        Assert.Contains("closest('.LMPopup1-dlg')", html)
        Assert.Contains("<iframe src='pages/contact.html'", html)
        Assert.Contains("autoOpen: false, modal: false", html)
        Assert.Contains("resizable: false, closeOnEscape: true, width: 400, height: 300, show: null", html)
        Assert.Contains("<iframe src='https://example.org/?a=1&amp;b=2'", html)
        Assert.Contains(".LMPopup2-dlg {", html)
    End Sub

    ''' <summary>
    ''' The popup needs no kernel here. The combo gets "old" first and must end with 15 items. Item
    ''' 0 is the empty effect, shown as "None", and item 6 shows "Fade".
    ''' </summary>
    <Fact>
    Public Sub EffectList_StartsWithNone_AndFillsTheCombo()
        Dim popup As New OBJPopup()
        Dim combo As New ComboBox()
        combo.Items.Add("old")
        popup.m_ListjQueryEffects.FillCombo(combo)
        Assert.Equal(15, combo.Items.Count)
        Assert.Equal("", CType(combo.Items(0), OBJPopup.jQueryEffect).m_effect)
        Assert.Equal("None", combo.Items(0).ToString())
        Assert.Equal("Fade", combo.Items(6).ToString())
    End Sub

    ''' <summary>
    ''' OnLostFocus is invoked by reflection, as OnKeyUp is in Enter, to commit the alternate text.
    ''' After a save and open, binding the loaded object to the same tab must show both settings
    ''' again. Unchecking display-appear must come out in the export as "autoOpen: false".
    ''' </summary>
    <Fact>
    Public Sub GeneralTabSettings_SurviveSaveAndOpen_AndReachTheExport()
        Dim popup As OBJPopup = Insert()
        Dim general As New LanneTec.LMTabGeneral()
        general.SetKernel(m_kernel)
        popup.SetTabOptions(general)
        Find(Of CheckBox)(general, "chkDisplayAppear").Checked = False
        Dim alternate = Find(Of TextBox)(general, "txtAlternate")
        alternate.Text = "A window"
        GetType(Control).GetMethod("OnLostFocus", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(alternate, {EventArgs.Empty})
        m_kernel.SavePage(m_kernel.PageFilename)

        Assert.Empty(m_kernel.LoadPage(m_kernel.PageFilename))
        m_kernel.Objects(0).ManageObject.SetTabOptions(general)
        Assert.False(Find(Of CheckBox)(general, "chkDisplayAppear").Checked)
        Assert.Equal("A window", alternate.Text)
        Assert.Contains("autoOpen: false", File.ReadAllText(m_kernel.ExportPage()))
    End Sub

    ''' <summary>
    ''' The first popup is hidden at start. The roll-over script of the second popup shows the
    ''' first. The exported page is loaded in an off-screen browser, and .Result waits for the
    ''' script to finish.
    ''' </summary>
    <Fact>
    Public Sub RollOver_OpensThePopupThroughItsOwnShow()
        Insert().m_objectwrp.IsInitialyVisible = False
        Insert()
        ' What the roll-over tab writes for LMPopup2 showing LMPopup1.
        m_kernel.LMScript = "function LMPopup2_OnMouseEnter()" & vbLf & "{" & vbLf & "  LMRollOver('LMPopup1', -1);" & vbLf & "}" & vbLf
        Using browser As New CefSharp.OffScreen.ChromiumWebBrowser(New Uri(m_kernel.ExportPage()).AbsoluteUri) With {.Size = New Size(800, 600)}
            ' The popup's Show, as its script sets it once the dialog is made, is the one called.
            Dim shown = browser.EvaluateScriptAsync("var p = document.getElementById('LMPopup1'), shown = false; p.Show = function () { shown = true; };" &
                                                    "document.getElementById('LMPopup2').onmouseenter(); shown").Result
            Assert.True(shown.Success)
            Assert.Equal("true", shown.Result)
        End Using
    End Sub

    ''' <summary>
    ''' The page body is turned rgb(0, 255, 0), which equals Color.Lime, only if the OnLoad handler
    ''' runs. The corner pixel (190, 190) is read from a screenshot taken after the page has loaded.
    ''' </summary>
    <Fact>
    Public Sub PageLoadedHandler_RunsWhenThePageHasLoaded()
        Insert().m_objectwrp.IsInitialyVisible = False
        m_kernel.LMScript = "function LMPopup1_OnLoad()" & vbLf & "{" & vbLf & "  document.body.style.background = 'rgb(0, 255, 0)';" & vbLf & "}" & vbLf
        Using browser As New CefSharp.OffScreen.ChromiumWebBrowser(New Uri(m_kernel.ExportPage()).AbsoluteUri) With {.Size = New Size(200, 200)},
              shot As New Bitmap(New MemoryStream(browser.CaptureScreenshotAsync().Result))
            Assert.Equal(Color.Lime.ToArgb(), shot.GetPixel(190, 190).ToArgb())
        End Using
    End Sub

    ''' <summary>Every setting field of the two popups is equal.</summary>
    Private Shared Sub AssertSame(a As OBJPopup, b As OBJPopup)
        ' Only public instance fields declared on OBJPopup itself are compared, not inherited
        ' ones. Equals on the boxed values compares strings, Sizes and numbers by value.
        ' m_ListjQueryEffects holds the effect list, not a setting, so it is skipped. The field
        ' name is the failure message.
        For Each f As FieldInfo In GetType(OBJPopup).GetFields(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            If f.Name <> "m_ListjQueryEffects" Then Assert.True(Equals(f.GetValue(a), f.GetValue(b)), f.Name)
        Next
    End Sub
End Class
