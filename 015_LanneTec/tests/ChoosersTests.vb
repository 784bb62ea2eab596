Imports System.IO
Imports System.Reflection
Imports LMHypKernelWrp11

''' <summary>The choosers and dialogs, on the libraries that ship beside the program and a page of two lines.</summary>
Public Class ChoosersTests
    Inherits PageFixture

    ''' <summary>Shows the form as the host does and runs its first activation.</summary>
    Private Shared Function Opened(Of T As Form)(ByVal form As T) As T
        form.Show()
        ' OnActivated is protected on Form, so it is reached by reflection with the NonPublic and
        ' Instance flags. Invoking it raises the form's Activated handlers directly, whether or
        ' not the shown window actually got focus.
        GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {EventArgs.Empty})
        Return form
    End Function

    Private Shared Sub Pick(ByVal list As ListView, ByVal text As String)
        ' First throws InvalidOperationException when no item carries exactly this text, so a
        ' renamed library entry fails the test here.
        Dim item = list.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = text)
        ' Both the selection and the focused item are set, so a handler that reads either
        ' SelectedItems or FocusedItem sees the same entry.
        item.Selected = True
        list.FocusedItem = item
    End Sub

    <Fact>
    Public Sub ImageLibraryCopiesTheImageAndItsMasksIntoThePage()
        Using form = Opened(New FormSelectImage())
            ' The category must already be an item of the list box; setting SelectedItem to a
            ' value the list lacks leaves the selection unchanged.
            Find(Of ListBox)(form, "ListBoxCategories").SelectedItem = "Pictures"
            Pick(Find(Of ListView)(form, "ListView"), "Two-colour banner")
            Raise(form, "butOK_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Dim image = form.m_ImageSelect
            Assert.True(File.Exists(image.Filename))
            ' GetFullPath resolves any relative form of the copied file name. m_dir ends with a
            ' separator, which is why the folder name is appended directly.
            Assert.Equal(m_dir & "Images" & Path.DirectorySeparatorChar & "banner.png", Path.GetFullPath(image.Filename))
            Dim masks = image.Masks.Cast(Of FormSelectImage.Mask)().ToList()
            ' Assert.Equal compares the sequences in order, so the masks must come back with
            ' GlobalColor1 before GlobalColor2.
            Assert.Equal({"GlobalColor1", "GlobalColor2"}, masks.Select(Function(m) m.Color))
            Assert.All(masks, Sub(m) Assert.True(File.Exists(m.Filename)))
        End Using
    End Sub

    <Fact>
    Public Sub TileModeOpensOnTheTileLibrary()
        ' m_Tile is set before the first activation, because the category and item lists are
        ' filled there.
        Dim form As New FormSelectImage With {.m_Tile = True}
        Using Opened(form)
            Assert.Equal("Tiles", Find(Of ListBox)(form, "ListBoxCategories").SelectedItem)
            Assert.Equal({"Paper", "Stripes"}, Find(Of ListView)(form, "ListView").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
        End Using
    End Sub

    <Fact>
    Public Sub SoundLibraryPreviewsAndCopiesTheSound()
        Using form = Opened(New FormSelectSound())
            Assert.Equal("Sounds", Find(Of ListBox)(form, "ListBoxCategories").SelectedItem)
            Pick(Find(Of ListView)(form, "ListView"), "Bell")
            Raise(form, "butPlay_Click", EventArgs.Empty)
            ' The preview player sits in a private field, so it is read by reflection and cast to
            ' the preview type to see what is playing.
            Dim preview = CType(GetType(FormSelectSound).GetField("m_sound", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), CLMPreviewSound)
            ' Only the end is checked because Playing holds a path, not the bare library name.
            Assert.EndsWith("bell.wav", preview.Playing)
            Assert.True(Find(Of Button)(form, "butStop").Enabled)
            Raise(form, "butOK_Click", EventArgs.Empty)
            ' Pressing OK copies the chosen sound into the Sounds folder of the project, and
            ' SoundSelect names that copy.
            Assert.Equal(m_dir & "Sounds" & Path.DirectorySeparatorChar & "bell.wav", Path.GetFullPath(form.SoundSelect.Filename))
            Assert.True(File.Exists(form.SoundSelect.Filename))
        End Using
    End Sub

    <Fact>
    Public Sub PageChooserListsTheProjectFoldersAndNewCreatesAPage()
        ' The current page is written to disk first so the chooser has a page file to list in the
        ' root folder.
        m_kernel.SavePage(m_kernel.PageFilename)
        ' Pages exists but holds no page yet; the next assertion expects only the root entry, and
        ' Pages appears only after a page is created in it.
        Directory.CreateDirectory(m_dir & "Pages")
        ' The page library names the new page as the host does, with backslashes.
        Dim newPage = m_dir & "Pages\news.pag"
        Using form As New FormPageChooser()
            Dim folders = Find(Of ComboBox)(form, "ComboBoxFolder")
            Assert.Equal({".\"}, folders.Items.Cast(Of String)())
            Assert.Equal({" (index.pag)"}, Find(Of ListView)(form, "ListView").Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
            ' NewPageAction stands in for the host's new-page dialog. It fills the ByRef page name
            ' and extension and returns True to report that a page was made.
            form.NewPageAction = Function(parent As Control, ByRef pagename As String, ByRef extension As String)
                                     ' The new page is built from the current page as its
                                     ' template, which is why it holds the same two objects
                                     ' checked below.
                                     m_kernel.CreatePageFromTemplate(m_kernel, newPage, m_kernel.PageFilename, "News", 0)
                                     pagename = newPage
                                     extension = ".php"
                                     Return True
                                 End Function
            Raise(form, "butNew_Click", EventArgs.Empty)
            ' After a new page is made, the folder combo switches to the folder that holds it.
            Assert.Equal(".\Pages\", folders.SelectedItem)
            Assert.Equal(newPage, form.PageName)
            Assert.Equal(2, New CLMKernel().GetTempKernel(newPage).Objects.Count)

            ' A page chosen by name is the one kept, wherever the list's focus stands.
            File.Copy(newPage, m_dir & "Pages\other.pag")
            ' Setting SelectedItem to the value it already holds raises no change event. Moving to
            ' index 0 first makes the return to Pages reload the list, which now holds both pages.
            folders.SelectedIndex = 0
            folders.SelectedItem = ".\Pages\"
            Dim list = Find(Of ListView)(form, "ListView")
            ' Showing the form creates the window handles before the list's focus is moved.
            form.Show()
            ' Each item's Tag holds the page path, which is what PageName is compared against.
            Dim pages = list.Items.Cast(Of ListViewItem)().Select(Function(i) CStr(i.Tag)).ToArray()
            ' Focus is put on the first page while the second is named, so the getter must return
            ' the named page and not the focused one.
            list.FocusedItem = list.Items(0)
            form.PageName = pages(1)
            Assert.Equal(pages(1), form.PageName)
        End Using
    End Sub

    <Fact>
    Public Sub AnchorChooserOffersTheObjectsOfThePage()
        Using form As New FormAnchorChooser(m_kernel)
            ' The current page's objects are listed with LMLINE2 before LMLINE1.
            Assert.Equal({"LMLINE2", "LMLINE1"}, Find(Of ListBox)(form, "lbObjects").Items.Cast(Of String)())
            ' The anchor name is the object name behind the "#ANCHOR_" prefix, and it reads back
            ' unchanged.
            form.AnchorName = "#ANCHOR_LMLINE1"
            Assert.Equal("#ANCHOR_LMLINE1", form.AnchorName)
        End Using
    End Sub

    <Fact>
    Public Sub AnchorPageChooserReadsTheAnchorsOfAnotherPage()
        ' A second kernel in the same folder builds the other page, so the one under test keeps
        ' its two lines.
        Dim other As New CLMKernel With {.ScnPath = m_dir}
        Host.Program.Insert(other, "LMLINE.DLL").objectname = "Contact"
        Dim page = m_dir & "contact.pag"
        other.SavePage(page)
        Using form As New FormAnchorPageChooser()
            ' A name that starts with a page path switches the dialog to that page and loads that
            ' page's objects into the list.
            form.AnchorName = page & "#ANCHOR_Contact"
            Assert.True(Find(Of RadioButton)(form, "radOtherPage").Checked)
            Assert.Equal({"Contact"}, Find(Of ListBox)(form, "lbObjects").Items.Cast(Of String)())
            Assert.Equal(page & "#ANCHOR_Contact", form.AnchorName)
            ' Switching back to the current page reloads the list with the objects of the page
            ' being edited.
            Find(Of RadioButton)(form, "radCurrentPage").Checked = True
            Assert.Equal({"LMLINE2", "LMLINE1"}, Find(Of ListBox)(form, "lbObjects").Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub ObjectChooserLeavesOutTheAskingObject()
        ' The object named in the constructor is the one asking, and it is left out of the list.
        Using form As New FormObjectChooser(m_kernel, True, "LMLINE2")
            Assert.Equal({"LMLINE1"}, Find(Of ListBox)(form, "lbObjects").Items.Cast(Of String)())
            form.ObjectName = "LMLINE1"
            Assert.Equal("LMLINE1", form.ObjectName)
        End Using
    End Sub

    <Fact>
    Public Sub UrlDialogShowsTheBranchLinkAndCompletesAWebAddress()
        Dim branch As CLMBranch = Nothing
        ' GetBranch returns the branch through its ByRef argument.
        m_line1.GetBranch(0, branch)
        branch.LinkTo = "https://shop.example/"
        Using form As New FormURL(m_kernel)
            form.SetBranch(branch)
            Assert.Equal("https://shop.example/", form.txtURL.Text)
            ' On OK, an address typed without a scheme is written back into the text box with the
            ' https scheme added.
            form.txtURL.Text = "www.example.com"
            Raise(form, "butOK_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.OK, form.DialogResult)
            Assert.Equal("https://www.example.com", form.txtURL.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MenuFilesListTheProjectMenusAndANewName()
        File.WriteAllText(m_dir & "main.MNU", "")
        ' The menu file given here is the current one, so it starts as the form's Filename.
        Using form = Opened(New FormSelectMenu(m_dir, m_dir & "main.MNU"))
            Assert.Equal({"main.MNU"}, Find(Of ListBox)(form, "ListBoxMenus").Items.Cast(Of String)())
            Assert.Equal(m_dir & "main.MNU", form.Filename)
            Using name As New FormMenuName(m_dir)
                Find(Of TextBox)(name, "txtMenuName").Text = "top"
                Raise(name, "ButOk_Click", EventArgs.Empty)
                Assert.Equal(DialogResult.OK, name.DialogResult)
                ' The typed name gets the project folder prepended and the MNU extension appended.
                Assert.Equal(m_dir & "top.MNU", name.Filename)
            End Using
            ' The caller's menu still exists: Cancel leaves.
            Raise(form, "butCancel_Click", EventArgs.Empty)
            ' The Cancel handler closes and disposes the form itself; the end of the Using block
            ' then disposes it a second time.
            Assert.True(form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub PaletteListShowsTheProjectPalettesWithTheCurrentOne()
        m_kernel.SaveTemplateColors(m_dir & "blue.LMPAL")
        Using name As New FormPaletteName(m_dir)
            Find(Of TextBox)(name, "txtPaletteName").Text = "red"
            ' Filename is derived from the text as soon as it is typed, without OK: "red" gives
            ' m_dir plus "red.LMPAL".
            Assert.Equal(m_dir & "red.LMPAL", name.Filename)
            m_kernel.SaveTemplateColors(name.Filename)
        End Using
        ' The kernel's current palette is the item the list selects when it opens.
        m_kernel.PaletteFilename = m_dir & "blue.LMPAL"
        Using form = Opened(New FormSelectPalette())
            ' The items are sorted before the comparison, so only which palettes are listed is
            ' checked, not their order.
            Assert.Equal({m_dir & "blue.LMPAL", m_dir & "red.LMPAL"}, form.ListBoxPalettes.Items.Cast(Of String)().OrderBy(Function(s) s))
            Assert.Equal(m_dir & "blue.LMPAL", form.ListBoxPalettes.SelectedItem)
            Raise(form, "butOK_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.OK, form.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub MaskAdminKeepsEachMaskColourAndSource()
        Using form As New FormMaskAdmin()
            ' Init gives the form its kernel before any mask is added, because the swatches take
            ' their colours from that kernel's palette.
            form.Init(m_kernel)
            ' Each mask pairs a colour with a source: here a grey value, and below an image file.
            form.PushMask("GlobalColor2", "Value:128")
            form.PushMask("ARGB:FF102030", m_dir & "mask.png")
            Assert.Equal(2, form.GetMaskCount())
            Dim colour As String = Nothing, source As String = Nothing
            form.GetMask(0, colour, source)
            Assert.Equal({"GlobalColor2", "Value:128"}, {colour, source})
            form.GetMask(1, colour, source)
            Assert.Equal({"ARGB:FF102030", m_dir & "mask.png"}, {colour, source})
            Dim swatch = Find(Of ListView)(form, "ListViewMasks").Items(0).SubItems(1).BackColor
            ' Sub-item 1 of the first row is painted in the RGB of GlobalColor2, the palette
            ' colour of the first mask.
            Assert.Equal({102, 153, 204}, {CInt(swatch.R), CInt(swatch.G), CInt(swatch.B)})
        End Using
        Using link As New FormLinkMask()
            ' A source of the form "Value:n" selects the grey-value option and yields n as
            ' GreyValue.
            link.Source = "Value:64"
            Assert.True(Find(Of RadioButton)(link, "radGreyValue").Checked)
            Assert.Equal(64, link.GreyValue)
        End Using
    End Sub

    <Fact>
    Public Sub OpenFileCancelledKeepsTheRememberedFolderAndTheFile()
        ' A file path is given, but the folder that holds it is what gets remembered.
        m_kernel.SetOpenFileInitialDirectory("Path_Sounds", m_dir & "bell.wav")
        ' The file dialog is closed as soon as it shows, as a user's Cancel.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' The last open form is taken as the dialog, so no other form
                                   ' may open while the chooser waits.
                                   Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault()
                                   If dialog IsNot Nothing Then dialog.Close()
                               End Sub
        timer.Start()
        Dim chooser As New ClassOpenFile With {.m_kernel = m_kernel}
        Dim filename = m_dir & "old.wav"
        Try
            ' On Cancel, the file name passed in comes back unchanged.
            Assert.Equal(filename, chooser.GetSoundFile(Nothing, filename, False))
        Finally
            timer.Dispose()
        End Try
        Dim folder As String = Nothing
        m_kernel.GetOpenFileInitialDirectory("Path_Sounds", folder)
        ' The remembered folder is stored without a trailing separator.
        Assert.Equal(m_dir.TrimEnd(Path.DirectorySeparatorChar), folder)
    End Sub

    <Fact>
    Public Sub GridPreferencesShowTheGivenSettings()
        ' The arguments are the grid width, the grid height and the snap flag, read back below
        ' through the properties.
        Using form As New FormGridPreferences(20, 30, True)
            form.Show()
            Assert.Equal(20, form.GridWidth)
            Assert.Equal(30, form.GridHeight)
            Assert.True(form.SnapToGrid)
            ' The new width reaches GridWidth only when OK is pressed.
            Find(Of KernManage.CNumData)(form, "nGridWidth").CNumValue = 25
            Raise(form, "butOK_Click", EventArgs.Empty)
            Assert.Equal(25, form.GridWidth)
        End Using
    End Sub

End Class
