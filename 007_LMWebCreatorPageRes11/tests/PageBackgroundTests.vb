Imports System.Reflection
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The page background dialog as the host opens it on its page.</summary>
Public Class PageBackgroundTests
    ''' <summary>
    ''' A fresh kernel per test; the constructor makes it the shared AppCtx kernel so the dialog
    ''' works on this page.
    ''' </summary>
    Private ReadOnly m_kernel As New CLMKernel()

    Public Sub New()
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
    End Sub

    ''' <summary>Opens the dialog on the page and runs its first activation, as showing it does.</summary>
    Private Function Open() As FormPageBackground
        ' OnActivated is not public, so after Show it is called by reflection with empty event
        ' arguments.
        Dim form As New FormPageBackground(m_kernel.PageObject)
        form.Show()
        GetType(FormPageBackground).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {EventArgs.Empty})
        Return form
    End Function

    ''' <summary>A control of the dialog (its designer declares them Friend).</summary>
    Private Shared Function Ctl(Of T)(ByVal form As FormPageBackground, ByVal name As String) As T
        ' Looks up a non-public instance property by name; a wrong name gives Nothing and then a
        ' null reference on GetValue.
        Return CType(GetType(FormPageBackground).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    Private Shared Sub Click(ByVal form As FormPageBackground, ByVal handler As String)
        ' Calls a click handler directly with a Nothing sender, without going through the button.
        GetType(FormPageBackground).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {Nothing, EventArgs.Empty})
    End Sub

    Private Sub GiveThePageAnImageWithTwoMasks()
        ' Puts the page in image mode with a background file, a mask source and two masks, each
        ' with its own palette colour.
        Dim page = m_kernel.PageObject
        page.BackgroundFile = "bg.png"
        page.SetMaskSource("tile.png")
        page.AddMask("m1.png", "GlobalColor2")
        page.AddMask("m2.png", "GlobalColor3")
    End Sub

    <Fact>
    Public Sub ColourModeWritesTheColourClearsTheImageAndUndoes()
        GiveThePageAnImageWithTwoMasks()
        Dim form = Open()
        ' Choosing colour mode and pressing OK writes the colour and drops the image and all
        ' masks.
        Ctl(Of RadioButton)(form, "RadioColor").Checked = True
        Ctl(Of LanneTec.UCLibColorCombo)(form, "UcLibBGColor").Couleur = "GlobalColor4"
        Click(form, "ButOk_Click")
        Dim page = m_kernel.PageObject
        Dim n As Integer
        page.GetNMasks(n)
        Assert.Equal(DialogResult.OK, form.DialogResult)
        Assert.Equal("GlobalColor4", page.BGColor)
        Assert.Equal("", page.BackgroundFile)
        Assert.Equal(0, n)

        ' A single Undo restores all three values, so OK records one undo step; "Color6" is the
        ' page's colour before the dialog.
        Assert.True(m_kernel.Undo())
        page.GetNMasks(n)
        Assert.Equal("Color6", page.BGColor)
        Assert.Equal("bg.png", page.BackgroundFile)
        Assert.Equal(2, n)
    End Sub

    <Fact>
    Public Sub ImageModeKeepsThePagesMasksOnceAndShowsTheirColours()
        GiveThePageAnImageWithTwoMasks()
        Dim form = Open()
        ' The page has a background file, so the dialog opens in image mode with one visible
        ' colour combo per mask.
        Assert.True(Ctl(Of RadioButton)(form, "RadioBkFilename").Checked)
        Assert.True(form.UcLibColorCombo1.Visible)
        Assert.True(form.UcLibColorCombo2.Visible)
        Assert.Equal("GlobalColor3", form.UcLibColorCombo2.Couleur)

        ' The colour chosen in the first mask's combo, as its SettingChanged hands it on.
        form.UcLibColorCombo1.Couleur = "GlobalColor5"
        ' The handler takes no parameters, hence the Nothing argument list.
        GetType(FormPageBackground).GetMethod("UcLibColorComboR1_SettingChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, Nothing)
        Click(form, "ButOk_Click")
        Dim page = m_kernel.PageObject
        Dim n As Integer, file As String = Nothing, colour As String = Nothing, source As String = Nothing
        page.GetNMasks(n)
        ' OK rewrites the masks instead of adding to them: there are still two, the first carries
        ' its new colour, and the mask source and image are unchanged.
        Assert.Equal(2, n)
        page.GetMask(0, file, colour)
        Assert.Equal("m1.png", file)
        Assert.Equal("GlobalColor5", colour)
        page.GetMaskSource(source)
        Assert.Equal("tile.png", source)
        Assert.Equal("bg.png", page.BackgroundFile)
    End Sub

    <Fact>
    Public Sub EscapeCancelsAndLeavesThePage()
        Dim form = Open()
        Ctl(Of RadioButton)(form, "RadioBkFilename").Checked = True
        Ctl(Of LMUtilRes11.LMPathBox)(form, "LmBackgroundFile").Text = "other.png"
        ' ProcessDialogKey is protected; Escape cancels without writing the typed file or
        ' recording an undo step.
        GetType(FormPageBackground).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {Keys.Escape})
        Assert.Equal(DialogResult.Cancel, form.DialogResult)
        Assert.Equal("", m_kernel.PageObject.BackgroundFile)
        Assert.Equal(0, m_kernel.UndoCount)
    End Sub

    <Fact>
    Public Sub MasksSurviveSaveAndOpen_AndTheExportPaintsThemInTheirColours()
        ' Uses a unique temp folder, which Finally removes even when an assert fails.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "pagebg-" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(dir)
        Try
            m_kernel.ScnPath = dir
            m_kernel.WebPath = dir & "web" & IO.Path.DirectorySeparatorChar
            ' A red image; the mask is painted black on its left half, white (not painted) elsewhere.
            Using bg As New Bitmap(4, 2), mask As New Bitmap(4, 2), g = Graphics.FromImage(bg), gm = Graphics.FromImage(mask)
                g.Clear(Color.Red)
                gm.Clear(Color.White)
                gm.FillRectangle(Brushes.Black, 0, 0, 2, 2)
                bg.Save(dir & "bg.png")
                mask.Save(dir & "m1.png")
            End Using
            m_kernel.PageObject.BackgroundFile = dir & "bg.png"
            m_kernel.PageObject.AddMask(dir & "m1.png", "GlobalColor2")
            ' Opens the dialog and confirms it unchanged before the page is saved.
            Click(Open(), "ButOk_Click")
            m_kernel.SavePage(dir & "index.pag")
            ' Clearing the masks in memory means the count after LoadPage can only come from the
            ' saved file.
            m_kernel.PageObject.ClearMasks()

            m_kernel.LoadPage(dir & "index.pag")
            Dim n As Integer
            m_kernel.PageObject.GetNMasks(n)
            Assert.Equal(1, n)
            ' Export copies the background into web/images, painting each mask's black area in
            ' that mask's colour.
            Dim html = IO.File.ReadAllText(m_kernel.ExportPage())
            Assert.Contains("background-image:url('images/bg.png')", html)
            Dim r, g2, b, lum As Integer, alpha As Double
            ' Fetches GlobalColor2's RGB from the palette through ByRef arguments, to compare with
            ' the exported pixels.
            m_kernel.FindColorInPalette("GlobalColor2", alpha, r, g2, b, lum, -1)
            Using exported As New Bitmap(dir & "web" & IO.Path.DirectorySeparatorChar & "images" & IO.Path.DirectorySeparatorChar & "bg.png")
                ' Pixel (1,1) lies under the black half and takes the mask colour, while (3,1)
                ' lies under white and stays red.
                Assert.Equal(Color.FromArgb(r, g2, b).ToArgb(), exported.GetPixel(1, 1).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), exported.GetPixel(3, 1).ToArgb())
            End Using
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub
End Class
