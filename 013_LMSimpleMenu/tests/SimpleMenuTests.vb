Imports System.IO
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context
Imports LMSimpleMenu.Model

''' <summary>The menu's page-object jobs, through the host example's own joining of the part.</summary>
Public Class SimpleMenuTests
    Implements IDisposable

    ''' <summary>
    ''' Each test object works in its own temporary folder, named by a fresh GUID so runs never
    ''' share files; the trailing separator lets every path below be built by plain concatenation.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "lmsimplemenu-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly m_kernel As CLMKernel

    Public Sub New()
        Directory.CreateDirectory(m_dir)
        ' CoreCtx and AppCtx are process-wide static state, so the constructor sets every value
        ' the tests rely on before any menu is inserted.
        CoreCtx.IsMobile = False
        CoreCtx.IsHeadLess = True
        m_kernel = New CLMKernel With {.ScnPath = m_dir, .PageFilename = m_dir & "index.pag", .WebPath = m_dir & "web" & Path.DirectorySeparatorChar}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        ' Host.Program.Insert builds its objects through this factory, which is how InsertMenu
        ' gets an OBJSimpleMenu back.
        CLMKernel.ObjectFactory = AddressOf Host.PageObjects.Create
        ' The instance cache outlives a test; clearing it makes the first menu inserted in every
        ' test take the name menu1 again.
        MenuInstanceManager.ClearCache()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CoreCtx.IsMobile = False
        ' IsMobile is put back and the cache cleared so a mobile test or its instances cannot leak
        ' into the next test.
        MenuInstanceManager.ClearCache()
        Directory.Delete(m_dir, True)
    End Sub

    Private Function InsertMenu() As OBJSimpleMenu
        ' Insert returns the host's object; ManageObject is the menu itself, which is cast so the
        ' tests can reach its members.
        Return CType(Host.Program.Insert(m_kernel, "LMSimpleMenu.DLL").ManageObject, OBJSimpleMenu)
    End Function

    <Fact>
    Public Sub InsertSharesTheFirstInstanceAndPreviewsItsElements()
        Dim first = InsertMenu()
        ' The second insert joins the first menu's instance instead of making menu2, so both
        ' objects report menu1.
        Dim second = InsertMenu()
        Assert.Equal("menu1", first.MenuInstance.Name)
        Assert.Equal("menu1", second.MenuInstance.Name)
        ' 715 by 40 is the desktop size at insertion; the next test gets 250 by 100 with IsMobile
        ' set.
        Assert.Equal(715, first.m_objectwrp.w)
        Assert.Equal(40, first.m_objectwrp.h)
        Assert.Equal(3, second.MenuConfiguration.Elements.Count)
        ' GetLinkToWebPage returns the preview file's path; it holds the element names and CSS
        ' scoped to the object name LMSimpleMenu1.
        Dim preview = File.ReadAllText(first.GetLinkToWebPage())
        Assert.Contains("Element 2", preview)
        Assert.Contains("ul.level0.LMSimpleMenu1", preview)
    End Sub

    <Fact>
    Public Sub OnMobileTheMenuTakesTheMobileSize()
        ' Set before the insert, because the size is chosen when the object is inserted.
        CoreCtx.IsMobile = True
        Dim menu = InsertMenu()
        Assert.Equal(250, menu.m_objectwrp.w)
        Assert.Equal(100, menu.m_objectwrp.h)
    End Sub

    <Fact>
    Public Sub SwitchingInstanceInTheTabPushesUndo()
        Dim menu = InsertMenu()
        ' CreateInstance moves the given object to the new instance at once, so the tab below
        ' opens on menu2.
        menu.InstanceManager.CreateInstance("menu2", menu)
        Assert.Equal("menu2", menu.MenuInstance.Name)
        Dim page As New TabPage()
        menu.ShowTabElement(page)
        ' The combo is searched for by name among all controls under the tab's first control; Find
        ' throws if it is absent.
        Dim combo = CType(page.Controls(0).Controls.Find("instanceCombo", True)(0), ComboBox)
        ' Only setting SelectedIndex switches the object to menu1 and pushes one undo step, which
        ' Undo then reverts to menu2.
        combo.SelectedIndex = combo.Items.Cast(Of InstanceViewModel)().ToList().FindIndex(Function(i) i.InstanceValue = "menu1")
        Assert.Equal("menu1", menu.MenuInstance.Name)
        Assert.True(m_kernel.Undo())
        Assert.Equal("menu2", menu.MenuInstance.Name)
    End Sub

    <Fact>
    Public Sub ChangesReachTheOtherObjectsOfTheInstanceOnly()
        Dim a = InsertMenu()
        Dim b = InsertMenu()
        Dim c = InsertMenu()
        ' c moves to menu2 while a and b stay on menu1, so one change through a should reach b and
        ' not c.
        c.InstanceManager.CreateInstance("menu2", c)
        a.MenuConfiguration = MenuConfigurationFactory.CreateDefaultConfiguration(m_kernel)
        a.MenuConfiguration.PrimaryColor = "ARGB:FF112233"
        ' The new colour reaches b only after HasChanged(True) is called on a.
        a.HasChanged(True)
        Assert.Equal("ARGB:FF112233", b.MenuConfiguration.PrimaryColor)
        Assert.NotEqual("ARGB:FF112233", c.MenuConfiguration.PrimaryColor)
    End Sub

    <Fact>
    Public Sub SavedPageOpensToTheSameMenuWithItsLinks()
        Dim menu = InsertMenu()
        ' These edits are made in memory only; SavePage has to write them to Menu/menu1.json under
        ' the scene folder.
        menu.MenuConfiguration.Type = "vertical"
        menu.MenuConfiguration.Elements(1).Children(0).Branch.LinkTo = m_dir & "about.pag"
        m_kernel.SavePage(m_kernel.PageFilename)
        Assert.True(File.Exists(m_dir & "Menu" & Path.DirectorySeparatorChar & "menu1.json"))

        ' Clearing the cache forces the second kernel to read the instance back from its file
        ' rather than reuse the live one.
        MenuInstanceManager.ClearCache()
        Dim other As New CLMKernel With {.ScnPath = m_dir}
        ' LoadPage returns the problems it met; an empty result means every object loaded.
        Assert.Empty(other.LoadPage(m_kernel.PageFilename))
        Dim copy = CType(other.Objects(0).ManageObject, OBJSimpleMenu)
        Assert.Equal("menu1", copy.MenuInstance.Name)
        Assert.Equal("vertical", copy.MenuConfiguration.Type)
        Assert.Equal(m_dir & "about.pag", copy.MenuConfiguration.Elements(1).Children(0).Branch.LinkTo)
    End Sub

    <Fact>
    Public Sub ExportWritesTheInstanceScriptInTheWebFolder()
        InsertMenu()
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' The instance script is written in WebPath and named after the instance, not after the
        ' object.
        Dim js = File.ReadAllText(m_kernel.WebPath & "menu1.simplemnu.js")
        Assert.Contains("<script type='text/javascript' src='menu1.simplemnu.js'></script>", html)
        Assert.Contains("LMSimpleMenuBuilder('LMSimpleMenu1', LMSimpleMenuConfigTemplate['menu1'].html", html)
        Assert.Contains("<div id='LMSimpleMenu1'></div>", html)
        Assert.Contains("LMSimpleMenuConfigTemplate['menu1'] = { html: ""<ul data-list-level='0'", js)
        ' Besides the per-instance script, the shared builder script is written to the web folder.
        Assert.True(File.Exists(m_kernel.WebPath & "lmsimplemenu.js"))
    End Sub

    <Fact>
    Public Sub CopyGivesAnEqualMenuOfTheSameInstance()
        Dim source = InsertMenu()
        source.MenuConfiguration.Elements(0).Branch.LinkTo = "http://example.org/"
        Dim copy = InsertMenu()
        ' CopyFrom leaves copy in the same instance as source, with an equal configuration that
        ' keeps the link set on source.
        copy.CopyFrom(source)
        Assert.True(copy.MenuConfiguration.IsEquals(source.MenuConfiguration))
        Assert.Equal("http://example.org/", copy.MenuConfiguration.Elements(0).Branch.LinkTo)
        Assert.Equal(source.MenuInstance.Name, copy.MenuInstance.Name)
    End Sub

    <Fact>
    Public Sub PropertyBagSetsColoursAndReplacesTheElements()
        Dim menu = InsertMenu()
        ' Every bag value is a string: NumElements 2 replaces the three default elements with two,
        ' the second falls back to "Element 1", "NULL" as a colour gives GlobalColor2, and
        ' OpenNewPage True gives the window _blank.
        menu.ApplyPropertyBag("{""PrimaryColor"":""ARGB:FF00FF00"",""SecondaryColor"":""NULL"",""NumElements"":""2"",""Element0Name"":""Home"",""Element0URL"":""index.html"",""Element0OpenNewPage"":""True""}")
        Assert.Equal("ARGB:FF00FF00", menu.MenuConfiguration.PrimaryColor)
        Assert.Equal("GlobalColor2", menu.MenuConfiguration.SecondaryColor)
        Assert.Equal({"Home", "Element 1"}, menu.MenuConfiguration.Elements.Select(Function(e) e.Name).ToArray())
        Assert.Equal("_blank", menu.MenuConfiguration.Elements(0).Branch.BrowserWindowName)
    End Sub

    <Fact>
    Public Sub PresetChangesTheStyleButNotTheElements()
        Dim menu = InsertMenu()
        ' The style's Elements list is empty, yet applying it keeps the menu's three elements
        ' while the style values are taken and IsIdenticalToStyle still reports a match.
        Dim style As New MenuStyle("Test", "{""PrimaryColor"":""ARGB:FF333333"",""PrimarySpacing"":""0"",""Elements"":[],""PrimaryTextFont"":{""lfFaceName"":""Verdana"",""lfHeight"":-14,""lfWeight"":700,""lfItalic"":0,""lfUnderline"":0,""col"":""White""}}")
        Call New PresetStyleApplier().ApplyStyle(menu, style)
        Assert.Equal("ARGB:FF333333", menu.MenuConfiguration.PrimaryColor)
        Assert.Equal("0", menu.MenuConfiguration.PrimarySpacing)
        Assert.Equal(700, menu.MenuConfiguration.PrimaryTextFont.lfWeight)
        Assert.Equal(3, menu.MenuConfiguration.Elements.Count)
        Assert.True(menu.MenuConfiguration.IsIdenticalToStyle(style))
    End Sub

    <Fact>
    Public Sub SwitchingToAnInstanceWithoutBranchesKeepsItsOwnConfiguration()
        Dim menu = InsertMenu()
        menu.MenuConfiguration.PrimaryColor = "ARGB:FF445566"
        Dim other = MenuConfigurationFactory.CreateEmptyConfiguration()
        other.Elements.Add(New MenuElement("Only"))
        ' menu9 exists only as a file written straight into the Menu folder, never created through
        ' the manager.
        File.WriteAllText(m_dir & "Menu" & Path.DirectorySeparatorChar & "menu9.json", Newtonsoft.Json.JsonConvert.SerializeObject(other))
        ' The switch loads menu9's own configuration; the file written back must not pick up the
        ' colour set on menu1.
        menu.InstanceManager.SwitchInstanceForElement("menu9", menu)
        Assert.Equal("Only", menu.MenuConfiguration.Elements.Single().Name)
        Dim saved = File.ReadAllText(m_dir & "Menu" & Path.DirectorySeparatorChar & "menu9.json")
        Assert.DoesNotContain("ARGB:FF445566", saved)
        Assert.Contains("Only", saved)
    End Sub

    <Fact>
    Public Sub RenameAndDeleteMoveTheFilesAndTheObjects()
        Dim menu = InsertMenu()
        ' SavedElement writes menu1.json first, so the rename has a file to move to main.json.
        menu.InstanceManager.SavedElement(menu)
        menu.InstanceManager.RenameInstance("menu1", "main")
        Assert.Equal("main", menu.MenuInstance.Name)
        Assert.True(File.Exists(m_dir & "Menu" & Path.DirectorySeparatorChar & "main.json"))
        ' After the rename the name menu1 is free again, so it is the one offered.
        Assert.Equal("menu1", menu.InstanceManager.FindValidInstanceName())
        ' Deleting the object's current instance leaves it on BidonInstanceName with no elements
        ' and removes main.json; one Undo brings back main.
        menu.InstanceManager.DeleteInstance("main")
        Assert.Equal(menu.InstanceManager.BidonInstanceName, menu.MenuInstance.Name)
        Assert.Empty(menu.MenuConfiguration.Elements)
        Assert.False(File.Exists(m_dir & "Menu" & Path.DirectorySeparatorChar & "main.json"))
        Assert.True(m_kernel.Undo())
        Assert.Equal("main", menu.MenuInstance.Name)
    End Sub

    <Fact>
    Public Sub AddingAnElementSelectsTheNewElementForEditing()
        Dim menu = InsertMenu()
        Dim elements = menu.MenuConfiguration.Elements
        Dim column As New MenuLevelConfigurationUserControl(0, elements)
        Dim added As MenuElement = Nothing
        ' The event passes the element ByRef; the handler keeps it so it can be compared with the
        ' list's last entry.
        AddHandler column.ElementAdded, Sub(i As Integer, ByRef e As MenuElement) added = e
        ' AddElementLevel is private, so it is invoked through reflection; it appends to the same
        ' Elements list the column was given.
        column.GetType().GetMethod("AddElementLevel", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(column, Nothing)
        Assert.Same(elements.Last(), added)
        Assert.Equal(4, elements.Count)
    End Sub
End Class
