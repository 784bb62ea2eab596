Imports System.IO
Imports System.Reflection
Imports LitJson
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The form's page-object jobs, through the host example's own joining of the part.</summary>
Public Class SimpleFormTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder under the temp path for each test instance, named with the GUID's 32 hex
    ''' digits and ending in a separator, so the paths below are built by plain concatenation;
    ''' Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly m_dir As String = Path.Combine(Path.GetTempPath(), "lmform-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    ''' <summary>
    ''' The one kernel every test inserts into, exports, saves and undoes on; it is also published
    ''' as AppCtx.Kernel so code reached through the shared context works on it.
    ''' </summary>
    Private ReadOnly m_kernel As CLMKernel

    ''' <summary>
    ''' xUnit builds a new instance for every Fact, so this runs before each test and resets the
    ''' shared static state (CoreCtx flags, AppCtx, the kernel's object factory, the element table)
    ''' that a previous test may have changed.
    ''' </summary>
    Public Sub New()
        ' Only the project folder is created here; the web folder is left for the export to
        ' produce.
        Directory.CreateDirectory(m_dir & "project")
        ' Tests start as a headless desktop page; the drawing test and the mobile date-picker test
        ' switch these flags after construction.
        CoreCtx.IsMobile = False
        CoreCtx.IsHeadLess = True
        ' ScnPath and WebPath end in a separator, and the page file is index.pag inside the
        ' project folder, which SavePage and LoadPage use in the save test.
        m_kernel = New CLMKernel With {.ScnPath = m_dir & "project" & Path.DirectorySeparatorChar, .PageFilename = m_dir & "project" & Path.DirectorySeparatorChar & "index.pag", .WebPath = m_dir & "web" & Path.DirectorySeparatorChar}
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        ' The factory is set on the class, not the instance, so every kernel, including the second
        ' one built in the save test, creates page objects through Host.PageObjects.Create.
        CLMKernel.ObjectFactory = AddressOf Host.PageObjects.Create
        ' The table is reached through the type, so it outlives each test instance; clearing it
        ' keeps entries from one test out of the next.
        KernelManageObject.CLMManageObject.m_tabelems.Clear()
    End Sub

    ''' <summary>
    ''' Puts the static CoreCtx back to an unlicensed state with empty serial and key, undoing what
    ''' the licence test sets, then removes the temp tree recursively.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CoreCtx.IsMobile = False
        CoreCtx.IsHeadLess = False
        CoreCtx.LicenseIsValid = False
        CoreCtx.SerialNumber = ""
        CoreCtx.ActivationKey = ""
        Directory.Delete(m_dir, True)
    End Sub

    Private Function InsertForm() As OBJSimpleForm
        ' Inserts the part by its DLL name through the host program and casts its managed object;
        ' the cast throws if the inserted object is not an OBJSimpleForm.
        Return CType(Host.Program.Insert(m_kernel, "LMSimpleForm.DLL").ManageObject, OBJSimpleForm)
    End Function

    ''' <summary>A form whose submission is set up (posted to a URL), so its tab opens without the setup dialog.</summary>
    Private Function InsertPostedForm() As OBJSimpleForm
        Dim form = InsertForm()
        ' m_content is JSON indexed by key; assigning replaces the value, so technologytype "url"
        ' with a non-empty action counts as a configured submission.
        form.m_content("config")("technologytype") = "url"
        form.m_content("config")("action") = "https://forms.example/post"
        Return form
    End Function

    ''' <summary>
    ''' Shows the form's tab into a throwaway TabPage and takes its first child as the tab control;
    ''' for a form still on "dataform" this call also opens the setup dialog (see the test that
    ''' closes it with a timer).
    ''' </summary>
    Private Function Tab(form As OBJSimpleForm) As TabLMSimpleForm
        Dim page As New TabPage()
        form.ShowTabElement(page)
        Return CType(page.Controls(0), TabLMSimpleForm)
    End Function

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' Searches all nested children; when several controls share the name the first match is
        ' taken, and when none matches the (0) index throws.
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Types into a box whose handler listens to KeyUp, then leaves it, as the user does.</summary>
    Private Shared Sub TypeAndLeave(box As TextBox, text As String)
        ' Setting Text only raises TextChanged; the caption handlers listen to KeyUp and Leave
        ' instead.
        box.Text = text
        ' OnKeyUp and OnLeave are protected members of Control, so reflection is the way to raise
        ' them from outside; the key passed is arbitrary.
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {New KeyEventArgs(Keys.A)})
        GetType(Control).GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
    End Sub

    ''' <summary>The JSON text as it is now (JsonMapper.ToJson may give text cached before an edit).</summary>
    Private Shared Function Json(data As JsonData) As String
        Dim writer As New JsonWriter()
        ' Writing the tree through a fresh JsonWriter reflects the data as it stands now, so two
        ' trees can be compared by their text.
        data.ToJson(writer)
        Return writer.ToString()
    End Function

    Private Shared Function Types(form As OBJSimpleForm) As String()
        ' Reads the "type" of each element in list order; Names below does the same for
        ' "variableName".
        Return Enumerable.Range(0, form.m_content("elements").Count).Select(Function(i) form.m_content("elements")(i)("type").ToString()).ToArray()
    End Function

    Private Shared Function Names(form As OBJSimpleForm) As String()
        Return Enumerable.Range(0, form.m_content("elements").Count).Select(Function(i) form.m_content("elements")(i)("variableName").ToString()).ToArray()
    End Function

    <Fact>
    Public Sub InsertGivesAContactFormWithItsEventsAndNoSerial()
        Dim form = InsertForm()
        ' A newly inserted form is 500 by 345, the size the drawing test also uses.
        Assert.Equal(500, form.m_objectwrp.w)
        Assert.Equal(345, form.m_objectwrp.h)
        ' The default preset is a contact form of six elements: three text fields, the consent
        ' box, the privacy link and the submit button.
        Assert.Equal({"text", "text", "text", "agreeboxRGPD", "privacyPolicyLinkType", "submit"}, Types(form))
        Assert.Equal({"Name", "E-mail", "Message", "Consent", "Privacy policy", "Submit1"}, Names(form))
        Assert.Equal("dataform", form.m_content("config")("technologytype").ToString())
        ' With no valid licence the serial stored in the form stays empty.
        Assert.Equal("", form.m_content("config")("validation")("serialNumber").ToString())
        Assert.True(form.m_objectwrp.IsVirtual)
        ' The last two events of the wrapper are the form's own, so events listed before them come
        ' from elsewhere and are skipped with Skip(Length - 2).
        Assert.Equal({"OnSubmit", "OnReset"}, form.m_objectwrp.EventsName.Skip(form.m_objectwrp.EventsName.Length - 2).ToArray())
        Assert.Equal({"When the form is sent", "When the form is reset"}, form.m_objectwrp.EventsDescription.Skip(form.m_objectwrp.EventsDescription.Length - 2).ToArray())
        ' The submit action is the second to last action name, not the last.
        Assert.Equal("FSubmit();", form.m_objectwrp.ActionsName(form.m_objectwrp.ActionsName.Length - 2))
    End Sub

    <Fact>
    Public Sub UnsetDataformOpensTheSetupDialogWithTheSerialBlank()
        Dim form = InsertForm()
        Dim shown As ConfigPopup = Nothing
        Dim serial As String = Nothing
        ' A WinForms timer ticks only while a message loop runs; the dialog opened inside Tab
        ' provides one, so each 200 ms tick looks for the ConfigPopup, reads its serial, and
        ' clicks Cancel so that Tab can return.
        Using timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       shown = Application.OpenForms.OfType(Of ConfigPopup)().FirstOrDefault()
                                       If shown Is Nothing Then Return
                                       ' Stopping first keeps a later tick from finding the dialog
                                       ' again while it is closing.
                                       timer.Stop()
                                       serial = Find(Of TextBox)(shown, "SerialNumber").Text
                                       Find(Of Button)(shown, "CancelButton").PerformClick()
                                   End Sub
            timer.Start()
            Tab(form)
        End Using
        Assert.NotNull(shown)
        Assert.Equal("", serial)
        ' Cancelling the dialog leaves the submission technology as it was.
        Assert.Equal("dataform", form.m_content("config")("technologytype").ToString())
    End Sub

    <Fact>
    Public Sub PresetsReplaceTheElementsAndUndoBringsThemBack()
        Dim form = InsertPostedForm()
        Dim t = Tab(form)
        Dim presets = Find(Of ComboBox)(t, "FormTypeList")
        ' Index 1 of the preset list is the reservation form: its second element is a "Phone" text
        ' field and its third a date picker.
        presets.SelectedIndex = 1
        Assert.Equal("reservationform", form.m_content("config")("type").ToString())
        Assert.Equal({"text", "text", "datepicker", "agreeboxRGPD", "privacyPolicyLinkType", "submit"}, Types(form))
        Assert.Equal("Phone", form.m_content("elements")(1)("caption").ToString())
        ' Index 2 replaces the elements again with a form whose third element offers four product
        ' choices.
        presets.SelectedIndex = 2
        Assert.Equal({"Product 1", "Product 2", "Product 3", "Product 4"}, Enumerable.Range(0, 4).Select(Function(i) form.m_content("elements")(2)("choices")(i).ToString()).ToArray())
        ' One Undo reverts only the last preset change, so the reservation elements come back
        ' rather than the contact form.
        Assert.True(m_kernel.Undo())
        Assert.Equal("reservationform", form.m_content("config")("type").ToString())
        Assert.Equal("datepicker", form.m_content("elements")(2)("type").ToString())
    End Sub

    <Fact>
    Public Sub AddDeleteAndReorderElementsInTheTab()
        Dim form = InsertPostedForm()
        Dim t = Tab(form)
        Dim kinds = Find(Of ComboBox)(t, "ElementTypeComboBox")
        ' Indices 1 to 9 of the kind list add, in order, selectbox, radiobutton, checkbox, submit,
        ' separator, datepicker, fileupload, agreeboxRGPD and privacyPolicyLinkType, each appended
        ' after the six default elements.
        For i = 1 To 9
            kinds.SelectedIndex = i
            Find(Of Button)(t, "AddButton").PerformClick()
        Next
        ' Adding an element by hand turns the form's type into "customform".
        Assert.Equal("customform", form.m_content("config")("type").ToString())
        Assert.Equal({"selectbox", "radiobutton", "checkbox", "submit", "separator", "datepicker", "fileupload", "agreeboxRGPD", "privacyPolicyLinkType"}, Types(form).Skip(6).ToArray())
        ' The added submit at index 9 is named Submit2 because Submit1 already exists, so new
        ' names count the existing ones.
        Assert.Equal("Submit2", form.m_content("elements")(9)("variableName").ToString())

        Dim list = Find(Of ListBox)(t, "ElementsListbox")
        ' Six default elements plus nine added give the list's 15 rows.
        Assert.Equal(15, list.Items.Count)
        list.SelectedIndex = 1
        ' Moving row 1 up swaps Name and E-mail, and the selection follows the moved element to
        ' row 0.
        Find(Of Button)(t, "UpButton").PerformClick()
        Assert.Equal({"E-mail", "Name", "Message"}, Names(form).Take(3).ToArray())
        Assert.Equal(0, list.SelectedIndex)
        ' Two Downs move E-mail from row 0: after the first the order is Name, E-mail, Message,
        ' after the second Name, Message, E-mail, leaving E-mail selected at row 2.
        Find(Of Button)(t, "DownButton").PerformClick()
        Find(Of Button)(t, "DownButton").PerformClick()
        Assert.Equal({"Name", "Message", "E-mail"}, Names(form).Take(3).ToArray())
        ' Delete removes the selected element (E-mail), taking the count from 15 to 14.
        Find(Of Button)(t, "DeleteButton").PerformClick()
        Assert.Equal(14, form.m_content("elements").Count)
        Assert.DoesNotContain("E-mail", Names(form))
        ' Undo puts the deleted element back at its old index 2.
        Assert.True(m_kernel.Undo())
        Assert.Equal("E-mail", form.m_content("elements")(2)("variableName").ToString())
    End Sub

    <Fact>
    Public Sub EditingTextElementsCaptionDefaultAndValidation()
        Dim form = InsertPostedForm()
        Dim t = Tab(form)
        Dim list = Find(Of ListBox)(t, "ElementsListbox")
        list.SelectedIndex = 0
        ' Selecting a text element shows its edit panel.
        Assert.True(Find(Of Panel)(t, "PanelTextEdit").Visible)
        ' The caption is written on KeyUp and Leave, and the list row is renamed to match.
        TypeAndLeave(Find(Of TextBox)(t, "EditTextCaption"), "Full name")
        Assert.Equal("Full name", form.m_content("elements")(0)("caption").ToString())
        Assert.Equal("Full name", list.Items(0))
        ' The default value, multiline and validation controls write to the element as soon as
        ' they change, with no Leave needed.
        Find(Of TextBox)(t, "EditTextDefaultValue").Text = "Ann"
        Find(Of ComboBox)(t, "EditTextMultiline").SelectedIndex = 1
        Find(Of ComboBox)(t, "EditTextValidation").SelectedIndex = 3
        Dim element = form.m_content("elements")(0)
        Assert.Equal({"Ann", "1", "3"}, {element("defaultValue").ToString(), element("multiline").ToString(), element("validation").ToString()})
        ' Validation 3 exports as the onlyLetterSp rule, the same mapping the validation-number
        ' test lists.
        Assert.Contains("validate[required,custom[onlyLetterSp]]", File.ReadAllText(m_kernel.ExportPage()))

        ' An empty caption is kept, and exported as an empty label and field name.
        TypeAndLeave(Find(Of TextBox)(t, "EditTextCaption"), "")
        ' Clearing the caption also clears the variable name, so the name follows the caption.
        Assert.Equal("", form.m_content("elements")(0)("variableName").ToString())
        ' The label and field ids come from the element's index (0 here), not from its name, so
        ' they stay valid with an empty caption.
        Assert.Contains("for='LMSimpleForm1_Label_0'></label><textarea id='LMSimpleForm1_Label_0'", File.ReadAllText(m_kernel.ExportPage()))
        ' Undo reverts only the empty caption, bringing back "Full name".
        Assert.True(m_kernel.Undo())
        Assert.Equal("Full name", form.m_content("elements")(0)("caption").ToString())
    End Sub

    <Fact>
    Public Sub EditingChoicesOfSelectRadioAndCheckboxElements()
        Dim form = InsertPostedForm()
        ' Added after the six default elements, the radio and checkbox land at indices 6 and 7.
        form.AddFormElement("radiobutton")
        form.AddFormElement("checkbox")
        Dim t = Tab(form)
        Dim list = Find(Of ListBox)(t, "ElementsListbox")
        ' The same steps run on both panels, whose controls are named "Edit" plus the kind plus a
        ' suffix.
        For Each kind In {"Radio", "Checkbox"}
            list.SelectedIndex = If(kind = "Radio", 6, 7)
            Assert.True(Find(Of Panel)(t, "Panel" & kind & "Edit").Visible)
            Find(Of TextBox)(t, "Edit" & kind & "Caption").Text = kind & " caption"
            Find(Of TextBox)(t, "Edit" & kind & "NewChoice").Text = "Option 5"
            Find(Of Button)(t, "Edit" & kind & "ChoiceAdd").PerformClick()
            Dim choices = Find(Of ListBox)(t, "Edit" & kind & "Choices")
            ' The choices start as Option 1 to 4; after adding Option 5 the list is 1,2,3,4,5,
            ' moving Option 5 up gives 1,2,3,5,4, deleting row 0 gives 2,3,5,4, and default index
            ' 2 then picks Option 5.
            choices.SelectedIndex = 4
            Find(Of Button)(t, "Edit" & kind & "UpButton").PerformClick()
            choices.SelectedIndex = 0
            Find(Of Button)(t, "Edit" & kind & "DeleteButton").PerformClick()
            Find(Of ComboBox)(t, "Edit" & kind & "DefaultChoice").SelectedIndex = 2
            Dim element = form.m_content("elements")(list.SelectedIndex)
            Assert.Equal(kind & " caption", element("caption").ToString())
            Assert.Equal({"Option 2", "Option 3", "Option 5", "Option 4"}, Enumerable.Range(0, element("choices").Count).Select(Function(i) element("choices")(i).ToString()).ToArray())
        Next
        ' A radio keeps one default as a string, while a checkbox keeps its defaults in an array,
        ' read here with (0).
        Assert.Equal("Option 5", form.m_content("elements")(6)("defaultValue").ToString())
        Assert.Equal("Option 5", form.m_content("elements")(7)("defaultValue")(0).ToString())
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' The id suffix -2 is the choice's index, and the checkbox's name ends in [] so several
        ' ticked values post together.
        Assert.Contains("type=""radio"" name=""Radio caption"" id=""LMSimpleForm1_Radio caption-2"" value=""Option 5"" checked=""checked""/>", html)
        Assert.Contains("type=""checkbox"" name=""Checkbox caption[]"" id=""LMSimpleForm1_Checkbox caption-2"" value=""Option 5"" checked=""checked""/>", html)

        ' Adding a choice keeps a checkbox's several defaults, and undo takes just that choice back out.
        form.m_content("elements")(7)("defaultValue").Add("Option 2")
        Find(Of TextBox)(t, "EditCheckboxNewChoice").Text = "Option 6"
        Find(Of Button)(t, "EditCheckboxChoiceAdd").PerformClick()
        Assert.Equal(2, form.m_content("elements")(7)("defaultValue").Count)
        ' Undo removes Option 6 again, leaving four choices, and both defaults stay.
        Assert.True(m_kernel.Undo())
        Assert.Equal(4, form.m_content("elements")(7)("choices").Count)
        Assert.Equal(2, form.m_content("elements")(7)("defaultValue").Count)
    End Sub

    <Fact>
    Public Sub EditingSwitchSliderSubmitAgreeboxAndPrivacyLink()
        Dim form = InsertPostedForm()
        form.AddFormElement("switch")
        form.AddFormElement("slider")
        Dim t = Tab(form)
        Dim list = Find(Of ListBox)(t, "ElementsListbox")
        ' Switch and slider sit at rows 6 and 7, the submit button at 5, the consent box at 3 and
        ' the privacy link at 4.
        list.SelectedIndex = 6
        Find(Of TextBox)(t, "EditSwitchChoice1").Text = "On"
        ' Default choice 0 is the first choice, exported as the option with value 1 marked
        ' selected.
        Find(Of ComboBox)(t, "EditSwitchDefaultChoice").SelectedIndex = 0
        list.SelectedIndex = 7
        Find(Of NumericUpDown)(t, "EditSliderMax").Value = 10
        Find(Of NumericUpDown)(t, "EditSliderDefaultValue").Value = 4
        list.SelectedIndex = 5
        ' The submit button and the consent box share the submitButtonText box; for the consent
        ' box it becomes multiline and its text is exported as the label.
        Find(Of TextBox)(t, "submitButtonText").Text = "Book now"
        list.SelectedIndex = 3
        Assert.True(Find(Of TextBox)(t, "submitButtonText").Multiline)
        Find(Of TextBox)(t, "submitButtonText").Text = "I agree."
        list.SelectedIndex = 4
        Find(Of TextBox)(t, "agreeboxRGPDPrivacyPolicyTitleText").Text = "our policy"
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        Assert.Contains("<option value='1' selected='selected'>On</option>", html)
        ' Setting the maximum before the default keeps 4 inside the slider's 0 to 10 range.
        Assert.Contains("type='range' value='4' min='0' max='10'", html)
        Assert.Contains("value='Book now'", html)
        Assert.Contains(">I agree.</label>", html)
        ' Without a page chosen the link shows its warning and writes no script.
        Assert.Contains("<span style='color: red'>* our policy</span>", html)
        Assert.DoesNotContain("LMPrivacyPolicyLink(", html)
    End Sub

    <Fact>
    Public Sub PrivacyPolicyLinkWithAPageExportsTheLinkAndItsScript()
        Dim form = InsertPostedForm()
        Dim branch As New CLMBranch With {.LinkTo = "privacy.html", .Title = "Privacy", .BrowserWindowName = "_blank", .delay = 1.5F}
        ' The link's branch is stored in the element as JSON built from a CLMBranch.
        form.m_content("elements")(4)("privacy-policy-branch") = Helpers.CLMBranchToJsonData(branch)
        ' Round trip through JSON text and back to a CLMBranch; the 1.5F delay is printed with the
        ' invariant culture so it reads "1.5" on any locale.
        Dim back = Helpers.JsonDataToCLMBranch(JsonMapper.ToObject(JsonMapper.ToJson(form.m_content("elements")(4)("privacy-policy-branch"))), m_kernel)
        Assert.Equal({"privacy.html", "_blank", "1.5"}, {back.LinkTo, back.BrowserWindowName, back.delay.ToString(Globalization.CultureInfo.InvariantCulture)})
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' The link's ids carry the element index 4.
        Assert.Contains("<a id='LMSimpleForm1_RGPD_4' class='agreebox-link' title='Privacy'", html)
        Assert.Contains("<input type='hidden' id='LMSimpleForm1_RGPD_4_input'  name='Privacy policy' value='' />", html)
        Assert.Contains("LMPrivacyPolicyLink('LMSimpleForm1_RGPD_4');", html)
        ' With a page chosen, the red warning seen in the previous test is not written.
        Assert.DoesNotContain("color: red", html)
    End Sub

    <Fact>
    Public Sub SubmissionSettingsOfEachTechnologyAreStoredWithUndo()
        Dim form = InsertForm()
        ' The dialog is built and shown non-modally here, so the test can fill its fields and
        ' press OK itself.
        Dim dialog As New ConfigPopup(m_kernel, form, form.m_objectwrp)
        dialog.Show()
        Assert.True(Find(Of Panel)(dialog, "PanelDataform").Visible)
        Find(Of TextBox)(dialog, "ToEmail").Text = "me@site.example"
        Find(Of TextBox)(dialog, "Subject").Text = "Jo's contact"
        Find(Of TextBox)(dialog, "txtUrl").Text = "thanks.html"
        Find(Of Button)(dialog, "OkButton").PerformClick()
        ' OK on the dataform panel stores the address, subject and redirect page and leaves the
        ' action empty.
        Assert.Equal({"dataform", "me@site.example", "Jo's contact", "thanks.html", ""}, {"technologytype", "to", "subject", "redirectTo", "action"}.Select(Function(k) form.m_content("config")(k).ToString()).ToArray())
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' The apostrophe in the subject is written as &#39; in the hidden field.
        Assert.Contains("<input type='hidden' name='lmsubject' value='Jo&#39;s contact' />", html)
        Assert.Contains("<input type='hidden' name='lmadr' value='thanks.html' />", html)

        dialog = New ConfigPopup(m_kernel, form, form.m_objectwrp)
        dialog.Show()
        ' Index 1 of the technology list selects "url"; its address box is on the panel named
        ' PanelEmail.
        Find(Of ComboBox)(dialog, "EditTechnology").SelectedIndex = 1
        Assert.True(Find(Of Panel)(dialog, "PanelEmail").Visible)
        Find(Of TextBox)(dialog, "EditUrl").Text = "https://forms.example/post.php"
        Find(Of Button)(dialog, "OkButton").PerformClick()
        Assert.Contains("<form technology='url' method='post' id='LMSimpleForm1_form' name='LMSimpleForm1_form' enctype='multipart/form-data' action='https://forms.example/post.php'", File.ReadAllText(m_kernel.ExportPage()))

        dialog = New ConfigPopup(m_kernel, form, form.m_objectwrp)
        dialog.Show()
        ' Index 2 selects "js", which writes the code as an attribute of the form and none of the
        ' serial fields.
        Find(Of ComboBox)(dialog, "EditTechnology").SelectedIndex = 2
        Find(Of TextBox)(dialog, "EditJsCode").Text = "send('it')"
        Find(Of Button)(dialog, "OkButton").PerformClick()
        html = File.ReadAllText(m_kernel.ExportPage())
        Assert.Contains("<form jscode='send(&#39;it&#39;)' technology='js'", html)
        Assert.DoesNotContain("lmserial", html)

        ' Undo reverts only the last OK, so the form is back on "url".
        Assert.True(m_kernel.Undo())
        Assert.Equal("url", form.m_content("config")("technologytype").ToString())
        ' The e-mail technology of older forms posts as plain text to its action.
        form.m_content("config")("technologytype") = "email"
        form.m_content("config")("action") = "mailto:me@site.example"
        Assert.Contains("technology='email' method='post' id='LMSimpleForm1_form' name='LMSimpleForm1_form' enctype='text/plain' action='mailto:me@site.example'", File.ReadAllText(m_kernel.ExportPage()))
    End Sub

    <Fact>
    Public Sub ColoursOfTheTabReachTheCss()
        Dim form = InsertPostedForm()
        Dim t = Tab(form)
        Dim colour = Find(Of LanneTec.UCLibColorCombo)(t, "FormColorCombo")
        ' Setting Couleur does not run the tab's handler, so the private SettingChanged handler is
        ' invoked by reflection to write the colour into the form.
        colour.Couleur = "ARGB:FF102030"
        GetType(TabLMSimpleForm).GetMethod("FormColorCombo_SettingChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t, Nothing)
        form.m_content("config")("backgroundcolor") = "ARGB:00FFFFFF"
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        ' ARGB:FF102030 becomes rgb(16, 32, 48): hex 10, 20 and 30 are 16, 32 and 48, and the FF
        ' alpha is dropped.
        Assert.Contains("#LMSimpleForm1 input[type=button]{background: rgb(16, 32, 48);}", html)
        ' A transparent background writes no background rule.
        Assert.DoesNotContain("#LMSimpleForm1{background-color", html)
        ' The colour set through the handler is an undo step, and undoing it restores
        ' GlobalColor1.
        Assert.True(m_kernel.Undo())
        Assert.Equal("GlobalColor1", form.m_content("config")("color").ToString())
    End Sub

    <Fact>
    Public Sub DrawSnapsThePreviewPage()
        ' Drawing is tried with headless off and the executable path set, which the drawing code
        ' reads from CoreCtx.
        CoreCtx.IsHeadLess = False
        CoreCtx.ExecutablePath = Application.ExecutablePath
        Dim form = InsertForm()
        Dim deadline = DateTime.Now.AddSeconds(60)
        Using bmp As New Bitmap(500, 345)
            ' The preview is not ready on the first call, so Draw is retried every 500 ms until
            ' the pixel at (250, 10) is no longer transparent or 60 seconds have passed.
            Do
                Threading.Thread.Sleep(500)
                Using g = Graphics.FromImage(bmp)
                    form.Draw(g, 0, 0, 500, 345)
                End Using
            Loop Until bmp.GetPixel(250, 10).A > 0 OrElse DateTime.Now > deadline
            ' Drawing leaves the exported page beside its PNG snapshot, whose name is the page
            ' path plus ".png".
            Assert.True(File.Exists(form.GetLinkToWebPage() & ".png"))
            Assert.Contains("<form technology='dataform'", File.ReadAllText(form.GetLinkToWebPage()))
            Assert.True(bmp.GetPixel(250, 10).A > 0)
        End Using
        Using thumb As New Bitmap(48, 48)
            Using g = Graphics.FromImage(thumb)
                ' The thumbnail is checked at its centre pixel in the same way.
                form.DrawThumbnail(g, 48, 48)
            End Using
            Assert.True(thumb.GetPixel(24, 24).A > 0)
        End Using
    End Sub

    <Fact>
    Public Sub SavedPageOpensToTheSameFormInChunkedRecordsWithoutTheSerial()
        Dim form = InsertPostedForm()
        ' The first save happens before the edits below, so the second save has to write the
        ' changed form.
        m_kernel.SavePage(m_kernel.PageFilename)
        ' What is edited after the first save is in the second.
        For i = 1 To 40
            ' Forty extra checkboxes make the record long enough to span several lines between
            ' #begin# and #end#.
            form.AddFormElement("checkbox")
        Next
        form.m_content("elements")(0)("caption") = "Full name"
        ' A serial from elsewhere placed in the form must not be written to the file.
        form.m_content("config")("validation")("serialNumber") = "SERIAL-OF-ANOTHER-USER"
        m_kernel.SavePage(m_kernel.PageFilename)
        Dim saved = File.ReadAllText(m_kernel.PageFilename)
        Assert.Contains("SIMPLEFORM {", saved)
        Assert.Contains("#begin#", saved)
        Assert.DoesNotContain("SERIAL-OF-ANOTHER-USER", saved)
        ' SkipWhile keeps the #begin# line itself, so a count above 2 means at least two record
        ' lines after it.
        Assert.True(saved.Split({vbLf}, StringSplitOptions.None).SkipWhile(Function(l) l <> "#begin#").TakeWhile(Function(l) l <> "#end#").Count() > 2)

        Dim other As New CLMKernel With {.ScnPath = m_kernel.ScnPath}
        ' A second kernel on the same project folder loads the page; the test expects an empty
        ' result from LoadPage.
        Assert.Empty(other.LoadPage(m_kernel.PageFilename))
        Dim copy = CType(other.Objects(0).ManageObject, OBJSimpleForm)
        ' The elements are compared as JSON text written from the current trees.
        Assert.Equal(Json(form.m_content("elements")), Json(copy.m_content("elements")))
        Assert.Equal("Full name", copy.m_content("elements")(0)("caption").ToString())
        Assert.Equal("https://forms.example/post", copy.m_content("config")("action").ToString())
        ' The loaded copy has an empty serial because none was saved.
        Assert.Equal("", copy.m_content("config")("validation")("serialNumber").ToString())
    End Sub

    <Fact>
    Public Sub ExportWritesTheFormItsCssAndItsValidationScript()
        InsertForm()
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        Assert.Contains("#LMSimpleForm1 .form-text-label {", html)
        Assert.Contains("<form technology='dataform' method='post' id='LMSimpleForm1_form'", html)
        ' Every hidden field of the dataform technology is written, whether or not it has a value.
        For Each field In {"lmcheck", "lmserialwc", "lmto", "lmfrom", "lmsubject", "lmadr", "lmserial", "lmactivationkey", "lmserialemail"}
            Assert.Contains("<input type='hidden' name='" & field & "'", html)
        Next
        Assert.Contains("FormBindSubmitReset('LMSimpleForm1_form');", html)
        ' Element 1 (E-mail) is registered with its label id and the form id; the arguments are
        ' matched as exported text.
        Assert.Contains("LMObjects[objindex++] = LMInputSimpleField('LMSimpleForm1_Label_1','LMSimpleForm1_form',1,1,0,null,0,null,false,false,true,false);", html)
        Assert.Contains("LMInputSimpleField('LMSimpleForm1_Consent-0','LMSimpleForm1_form',1,0,0,null,0,null,false,false,false,true);", html)
        ' The page script goes to a .js file with the same name as the exported page.
        Dim js = File.ReadAllText(Path.ChangeExtension(m_kernel.ExportPage(), ".js"))
        ' Without a licence the serial and the activation key go out empty.
        Assert.Contains("var LMSimpleForm1_formv4=""""", js)
        Assert.Contains("var LMSimpleForm1_formv5=""""", js)
        Assert.Contains("InitFormValidation();", js)
    End Sub

    <Fact>
    Public Sub ExportLinksTheScriptLibraryjQueryAndTheValidationScript()
        InsertForm()
        Dim html = File.ReadAllText(m_kernel.ExportPage())
        For Each script In {"wc-jquery/jquery.min.js", "wc-jquery/jquery-ui.min.js", "lmpagescripts.js"}
            Assert.Contains("<script src='" & script & "'></script>", html)
            ' Each linked script is also copied under the web path.
            Assert.True(File.Exists(Path.Combine(m_kernel.WebPath, script)), script)
        Next
        ' index.js initialises the fields that the page script registered.
        Assert.InRange(html.IndexOf("LMInputSimpleField("), 0, html.IndexOf("<script src='index.js'></script>"))
    End Sub

    <Fact>
    Public Sub ExportCssReportsSuccess()
        Dim form = InsertForm()
        ' The CSS goes to an in-memory StringBuilder, so nothing is written to disk.
        Dim fio = KernFileIO.KernFileIO.ToText(New Text.StringBuilder())
        Assert.True(form.ExportCSSObject(fio, "#LMSimpleForm1{}", "", "LMSimpleForm1", 1, True, 0, 0, 500, 345))
    End Sub

    <Fact>
    Public Sub PastedFormEqualsTheCopiedOne()
        Dim first = InsertForm()
        first.InitializeElements("orderform")
        first.m_content("config")("color") = "ARGB:FF102030"
        Dim second = InsertForm()
        ' CopyFrom is checked by the written JSON of both forms.
        second.CopyFrom(first)
        Assert.Equal(Json(first.m_content), Json(second.m_content))
        ' Changing the copy leaves the first form's caption alone, so the copied elements are not
        ' shared.
        second.m_content("elements")(0)("caption") = "changed"
        Assert.Equal("Name", first.m_content("elements")(0)("caption").ToString())
    End Sub

    <Fact>
    Public Sub PropertyBagSetsThePaletteColoursAndSkipsNull()
        Dim form = InsertForm()
        ' Each colour given is stored by its palette name rather than its hex value; "NULL" is
        ' skipped, so the background keeps its default ARGB:88FFFFFF.
        form.ApplyPropertyBag("{""PrimaryColor"":""#102030"",""BackgroundColor"":""NULL""}")
        Assert.Equal("PrimaryColor", form.m_content("config")("color").ToString())
        Assert.Equal("ARGB:88FFFFFF", form.m_content("config")("backgroundcolor").ToString())
        form.ApplyPropertyBag("{""BackgroundColor"":""#FFFFFF""}")
        Assert.Equal("BackgroundColor", form.m_content("config")("backgroundcolor").ToString())
    End Sub

    <Fact>
    Public Sub AValidLicenceFillsTheSerialOnceAndNoLicenceClearsIt()
        Dim form = InsertForm()
        CoreCtx.LicenseIsValid = True
        CoreCtx.SerialNumber = "TEST-SERIAL"
        CoreCtx.ActivationKey = "TEST-KEY"
        form.SetSerialAndActivation()
        Assert.Equal("TEST-SERIAL", form.m_content("config")("validation")("serialNumber").ToString())
        ' A second call with another serial keeps the first, so the serial is filled only while
        ' empty.
        CoreCtx.SerialNumber = "OTHER"
        form.SetSerialAndActivation()
        Assert.Equal("TEST-SERIAL", form.m_content("config")("validation")("serialNumber").ToString())
        ' With the licence invalid, both the serial and the activation key are cleared.
        CoreCtx.LicenseIsValid = False
        form.SetSerialAndActivation()
        Assert.Equal("", form.m_content("config")("validation")("serialNumber").ToString())
        Assert.Equal("", form.m_content("config")("validation")("activationKey").ToString())
    End Sub

    <Fact>
    Public Sub UnknownPresetGivesOneFieldWithConsentLinkAndSubmit()
        Dim form = InsertForm()
        ' An unknown preset name falls back to one text field followed by the consent box, privacy
        ' link and submit.
        form.InitializeElements("other")
        Assert.Equal({"Text1", "Consent", "Privacy policy", "Submit1"}, Names(form))
    End Sub

    <Fact>
    Public Sub ValidationNumbersGiveTheirRulesAndNewNamesDoNotRepeat()
        Dim form = InsertForm()
        ' Codes 1 to 6 map to rules, and 0 and 7 give no class.
        Assert.Equal({"", "validate[required]", "validate[required,custom[onlyNumberSp]]", "validate[required,custom[onlyLetterSp]]", "validate[required,custom[onlyLetterNumber]]", "validate[required,custom[email]]", "validate[required,custom[phone]]", ""},
                     {"0", "1", "2", "3", "4", "5", "6", "7"}.Select(Function(v) form.GetValidationClassString(v)).ToArray())
        ' AddFormElement returns the new element's name, numbered after the names already present.
        Assert.Equal("Text1", form.AddFormElement("text"))
        Assert.Equal("Text2", form.AddFormElement("text"))
        ' GetNewVariableNameFor only computes the next name; it adds no element.
        Assert.Equal("Submit2", form.GetNewVariableNameFor("submit"))
    End Sub

    <Fact>
    Public Sub PageScriptWithoutAFinalLineBreakStillRuns()
        InsertPostedForm()
        ' The page script has no final line break; the test checks that it still runs and sets
        ' window.PS in the exported page.
        m_kernel.LMScript = "window.PS = 'ok'"
        Using browser As New CefSharp.OffScreen.ChromiumWebBrowser(New Uri(m_kernel.ExportPage()).AbsoluteUri)
            ' An off-screen Chromium browser loads the exported file by URI, and .Result waits for
            ' the script's value.
            Assert.Equal("ok", browser.EvaluateScriptAsync("window.PS").Result.Result)
        End Using
    End Sub

    <Fact>
    Public Sub DateFieldOnAMobilePageOpensItsPicker()
        CoreCtx.IsMobile = True
        m_kernel.Mobile = True
        Dim t = Tab(InsertPostedForm())
        ' Index 6 of the kind list is the datepicker, the same order the add test traces.
        Find(Of ComboBox)(t, "ElementTypeComboBox").SelectedIndex = 6
        Find(Of Button)(t, "AddButton").PerformClick()
        ' The browser is given a size so the page lays out before the picker is shown.
        Using browser As New CefSharp.OffScreen.ChromiumWebBrowser(New Uri(m_kernel.ExportPage()).AbsoluteUri) With {.Size = New Size(800, 600)}
            ' The script opens the picker and returns whether its popup div is visible.
            Dim shown = browser.EvaluateScriptAsync("$('#LMSimpleForm1 .datepicker').datepicker('show'); $('#ui-datepicker-div').is(':visible')").Result
            Assert.True(shown.Success)
            Assert.Equal("true", shown.Result)
        End Using
    End Sub

End Class
