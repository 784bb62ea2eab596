Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.IO
Imports System.Windows.Forms.Design
Imports LMHypKernelWrp11

Public Class ControlsTests
    Inherits PageFixture

    ''' <summary>The property grid's editor service: "shows" a drop-down by running the user's steps on it.</summary>
    Private Class EditorService
        Implements IServiceProvider, IWindowsFormsEditorService, ITypeDescriptorContext
        ''' <summary>
        ''' Stands in for the user. It runs on whatever control or form the editor hands to the
        ''' service.
        ''' </summary>
        Public Steps As Action(Of Control)
        ''' <summary>
        ''' Set by CloseDropDown, so a test can check that the editor closed its drop-down.
        ''' </summary>
        Public Closed As Boolean
        ''' <summary>
        ''' Returned as the context's Instance. The editors below cast it to
        ''' ClassBasePropertiesObject to find the kernel or grid.
        ''' </summary>
        Public Instance As Object
        Public Function GetService(t As Type) As Object Implements IServiceProvider.GetService
            ' Only the editor service itself is offered; an editor asking for any other service
            ' gets Nothing.
            Return If(t Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
            Closed = True
        End Sub
        Public Sub DropDownControl(c As Control) Implements IWindowsFormsEditorService.DropDownControl
            ' The steps run synchronously before this returns, so the control's state is final
            ' when EditValue resumes.
            Steps(c)
        End Sub
        Public Function ShowDialog(f As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            ' The dialog is never really shown; its result is whatever DialogResult the steps left
            ' on it.
            Steps(f)
            Return f.DialogResult
        End Function
        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
        ''' <summary>
        ''' Private explicit implementation, because the public field already uses the name
        ''' Instance.
        ''' </summary>
        Private ReadOnly Property ContextInstance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return Instance
            End Get
        End Property
        ''' <summary>
        ''' Returning True lets the editor go ahead with its change.
        ''' </summary>
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
    End Class

    Private Class PaletteEditor
        Inherits CColorPaletteEditor
        Public Written As String
        ''' <summary>
        ''' The kernel comes from the properties object given as the context instance.
        ''' </summary>
        Public Overrides Function GetKernel(o As Object) As Object
            Return CType(o, ClassBasePropertiesObject).m_kernel
        End Function
        Public Overrides Sub SetValue(o As Object, s As String)
            ' The value is captured instead of being written to the object, so the test can read
            ' what the editor would have set.
            Written = s
        End Sub
    End Class

    Private Class PositionEditor
        Inherits CPositionEditor
        Public Written As String
        Public Overrides Sub SetValue(o As Object, s As String)
            Written = s
        End Sub
        Public Overrides Function GetPropertygrid(o As Object) As PropertyGrid
            ' The grid comes from the properties object, which Props fills with a new
            ' PropertyGrid.
            Return CType(o, ClassBasePropertiesObject).m_propertygrid
        End Function
    End Class

    Private Function Props() As ClassBasePropertiesObject
        ' The property class of the first line is initialised with the kernel and a fresh grid, so
        ' editors can reach both.
        Dim p = CType(m_line1.ManageObject.GetPropertyClass(), ClassBasePropertiesObject)
        p.Init(m_kernel, New PropertyGrid())
        Return p
    End Function

    <Fact>
    Public Sub ColourParamsGiveThePaletteNameWithItsTransparency()
        Using form As New FormLibComboParams(m_kernel, "GlobalColor1", False, False, True)
            ' Item 0 of the palette list is the defined colour, so index 2 is GlobalColor2.
            Find(Of ListBox)(form, "ListBoxPalette").SelectedIndex = 2
            Find(Of TextBox)(form, "txtTransp").Text = "40"
            ' A transparency of 40 leaves an opacity of 0.6. 0.6 × 255 = 153, written in hex as
            ' 99, hence the ":99" suffix.
            Assert.Equal("GlobalColor2:99", form.GetColor(True))
        End Using
        Dim combo As New UCLibColorCombo()
        combo.Init(m_kernel)
        ' The combo parses the same string back: T becomes 0.6, and the RGB comes from palette
        ' entry 1, which is GlobalColor2.
        combo.Couleur = "GlobalColor2:99"
        Dim r, g, b, t As Integer, name As String = Nothing
        m_kernel.GetMaskColorAt(1, r, g, b, t, name)
        Assert.Equal(0.6, combo.T, 2)
        Assert.Equal(g, combo.G)
    End Sub

    <Fact>
    Public Sub ClickOnTheDefinedColourOutsideItsButtonKeepsItAndShowsItsLuminosity()
        Using form As New FormLibComboParams(m_kernel, "ARGB:FF336699", False, False, True)
            Find(Of ListBox)(form, "ListBoxPalette").SelectedIndex = 0
            ' A click on the defined colour that misses its button keeps the colour as it was,
            ' with no picker opened.
            Raise(form, "colorlib_Click", EventArgs.Empty)
            Assert.Equal("ARGB:FF336699", form.GetColor(False))
            ' The hex pairs 33, 66 and 99 are 51, 102 and 153, which the panel shows.
            Assert.Equal(Color.FromArgb(51, 102, 153).ToArgb(), Find(Of Panel)(form, "Panel2").BackColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub ChooseFontHandsTheDialogsFontBackToTheCaller()
        Dim font As String = "-16,0,0,0,400,0,0,0,0,3,2,0,34,0,0,0,Arial"
        Dim missing As String = "-16,0,0,0,400,0,0,0,0,3,2,0,34,NoSuch~Face"
        Dim helpers As New VBHelpers()
        ' A Forms timer ticks only while messages are pumped. The modal font dialog's own loop
        ' pumps them, so the tick handler runs while ChooseFont blocks.
        Using owner As New Form(), timer As New Timer With {.Interval = 100}
            owner.Show()
            AddHandler timer.Tick, Sub()
                                       ' The list is copied first because setting DialogResult
                                       ' closes the form and changes OpenForms.
                                       For Each f In Application.OpenForms.OfType(Of FormChooseFont)().ToList()
                                           Find(Of ComboBox)(f, "cboFontSize").Text = "24"
                                           Find(Of CheckBox)(f, "chkBold").Checked = True
                                           f.DialogResult = DialogResult.OK
                                       Next
                                   End Sub
            timer.Start()
            ' ChooseFont writes the chosen font back into the ByRef string.
            Assert.True(helpers.ChooseFont(m_kernel, font))
            ' A face this machine lacks is kept, in the dialog with the colour and in the one without.
            Assert.True(helpers.ChooseFontNoColor(m_kernel, missing))
        End Using
        Dim dpi As Integer
        ' The screen's vertical DPI converts the 24-point size into the negative pixel height
        ' stored in the string.
        Using g = Graphics.FromHwnd(IntPtr.Zero)
            dpi = CInt(g.DpiY)
        End Using
        ' Height, weight and the black colour follow the dialog; the face stays.
        Assert.StartsWith(CInt(-24 * dpi / 72) & ",0,0,0,700,0,0,0,0,3,2,0,34,0,0,0,", font)
        Assert.EndsWith(",Arial", font)
        Assert.EndsWith(",NoSuch~Face", missing)
    End Sub

    <Fact>
    Public Sub NameAndAltRenamesTheObjectAndItsChildrenFollow()
        ' Making the second line a child of the first lets the rename be seen in the child's
        ' ParentName.
        m_line2.ParentName = "LMLINE1"
        Dim ctl As New UCManageNameAndAlt()
        ctl.Init(m_kernel, m_line1, "Line")
        Find(Of TextBox)(ctl, "txtName").Text = "Rule"
        ' The rename happens on validation of the name box, not on each keystroke.
        Raise(ctl, "txtName_Validating", New CancelEventArgs())
        Assert.Equal("Rule", m_line1.objectname)
        Assert.Equal("Rule", m_line2.ParentName)
        ' A single Undo restores the old name.
        m_kernel.Undo()
        Assert.Equal("LMLINE1", m_line1.objectname)
    End Sub

    <Fact>
    Public Sub IconListsReportTheChosenValueOnlyAfterInit()
        Dim icons As New List(Of String)
        Dim icon As New UCjQueryIcon()
        AddHandler icon.IconChanged, Sub(v) icons.Add(v)
        ' Selections made before Init raise nothing, so only the "home" selected after Init is
        ' recorded.
        icon.SelectIcon("home")
        icon.Init()
        icon.SelectIcon("home")
        Dim pos As New UCjQueryIconPos()
        AddHandler pos.IconPositionChanged, Sub(v) icons.Add(v)
        pos.Init()
        pos.SelectIconPosition("left")
        Assert.Equal({"home", "left"}, icons)
    End Sub

    <Fact>
    Public Sub SwatchListOffersTheThemesLetters()
        ' Each ui-btn-up class letter becomes an upper-case theme after "None": the a and c
        ' classes give A and C.
        m_kernel.SetApplicationData("CSS_Swatchs", ".ui-btn-up-a{} .ui-btn-up-c{}")
        Dim chosen As New List(Of String)
        Dim swatchs As New UCjQueryCSSSwatchs()
        AddHandler swatchs.SelectionChanged, Sub(v) chosen.Add(v)
        ' Init with the current letter raises SelectionChanged with that letter.
        swatchs.Init(m_kernel, "c")
        Assert.Equal({"None", "A", "C"}, Find(Of ComboBox)(swatchs, "ComboTheme").Items.Cast(Of Object).Select(Function(o) o.ToString()))
        Assert.Equal("c", chosen.Last())
    End Sub

    <Fact>
    Public Sub ToolTipEditorWritesTheTextWithUndo()
        Dim p = Props()
        ' The steps type the text into the string editor and press its OK button, as a user would
        ' in the drop-down.
        Dim service As New EditorService With {.Instance = p, .Steps = Sub(c)
                                                                          CType(c, UCStringEditor).EditText = "Divider"
                                                                          Raise(c, "butOK_Click", EventArgs.Empty)
                                                                      End Sub}
        ' EditValue takes the context and the service provider, both the same object here, and
        ' returns the edited text.
        Assert.Equal("Divider", New CToolTipEditor().EditValue(service, service, ""))
        Assert.True(service.Closed)
        Assert.Equal("Divider", m_line1.TextToolTip)
        ' The tool-tip change goes through undo, so one Undo empties it again.
        m_kernel.Undo()
        Assert.Equal("", m_line1.TextToolTip)
    End Sub

    <Fact>
    Public Sub RollOverEditorWritesTheCheckedObjectsIntoTheScript()
        Dim p = Props()
        Dim service As New EditorService With {.Instance = p, .Steps = Sub(c)
                                                                          Dim list = Find(Of LMCheckedListBox)(c, "lbRollOver")
                                                                          For i = 0 To list.Items.Count - 1
                                                                              ' Items are matched by object name through
                                                                              ' GetNameItem rather than by position.
                                                                              If list.GetNameItem(i) = "LMLINE2" Then list.SetItemChecked(i, True)
                                                                          Next
                                                                          Raise(c, "ButOk_Click", EventArgs.Empty)
                                                                      End Sub}
        Call New CRollOverEditor().EditValue(service, service, "")
        Assert.Contains("LMRollOver('LMLINE2', -1);", m_kernel.LMScript)
        ' The property object's RollOver reports the checked objects, and Undo clears it along
        ' with the script.
        Assert.Equal("LMLINE2", p.RollOver)
        m_kernel.Undo()
        Assert.Equal("", p.RollOver)
    End Sub

    <Fact>
    Public Sub EventActionEditorWritesTheHandlerIntoTheScript()
        Dim p = Props()
        Dim service As New EditorService With {.Instance = p, .Steps = Sub(c)
                                                                          Dim elements = Find(Of LMCheckedListBox)(c, "lbElements")
                                                                          For i = 0 To elements.Items.Count - 1
                                                                              If elements.GetNameItem(i) = "LMLINE2" Then elements.SetItemChecked(i, True)
                                                                          Next
                                                                          ' By the assertion below, event 0 is the click and
                                                                          ' action 1 hides the checked element.
                                                                          Find(Of ComboBox)(c, "cbEAEvents").SelectedIndex = 0
                                                                          Find(Of ListBox)(c, "lbEAActions").SelectedIndex = 1
                                                                          ' The action is added inside the nested event-action
                                                                          ' control before OK writes the handler.
                                                                          Raise(Find(Of UCEventAction2)(c, "UcEventAction21"), "ButAddAction_Click", EventArgs.Empty)
                                                                          Raise(c, "ButOk_Click", EventArgs.Empty)
                                                                      End Sub}
        Call New CEventActionEditor().EditValue(service, service, "")
        Assert.Contains("function LMLINE1_OnClick()" & vbLf & "{" & vbLf & "  LMLINE2.Hide();", m_kernel.LMScript)
    End Sub

    <Fact>
    Public Sub PaletteEditorWritesTheChosenColourAndPaintsIt()
        Dim p = Props()
        Dim editor As New PaletteEditor()
        Dim service As New EditorService With {.Instance = p, .Steps = Sub(c)
                                                                          Find(Of ListBox)(c, "ListBoxPalette").SelectedIndex = 2
                                                                          Raise(c, "ButOK_Click", EventArgs.Empty)
                                                                      End Sub}
        Assert.Equal("GlobalColor2", editor.EditValue(service, service, "GlobalColor1"))
        Assert.Equal("GlobalColor2", editor.Written)
        Dim r, g, b, t As Integer, name As String = Nothing
        m_kernel.GetMaskColorAt(1, r, g, b, t, name)
        Using bmp As New Bitmap(20, 10), gr = Graphics.FromImage(bmp)
            ' PaintValue fills the rectangle with the palette colour, so an inner pixel such as
            ' (2, 2) has that colour.
            editor.PaintValue(New PaintValueEventArgs(service, "GlobalColor2", gr, New Rectangle(0, 0, 20, 10)))
            Assert.Equal(Color.FromArgb(r, g, b).ToArgb(), bmp.GetPixel(2, 2).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub PositionEditorWritesTheClickedCell()
        Dim p = Props()
        Dim editor As New PositionEditor()
        ' Controls.Find searches nested controls for TextPos. The pbTC handler picks cell 2.
        Dim service As New EditorService With {.Instance = p, .Steps = Sub(c) Raise(c.Controls.Find("TextPos", True)(0), "pbTC_Click", EventArgs.Empty)}
        ' The value goes in as 5 and comes out as the clicked cell 2, and SetValue gets it as the
        ' string "2".
        Assert.Equal(2, editor.EditValue(service, service, 5))
        Assert.Equal("2", editor.Written)
    End Sub

    <Fact>
    Public Sub ColorChooserClosesWithTheUsersAnswer()
        Dim service As New EditorService()
        Using chooser As New UCClolorChooser(service, "GlobalColor2", "")
            ' With an empty second colour, the second combo stays hidden.
            Assert.False(Find(Of UCLibColorCombo)(chooser, "UcLibColorCombo2").Visible)
            Assert.Equal("GlobalColor2", Find(Of UCLibColorCombo)(chooser, "UcLibColorCombo1").Couleur)
            ' Cancel sets the result and closes the drop-down through the service.
            Raise(chooser, "ButCancel_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.Cancel, chooser.DialogResult)
            Assert.True(service.Closed)
        End Using
    End Sub

    <Fact>
    Public Sub GridHeaderSwitchesTheGridsSort()
        Dim grid As New PropertyGrid With {.PropertySort = PropertySort.CategorizedAlphabetical}
        Dim header As New PropGridHeader()
        header.SetPropGrid(grid)
        ' The alphabetical button sets Alphabetical and the category button restores
        ' CategorizedAlphabetical.
        Raise(header, "PCAlpha_Click", EventArgs.Empty)
        Assert.Equal(PropertySort.Alphabetical, grid.PropertySort)
        Raise(header, "PBCat_Click", EventArgs.Empty)
        Assert.Equal(PropertySort.CategorizedAlphabetical, grid.PropertySort)
    End Sub

    <Fact>
    Public Sub RelativePathsAreMeasuredFromTheFolder()
        Dim sep = Path.DirectorySeparatorChar
        Directory.CreateDirectory(m_dir & "a" & sep & "b")
        Directory.CreateDirectory(m_dir & "a" & sep & "c")
        File.WriteAllText(m_dir & "a" & sep & "c" & sep & "d.txt", "")
        File.WriteAllText(m_dir & "a" & sep & "x.txt", "")
        ' From folder b to a\c\d.txt the path climbs one level: "..\c\d.txt".
        Assert.Equal("..\c\d.txt", Util.GetRelativePath(m_dir & "a" & sep & "b", m_dir & "a" & sep & "c" & sep & "d.txt"))
        ' A target in the base folder itself starts with ".\". The result uses backslashes
        ' whatever the platform separator.
        Assert.Equal(".\x.txt", Util.GetRelativePath(m_dir & "a", m_dir & "a" & sep & "x.txt"))
        ' When the base is a file, its folder is measured from, so a\x.txt acts as a.
        Assert.Equal(".\c\d.txt", Util.GetRelativePath(m_dir & "a" & sep & "x.txt", m_dir & "a" & sep & "c" & sep & "d.txt"))
        ' A target that does not exist throws FileNotFoundException.
        Assert.Throws(Of FileNotFoundException)(Sub() Util.GetRelativePath(m_dir & "a", m_dir & "none.txt"))
    End Sub

    ''' <summary>Every control of a type under c, the dialogs of the framework (colour, file) included.</summary>
    Private Shared Function AllOf(Of T As Control)(ByVal c As Control) As IEnumerable(Of T)
        Dim found As New List(Of T)
        For Each child As Control In c.Controls
            ' Depth first: each control comes before its own children.
            If TypeOf child Is T Then found.Add(CType(child, T))
            found.AddRange(AllOf(Of T)(child))
        Next
        Return found
    End Function

    ''' <summary>Runs show while a timer answers the dialogs it opens: the pipette tip, then the colour dialog by its button.</summary>
    Private Shared Function AnsweringColourDialog(Of TResult)(ByVal button As String, ByVal show As Func(Of TResult)) As TResult
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                                           ' The pipette tip opens first and is answered with OK,
                                           ' so the colour dialog can appear on a later tick.
                                           If TypeOf f Is FormDYK_Pipette Then
                                               f.DialogResult = DialogResult.OK
                                           ElseIf f.GetType().Namespace = "System.Windows.Forms" AndAlso f.Visible Then
                                               ' First throws if no button carries that text, which
                                               ' fails the test instead of leaving the dialog open.
                                               AllOf(Of Button)(f).First(Function(b) b.Text = button).PerformClick()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            ' show runs inside the Using, so the timer is disposed and stops ticking once the
            ' dialog has returned.
            Return show()
        End Using
    End Function

    Private Class ColourEditor
        Inherits CColorEditor
        Public Kernel As CLMKernel
        Public Written As String
        Public Overrides Function GetKernel(o As Object) As Object
            ' The kernel is handed in directly rather than read from the context instance.
            Return Kernel
        End Function
        Public Overrides Sub SetValue(o As Object, s As String)
            Written = s
        End Sub
    End Class

    <Fact>
    Public Sub ColourEditorOpensThePickerOnTheValueAndWritesItBackWithTheCustomColours()
        ' Sixteen custom colours, each (i, 2i, 3i) for i from 1 to 16, are converted to Win32
        ' colour values as the kernel stores them.
        Dim custom = Enumerable.Range(1, 16).Select(Function(i) ColorTranslator.ToWin32(Color.FromArgb(i, 2 * i, 3 * i))).ToArray()
        m_kernel.SetCustomColors(custom)
        Dim editor As New ColourEditor With {.Kernel = m_kernel}
        Dim service As New EditorService With {.Instance = Props()}
        ' The value "10,20,30" comes back after OK with a space after each comma, and the same
        ' string reaches SetValue.
        Assert.Equal("10, 20, 30", AnsweringColourDialog("OK", Function() editor.EditValue(service, service, "10,20,30")))
        Assert.Equal("10, 20, 30", editor.Written)
        Dim kept As Integer() = Nothing
        m_kernel.GetCustomColors(kept)
        ' The custom colours pass through the dialog and are stored back unchanged.
        Assert.Equal(custom, kept)
    End Sub

    <Fact>
    Public Sub ChooseColourCancelledKeepsTheCallersColour()
        Dim r = 51, g = 102, b = 153
        ' On Cancel, Execute returns False and leaves the ByRef red, green and blue as they were.
        Assert.False(AnsweringColourDialog("Cancel", Function() New ComChooseColor().Execute(m_kernel, r, g, b)))
        Assert.Equal({51, 102, 153}, {r, g, b})
    End Sub

    <Fact>
    Public Sub ChooseFontKeepsTheFontsCustomColour()
        Dim font As String = "-16,0,0,0,400,0,0,0,0,3,2,0,34,10,20,30,Arial"
        Dim selected As Integer = -1
        Using owner As New Form(), timer As New Timer With {.Interval = 100}
            owner.Show()
            AddHandler timer.Tick, Sub()
                                       For Each f In Application.OpenForms.OfType(Of FormChooseFont)().ToList()
                                           ' The colour combo's index is captured while the dialog
                                           ' is open. The font's own colour 10, 20, 30 is expected
                                           ' at index 16.
                                           selected = Find(Of ComboBox)(f, "ComboTextColor").SelectedIndex
                                           f.DialogResult = DialogResult.OK
                                       Next
                                   End Sub
            timer.Start()
            Assert.True(New FormChooseFont(m_kernel).ChooseFontStr(font))
        End Using
        Assert.Equal(16, selected)
        ' The colour fields after 34 keep the font's 10, 20, 30 once OK is pressed.
        Assert.Contains(",34,10,20,30,", font)
    End Sub

    Private Class ImageEditor
        Inherits COpenImageFileEditor
        Public Kernel As CLMKernel
        Public Props As ClassBasePropertiesObject
        Public Written As String
        Public Overrides Function GetKernel(o As Object) As Object
            Return Kernel
        End Function
        Public Overrides Function GetClassBasePropertiesObject(o As Object) As ClassBasePropertiesObject
            ' The properties object is handed in directly, like the kernel.
            Return Props
        End Function
        Public Overrides Sub SetValue(o As Object, s As String)
            Written = s
        End Sub
    End Class

    <Fact>
    Public Sub ImageFileEditorWritesTheChosenFileAndRemembersItsFolder()
        Dim image = m_dir & "pic.png"
        Using bmp As New Bitmap(4, 4)
            ' A real 4 × 4 image is saved so the file dialog has an existing file to open.
            bmp.Save(image)
        End Using
        ' The dialog opens in the folder the kernel remembers for images.
        m_kernel.SetOpenFileInitialDirectory("Path_Images", image)
        Dim p = Props()
        Dim editor As New ImageEditor With {.Kernel = m_kernel, .Props = p}
        Dim service As New EditorService With {.Instance = p}
        ' Shared with the tick handler, so typing and pressing Open fall on separate ticks.
        Dim typed As Boolean = False
        Using timer As New Timer With {.Interval = 300}
            ' The file name is typed on one tick and Open pressed on the next, as a user would.
            AddHandler timer.Tick, Sub()
                                       For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Namespace = "System.Windows.Forms" AndAlso x.Visible).ToList()
                                           If Not typed Then
                                               ' The first drop-down-style combo of the dialog is
                                               ' taken as its file name box.
                                               AllOf(Of ComboBox)(f).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = "pic.png"
                                           Else
                                               ' The ampersand of the mnemonic is stripped before
                                               ' the caption is compared.
                                               AllOf(Of Button)(f).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                                           End If
                                           typed = True
                                       Next
                                   End Sub
            timer.Start()
            Assert.Equal(image, editor.EditValue(service, service, ""))
        End Using
        Assert.Equal(image, editor.Written)
        Dim folder As String = Nothing
        m_kernel.GetOpenFileInitialDirectory("Path_Images", folder)
        ' Opening the file remembers its folder, stored without a trailing separator.
        Assert.Equal(m_dir.TrimEnd(Path.DirectorySeparatorChar), folder)
    End Sub

    <Fact>
    Public Sub PaletteAppliesTheChosenStyleWithUndoAndAddsACustomColour()
        Dim r, g, b, t As Integer, name As String = Nothing
        ' The first palette colour is recorded so the two undos below can be checked against it.
        m_kernel.GetMaskColorAt(0, r, g, b, t, name)
        Dim before = {r, g, b}
        Using palette As New UCPalette()
            palette.Init(m_kernel)
            Dim styles = Find(Of ComboBox)(palette, "cboStyles")
            Assert.Equal({"Ocean", "Forest"}, styles.Items.Cast(Of Object).Take(2).Select(Function(o) o.ToString()))
            ' Choosing Forest rewrites GlobalColor1 as 34, 85, 34 and keeps its name.
            styles.SelectedIndex = 1
            m_kernel.GetMaskColorAt(0, r, g, b, t, name)
            Assert.Equal({34, 85, 34}, {r, g, b})
            Assert.Equal("GlobalColor1", name)
            Dim count = m_kernel.GetNMaskColor()
            ' Adding a colour adds one palette entry.
            Find(Of Button)(palette, "butAddColor").PerformClick()
            Assert.Equal(count + 1, m_kernel.GetNMaskColor())
            ' Two undos reverse the added colour and then the style, in that order.
            m_kernel.Undo()
            m_kernel.Undo()
            m_kernel.GetMaskColorAt(0, r, g, b, t, name)
            Assert.Equal(before, {r, g, b})
            Assert.Equal(count, m_kernel.GetNMaskColor())
        End Using
    End Sub

    <Fact>
    Public Sub MetaTagsEditorTakesTheGeneratorsTags()
        Dim service As New EditorService()
        ' The service is set so OK can close the drop-down, and the old text is replaced by the
        ' generator's tags.
        Using editor As New UCMetatagsEditor With {.m_service = service, .EditText = "old"}
            Using timer As New Timer With {.Interval = 100}
                AddHandler timer.Tick, Sub()
                                           For Each f In Application.OpenForms.OfType(Of FormMetaGenerator)().ToList()
                                               ' The ampersand is written as &amp; in the generated
                                               ' meta tag.
                                               Find(Of TextBox)(f, "txtDescription").Text = "Cakes & bread"
                                               Find(Of Button)(f, "butOK").PerformClick()
                                           Next
                                       End Sub
                timer.Start()
                ' The generator opens modally here, and the timer answers it from inside its loop.
                Raise(editor, "ButMetaGenerator_Click", EventArgs.Empty)
            End Using
            Assert.StartsWith("<meta name=""description"" content=""Cakes &amp; bread"">", editor.EditText)
            Assert.Contains("<meta name=""robots""", editor.EditText)
            Raise(editor, "butOK_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.OK, editor.DialogResult)
            Assert.True(service.Closed)
        End Using
    End Sub

    <Fact>
    Public Sub MessageSpeedCancelClosesTheDropDownWithCancel()
        Dim service As New EditorService()
        Using speed As New UCMsgSpeed With {.m_service = service}
            ' The speed track bar starts at 50.
            Assert.Equal(50, speed.TrackBarSpeed.Value)
            Raise(speed, "butCancel_Click", EventArgs.Empty)
            Assert.Equal(DialogResult.Cancel, speed.DialogResult)
            Assert.True(service.Closed)
        End Using
    End Sub

End Class
