Imports System.IO
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The line's page-object jobs, through the host example's own joining of the part.</summary>
Public Class LineTests
    Implements IDisposable

    ''' <summary>
    ''' The folder path ends with a separator, so the file paths below are formed by plain
    ''' concatenation.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "lmline-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly m_kernel As CLMKernel

    Public Sub New()
        Directory.CreateDirectory(m_dir)
        ' CoreCtx.IsMobile is shared state that the mobile tests set, so it is reset here and
        ' again in Dispose.
        CoreCtx.IsMobile = False
        ' The kernel's scene, page and web paths all lie inside the test folder, which Dispose
        ' deletes.
        m_kernel = New CLMKernel With {.ScnPath = m_dir, .PageFilename = m_dir & "index.pag", .WebPath = m_dir & "web" & Path.DirectorySeparatorChar}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        ' The kernel creates page objects through the host's own factory, so the line part is
        ' joined the way the host joins it.
        CLMKernel.ObjectFactory = AddressOf Host.PageObjects.Create
        ' The shared m_tabelems list is cleared, so entries left by an earlier test do not carry
        ' over.
        KernelManageObject.CLMManageObject.m_tabelems.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CoreCtx.IsMobile = False
        Directory.Delete(m_dir, True)
    End Sub

    Private Function InsertLine() As CLMObject
        Return Host.Program.Insert(m_kernel, "LMLINE.DLL")
    End Function

    <Fact>
    Public Sub InsertGivesTheDefaultSizeAndDrawsTheLine()
        Dim obj = InsertLine()
        Assert.Equal(300, obj.w)
        Assert.Equal(18, obj.h)
        Using bmp As New Bitmap(300, 18)
            Using g = Graphics.FromImage(bmp)
                obj.ManageObject.Draw(g, 0, 0, 300, 18)
            End Using
            ' The centre pixel of the 300x18 drawing must not be fully transparent, which shows
            ' the line was drawn across it.
            Assert.True(bmp.GetPixel(150, 9).A > 0)
        End Using
    End Sub

    <Fact>
    Public Sub OnMobileTheLineSpansThePageAndKeepsItsMargins()
        ' In mobile mode the inserted line takes the page object's width and a height of 20, with
        ' zero side margins and a top margin of 3.
        CoreCtx.IsMobile = True
        Dim obj = InsertLine()
        Assert.Equal(m_kernel.PageObject.w, obj.w)
        Assert.Equal(20, obj.h)
        Assert.Equal(0, obj.margin_left)
        Assert.Equal(0, obj.margin_right)
        Assert.Equal(3, obj.margin_top)
    End Sub

    <Fact>
    Public Sub EditingTheThicknessInTheTabPushesUndo()
        Dim obj = InsertLine()
        Dim line = CType(obj.ManageObject, OBJLine)
        Dim page As New TabPage()
        line.ShowTabElement(page)
        Dim tab = CType(page.Controls(0), TabLine)
        ' Setting the value raises the tab's change handler, which writes the thickness to the
        ' object and pushes an undo entry; Undo then restores the default of 2.
        CType(tab.Controls.Find("txtThickness", True)(0), NumericUpDown).Value = 7
        Assert.Equal(7, line.m_Thickness)
        Assert.True(m_kernel.Undo())
        Assert.Equal(2, line.m_Thickness)
    End Sub

    <Fact>
    Public Sub UndoingTheShadowUntickShowsItsSettingsAgain()
        Dim line = CType(InsertLine().ManageObject, OBJLine)
        Dim page As New TabPage()
        line.ShowTabElement(page)
        Dim tab = CType(page.Controls(0), TabLine)
        Dim shadow = CType(tab.Controls.Find("CheckBoxEnableShadow", True)(0), CheckBox)
        shadow.Checked = False
        Assert.True(m_kernel.Undo())
        ' Edit > Undo shows the object's tab again, as the host does.
        line.ShowTabElement(page)
        Assert.True(shadow.Checked)
        Assert.True(tab.Controls.Find("PanelShadowSettings", True)(0).Visible)
    End Sub

    <Fact>
    Public Sub SavedPageOpensToTheSameLineAndADamagedRecordIsRefused()
        Dim line = CType(InsertLine().ManageObject, OBJLine)
        line.m_Thickness = 5
        line.m_GradientColor1 = "GlobalColor1"
        line.m_DashStyle = 3
        line.m_EndCap = 8
        m_kernel.SavePage(m_kernel.PageFilename)

        Dim other As New CLMKernel With {.ScnPath = m_dir}
        ' LoadPage returns the names of the objects it refused, so an empty result means the whole
        ' page loaded.
        Assert.Empty(other.LoadPage(m_kernel.PageFilename))
        Dim copy = CType(other.Objects(0).ManageObject, OBJLine)
        Assert.Equal(5, copy.m_Thickness)
        Assert.Equal("GlobalColor1", copy.m_GradientColor1)
        Assert.Equal(3, copy.m_DashStyle)
        Assert.Equal(8, copy.m_EndCap)

        ' Replacing the substring "135 6 5 0" in the saved text damages the line's record, and
        ' LoadPage then reports LMLINE1 as refused.
        File.WriteAllText(m_kernel.PageFilename, File.ReadAllText(m_kernel.PageFilename).Replace("135 6 5 0", "angle"))
        Assert.Equal({"LMLINE1"}, other.LoadPage(m_kernel.PageFilename).ToArray())
    End Sub

    <Fact>
    Public Sub ExportWritesTheLineImageAndUsesItAsBackground()
        InsertLine()
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' The exported image is named from the page name and the object name, and it is written
        ' under web/images.
        Assert.True(File.Exists(m_kernel.WebPath & "images" & Path.DirectorySeparatorChar & "index_LMLINE1.png"))
        Assert.Contains("background:url('images/index_LMLINE1.png')", html)
        Assert.Contains("<div id='LMLINE1'></div>", html)
        Assert.Contains("LMObjects[objindex++] = LMDiv('LMLINE1');", html)
    End Sub

    <Fact>
    Public Sub MobileExportStretchesThreeStrips()
        CoreCtx.IsMobile = True
        InsertLine()
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' Mobile export writes separate left, middle and right images; each part's name is passed
        ' as the assertion message.
        For Each part In {"left", "middle", "right"}
            Assert.True(File.Exists(m_kernel.WebPath & "images" & Path.DirectorySeparatorChar & "index_LMLINE1" & part & ".png"), part)
        Next
        Assert.Contains("<div id='LMLINE1Middle'></div>", html)
        Assert.Contains("#LMLINE1Right {", html)
    End Sub

    <Fact>
    Public Sub PastedLineEqualsTheCopiedOne()
        Dim first = CType(InsertLine().ManageObject, OBJLine)
        first.m_Thickness = 9
        first.m_ShadowColor = "ARGB:FF102030"
        first.m_StartCap = 8
        Dim second = CType(InsertLine().ManageObject, OBJLine)
        ' CopyFrom must carry the thickness, shadow colour and start cap, and still yield a
        ' LinePropertyClass for the property grid.
        second.CopyFrom(first)
        Assert.Equal(9, second.m_Thickness)
        Assert.Equal("ARGB:FF102030", second.m_ShadowColor)
        Assert.Equal(8, second.m_StartCap)
        Assert.IsType(Of LinePropertyClass)(second.GetPropertyClass())
    End Sub

End Class
