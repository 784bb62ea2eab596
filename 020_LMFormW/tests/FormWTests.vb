Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports LitJson
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The mobile form's page-object jobs, through the host example's own joining of the part.</summary>
Public Class FormWTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own temporary folder ending in a separator, so file names can be
    ''' appended to it directly.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "lmformw-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly m_kernel As CLMKernel

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with a fresh mobile,
    ''' headless kernel whose page, scene and web paths lie in that folder; the object factory lets
    ''' Insert create the form.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_dir)
        CoreCtx.IsMobile = True
        CoreCtx.IsHeadLess = True
        m_kernel = New CLMKernel With {.ScnPath = m_dir, .PageFilename = m_dir & "index.pag", .WebPath = m_dir & "web" & Path.DirectorySeparatorChar, .Mobile = True}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        CLMKernel.ObjectFactory = AddressOf Host.PageObjects.Create
    End Sub

    ''' <summary>
    ''' The shared static flags are reset and the folder is removed after each test, so they do not
    ''' carry over to the next one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CoreCtx.IsMobile = False
        CoreCtx.IsHeadLess = False
        Directory.Delete(m_dir, True)
    End Sub

    Private Function InsertForm() As OBJFormW
        ' The form is inserted by its DLL name into the page, and its ManageObject is the OBJFormW
        ' under test.
        Return CType(Host.Program.Insert(m_kernel, "LMFormW.DLL").ManageObject, OBJFormW)
    End Function

    Private Shared Function Find(Of T As Control)(ByVal tab As Control, ByVal name As String) As T
        ' The first control with that name is taken, searching all nested controls.
        Return CType(tab.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub Click(ByVal tab As Control, ByVal name As String)
        ' OnClick is protected, so it is invoked by reflection to run the Click handlers without
        ' showing a window.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tab.Controls.Find(name, True)(0), {EventArgs.Empty})
    End Sub

    Private Shared Function ShowTab(ByVal form As OBJFormW) As TabLMFormW
        Dim page As New TabPage()
        ' The object places its tab on the given page, and the tab is taken as that page's first
        ' control.
        form.ShowTabElement(page)
        Return CType(page.Controls(0), TabLMFormW)
    End Function

    Private Shared Function Names(ByVal form As OBJFormW) As String()
        ' The variable names of the elements, in array order, are used to check order after adds,
        ' moves and deletes.
        Return Enumerable.Range(0, form.m_content("elements").Count).Select(Function(i) form.m_content("elements")(i)("variableName").ToString()).ToArray()
    End Function

    Private Shared Function Json(ByVal form As OBJFormW) As String
        Dim writer As New JsonWriter()
        ' The whole content is serialised, so two forms compare as equal only if config and every
        ' element match.
        form.m_content.ToJson(writer)
        Return writer.ToString()
    End Function

    Private Function ExportedHtml() As String
        ' ExportPage returns the path of the written HTML, which is read back to search the
        ' markup.
        Return File.ReadAllText(m_kernel.ExportPage())
    End Function

    <Fact>
    Public Sub InsertOnMobileSpansThePageWithTheContactFormAndNoSerial()
        ' On a mobile page the inserted object spans from its x to the page width, has margins of
        ' 3, 0, 3 and 0, starts with the six contact elements, and has a blank serial because no
        ' licence is set.
        Dim form = InsertForm()
        Dim obj = m_kernel.Objects(0)
        Assert.Equal(m_kernel.PageObject.w - obj.x, obj.w)
        Assert.Equal({3, 0, 3, 0}, {obj.margin_top, obj.margin_right, obj.margin_bottom, obj.margin_left})
        Assert.Equal({"Name", "E-mail", "Message", "Consent", "Privacy policy", "Submit1"}, Names(form))
        Assert.Equal("", form.m_content("config")("validation")("serialNumber").ToString())
        Assert.True(obj.IsVirtual)
    End Sub

    <Fact>
    Public Sub AValidLicenceWritesItsSerialIntoTheForm()
        ' The licence flags are static, so Finally resets them even if the assertion fails,
        ' keeping other tests unlicensed.
        Try
            CoreCtx.LicenseIsValid = True
            CoreCtx.SerialNumber = "SERIAL-OF-THE-TEST"
            Assert.Equal("SERIAL-OF-THE-TEST", InsertForm().m_content("config")("validation")("serialNumber").ToString())
        Finally
            CoreCtx.LicenseIsValid = False
            CoreCtx.SerialNumber = ""
        End Try
    End Sub

    <Fact>
    Public Sub TypingACaptionIsOneUndoStep()
        Dim form = InsertForm()
        Dim tab = ShowTab(form)
        Dim before = m_kernel.UndoCount
        Find(Of TextBox)(tab, "txtCaption").Text = "Y"
        Find(Of TextBox)(tab, "txtCaption").Text = "Your name"
        Assert.Equal("Your name", form.m_content("elements")(0)("caption").ToString())
        Assert.Equal(before + 1, m_kernel.UndoCount)
        Assert.True(m_kernel.Undo())
        Assert.Equal("Name", form.m_content("elements")(0)("caption").ToString())
    End Sub

    <Fact>
    Public Sub AddMoveAndDeleteMakeACustomFormAndUndoTakesEachBack()
        Dim form = InsertForm()
        Dim tab = ShowTab(form)
        Find(Of ComboBox)(tab, "ElementTypeComboBox").SelectedIndex = 5
        Click(tab, "AddButton")
        Assert.Equal("Slider1", Names(form).Last())
        Assert.Equal("customform", form.m_content("config")("type").ToString())
        Click(tab, "UpButton")
        Assert.Equal({"Name", "E-mail", "Message", "Consent", "Privacy policy", "Slider1", "Submit1"}, Names(form))
        Assert.Equal(5, Find(Of ListBox)(tab, "ElementsListbox").SelectedIndex)
        Find(Of ListBox)(tab, "ElementsListbox").SelectedIndex = 0
        Click(tab, "DeleteButton")
        Assert.Equal({"E-mail", "Message", "Consent", "Privacy policy", "Slider1", "Submit1"}, Names(form))
        m_kernel.Undo()
        m_kernel.Undo()
        Assert.Equal({"Name", "E-mail", "Message", "Consent", "Privacy policy", "Submit1", "Slider1"}, Names(form))
        m_kernel.Undo()
        Assert.Equal(6, Names(form).Length)
        Assert.Equal("contactform", form.m_content("config")("type").ToString())
    End Sub

    <Fact>
    Public Sub APresetReplacesTheElementsAndTheListEditsChoicesAndDefault()
        Dim form = InsertForm()
        Dim tab = ShowTab(form)
        Find(Of ComboBox)(tab, "FormTypeList").SelectedIndex = 2
        Assert.Equal({"Name", "E-mail", "Product", "Consent", "Privacy policy", "Submit1"}, Names(form))
        Find(Of ListBox)(tab, "ElementsListbox").SelectedIndex = 2
        Find(Of TextBox)(tab, "txtChoices").Text = "Small" & vbCrLf & vbCrLf & "Large"
        Find(Of ComboBox)(tab, "cboDefault").Text = "Large"
        Dim product = form.m_content("elements")(2)
        Assert.Equal(2, product("choices").Count)
        Assert.Contains("<option data-theme='LMFormW1' value='Large' selected=""selected"">Large</option>", ExportedHtml())
    End Sub

    <Fact>
    Public Sub TheSwitchDefaultAndTheCheckBoxDefaultsAreKeptAsTheHtmlReadsThem()
        Dim form = InsertForm()
        Dim tab = ShowTab(form)
        For Each kind In {4, 3}
            Find(Of ComboBox)(tab, "ElementTypeComboBox").SelectedIndex = kind
            Click(tab, "AddButton")
        Next
        Find(Of ListBox)(tab, "ElementsListbox").SelectedIndex = 6
        Find(Of ComboBox)(tab, "cboDefault").SelectedIndex = 0
        Assert.Equal("0", form.m_content("elements")(6)("defaultValue").ToString())
        Find(Of ListBox)(tab, "ElementsListbox").SelectedIndex = 7
        Find(Of CheckedListBox)(tab, "lstDefaults").SetItemChecked(1, True)
        Dim html = ExportedHtml()
        Assert.Contains("<option value='1' selected='selected'>Yes</option><option value='2'>No</option>", html)
        Assert.Contains("id=""Checkbox1-1"" value=""Option 2"" checked=""checked""/>", html)
        Assert.DoesNotContain("id=""Checkbox1-0"" value=""Option 1"" checked", html)
    End Sub

    <Fact>
    Public Sub ThePrivacyPolicyPageBecomesTheLinkOfTheExportedForm()
        Dim form = InsertForm()
        Dim tab = ShowTab(form)
        Find(Of ListBox)(tab, "ElementsListbox").SelectedIndex = 4
        Find(Of TextBox)(tab, "txtPolicyPage").Text = "privacy.pag"
        Dim html = ExportedHtml()
        Assert.Contains("<div style='overflow: auto;'>", html)
        Assert.Contains(" <a id='LMFormW1_RGPD_4' class='agreebox-link' title='' href='privacy.html' target='_blank'>privacy policy</a>", html)
        Assert.Contains("<input type='hidden' id='LMFormW1_RGPD_4_input'  name='Privacy policy' value='' />", html)
        Assert.Contains("LMPrivacyPolicyLink('LMFormW1_RGPD_4');", html)
        Find(Of TextBox)(tab, "txtPolicyPage").Text = ""
        Assert.False(form.m_content("elements")(4).ContainsKey("privacy-policy-branch"))
        Assert.Contains("<span style='color: red'>* privacy policy</span>", ExportedHtml())
    End Sub

    <Fact>
    Public Sub TheSubmissionSettingsChooseWhereTheFormIsPosted()
        Dim form = InsertForm()
        Dim tab = ShowTab(form)
        Find(Of TextBox)(tab, "txtTo").Text = "me@site.example"
        Assert.Equal("me@site.example", form.m_content("config")("to").ToString())
        Find(Of ComboBox)(tab, "cboTechnology").SelectedIndex = 2
        Find(Of TextBox)(tab, "txtAction").Text = "https://site.example/post.php"
        Assert.Contains("<form technology='url' method=post id='LMFormW1' name='LMFormW1' enctype='multipart/form-data' action='https://site.example/post.php' >", ExportedHtml())
        Find(Of ComboBox)(tab, "cboTechnology").SelectedIndex = 0
        Assert.Equal("", form.m_content("config")("action").ToString())
        Assert.Contains("<input type='hidden' name='lmserial' value=''>", ExportedHtml())
    End Sub

    <Fact>
    Public Sub TheColoursOfTheTabGoIntoTheCss()
        Dim form = InsertForm()
        Dim tab = ShowTab(form)
        Dim combo = Find(Of LanneTec.UCLibColorCombo)(tab, "BackgroundColorCombo")
        combo.Couleur = "ARGB:80102030"
        Dim raise = CType(GetType(LanneTec.UCLibColorCombo).GetField("SettingChangedEvent", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(combo), [Delegate])
        raise.DynamicInvoke()
        Assert.Equal("ARGB:80102030", form.m_content("config")("backgroundcolor").ToString())
        Assert.Contains("#LMFormW1_Container{background: rgba(16, 32, 48, 0.502);}", ExportedHtml())
        m_kernel.Undo()
        Assert.Equal("GlobalColor1", form.m_content("config")("backgroundcolor").ToString())
    End Sub

    <Fact>
    Public Sub ATransparentBackgroundWritesNoBackgroundRule()
        Dim form = InsertForm()
        form.m_content("config")("backgroundcolor") = "ARGB:00FFFFFF"
        Assert.DoesNotContain("#LMFormW1_Container{background", ExportedHtml())
    End Sub

    <Fact>
    Public Sub ThePreviewPageOpensAsManyDivsAsItCloses()
        InsertForm()
        Dim html = File.ReadAllText(m_kernel.Objects(0).ManageObject.GetLinkToWebPage())
        Assert.Contains("<form technology='dataform'", html)
        Assert.Equal(Regex.Matches(html, "<div[ >]").Count, Regex.Matches(html, "</div>").Count)
    End Sub

    <Fact>
    Public Sub DrawShowsTheSnapshotOfTheForm()
        CoreCtx.IsHeadLess = False
        CoreCtx.ExecutablePath = Application.ExecutablePath
        InsertForm()
        Dim obj = m_kernel.Objects(0)
        Dim deadline = DateTime.Now.AddSeconds(60)
        Do Until obj.h > 0 OrElse DateTime.Now > deadline
            Threading.Thread.Sleep(250)
        Loop
        Assert.True(obj.h > 100, "auto height " & obj.h)
        Using bmp As New Bitmap(obj.w, obj.h)
            Using g = Graphics.FromImage(bmp)
                obj.ManageObject.Draw(g, 0, 0, obj.w, obj.h)
            End Using
            ' The form's background colour (GlobalColor1) fills the container.
            Dim c = bmp.GetPixel(obj.w - 20, obj.h \ 2)
            Assert.Equal(Color.FromArgb(51, 102, 153).ToArgb(), c.ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub SavedPageOpensToTheSameFormAndADamagedRecordIsRefused()
        Dim form = InsertForm()
        Dim tab = ShowTab(form)
        Find(Of ComboBox)(tab, "FormTypeList").SelectedIndex = 1
        Find(Of ListBox)(tab, "ElementsListbox").SelectedIndex = 2
        Find(Of TextBox)(tab, "txtCaption").Text = "Arrival"
        Find(Of TextBox)(tab, "txtSubject").Text = "Booking"
        m_kernel.SavePage(m_kernel.PageFilename)

        Dim other As New CLMKernel With {.ScnPath = m_dir}
        Assert.Empty(other.LoadPage(m_kernel.PageFilename))
        Dim copy = CType(other.Objects(0).ManageObject, OBJFormW)
        Assert.Equal("Arrival", copy.m_content("elements")(2)("caption").ToString())
        Assert.Equal(Json(form), Json(copy))

        File.WriteAllText(m_kernel.PageFilename, File.ReadAllText(m_kernel.PageFilename).Replace("{""config"":", "{""config"""))
        Assert.Equal({"LMFormW1"}, other.LoadPage(m_kernel.PageFilename).ToArray())
    End Sub

    <Fact>
    Public Sub AnOlderRecordWithoutTheSubmitFontColourKeepsTheDefault()
        InsertForm()
        m_kernel.SavePage(m_kernel.PageFilename)
        File.WriteAllText(m_kernel.PageFilename, File.ReadAllText(m_kernel.PageFilename).Replace("""submitfontcolor"":""GlobalRollover"",", ""))
        Dim other As New CLMKernel With {.ScnPath = m_dir}
        Assert.Empty(other.LoadPage(m_kernel.PageFilename))
        Assert.Equal("GlobalRollover", CType(other.Objects(0).ManageObject, OBJFormW).m_content("config")("submitfontcolor").ToString())
    End Sub

    <Fact>
    Public Sub ExportWritesTheCssTheFormAndTheScripts()
        InsertForm()
        Dim html = ExportedHtml()
        Assert.Contains("#LMFormW1 {position:relative;margin:3px 0px 3px 0px;width:790px;z-index:1;height:auto;}", html)
        Assert.Contains("#LMFormW1 .form-text-label{color: rgb(255, 153, 0); font-weight: bold;}", html)
        Assert.Contains("<input class='form-element text-singleline-element validation-5' data-theme='LMFormW1' type='text' name='E-mail' value='' />", html)
        Assert.Contains("<input required data-theme='LMFormW1' type=""checkbox"" name=""Consent[]"" class='agreeRGPD'", html)
        Assert.Contains("validatejQueryMobileForm('#LMFormW1');", html)
        Assert.Contains("document.getElementById('LMFormW1').FSubmit = function(){$(this).trigger('submit');};", html)
        Assert.Equal(Regex.Matches(html, "<div[ >]").Count, Regex.Matches(html, "</div>").Count)
        ' No licence: the serial of the form and of the program stay blank.
        Dim js = File.ReadAllText(m_kernel.WebPath & "index.js")
        Assert.Contains("var LMFormW1v1=""""", js)
        Assert.Contains("var LMFormW1v4=""""", js)
    End Sub

    <Fact>
    Public Sub ExportLinksTheScriptLibraryAndNoDesktopjQuery()
        InsertForm()
        Dim html = ExportedHtml()
        Assert.Contains("<script src='lmpagescripts.js'></script>", html)
        Assert.True(File.Exists(m_kernel.WebPath & "lmpagescripts.js"))
        Assert.DoesNotContain("wc-jquery/", html)
        Assert.InRange(html.IndexOf("validatejQueryMobileForm("), 0, html.IndexOf("<script src='index.js'></script>"))
    End Sub

    <Fact>
    Public Sub ExportCssObjectReportsSuccess()
        Dim form = InsertForm()
        Dim css As New Text.StringBuilder()
        Assert.True(form.ExportCSSObject(KernFileIO.KernFileIO.ToText(css), "#LMFormW1 {height:0px;}", "", "LMFormW1", 1, True, 0, 0, 790, 0))
        Assert.Contains("#LMFormW1 {height:auto;}", css.ToString())
    End Sub

    <Fact>
    Public Sub EmailAndScriptFormsPostToTheirAction()
        Dim form = InsertForm()
        form.m_content("config")("technologytype") = OBJFormW.TechnologyEmail
        form.m_content("config")("action") = "mailto:me@site.example"
        Assert.Contains("<form technology='email' method=post id='LMFormW1' name='LMFormW1' enctype='text/plain' action='mailto:me@site.example' >", ExportedHtml())
        form.m_content("config")("technologytype") = OBJFormW.TechnologyJS
        form.m_content("config")("action") = "send('a')"
        Assert.Contains("<form jscode='send(&#39;a&#39;)' technology='js'", ExportedHtml())
    End Sub

    <Fact>
    Public Sub PastedFormEqualsTheCopiedOneAndStaysItsOwn()
        Dim first = InsertForm()
        first.InitializeElements("orderform")
        Dim second = InsertForm()
        first.Save(KernFileIO.KernFileIO.ToRecords(New Text.StringBuilder()))
        first.m_content("elements")(1)("caption") = "Your e-mail"
        second.CopyFrom(first)
        Assert.Equal("Your e-mail", second.m_content("elements")(1)("caption").ToString())
        Assert.Equal(Json(first), Json(second))
        second.m_content("elements")(0)("caption") = "Changed"
        Assert.Equal("Name", first.m_content("elements")(0)("caption").ToString())
        Assert.IsType(Of LMSimpleForm.FormPropertyClass)(second.GetPropertyClass())
    End Sub

    <Fact>
    Public Sub NewElementsGetTheFirstFreeName()
        Dim form = InsertForm()
        Assert.Equal("Text1", form.AddFormElement(OBJFormW.TextType))
        Assert.Equal("Text2", form.AddFormElement(OBJFormW.TextType))
    End Sub

End Class
