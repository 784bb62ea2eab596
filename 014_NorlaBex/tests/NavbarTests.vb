Imports System.IO
Imports System.Reflection
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The navbar's page-object jobs (mobile), through the host example's own joining of the part.</summary>
Public Class NavbarTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh GUID-named temporary folder per test object, ending in a separator so paths are
    ''' joined by concatenation.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "norlabex-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly m_kernel As CLMKernel

    Public Sub New()
        Directory.CreateDirectory(m_dir)
        ' The navbar tests run as a mobile page: the context flag here and the kernel's Mobile
        ' property are both set.
        CoreCtx.IsMobile = True
        CoreCtx.IsHeadLess = True
        m_kernel = New CLMKernel With {.ScnPath = m_dir, .PageFilename = m_dir & "index.pag", .WebPath = m_dir & "web" & Path.DirectorySeparatorChar, .Mobile = True}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        CLMKernel.ObjectFactory = AddressOf Host.PageObjects.Create
        ' m_tabelems is shared by every page object; clearing it here and in Dispose keeps a tab
        ' built in one test from being reused in the next.
        KernelManageObject.CLMManageObject.m_tabelems.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CoreCtx.IsMobile = False
        ' Both flags go back to False so later tests outside this class start from desktop,
        ' non-headless defaults.
        CoreCtx.IsHeadLess = False
        KernelManageObject.CLMManageObject.m_tabelems.Clear()
        Directory.Delete(m_dir, True)
    End Sub

    Private Function InsertNavbar() As OBJjQNavbar
        Return CType(Host.Program.Insert(m_kernel, "NorlaBex.DLL").ManageObject, OBJjQNavbar)
    End Function

    ''' <summary>Three items: "Home" linked to a page, one with no caption, and "Contact" active.</summary>
    Private Function ThreeItems() As OBJjQNavbar
        Dim bar = InsertNavbar()
        ' An inserted bar comes with Item1 and Item2; clearing them leaves the three items below
        ' as the only ones.
        bar.m_items.Clear()
        Dim home As New jQNavItem(m_kernel, "Home")
        home.m_data_icon = "home"
        ' The space in the file name is kept, and export turns the link into "my page.html".
        home.m_branch.LinkTo = m_dir & "my page.pag"
        home.m_branch.jQEffect = "slide"
        bar.m_items.Add(home)
        ' An item with no caption and no link; export writes it as &nbsp; with href "#".
        bar.m_items.Add(New jQNavItem(m_kernel, ""))
        Dim contact As New jQNavItem(m_kernel, "Contact us")
        contact.m_active = True
        bar.m_items.Add(contact)
        Return bar
    End Function

    Private Function Tab(bar As OBJjQNavbar) As TabjQNavbar
        Dim page As New TabPage()
        bar.ShowTabElement(page)
        ' ShowTabElement puts the navbar tab as the page's first control.
        Return CType(page.Controls(0), TabjQNavbar)
    End Function

    Private Function Find(Of T As Control)(c As Control, name As String) As T
        ' Controls.Find searches every descendant; indexing the result throws if no control has
        ' that name.
        Return CType(c.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Raise(c As Control, method As String, e As EventArgs)
        ' The protected On... handlers are called through reflection, so the controls are driven
        ' without showing a window.
        c.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {e})
    End Sub

    Private Shared Function Row(i As Integer) As UCItemEditor.MIstruct
        ' MIstruct.root is static and is refilled for the bar last shown; rows count from 1, so
        ' with two items Row(1) and Row(2) are the items and Row(3) is the row that adds one.
        Return CType(UCItemEditor.MIstruct.root.children(i), UCItemEditor.MIstruct)
    End Function

    Private Function Captions(bar As OBJjQNavbar) As String()
        Return bar.m_items.Cast(Of jQNavItem)().Select(Function(i) i.m_caption).ToArray()
    End Function

    <Fact>
    Public Sub InsertGivesAFullWidthBarOfTwoItemsWithReadableText()
        Dim bar = InsertNavbar()
        Assert.Equal({"Item1", "Item2"}, Captions(bar))
        ' The bar is inserted full width, so its width is the page width less its x position.
        Assert.Equal(-1, bar.m_objectwrp.IsFullWidth)
        Assert.Equal(m_kernel.PageObject.w - bar.m_objectwrp.x, bar.m_objectwrp.w)
        ' GlobalRollover (255, 153, 0) is light: black text.
        Assert.Equal(Color.Black.ToArgb(), bar.m_textFontNormal.col.ToArgb())
        Assert.IsType(Of jQNavbarPropertyClass)(bar.GetPropertyClass())
        Assert.Equal("Navbar", bar.GetPresetName())
    End Sub

    <Fact>
    Public Sub ADarkBarColourGivesWhiteText()
        ' The colour is set before AddObject because the text colour is chosen from the bar colour
        ' when the object joins the kernel; this dark red gives white text.
        Dim bar As New OBJjQNavbar With {.m_ColorNormal = "ARGB:FFC83232"}
        m_kernel.AddObject("NorlaBex.DLL", bar)
        Assert.Equal(Color.White.ToArgb(), bar.m_textFontNormal.col.ToArgb())
    End Sub

    <Fact>
    Public Sub TabEditsTheItemsWithUndo()
        Dim bar = InsertNavbar()
        Dim t = Tab(bar)
        Dim editor = Find(Of UCItemEditor)(t, "UcItemEditor1")

        ' The placeholder row adds a third item.
        Raise(Row(3).m_panel, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        ' Releasing the left button on the adding row appends an item and makes its row the one
        ' being edited.
        Assert.Equal(3, bar.GetNavItemCount())
        Assert.Same(Row(3), editor.mis_edit)

        ' Its caption, then the active check.
        Dim caption = Find(Of TextBox)(t, "txtCaption")
        caption.Text = "Contact"
        ' The caption is taken when the box loses focus; together with the add and the active
        ' check that makes three undo steps, undone below in reverse order.
        Raise(caption, "OnLostFocus", EventArgs.Empty)
        Find(Of CheckBox)(t, "CheckActive").Checked = True
        Assert.Equal({"Item1", "Item2", "Contact"}, Captions(bar))
        Assert.True(bar.GetNavItem(2).m_active)

        Assert.True(m_kernel.Undo())
        Assert.False(bar.GetNavItem(2).m_active)
        Assert.True(m_kernel.Undo())
        Assert.Equal("", bar.GetNavItem(2).m_caption)
        Assert.True(m_kernel.Undo())
        Assert.Equal(2, bar.GetNavItemCount())
    End Sub

    <Fact>
    Public Sub DroppingARowOnAnotherMovesItBeforeIt()
        Dim bar = ThreeItems()
        Tab(bar)
        Dim data As New DataObject()
        ' The drag data is the dragged row's m_itemID, stored as text.
        data.SetData(DataFormats.Text, False, Row(3).m_itemID)
        ' Dropping row 3 on row 1 moves "Contact us" before "Home" as a single undo step.
        Raise(Row(1).m_panel, "OnDragDrop", New DragEventArgs(data, 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move))
        Assert.Equal({"Contact us", "Home", ""}, Captions(bar))
        Assert.Equal(1, m_kernel.UndoCount)
        m_kernel.Undo()
        Assert.Equal({"Home", "", "Contact us"}, Captions(bar))
    End Sub

    <Fact>
    Public Sub ChoosingTheActiveItemClearsTheOthers()
        Dim bar = ThreeItems()
        Dim t = Tab(bar)
        ' A short relative link shows in the link box too.
        Row(1).m_jQNavItem.m_branch.LinkTo = "faq"
        Raise(Row(1).m_panel, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        Assert.Equal("faq", Find(Of TextBox)(t, "txtLink").Text)
        ' Checking Active on the first item clears the flag on "Contact us", so only one item is
        ' ever active.
        Find(Of CheckBox)(t, "CheckActive").Checked = True
        Assert.Equal({True, False, False}, bar.m_items.Cast(Of jQNavItem)().Select(Function(i) i.m_active).ToArray())
    End Sub

    <Fact>
    Public Sub PaintingAHoveredRowPushesNoUndo()
        Dim bar = InsertNavbar()
        Dim t = Tab(bar)
        Dim editor = Find(Of UCItemEditor)(t, "UcItemEditor1")
        ' mis_over is set by hand to mark Row(1) as hovered, since no real mouse move happens.
        editor.mis_over = Row(1)
        ' The pointer on its delete button.
        Dim panel = Row(1).m_panel
        ' The pointer is placed 10 pixels inside the row's right edge, on its delete button; the
        ' next check makes sure the system really moved it there, or painting would not see it.
        Cursor.Position = panel.PointToScreen(New Point(panel.Width - 10, 10))
        Assert.Equal(Cursor.Position, Control.MousePosition)
        Using bmp As New Bitmap(200, 30), g = Graphics.FromImage(bmp)
            Raise(Row(1).m_panel, "OnPaint", New PaintEventArgs(g, New Rectangle(0, 0, 200, 30)))
        End Using
        ' Painting the hovered row with the pointer on its button must not change the items, so no
        ' undo step is pushed.
        Assert.Equal(0, m_kernel.UndoCount)
    End Sub

    <Fact>
    Public Sub ReleasingOnTheDeleteButtonRemovesTheItemWithUndo()
        Dim bar = ThreeItems()
        Tab(bar)
        Dim panel = Row(2).m_panel
        Cursor.Position = panel.PointToScreen(New Point(panel.Width - 10, 10))
        ' Releasing at the same point on the delete button removes the empty item with one undo
        ' step, which Undo reverses.
        Raise(panel, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, panel.Width - 10, 10, 0))
        Assert.Equal({"Home", "Contact us"}, Captions(bar))
        Assert.Equal(1, m_kernel.UndoCount)
        m_kernel.Undo()
        Assert.Equal({"Home", "", "Contact us"}, Captions(bar))
    End Sub

    <Fact>
    Public Sub TheTabIsSharedAndRefilledForTheNextBar()
        Dim first = ThreeItems()
        Dim t = Tab(first)
        Dim second = InsertNavbar()
        ' The second bar gets back the same tab control, its rows refilled from that bar: two
        ' items plus the adding row make 3.
        Assert.Same(t, Tab(second))
        Assert.Equal(3, UCItemEditor.MIstruct.root.children.Count)
        Assert.Equal("Item2", Row(2).m_jQNavItem.m_caption)
    End Sub

    <Fact>
    Public Sub DrawSnapsThePreviewAndTakesItsHeight()
        ' Only this test turns headless mode off; Dispose sets it back.
        CoreCtx.IsHeadLess = False
        CoreCtx.ExecutablePath = Application.ExecutablePath
        Dim bar = ThreeItems()
        ' The host gives a full-width object the page's width.
        bar.m_objectwrp.w = 320
        ' The height arrives some time after ReGenerate, so the loop polls every 250 ms and gives
        ' up after 60 seconds.
        bar.ReGenerate()
        Dim until = DateTime.Now.AddSeconds(60)
        Do
            Threading.Thread.Sleep(250)
        Loop Until bar.m_objectwrp.h > 0 OrElse DateTime.Now > until
        Assert.True(bar.m_objectwrp.h > 0)
        Assert.Contains("data-role=""navbar""", File.ReadAllText(bar.GetLinkToWebPage()))
        Using bmp As New Bitmap(320, bar.m_objectwrp.h)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                ' The preview is drawn onto a white bitmap; more than 20 pixels darker than
                ' brightness 0.5 shows that captions were painted.
                bar.Draw(g, 0, 0, 320, bar.m_objectwrp.h)
            End Using
            Dim dark = 0
            For x = 0 To 319
                For y = 0 To bmp.Height - 1
                    If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
                Next
            Next
            Assert.True(dark > 20, "no caption drawn")
        End Using
    End Sub

    <Fact>
    Public Sub SavedPageOpensToTheSameBar()
        Dim bar = ThreeItems()
        bar.m_iconpos = "left"
        bar.m_ColorActive = "GlobalColor2"
        ' The page is saved with the item list, the icon position and the active colour, and is
        ' read back by a second kernel.
        m_kernel.SavePage(m_kernel.PageFilename)

        Dim other As New CLMKernel With {.ScnPath = m_dir}
        Assert.Empty(other.LoadPage(m_kernel.PageFilename))
        Dim copy = CType(other.Objects(0).ManageObject, OBJjQNavbar)
        Assert.Equal("left", copy.m_iconpos)
        Assert.Equal("GlobalColor2", copy.m_ColorActive)
        Assert.Equal({"Home", "", "Contact us"}, Captions(copy))
        Assert.Equal(m_dir & "my page.pag", copy.GetNavItem(0).m_branch.LinkTo)
        Assert.Equal("slide", copy.GetNavItem(0).m_branch.jQEffect)
        Assert.Equal("home", copy.GetNavItem(0).m_data_icon)
        ' An item saved without a link opens without one.
        Assert.Equal("", copy.GetNavItem(1).m_branch.LinkTo)
        ' With no link stored, the branch reports that it goes nowhere.
        Assert.False(copy.GetNavItem(1).m_branch.IsBranchingSomewhere())
        Assert.True(copy.GetNavItem(2).m_active)
    End Sub

    <Fact>
    Public Sub ADamagedItemLineIsRefused()
        ThreeItems()
        m_kernel.SavePage(m_kernel.PageFilename)
        ' The saved item line stores "Contact us" as "Contact~_~us"; stripping the caption spoils
        ' the line, and LoadPage reports the object NorlaBex1 as not loaded.
        File.WriteAllText(m_kernel.PageFilename, File.ReadAllText(m_kernel.PageFilename).Replace("[item Contact~_~us", "[item"))
        Assert.Equal({"NorlaBex1"}, New CLMKernel With {.ScnPath = m_dir}.LoadPage(m_kernel.PageFilename).ToArray())
    End Sub

    <Fact>
    Public Sub ExportWritesTheNavbarAndTheCssOfBothStates()
        Dim bar = ThreeItems()
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' The object name is used as both the div's id and its theme; the icon position defaults
        ' to top.
        Assert.Contains("<div id=""NorlaBex1"" data-theme=""NorlaBex1"" data-role=""navbar"" data-iconpos=""top"" >", html)
        ' The .pag link is exported as the .html page, and the transition and icon attributes
        ' appear only on the item that sets them.
        Assert.Contains("<li><a href=""my page.html"" data-transition=""slide"" data-icon=""home"" data-theme=""NorlaBex1"">Home</a></li>", html)
        Assert.Contains("<li><a href=""#"" data-theme=""NorlaBex1"">&nbsp;</a></li>", html)
        Assert.Contains("<li><a href=""#"" data-theme=""NorlaBex1"" class=""ui-btn-active"">Contact us</a></li>", html)
        ' The exported width is 790px, from the full-width bar on this page.
        Assert.Contains("#NorlaBex1 {position:relative;margin:3px 0px 3px 0px;width:790px;z-index:1;}", html)
        ' Normal (255, 153, 0) and active (x 0.75) backgrounds.
        Assert.Contains(".ui-btn-up-NorlaBex1, .ui-btn-down-NorlaBex1, .ui-btn-hover-NorlaBex1 { background-color: rgb(255, 153, 0);", html)
        Assert.Contains(".ui-btn-active.ui-btn-up-NorlaBex1, ", html)
        ' ExportCSSObject is called directly with a writer and a prepared CSS line and must report
        ' True.
        Assert.True(bar.ExportCSSObject(KernFileIO.KernFileIO.ToText(New Text.StringBuilder()), "#NorlaBex1 {height:5px;}", "", "NorlaBex1", 1, True, 0, 0, 0, 0))
    End Sub

    <Fact>
    Public Sub ExportWritesTheActiveStateInTheActiveColourAndFont()
        Dim bar = ThreeItems()
        bar.m_ColorActive = "ARGB:FF0000C8"
        bar.m_textFontActive = New LMUtilRes11.CLogFont("Courier", -20, 400)
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' The HTML is cut at the active rule so the checks below look only at the active state.
        Dim active = html.Substring(html.IndexOf(".ui-btn-active.ui-btn-up-NorlaBex1, "))
        Assert.Contains("{ background-color: rgb(0, 0, 200);", active)
        Assert.Contains("font-family: ""Courier"";", active)
    End Sub

    <Fact>
    Public Sub ExportLinksjQueryMobileAfterjQueryAndNoScriptLibrary()
        ThreeItems()
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        Dim jquery = html.IndexOf("<script src='wc-jquerymobile/jquery.min.js'></script>")
        ' InRange checks that jquery.min.js is present and comes before the jQuery Mobile script.
        Assert.InRange(jquery, 0, html.IndexOf("<script src='wc-jquerymobile/jquery.mobile-1.4.1.min.js'></script>"))
        Assert.Contains("<link rel='stylesheet' href='wc-jquerymobile/jquery.mobile-1.4.1.min.css'>", html)
        ' The jQuery Mobile files are copied into wc-jquerymobile under the web folder.
        Assert.True(File.Exists(Path.Combine(m_kernel.WebPath, "wc-jquerymobile", "jquery.mobile-1.4.1.min.js")))
        Assert.DoesNotContain("lmpagescripts.js", html)
    End Sub

    <Fact>
    Public Sub IconsOnlyExportNoCaptionsAndAnEmptyBarNothing()
        Dim bar = ThreeItems()
        ' With notext the data-iconpos attribute and the captions are left out, but the active
        ' item keeps its class.
        bar.m_iconpos = "notext"
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        Assert.Contains("data-role=""navbar"" >", html)
        Assert.DoesNotContain("Contact us</a>", html)
        Assert.Contains("class=""ui-btn-active""></a></li>", html)

        ' With no items left, export writes no navbar at all.
        bar.m_items.Clear()
        html = File.ReadAllText(m_kernel.ExportPage())
        Assert.DoesNotContain("data-role=""navbar""", html)
        Assert.Equal(0, bar.GetNavItemCount())
    End Sub

    <Fact>
    Public Sub PastedBarEqualsTheCopiedOneWithItsOwnItems()
        Dim first = ThreeItems()
        first.m_iconpos = "bottom"
        first.m_ColorNormal = "GlobalColor3"
        Dim second = InsertNavbar()
        ' CopyFrom copies the items rather than sharing them: changing the second bar's first item
        ' leaves the first bar's unchanged.
        second.CopyFrom(first)
        Assert.Equal("bottom", second.m_iconpos)
        Assert.Equal("GlobalColor3", second.m_ColorNormal)
        Assert.Equal(Captions(first), Captions(second))
        Assert.Equal(m_dir & "my page.pag", second.GetNavItem(0).m_branch.LinkTo)
        second.GetNavItem(0).m_caption = "Start"
        second.GetNavItem(0).m_branch.LinkTo = ""
        Assert.Equal("Home", first.GetNavItem(0).m_caption)
        Assert.Equal(m_dir & "my page.pag", first.GetNavItem(0).m_branch.LinkTo)
    End Sub

End Class
