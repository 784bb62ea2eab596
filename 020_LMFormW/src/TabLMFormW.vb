Imports LitJson

''' <summary>
''' The mobile form's own tab: the preset, the list of elements (add, delete, move), the fields of
''' the selected element, the four palette colours and how the form is sent. Every change goes
''' into the form's JSON with an undo step; typing in a box makes one undo step for the whole
''' edit of that box and the form is redrawn when the box is left.
''' </summary>
Public Class TabLMFormW

    ''' <summary>
    ''' Every caption in the lists below is read from this resource set by key, so the position of
    ''' each key has to match the position in s_presets, s_types, s_technologies or the stored
    ''' validation number.
    ''' </summary>
    Private ReadOnly m_ResMan As New System.Resources.ResourceManager("LMFormW.strings", GetType(TabLMFormW).Assembly)

    ''' <summary>
    ''' Set by SetObject: m_form holds the form's JSON in m_content, and m_kernel, taken from
    ''' m_objwrp, records the undo steps and redraws the object.
    ''' </summary>
    Private m_form As OBJFormW
    Private m_objwrp As LMHypKernelWrp11.CLMObject
    Private m_kernel As LMHypKernelWrp11.CLMKernel

    ' True while the controls are filled from the form: their events then change nothing.
    Private m_filling As Boolean = False
    ' The box being typed in since the last undo step, and whether the form still has to be redrawn.
    Private m_undoFor As Object = Nothing
    ''' <summary>
    ''' Set by Edit and Submission_TextChanged and cleared by RedrawObject; leaving a box or picking
    ''' another element redraws only while it is set.
    ''' </summary>
    Private m_changed As Boolean = False

    ' The presets, element types and technologies in the order of their lists.
    Private Shared ReadOnly s_presets As String() = {"contactform", "reservationform", "orderform", "customform"}
    ''' <summary>
    ''' AddButton indexes this array with ElementTypeComboBox.SelectedIndex, so its order must match
    ''' the ten captions added in the constructor; for example, index 5 adds a slider and index 4 a
    ''' switch.
    ''' </summary>
    Private Shared ReadOnly s_types As String() = {OBJFormW.TextType, OBJFormW.SelectboxType, OBJFormW.RadiobuttonType, OBJFormW.CheckboxType, OBJFormW.SwitchType, OBJFormW.SliderType, OBJFormW.SubmitType, OBJFormW.AgreeboxRGPDType, OBJFormW.PrivacyPolicyLinkType, OBJFormW.FileUploadType}
    ''' <summary>
    ''' Index 0 is DATAFORM, which ShowTechnologyFields and cboTechnology_SelectedIndexChanged treat
    ''' as the form service; the other three post to the action.
    ''' </summary>
    Private Shared ReadOnly s_technologies As String() = {OBJFormW.TechnologyDataform, OBJFormW.TechnologyEmail, OBJFormW.TechnologyUrl, OBJFormW.TechnologyJS}

    ''' <summary>
    ''' The constructor fills the fixed lists and binds the form, but it does not read the form's
    ''' values; the tab shows them only after Init is called.
    ''' </summary>
    Public Sub New(ByVal objmanage As OBJFormW, ByVal obj As LMHypKernelWrp11.CLMObject)
        InitializeComponent()

        ' Keep the same order as s_presets: FormTypeList positions 0 to 2 are the presets that
        ' InitializeElements fills, and position 3 is the custom form.
        For Each key As String In {"RES_FORMTYPE_CONTACT", "RES_FORMTYPE_RESERVATION", "RES_FORMTYPE_ORDER", "RES_FORMTYPE_CUSTOM"}
            FormTypeList.Items.Add(m_ResMan.GetString(key))
        Next
        For Each key As String In {"RES_TEXTBOX", "RES_SELECTBOX", "RES_RADIOBUTTON", "RES_CHECKBOX", "RES_SWITCH", "RES_SLIDER", "RES_SUBMIT", "RES_AGREE_RGPD", "RES_WARNING_RGPD", "RES_FILEUPLOAD"}
            ElementTypeComboBox.Items.Add(m_ResMan.GetString(key))
        Next
        ' With a type always selected, AddButton_Click never indexes s_types with -1.
        ElementTypeComboBox.SelectedIndex = 0
        ' The position in this list is the stored "validation" number.
        For Each key As String In {"RES_ITEM_VALIDATION_NOVALIDATION", "RES_ITEM_VALIDATION_NOTEMPTY", "RES_ITEM_VALIDATION_NUMBERS", "RES_ITEM_VALIDATION_LETTERS", "RES_ITEM_VALIDATION_LETTERSNUMBERS", "RES_ITEM_VALIDATION_EMAIL", "RES_ITEM_VALIDATION_PHONE"}
            cboValidation.Items.Add(m_ResMan.GetString(key))
        Next
        For Each key As String In {"RES_TECHNOLOGY_DATAFORM", "RES_TECHNOLOGY_EMAIL", "RES_TECHNOLOGY_URL", "RES_TECHNOLOGY_JS"}
            cboTechnology.Items.Add(m_ResMan.GetString(key))
        Next

        ' Each colour change goes through SetConfig, which makes its own undo step and redraws at
        ' once; while Init sets Couleur, m_filling makes these handlers do nothing.
        AddHandler FormColorCombo.SettingChanged, Sub() SetConfig("color", FormColorCombo.Couleur)
        AddHandler FontColorCombo.SettingChanged, Sub() SetConfig("fontcolor", FontColorCombo.Couleur)
        AddHandler SubmitFontColorCombo.SettingChanged, Sub() SetConfig("submitfontcolor", SubmitFontColorCombo.Couleur)
        AddHandler BackgroundColorCombo.SettingChanged, Sub() SetConfig("backgroundcolor", BackgroundColorCombo.Couleur)

        SetObject(objmanage, obj)
    End Sub

    ''' <summary>
    ''' The kernel comes back through an Object out argument and is cast, so everything that pushes
    ''' undo steps or redraws works on the kernel of the object being edited.
    ''' </summary>
    Private Sub SetObject(ByVal objmanage As OBJFormW, ByVal obj As LMHypKernelWrp11.CLMObject)
        m_form = objmanage
        m_objwrp = obj
        Dim kernel As Object = Nothing
        m_objwrp.GetKernel(kernel)
        m_kernel = DirectCast(kernel, LMHypKernelWrp11.CLMKernel)
    End Sub

    ''' <summary>Fills the tab from the form.</summary>
    Public Sub Init()
        ' Every config key read below must be present, including the nested "validation" object.
        Dim config As JsonData = m_form.m_content("config")
        ' While this flag is set, assigning Couleur, SelectedIndex and Text to the controls fires
        ' handlers that return early, so filling the tab makes no undo step and changes no JSON.
        m_filling = True
        For Each combo In {FormColorCombo, FontColorCombo, SubmitFontColorCombo, BackgroundColorCombo}
            combo.Init(m_kernel)
        Next
        FormColorCombo.Couleur = config("color").ToString()
        FontColorCombo.Couleur = config("fontcolor").ToString()
        SubmitFontColorCombo.Couleur = config("submitfontcolor").ToString()
        BackgroundColorCombo.Couleur = config("backgroundcolor").ToString()
        ' Array.IndexOf gives -1 for a type that is not in s_presets, which leaves the list
        ' without a selection; FormTypeList_SelectedIndexChanged ignores -1.
        FormTypeList.SelectedIndex = Array.IndexOf(s_presets, config("type").ToString())
        cboTechnology.SelectedIndex = Array.IndexOf(s_technologies, config("technologytype").ToString())
        txtTo.Text = config("to").ToString()
        txtSubject.Text = config("subject").ToString()
        ' The licence e-mail is stored inside config("validation") under the e-mail technology
        ' key, next to the serial number that the form also keeps there.
        txtActivationEmail.Text = config("validation")(OBJFormW.TechnologyEmail).ToString()
        txtRedirect.Text = config("redirectTo").ToString()
        txtAction.Text = config("action").ToString()
        m_filling = False
        ' The call is made here as well as in the cboTechnology handler, so the right boxes show
        ' even when the technology index did not change.
        ShowTechnologyFields()
        ' A form with six elements opens on the first one; an empty form passes -1, so no element
        ' is selected and its group is disabled.
        FillElements(If(Elements.Count > 0, 0, -1))
    End Sub

    ''' <summary>The same tab for another form: the object, its kernel and every field are taken anew.</summary>
    Public Sub Reset(ByVal objmanage As OBJFormW, ByVal obj As LMHypKernelWrp11.CLMObject)
        ' The tab's controls are refilled for the new form with the same lists, so Init must run
        ' after the object and kernel are replaced.
        SetObject(objmanage, obj)
        Init()
    End Sub

    ''' <summary>
    ''' The array is read from m_content on every use, because SetElements and InitializeElements
    ''' put a new array there and a stored reference would go stale.
    ''' </summary>
    Private ReadOnly Property Elements As JsonData
        Get
            Return m_form.m_content("elements")
        End Get
    End Property

    ''' <summary>The selected element, or Nothing.</summary>
    Private ReadOnly Property Selected As JsonData
        Get
            ' The list box position equals the array index, because FillElements always lists the
            ' elements in array order.
            If ElementsListbox.SelectedIndex < 0 Then Return Nothing
            Return Elements(ElementsListbox.SelectedIndex)
        End Get
    End Property

    ''' <summary>
    ''' Each caller runs this before it changes the JSON, so undoing the step restores the form as
    ''' it was before the change.
    ''' </summary>
    Private Sub PushUndo()
        m_kernel.PushUndoModifyObject(m_objwrp, False)
    End Sub

    ''' <summary>
    ''' The flag is cleared first, so a redraw requested for pending typing happens once, however
    ''' many boxes set m_changed.
    ''' </summary>
    Private Sub RedrawObject()
        m_changed = False
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    ''' <summary>Lists the elements by name and selects the one at index (or the last one).</summary>
    Private Sub FillElements(ByVal index As Integer)
        ' Items.Clear and SelectedIndex would raise ElementsListbox_SelectedIndexChanged; the flag
        ' suppresses that, and ShowElement runs once at the end.
        m_filling = True
        ElementsListbox.Items.Clear()
        For i As Integer = 0 To Elements.Count - 1
            ElementsListbox.Items.Add(Elements(i)("variableName").ToString())
        Next
        ' The index is clamped to the last item: after the last of six elements is deleted, index
        ' 5 becomes 4, and in an empty list Min(index, -1) leaves no selection.
        ElementsListbox.SelectedIndex = Math.Min(index, ElementsListbox.Items.Count - 1)
        m_filling = False
        ShowElement()
    End Sub

    Private Sub ElementsListbox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ElementsListbox.SelectedIndexChanged
        If m_filling Then Return
        ' Typing that has not yet been redrawn is redrawn before the fields switch to the other
        ' element.
        If m_changed Then RedrawObject()
        ShowElement()
    End Sub

    ''' <summary>Shows the fields the selected element's kind has, filled from it.</summary>
    Private Sub ShowElement()
        Dim el As JsonData = Selected
        Dim index As Integer = ElementsListbox.SelectedIndex
        Dim kind As String = If(el Is Nothing, "", el("type").ToString())
        m_filling = True
        ' Clearing this means the first keystroke after switching elements starts a new undo step,
        ' even in the same box as before.
        m_undoFor = Nothing

        ' Up is enabled from the second element on, Down up to the one before last, and Delete
        ' whenever an element is selected.
        UpButton.Enabled = index > 0
        DownButton.Enabled = index >= 0 AndAlso index < Elements.Count - 1
        DeleteButton.Enabled = index >= 0
        GroupElement.Enabled = el IsNot Nothing

        ' Selectboxes and radio buttons show choices and a default combo; check boxes show choices
        ' and a checked list; switches show choices and the combo; text shows the combo and
        ' multiline; sliders show min, max and value.
        Dim isList As Boolean = kind = OBJFormW.SelectboxType OrElse kind = OBJFormW.RadiobuttonType
        Dim isPolicy As Boolean = kind = OBJFormW.PrivacyPolicyLinkType
        lblChoices.Visible = isList OrElse kind = OBJFormW.CheckboxType OrElse kind = OBJFormW.SwitchType
        txtChoices.Visible = lblChoices.Visible
        lblPolicyTitle.Visible = isPolicy : txtPolicyTitle.Visible = isPolicy
        lblPolicyPage.Visible = isPolicy : txtPolicyPage.Visible = isPolicy : PolicyPageButton.Visible = isPolicy
        cboDefault.Visible = isList OrElse kind = OBJFormW.TextType OrElse kind = OBJFormW.SwitchType
        lstDefaults.Visible = kind = OBJFormW.CheckboxType
        numValue.Visible = kind = OBJFormW.SliderType
        lblDefault.Visible = cboDefault.Visible OrElse lstDefaults.Visible OrElse numValue.Visible
        chkMultiline.Visible = kind = OBJFormW.TextType
        lblMin.Visible = kind = OBJFormW.SliderType : numMin.Visible = lblMin.Visible
        lblMax.Visible = lblMin.Visible : numMax.Visible = lblMin.Visible
        ' Validation is offered only for elements whose JSON has that key, whatever their kind.
        lblValidation.Visible = el IsNot Nothing AndAlso el.ContainsKey("validation")
        cboValidation.Visible = lblValidation.Visible

        txtName.Text = If(el Is Nothing, "", el("variableName").ToString())
        ' A consent box has no caption: its text is its one choice.
        txtCaption.Text = If(el Is Nothing, "", If(kind = OBJFormW.AgreeboxRGPDType, el("choices")(0).ToString(), el("caption").ToString()))
        ' Choices returns an empty list for no element or for a consent box, so the box is
        ' cleared.
        txtChoices.Text = String.Join(vbCrLf, Choices(el))
        ' A switch gets a fixed list so only its two captions can be chosen, through
        ' SelectedIndexChanged; the other kinds take typed text through TextChanged. The style is
        ' set before FillDefaultChoices, which restores typed text only for DropDown.
        cboDefault.DropDownStyle = If(kind = OBJFormW.SwitchType, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
        FillDefaultChoices(el)
        ' The list is cleared for every kind and refilled only for check boxes, so no stale items
        ' stay visible.
        lstDefaults.Items.Clear()
        Select Case kind
            Case OBJFormW.TextType
                cboDefault.Text = el("defaultValue").ToString()
                chkMultiline.Checked = el("multiline").ToString() = "1"
            Case OBJFormW.SelectboxType, OBJFormW.RadiobuttonType
                cboDefault.Text = el("defaultValue").ToString()
            Case OBJFormW.SwitchType
                ' "0" selects the first choice, any other value the second.
                cboDefault.SelectedIndex = If(el("defaultValue").ToString() = "0", 0, 1)
            Case OBJFormW.CheckboxType
                For Each choice In Choices(el)
                    ' An item is ticked when the element's defaultValue array holds the same text.
                    lstDefaults.Items.Add(choice, DefaultContains(el, choice))
                Next
            Case OBJFormW.SliderType
                numMin.Value = CDec(el("min").ToString())
                numMax.Value = CDec(el("max").ToString())
                numValue.Value = CDec(el("defaultValue").ToString())
            Case OBJFormW.PrivacyPolicyLinkType
                txtPolicyTitle.Text = If(el.ContainsKey("privacy-policy-title"), el("privacy-policy-title").ToString(), "")
                ' The page shown is the LinkTo of the stored branch; without a branch the box is
                ' empty.
                txtPolicyPage.Text = If(el.ContainsKey("privacy-policy-branch"), el("privacy-policy-branch")("LinkTo").ToString(), "")
        End Select
        ' The stored number is the list position: for example, "5" selects the sixth item, the
        ' e-mail check that exports as validation-5.
        If cboValidation.Visible Then cboValidation.SelectedIndex = CInt(el("validation").ToString())
        m_filling = False
    End Sub

    ''' <summary>The choices of a list, check boxes or switch (the switch's two captions).</summary>
    Private Function Choices(ByVal el As JsonData) As List(Of String)
        Dim result As New List(Of String)
        If el Is Nothing Then Return result
        ' A switch always yields two entries, taken from choice1Caption and choice2Caption, even
        ' when they are empty.
        If el("type").ToString() = OBJFormW.SwitchType Then
            result.Add(el("choice1Caption").ToString())
            result.Add(el("choice2Caption").ToString())
        ElseIf el("type").ToString() <> OBJFormW.AgreeboxRGPDType AndAlso el.ContainsKey("choices") Then
            For i As Integer = 0 To el("choices").Count - 1
                result.Add(el("choices")(i).ToString())
            Next
        End If
        Return result
    End Function

    Private Function DefaultContains(ByVal el As JsonData, ByVal choice As String) As Boolean
        ' defaultValue is read as an array here, which only the check-box kind stores; matching is
        ' by text.
        For i As Integer = 0 To el("defaultValue").Count - 1
            If el("defaultValue")(i).ToString() = choice Then Return True
        Next
        Return False
    End Function

    ''' <summary>The default list offers the choices (a list also offers none).</summary>
    Private Sub FillDefaultChoices(ByVal el As JsonData)
        ' The typed text is kept because clearing Items can change Text; it is put back only for
        ' DropDown, since a DropDownList can show only one of its items.
        Dim text As String = cboDefault.Text
        cboDefault.Items.Clear()
        ' A text element offers no choices; its default is typed only.
        If el Is Nothing OrElse el("type").ToString() = OBJFormW.TextType Then Return
        ' Lists and check boxes get an empty first item for "no default"; a switch gets none, so
        ' its positions 0 and 1 are exactly its two captions.
        If el("type").ToString() <> OBJFormW.SwitchType Then cboDefault.Items.Add("")
        cboDefault.Items.AddRange(Choices(el).ToArray())
        If cboDefault.DropDownStyle = ComboBoxStyle.DropDown Then cboDefault.Text = text
    End Sub

    ''' <summary>Changes the selected element: the first change of a box makes the undo step.</summary>
    Private Sub Edit(ByVal field As Object, ByVal change As Action(Of JsonData), Optional ByVal redrawNow As Boolean = False)
        ' Nothing is changed while the tab is being filled or when no element is selected.
        If m_filling OrElse Selected Is Nothing Then Return
        ' Only the first change from a given control pushes an undo step: typing "Y" and then
        ' "Your name" into the caption is one step, because m_undoFor still holds that box.
        If m_undoFor IsNot field Then
            PushUndo()
            m_undoFor = field
        End If
        change(Selected)
        m_changed = True
        ' Controls that change in one action (check boxes, lists, numbers) redraw at once and
        ' clear m_undoFor, so each of their changes is a separate undo step.
        If redrawNow Then
            m_undoFor = Nothing
            RedrawObject()
        End If
    End Sub

    Private Sub Field_Leave(sender As Object, e As EventArgs) Handles txtName.Leave, txtCaption.Leave, txtChoices.Leave, cboDefault.Leave, txtPolicyTitle.Leave, txtPolicyPage.Leave, txtTo.Leave, txtSubject.Leave, txtActivationEmail.Leave, txtRedirect.Leave, txtAction.Leave
        ' Leaving a box ends its run of typing, so the next change there starts a new undo step,
        ' and all keystrokes of the run are redrawn once.
        m_undoFor = Nothing
        If m_changed Then RedrawObject()
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        Edit(sender, Sub(el) el("variableName") = txtName.Text)
        ' After the name is stored, the list box caption is updated to match; the flag keeps the
        ' item replacement from running the selection handler.
        If m_filling OrElse Selected Is Nothing Then Return
        m_filling = True
        ElementsListbox.Items(ElementsListbox.SelectedIndex) = txtName.Text
        m_filling = False
    End Sub

    Private Sub txtCaption_TextChanged(sender As Object, e As EventArgs) Handles txtCaption.TextChanged
        Edit(sender, Sub(el)
                         If el("type").ToString() = OBJFormW.AgreeboxRGPDType Then
                             el("choices")(0) = txtCaption.Text
                         Else
                             el("caption") = txtCaption.Text
                         End If
                     End Sub)
    End Sub

    ''' <summary>One choice a line; empty lines are dropped. A switch takes its two captions from the first two lines.</summary>
    Private Sub txtChoices_TextChanged(sender As Object, e As EventArgs) Handles txtChoices.TextChanged
        ' Lines split on CRLF or a bare LF, and blank or whitespace-only lines are dropped:
        ' "Small", "", "Large" gives two choices. They are computed before Edit because the change
        ' uses them.
        Dim lines = txtChoices.Text.Split({vbCrLf, vbLf}, StringSplitOptions.None).Where(Function(l) l.Trim() <> "").ToList()
        Edit(sender, Sub(el)
                         If el("type").ToString() = OBJFormW.SwitchType Then
                             ' A missing first or second line stores an empty caption.
                             el("choice1Caption") = If(lines.Count > 0, lines(0), "")
                             el("choice2Caption") = If(lines.Count > 1, lines(1), "")
                         Else
                             ' The choices array is replaced as a whole by a new array built from
                             ' the lines.
                             Dim list As New JsonData()
                             list.SetJsonType(JsonType.Array)
                             For Each line In lines
                                 list.Add(line)
                             Next
                             el("choices") = list
                         End If
                     End Sub)
        ' The default controls are refilled from the new choices, but defaultValue itself is left
        ' unchanged; a stored default that is no longer a choice is simply not shown.
        If m_filling OrElse Selected Is Nothing Then Return
        m_filling = True
        FillDefaultChoices(Selected)
        ' Clearing the items loses the switch's selection, so it is picked again from the stored
        ' "0" or other value.
        If Selected("type").ToString() = OBJFormW.SwitchType Then cboDefault.SelectedIndex = If(Selected("defaultValue").ToString() = "0", 0, 1)
        If Selected("type").ToString() = OBJFormW.CheckboxType Then
            lstDefaults.Items.Clear()
            For Each choice In lines
                lstDefaults.Items.Add(choice, DefaultContains(Selected, choice))
            Next
        End If
        m_filling = False
    End Sub

    ' A switch picks one of its two choices; the other kinds take the text typed or picked.
    Private Sub cboDefault_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDefault.SelectedIndexChanged
        ' Only the switch's fixed list is handled here; the other kinds are stored through
        ' cboDefault_TextChanged.
        If cboDefault.DropDownStyle <> ComboBoxStyle.DropDownList Then Return
        ' Position 0 stores "0" and position 1 stores "1", the values ShowElement reads back.
        Edit(sender, Sub(el) el("defaultValue") = If(cboDefault.SelectedIndex = 0, "0", "1"), redrawNow:=True)
    End Sub

    Private Sub cboDefault_TextChanged(sender As Object, e As EventArgs) Handles cboDefault.TextChanged
        ' A DropDownList also raises TextChanged when its selection changes; that case is handled
        ' by SelectedIndexChanged, so it is skipped here.
        If cboDefault.DropDownStyle = ComboBoxStyle.DropDownList Then Return
        Edit(sender, Sub(el) el("defaultValue") = cboDefault.Text)
    End Sub

    Private Sub lstDefaults_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstDefaults.ItemCheck
        Edit(sender, Sub(el)
                         Dim list As New JsonData()
                         list.SetJsonType(JsonType.Array)
                         For i As Integer = 0 To lstDefaults.Items.Count - 1
                             ' ItemCheck fires before the box changes, so the clicked item's state
                             ' comes from e.NewValue and the others from GetItemChecked; ticking
                             ' the second of two unticked items stores just that second choice.
                             If If(i = e.Index, e.NewValue = CheckState.Checked, lstDefaults.GetItemChecked(i)) Then list.Add(lstDefaults.Items(i).ToString())
                         Next
                         el("defaultValue") = list
                     End Sub, redrawNow:=True)
    End Sub

    Private Sub chkMultiline_CheckedChanged(sender As Object, e As EventArgs) Handles chkMultiline.CheckedChanged
        ' The flag is stored as "1" or "0", the text ShowElement compares against.
        Edit(sender, Sub(el) el("multiline") = If(chkMultiline.Checked, "1", "0"), redrawNow:=True)
    End Sub

    Private Sub cboValidation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboValidation.SelectedIndexChanged
        ' The list position is stored as text, for example "0" for no validation.
        Edit(sender, Sub(el) el("validation") = cboValidation.SelectedIndex.ToString(), redrawNow:=True)
    End Sub

    Private Sub numSlider_ValueChanged(sender As Object, e As EventArgs) Handles numValue.ValueChanged, numMin.ValueChanged, numMax.ValueChanged
        ' The key follows the control that changed: numMin writes "min", numMax writes "max", and
        ' numValue writes "defaultValue".
        Dim key As String = If(sender Is numMin, "min", If(sender Is numMax, "max", "defaultValue"))
        ' The invariant culture makes the stored number use a point as its decimal separator,
        ' whatever the user's locale.
        Edit(sender, Sub(el) el(key) = CType(sender, NumericUpDown).Value.ToString(Globalization.CultureInfo.InvariantCulture), redrawNow:=True)
    End Sub

    Private Sub txtPolicyTitle_TextChanged(sender As Object, e As EventArgs) Handles txtPolicyTitle.TextChanged
        Edit(sender, Sub(el) el("privacy-policy-title") = txtPolicyTitle.Text)
    End Sub

    ''' <summary>The privacy-policy page: a link that opens in a new window, or none when the box is empty.</summary>
    Private Sub txtPolicyPage_TextChanged(sender As Object, e As EventArgs) Handles txtPolicyPage.TextChanged
        ' An empty box removes the branch key through IDictionary, so the element exports without
        ' a link.
        Edit(sender, Sub(el)
                         If txtPolicyPage.Text = "" Then
                             CType(el, IDictionary).Remove("privacy-policy-branch")
                             Return
                         End If
                         Dim branch As LMHypKernelWrp11.CLMBranch
                         ' An existing branch is read back so its other settings are kept and only
                         ' LinkTo changes; a new branch opens in a "_blank" window.
                         If el.ContainsKey("privacy-policy-branch") Then
                             branch = Helpers.JsonDataToCLMBranch(el("privacy-policy-branch"), m_kernel)
                         Else
                             branch = New LMHypKernelWrp11.CLMBranch()
                             branch.BrowserWindowName = "_blank"
                         End If
                         branch.LinkTo = txtPolicyPage.Text
                         el("privacy-policy-branch") = Helpers.CLMBranchToJsonData(branch)
                     End Sub)
    End Sub

    Private Sub PolicyPageButton_Click(sender As Object, e As EventArgs) Handles PolicyPageButton.Click
        ' On OK, setting Text edits the element through txtPolicyPage_TextChanged; Field_Leave
        ' then ends that undo run and redraws, because focus never left the box.
        Using chooser As New LanneTec.FormPageChooser()
            chooser.PageName = txtPolicyPage.Text
            If chooser.ShowDialog(Me.FindForm()) = DialogResult.OK Then
                txtPolicyPage.Text = chooser.PageName
                Field_Leave(sender, e)
            End If
        End Using
    End Sub

    ''' <summary>A preset replaces the elements with its own; the custom form keeps them.</summary>
    Private Sub FormTypeList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FormTypeList.SelectedIndexChanged
        ' While Init or SetElements sets the list under m_filling, nothing is changed here.
        If m_filling OrElse FormTypeList.SelectedIndex < 0 Then Return
        PushUndo()
        m_form.m_content("config")("type") = s_presets(FormTypeList.SelectedIndex)
        ' Positions 0 to 2 replace the elements with the preset's own, for example 2 gives the
        ' order form with a "Product" element; position 3 only records the custom type.
        If FormTypeList.SelectedIndex < 3 Then m_form.InitializeElements(s_presets(FormTypeList.SelectedIndex))
        ' This selects the first element again; an empty list clamps to no selection.
        FillElements(0)
        RedrawObject()
    End Sub

    ''' <summary>Adding, deleting or moving an element makes the form a custom one.</summary>
    Private Sub SetElements(ByVal list As JsonData, ByVal index As Integer)
        ' The callers have already pushed the undo step, so the list and type changes below are
        ' undone together with the element change.
        m_form.m_content("elements") = list
        m_form.m_content("config")("type") = "customform"
        m_filling = True
        ' Setting the list under m_filling keeps FormTypeList_SelectedIndexChanged from pushing
        ' another step or touching the elements.
        FormTypeList.SelectedIndex = 3
        m_filling = False
        FillElements(index)
        RedrawObject()
    End Sub

    Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles AddButton.Click
        PushUndo()
        ' AddFormElement appends the new element to the array, so the array is passed back
        ' unchanged with its last index selected.
        m_form.AddFormElement(s_types(ElementTypeComboBox.SelectedIndex))
        SetElements(Elements, Elements.Count - 1)
    End Sub

    ''' <summary>The elements in a new order: index i of the result is element order(i).</summary>
    Private Function Reordered(ByVal order As IEnumerable(Of Integer)) As JsonData
        Dim list As New JsonData()
        list.SetJsonType(JsonType.Array)
        ' The order may leave out indices, which is how a delete builds the shorter array.
        For Each i In order
            list.Add(Elements(i))
        Next
        Return list
    End Function

    Private Sub DeleteButton_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Dim index As Integer = ElementsListbox.SelectedIndex
        If index < 0 Then Return
        PushUndo()
        ' The deleted position stays selected, which now holds the next element; deleting the last
        ' one is clamped by FillElements to the new last.
        SetElements(Reordered(Enumerable.Range(0, Elements.Count).Where(Function(i) i <> index)), index)
    End Sub

    Private Sub MoveButton_Click(sender As Object, e As EventArgs) Handles UpButton.Click, DownButton.Click
        Dim index As Integer = ElementsListbox.SelectedIndex
        ' The neighbour is one position up or down; at either end it falls outside the array and
        ' the click does nothing.
        Dim other As Integer = If(sender Is UpButton, index - 1, index + 1)
        If index < 0 OrElse other < 0 OrElse other >= Elements.Count Then Return
        PushUndo()
        ' The two positions are swapped in an identity order: with seven elements and the slider
        ' at 6, Up builds 0 to 4, 6, 5, so the slider lands at 5 and stays selected.
        Dim order = Enumerable.Range(0, Elements.Count).ToArray()
        order(index) = other
        order(other) = index
        SetElements(Reordered(order), other)
    End Sub

    Private Sub SetConfig(ByVal key As String, ByVal value As String)
        ' Each call outside filling is one undo step and an immediate redraw.
        If m_filling Then Return
        PushUndo()
        m_form.m_content("config")(key) = value
        RedrawObject()
    End Sub

    ''' <summary>DATAFORM sends through the form service (recipient, subject, licence e-mail, page after sending); the others use the action (mailto:, a URL or a script).</summary>
    Private Sub ShowTechnologyFields()
        ' Only position 0 is treated as the service; an unknown technology (-1) shows the action
        ' box.
        Dim dataform As Boolean = cboTechnology.SelectedIndex = 0
        For Each c As Control In {lblTo, txtTo, lblSubject, txtSubject, lblActivationEmail, txtActivationEmail, lblRedirect, txtRedirect}
            c.Visible = dataform
        Next
        lblAction.Visible = Not dataform
        txtAction.Visible = Not dataform
    End Sub

    Private Sub cboTechnology_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTechnology.SelectedIndexChanged
        ' The boxes are switched before the m_filling check, so filling the tab from the form also
        ' shows the right set.
        ShowTechnologyFields()
        If m_filling OrElse cboTechnology.SelectedIndex < 0 Then Return
        PushUndo()
        m_form.m_content("config")("technologytype") = s_technologies(cboTechnology.SelectedIndex)
        ' The DATAFORM service takes no action of the form's own.
        If cboTechnology.SelectedIndex = 0 Then
            ' The action box is cleared under m_filling, so Submission_TextChanged pushes no
            ' second undo step; the JSON is set directly instead.
            m_filling = True
            txtAction.Text = ""
            m_filling = False
            m_form.m_content("config")("action") = ""
        End If
        RedrawObject()
    End Sub

    Private Sub Submission_TextChanged(sender As Object, e As EventArgs) Handles txtTo.TextChanged, txtSubject.TextChanged, txtActivationEmail.TextChanged, txtRedirect.TextChanged, txtAction.TextChanged
        ' The same one-step-per-box rule as in Edit, but on the config, so no element needs to be
        ' selected; the redraw waits for Field_Leave through m_changed.
        If m_filling Then Return
        If m_undoFor IsNot sender Then
            PushUndo()
            m_undoFor = sender
        End If
        Dim config As JsonData = m_form.m_content("config")
        If sender Is txtTo Then config("to") = txtTo.Text
        If sender Is txtSubject Then config("subject") = txtSubject.Text
        ' The licence e-mail is written into the nested validation object under the e-mail
        ' technology key, where Init reads it back.
        If sender Is txtActivationEmail Then config("validation")(OBJFormW.TechnologyEmail) = txtActivationEmail.Text
        If sender Is txtRedirect Then config("redirectTo") = txtRedirect.Text
        If sender Is txtAction Then config("action") = txtAction.Text
        m_changed = True
    End Sub

End Class
