Imports System.IO
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The button's page-object jobs, through the host example's own joining of the part.</summary>
Public Class SimpleButtonTests
    Implements IDisposable

    ''' <summary>
    ''' A unique folder per test instance under the temp path; the trailing separator lets the other
    ''' paths be built by plain concatenation, such as m_dir &amp; "project".
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "lmbutton-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly m_kernel As CLMKernel

    ''' <summary>
    ''' xUnit makes a fresh instance for each test, so this runs before every test. It creates the
    ''' project folder, sets the shared CoreCtx flags and installs a new kernel whose scene, page
    ''' and web paths all sit inside m_dir.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_dir & "project")
        CoreCtx.IsMobile = False
        ' Every test starts headless; Dispose sets both flags back to False because CoreCtx is
        ' shared between tests.
        CoreCtx.IsHeadLess = True
        m_kernel = New CLMKernel With {.ScnPath = m_dir & "project" & Path.DirectorySeparatorChar, .PageFilename = m_dir & "project" & Path.DirectorySeparatorChar & "index.pag", .WebPath = m_dir & "web" & Path.DirectorySeparatorChar}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        ' Routes the kernel's object creation through the host's factory, so inserting
        ' "LMSimpleButton.DLL" yields the button's page object as the host builds it.
        CLMKernel.ObjectFactory = AddressOf Host.PageObjects.Create
        ' Empties the shared m_tabelems table so that tab-element state left by an earlier test in
        ' the same process does not carry into this one.
        KernelManageObject.CLMManageObject.m_tabelems.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CoreCtx.IsMobile = False
        CoreCtx.IsHeadLess = False
        ' The recursive delete removes the project, web and image files that any test wrote.
        Directory.Delete(m_dir, True)
    End Sub

    Private Function InsertButton() As OBJSimpleButton
        ' Inserts through the host's program code and returns the button object behind the kernel
        ' wrapper; the cast throws if the factory built another type.
        Return CType(Host.Program.Insert(m_kernel, "LMSimpleButton.DLL").ManageObject, OBJSimpleButton)
    End Function

    Private Function MakeImage() As String
        ' Saves a blank 20 by 20 PNG in m_dir for use as the icon image; the tests then look for
        ' it as pic.png under IMAGES or images.
        Dim file = m_dir & "pic.png"
        Using bmp As New Bitmap(20, 20)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    Private Function Tab(button As OBJSimpleButton) As TabSimpleButton
        Dim page As New TabPage()
        ' ShowTabElement places the button's tab control as the page's first control, which the
        ' cast below takes.
        button.ShowTabElement(page)
        Return CType(page.Controls(0), TabSimpleButton)
    End Function

    Private Function Find(Of T As Control)(tab As TabSimpleButton, name As String) As T
        ' Searches nested controls by name; an absent name makes the index throw rather than
        ' return Nothing.
        Return CType(tab.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub InsertGivesTheNormalPresetAndAnIconButton()
        Dim button = InsertButton()
        Dim obj = button.m_objectwrp
        ' 150 by 86 is the size of the Normal preset applied on insert; later tests undo back to
        ' these numbers.
        Assert.Equal(150, obj.w)
        Assert.Equal(86, obj.h)
        Dim bLeft, bTop, bRight, bBottom, bMove, bProp As Boolean
        button.GetAnchorFlags(bMove, bProp, bLeft, bTop, bRight, bBottom)
        ' Preset sizes leave the left and right anchors off, whereas the custom-width test sees
        ' all four set after a manual width.
        Assert.False(bLeft Or bRight)
        ' GlobalColor2 is light in two channels, so the text turns black.
        Assert.Equal(Color.FromArgb(255, 0, 0, 0), button.m_textFont.col)
    End Sub

    <Fact>
    Public Sub DrawRendersThePreviewAndTheThumbnailWithoutIt()
        Dim button = InsertButton()
        ' The thumbnail is drawn in headless mode and only checked for a non-transparent centre
        ' pixel.
        Using bmp As New Bitmap(40, 40)
            Using g = Graphics.FromImage(bmp)
                button.DrawThumbnail(g, 40, 40)
            End Using
            Assert.True(bmp.GetPixel(20, 20).A > 0)
        End Using

        ' The live preview needs headless mode off, and the executable path is set to the test
        ' output folder before this second insert.
        CoreCtx.IsHeadLess = False
        CoreCtx.ExecutablePath = AppDomain.CurrentDomain.BaseDirectory
        button = InsertButton()
        ' The preview may take time to appear, so Draw is repeated every half second until the
        ' top-centre pixel is painted or 60 seconds pass.
        Dim until = DateTime.Now.AddSeconds(60)
        Using bmp As New Bitmap(150, 86)
            Do
                Threading.Thread.Sleep(500)
                Using g = Graphics.FromImage(bmp)
                    button.Draw(g, 0, 0, 150, 86)
                End Using
            Loop Until bmp.GetPixel(75, 10).A > 0 OrElse DateTime.Now > until
            Dim px = bmp.GetPixel(75, 10)
            ' Blue above red at that pixel separates the preview from a blank or red image; the
            ' pixel's colour is printed on failure.
            Assert.True(px.B > px.R, px.ToString())
        End Using
        ' GetLinkToWebPage returns the path of the generated preview file, which holds the default
        ' user icon markup.
        Assert.Contains("<i class='fa fa-user fa-3x'></i>", File.ReadAllText(button.GetLinkToWebPage()))
    End Sub

    <Fact>
    Public Sub OnMobileThePreviewUsesTheMobilePage()
        ' Set before inserting so the button is created in mobile mode; Dispose resets it.
        CoreCtx.IsMobile = True
        Dim button = InsertButton()
        Assert.Contains("lm-jquerymobile-global.css", File.ReadAllText(button.GetLinkToWebPage()))
    End Sub

    <Fact>
    Public Sub TabEditsReachTheButtonAndUndoTakesThemBack()
        Dim button = InsertButton()
        Dim t = Tab(button)
        Dim position = Find(Of ComboBox)(t, "IconPositionSelection")
        ' The position combo's indices map to 0 NONE, 1 BOTTOM and 2 TOP; 1 is the inserted
        ' default, as the undo check below confirms.
        Assert.Equal(1, position.SelectedIndex)
        position.SelectedIndex = 2
        Assert.Equal(OBJSimpleButton.TextPosition.TOP, button.m_textPos)
        position.SelectedIndex = 0
        Assert.Equal(OBJSimpleButton.TextPosition.NONE, button.m_textPos)

        ' Index 5 of the size combo gives 385 by 220 and icon size 5, so one size choice sets
        ' width, height and icon size together.
        Find(Of ComboBox)(t, "ButtonSizeSelection").SelectedIndex = 5
        Assert.Equal(385, button.m_objectwrp.w)
        Assert.Equal(220, button.m_objectwrp.h)
        Assert.Equal(5, button.m_iconSize)

        Find(Of RadioButton)(t, "NoneRadio").Checked = True
        Assert.Equal(OBJSimpleButton.IconType.NONE, button.m_iconType)

        ' Each tab edit is its own undo step; undoing all of them returns the insert-time values
        ' of BOTTOM, ICON, width 150 and size 3.
        While m_kernel.UndoCount > 0
            m_kernel.Undo()
        End While
        Assert.Equal(OBJSimpleButton.TextPosition.BOTTOM, button.m_textPos)
        Assert.Equal(OBJSimpleButton.IconType.ICON, button.m_iconType)
        Assert.Equal(150, button.m_objectwrp.w)
        Assert.Equal(3, button.m_buttonSize)
    End Sub

    <Fact>
    Public Sub TheTabIsSharedAndRefilledForTheNextButton()
        Dim first = InsertButton()
        first.m_text = "One"
        Dim second = InsertButton()
        second.m_text = "Two"
        second.m_textPos = OBJSimpleButton.TextPosition.TOP
        ' Both buttons get the same tab control; each showing refills it, so after the second call
        ' it holds "Two" and TOP (index 2).
        Dim t = Tab(first)
        Assert.Same(t, Tab(second))
        Assert.Equal("Two", Find(Of TextBox)(t, "txtRaised").Text)
        Assert.Equal(2, Find(Of ComboBox)(t, "IconPositionSelection").SelectedIndex)
    End Sub

    <Fact>
    Public Sub SavedPageOpensToTheSameButtonWithItsImportedImage()
        Dim button = InsertButton()
        button.m_text = "Photo"
        button.m_textPos = OBJSimpleButton.TextPosition.NONE
        button.m_iconType = OBJSimpleButton.IconType.IMAGE
        button.m_iconImgSrc = MakeImage()
        button.m_borderRadius = 12
        button.m_BorderThickness = "4"
        button.setButtonSize(OBJSimpleButton.ButtonSize.SMALL)
        ' Saving copies the external image into the project's IMAGES folder, as the next check
        ' shows.
        m_kernel.SavePage(m_kernel.PageFilename)
        Dim imported = m_kernel.ScnPath & "IMAGES" & Path.DirectorySeparatorChar & "pic.png"
        Assert.True(File.Exists(imported))
        ' The page keeps the image relative to the project.
        Dim saved = File.ReadAllText(m_kernel.PageFilename)
        Assert.Contains("IMAGES", saved)
        ' The temp folder's name must not appear in the page, so no absolute path to the image is
        ' written.
        Assert.DoesNotContain(Path.GetFileName(m_dir.TrimEnd(Path.DirectorySeparatorChar)), saved)

        ' A second kernel sharing only the scene path reads the page back; an empty list from
        ' LoadPage means every object loaded.
        Dim other As New CLMKernel With {.ScnPath = m_kernel.ScnPath}
        Assert.Empty(other.LoadPage(m_kernel.PageFilename))
        Dim copy = CType(other.Objects(0).ManageObject, OBJSimpleButton)
        Assert.Equal("Photo", copy.m_text)
        Assert.Equal(OBJSimpleButton.TextPosition.NONE, copy.m_textPos)
        Assert.Equal(OBJSimpleButton.IconType.IMAGE, copy.m_iconType)
        ' On loading, the stored relative path is resolved against ScnPath to the imported copy.
        Assert.Equal(imported, copy.m_iconImgSrc)
        Assert.Equal(12, copy.m_borderRadius)
        Assert.Equal("4", copy.m_BorderThickness)
        ' SMALL is size 2 and gives a width of 105.
        Assert.Equal(2, copy.m_buttonSize)
        Assert.Equal(105, other.Objects(0).w)

        ' Renaming a stored key makes the button unreadable, so LoadPage returns that object's
        ' name instead of an empty list.
        File.WriteAllText(m_kernel.PageFilename, File.ReadAllText(m_kernel.PageFilename).Replace("""m_iconType""", """m_iconKind"""))
        Assert.Equal({"LMSimpleButton1"}, other.LoadPage(m_kernel.PageFilename).ToArray())
    End Sub

    <Fact>
    Public Sub ExportWritesTheIconButtonWithItsGradientHoverAndBorder()
        Dim button = InsertButton()
        button.m_text = "Contact"
        button.m_borderRadius = 8
        ' ExportPage returns the path of the exported HTML; the checks below expect the inserted
        ' defaults, with the hover colour also used for the icon.
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        Assert.Contains("<button id='LMSimpleButton1' type='button' class='btn btn-default'>", html)
        Assert.Contains("<div><i class='fa fa-user fa-3x'></i></div><div>Contact</div></button>", html)
        Assert.Contains("#LMSimpleButton1{background-color: rgba(102, 153, 204, 1.000)", html)
        Assert.Contains("linear-gradient(to bottom, rgba(", html)
        Assert.Contains("#LMSimpleButton1:hover{background-color: rgba(255, 153, 0, 1.000);", html)
        Assert.Contains("#LMSimpleButton1 i.fa{color: rgb(255, 153, 0)", html)
        ' The border width stays at its default of 1px, while the radius set above is written in
        ' px.
        Assert.Contains("border-width: 1px;border-radius: 8px;", html)
        Assert.Contains("font-family:""Arial"";font-size:11px !important;", html)
        Assert.Contains("LMObjects[objindex++] = LMDiv('LMSimpleButton1');", html)
    End Sub

    <Fact>
    Public Sub ExportCopiesTheImageAndPutsTheTextAbove()
        Dim button = InsertButton()
        button.m_text = "Up"
        button.m_textPos = OBJSimpleButton.TextPosition.TOP
        button.m_iconType = OBJSimpleButton.IconType.IMAGE
        button.m_iconImgSrc = MakeImage()
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' Export copies the icon image into the web folder's images directory and refers to it by
        ' a relative path.
        Assert.True(File.Exists(m_kernel.WebPath & "images" & Path.DirectorySeparatorChar & "pic.png"))
        ' With TOP the text div comes before the image div; icon size 3 gives the fa-3x class and,
        ' on the next line, a 48px limit.
        Assert.Contains("<div>Up</div><div><img class='img-size-fa-3x' src='images/pic.png'></div></button>", html)
        Assert.Contains("#LMSimpleButton1 > div > img {max-width: 48px; max-height: 48px;}", html)
    End Sub

    <Fact>
    Public Sub TextOnlyButtonExportsNoIcon()
        Dim button = InsertButton()
        button.m_text = "Plain"
        button.m_iconType = OBJSimpleButton.IconType.NONE
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' With no icon the first div is left empty rather than dropped, and no icon colour rule is
        ' written.
        Assert.Contains("<div></div><div>Plain</div></button>", html)
        Assert.DoesNotContain("i.fa{", html)
    End Sub

    <Fact>
    Public Sub PastedButtonEqualsTheCopiedOne()
        Dim first = InsertButton()
        first.m_text = "Copy me"
        first.m_iconClassName = "fa-home"
        first.m_Color = "ARGB:FF102030"
        first.setButtonSize(OBJSimpleButton.ButtonSize.BIG)
        Dim second = InsertButton()
        ' CopyFrom carries over text, icon class, colour and size; BIG is size 4 and sets the icon
        ' size to 4 as well.
        second.CopyFrom(first)
        Assert.Equal("Copy me", second.m_text)
        Assert.Equal("fa-home", second.m_iconClassName)
        Assert.Equal("ARGB:FF102030", second.m_Color)
        Assert.Equal(4, second.m_buttonSize)
        Assert.Equal(4, second.m_iconSize)
    End Sub

    <Fact>
    Public Sub PropertyBagSetsTheButton()
        Dim button = InsertButton()
        ' The bag uses its own keys and numbering: TextPosition "0" gives TOP, IconType "1" gives
        ' IMAGE, a "NULL" border colour becomes GlobalRollover, the relative image path is
        ' resolved against ScnPath, and W sets the width.
        button.ApplyPropertyBag("{""Color1"":""GlobalColor1"",""BorderColor1"":""NULL"",""IconColor1"":""ARGB:FF00FF00"",""TextText"":""Buy"",""TextPosition"":""0"",""TextSize"":""-20"",""TextColor"":""ARGB:80FF0000"",""IconType"":""1"",""IconImage"":"".\\IMAGES\\a.png"",""IconCharacter"":""fa-star"",""IconSize"":""5"",""W"":""200""}")
        Assert.Equal("GlobalColor1", button.m_Color)
        Assert.Equal("GlobalRollover", button.m_BorderColor)
        Assert.Equal("ARGB:FF00FF00", button.m_iconColor)
        Assert.Equal("Buy", button.m_text)
        Assert.Equal(OBJSimpleButton.TextPosition.TOP, button.m_textPos)
        Assert.Equal(-20, button.m_textFont.lfHeight)
        Assert.Equal(Color.FromArgb(128, 255, 0, 0), button.m_textFont.col)
        Assert.Equal(OBJSimpleButton.IconType.IMAGE, button.m_iconType)
        Assert.Equal(m_kernel.ScnPath & "IMAGES" & Path.DirectorySeparatorChar & "a.png", button.m_iconImgSrc)
        Assert.Equal("fa-star", button.m_iconClassName)
        Assert.Equal(5, button.m_iconSize)
        Assert.Equal(200, button.m_objectwrp.w)
    End Sub

    <Fact>
    Public Sub EditingTheWidthSwitchesToCustomSizeAndFreesTheAnchors()
        Dim button = InsertButton()
        ' The property class must be initialised with the kernel and a grid before its setters are
        ' used.
        Dim props = CType(button.GetPropertyClass(), SimpleButtonPropertyClass)
        props.Init(m_kernel, New PropertyGrid())
        ' Reads the Width descriptor as the button wraps it, to see whether the grid row is
        ' locked.
        Dim width = props.getPropertyDescriptor(ComponentModel.TypeDescriptor.GetProperties(props)("Width"), button.m_objectwrp)
        ' While a preset size is chosen ("Normal" is size 3), the width row is read-only.
        Assert.True(width.IsReadOnly)
        Assert.Equal("Normal", props.ButtonSize)

        ' Typing a width switches to Custom (size 0), unlocks the row and sets all four anchors,
        ' unlike the presets.
        props.Width = "222"
        Assert.Equal(0, button.m_buttonSize)
        Assert.Equal("Custom", props.ButtonSize)
        Assert.False(width.IsReadOnly)
        Dim bLeft, bTop, bRight, bBottom, bMove, bProp As Boolean
        button.GetAnchorFlags(bMove, bProp, bLeft, bTop, bRight, bBottom)
        Assert.True(bLeft And bTop And bRight And bBottom)
        While m_kernel.UndoCount > 0
            m_kernel.Undo()
        End While
        Assert.Equal(3, button.m_buttonSize)
        Assert.Equal(150, button.m_objectwrp.w)
    End Sub

    <Fact>
    Public Sub AnUnknownSizeLeavesTheButtonAsItWas()
        Dim button = InsertButton()
        Dim props = CType(button.GetPropertyClass(), SimpleButtonPropertyClass)
        props.Init(m_kernel, New PropertyGrid())
        ' A name outside the size list is ignored, so the button keeps size 3 and width 150.
        props.ButtonSize = "Huge"
        Assert.Equal(3, button.m_buttonSize)
        Assert.Equal(150, button.m_objectwrp.w)
        ' The choice converter lists the valid names and reaches the property object through the
        ' minimal context below.
        Dim sizes = New SimpleButtonPropertyClass.ButtonSizeChoice().GetStandardValues(New Context(props))
        Assert.Contains("Very big", sizes.Cast(Of String)())
        Assert.DoesNotContain("Huge", sizes.Cast(Of String)())
    End Sub

    ''' <summary>The least of a type descriptor context: the instance the grid edits.</summary>
    Private Class Context
        Implements ComponentModel.ITypeDescriptorContext
        ''' <summary>
        ''' This is the only state the context carries; Container and PropertyDescriptor stay
        ''' Nothing.
        ''' </summary>
        Private ReadOnly m_instance As Object
        Public Sub New(instance As Object)
            m_instance = instance
        End Sub
        Public ReadOnly Property Container As ComponentModel.IContainer Implements ComponentModel.ITypeDescriptorContext.Container
        Public ReadOnly Property Instance As Object Implements ComponentModel.ITypeDescriptorContext.Instance
            Get
                Return m_instance
            End Get
        End Property
        Public ReadOnly Property PropertyDescriptor As ComponentModel.PropertyDescriptor Implements ComponentModel.ITypeDescriptorContext.PropertyDescriptor
        Public Sub OnComponentChanged() Implements ComponentModel.ITypeDescriptorContext.OnComponentChanged
        End Sub
        ''' <summary>
        ''' Returning True lets a change go ahead; GetService below offers no service.
        ''' </summary>
        Public Function OnComponentChanging() As Boolean Implements ComponentModel.ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            Return Nothing
        End Function
    End Class

End Class
