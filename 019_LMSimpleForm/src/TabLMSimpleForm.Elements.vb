' Runs the element-editing tab of a simple-form object. The constructor binds it to the form model
' and the kernel. Init fills the combos and lists once from the JSON in m_form.m_content, and the
' event handlers then write each user edit straight back into that JSON. Every edit follows the
' same path: push an undo step, change m_content("config") or an entry of m_content("elements"),
' refresh the list and the editing panel, then call RedrawObject, which notifies the kernel and
' regenerates the form. Three flags coordinate this: m_blnInitDone silences FormTypeList's handler
' while the tab is being filled, panelInitializing silences the field handlers while values are
' loaded into them, and changedSomething lets text edits defer the redraw until the field loses
' focus.
Imports LitJson
Imports LanneTec
Imports LMSimpleForm.Helpers

Partial Public Class TabLMSimpleForm
    Inherits System.Windows.Forms.UserControl

    ' La réserve de ressources pour le composant LMSimpleForm.
    Private m_ResMan As System.Resources.ResourceManager = New System.Resources.ResourceManager("LMSimpleForm.strings", Me.GetType().Assembly)

    ' Langue actuelle
    ' Sous-langue actuelle

    Private m_form As OBJSimpleForm

    ''' <summary>
    ''' Set by the text handlers when they write to the JSON, and read and cleared by the Leave
    ''' handlers, so a run of keystrokes costs one redraw when focus leaves the field rather than
    ''' one per key.
    ''' </summary>
    Protected changedSomething As Boolean = False
    ''' <summary>
    ''' True only while ShowCorrectEditingPanel hides, moves and fills the panels, so handlers that
    ''' check it ignore the change events caused by loading stored values into the fields.
    ''' </summary>
    Protected panelInitializing As Boolean = False
    ''' <summary>
    ''' Stays False until Init has filled every control, so FormTypeList_SelectedIndexChanged
    ''' ignores the selection that FillFormTypeComboBox makes while loading, and Init runs only once
    ''' unless Reset clears the flag.
    ''' </summary>
    Private m_blnInitDone As Boolean = False

    ''' <summary>
    ''' The kernel is obtained through the object wrapper, not passed in, so the wrapper must
    ''' already be attached to a kernel.
    ''' </summary>
    Public Sub New(ByVal objmanage As OBJSimpleForm, ByVal obj As LMHypKernelWrp11.CLMObject)

        MyBase.New()

        ' L'appel est nécessaire pour le concepteur.
        Me.InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Call VBHelpers.LMInitControls(Me.Controls)

        m_form = objmanage
        m_objwrp = obj
        Dim objKernel As Object = Nothing
        m_objwrp.GetKernel(objKernel)
        m_kernel = DirectCast(objKernel, LMHypKernelWrp11.CLMKernel)
        Dim strLang As String = ""
        m_kernel.GetAppliactionLanguage(strLang)
        ' The application language must have the form "xx-YY" with a hyphen: for example "fr-FR"
        ' splits into lang "fr" and slang "FR", and a string with no hyphen makes theLangs(1)
        ' throw.
        Dim theLangs() As String = strLang.Split("-"c)
        lang = theLangs(0)
        slang = theLangs(1)

    End Sub

    Public Sub Init()

        ' Makes repeated calls cheap; Reset clears the flag when the tab must be rebuilt for
        ' another object.
        If m_blnInitDone Then Exit Sub

        ' Each colour combo gets the kernel through Init before its Couleur is assigned from the
        ' config's "color" and "backgroundcolor" strings. Only the background combo keeps the
        ' transparent choice.
        FormColorCombo.Init(m_kernel)
        FormColorCombo.Couleur = CStr(m_form.m_content("config")("color").ToString)
        FormColorCombo.HideTrans = True
        BackgroundColorCombo.Init(m_kernel)
        BackgroundColorCombo.Couleur = CStr(m_form.m_content("config")("backgroundcolor").ToString)
        BackgroundColorCombo.HideTrans = False
        FillFormTab()
        AdjustPrivacyPolicyButton()
        Me.BringToFront()
        ' The flag is raised only after FillFormTab, so the FormTypeList selection made during
        ' loading does not push undo or replace the elements. It is raised before CheckDataForm,
        ' so a configuration opened from there sees a fully initialized tab.
        m_blnInitDone = True

        CheckDataForm()
    End Sub

    ''' <summary>
    ''' Swaps in another form model and wrapper, then forces Init to rerun by clearing the done
    ''' flag. m_kernel is the one obtained in the constructor.
    ''' </summary>
    Public Sub Reset(ByVal objmanage As OBJSimpleForm, ByVal obj As LMHypKernelWrp11.CLMObject)
        m_blnInitDone = False
        m_form = objmanage
        m_objwrp = obj
        Init()
    End Sub

    ''' <summary>
    ''' The element-type combo is filled before the element list, so a type is already selected when
    ''' the first element's panel can be shown.
    ''' </summary>
    Public Sub FillFormTab()
        FillElementTypeComboBox()
        FillFormTypeComboBox()
        FillElementsListbox()
        FillCommonValidationFields()
    End Sub

    ''' <summary>
    ''' Decides whether the form's essential settings are present, and if any is missing calls the
    ''' configure button handler as if the user had clicked it.
    ''' </summary>
    Private Sub CheckDataForm()

        Dim config As JsonData = m_form.m_content("config")

        ' With no "technologytype" at all, both cases are skipped and the configuration handler is
        ' called.
        If config("technologytype") IsNot Nothing Then
            Dim technologytype As String = config("technologytype").ToString
            Select Case technologytype
                Case "dataform"
                    ' A "dataform" counts as complete only when validation.serialNumber,
                    ' validation.email, "to" and "subject" are all present and not blank. The
                    ' first one that is Nothing or whitespace drops through to the configuration
                    ' call.
                    If config("validation") IsNot Nothing Then
                        If config("validation")("serialNumber") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(config("validation")("serialNumber").ToString) Then
                            If config("validation")("email") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(config("validation")("email").ToString) Then
                                If config("to") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(config("to").ToString) Then
                                    If config("subject") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(config("subject").ToString) Then
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If

                Case Else
                    ' Any other technology type needs only a non-blank "action".
                    If config("action") IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(config("action").ToString) Then
                        Exit Sub
                    End If
            End Select
        End If

        Call ConfigureFormButton_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' The position of each entry is the number stored in an element's "validation" field, from 0
    ''' (no validation) to 6 (phone). FillPanelWithInfo selects it directly by that number, so the
    ''' order must not change.
    ''' </summary>
    Private Sub FillCommonValidationFields()
        EditTextValidation.Items.Clear()
        EditTextValidation.Items.Add(m_ResMan.GetString("RES_ITEM_VALIDATION_NOVALIDATION"))
        EditTextValidation.Items.Add(m_ResMan.GetString("RES_ITEM_VALIDATION_NOTEMPTY"))
        EditTextValidation.Items.Add(m_ResMan.GetString("RES_ITEM_VALIDATION_NUMBERS"))
        EditTextValidation.Items.Add(m_ResMan.GetString("RES_ITEM_VALIDATION_LETTERS"))
        EditTextValidation.Items.Add(m_ResMan.GetString("RES_ITEM_VALIDATION_LETTERSNUMBERS"))
        EditTextValidation.Items.Add(m_ResMan.GetString("RES_ITEM_VALIDATION_EMAIL"))
        EditTextValidation.Items.Add(m_ResMan.GetString("RES_ITEM_VALIDATION_PHONE"))
    End Sub

    ''' <summary>
    ''' Positions 0 to 9 here must match the Select Case in AddButton_Click, which maps them to
    ''' "text", "selectbox", "radiobutton", "checkbox", "submit", "separator", "datepicker",
    ''' "fileupload", "agreeboxRGPD" and "privacyPolicyLinkType" in that order. Index 0 is
    ''' preselected so Add always has a type.
    ''' </summary>
    Private Sub FillElementTypeComboBox()
        ElementTypeComboBox.Items.Clear()
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_TEXTBOX"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_SELECTBOX"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_RADIOBUTTON"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_CHECKBOX"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_SUBMIT"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_SEPARATOR"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_DATEPICKER"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_FILEUPLOAD"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_AGREE_RGPD"))
        ElementTypeComboBox.Items.Add(m_ResMan.GetString("RES_WARNING_RGPD"))
        ElementTypeComboBox.SelectedIndex = 0
    End Sub


    ' Rempli la liste avec les éléments de l'objet
    Private Sub FillElementsListbox()

        ' The selection is saved before Clear so it can be restored after the rebuild. Each list
        ' row i shows the "variableName" of elements(i), which keeps list positions equal to JSON
        ' indices.
        Dim index As Integer = ElementsListbox.SelectedIndex

        ElementsListbox.Items.Clear()
        If m_form.m_content("elements").Count > 0 Then
            Dim i As Integer = 0
            Dim iMax As Integer = m_form.m_content("elements").Count - 1
            For i = 0 To iMax
                ElementsListbox.Items.Add(m_form.m_content("elements")(i)("variableName").ToString())
            Next
        End If

        ' The old selection comes back only if it still exists. With 3 items and index 2 saved,
        ' the rebuilt list has to hold more than 2 items. A saved -1 is always restored, which
        ' leaves nothing selected.
        If ElementsListbox.Items.Count > index Then
            ElementsListbox.SelectedIndex = index
        End If

    End Sub

    ' Rempli la liste avec les différents types de formulaire.
    Private Sub FillFormTypeComboBox()
        ' Positions 0 to 3 here are the same four cases that FormTypeList_SelectedIndexChanged
        ' turns back into a "type" string.
        FormTypeList.Items.Clear()
        FormTypeList.Items.Add(m_ResMan.GetString("RES_FORMTYPE_CONTACT"))
        FormTypeList.Items.Add(m_ResMan.GetString("RES_FORMTYPE_RESERVATION"))
        FormTypeList.Items.Add(m_ResMan.GetString("RES_FORMTYPE_ORDER"))
        FormTypeList.Items.Add(m_ResMan.GetString("RES_FORMTYPE_CUSTOM"))

        ' Quel type de formulaire est sélectionné?
        Select Case m_form.m_content("config")("type").ToString()
            Case "contactform"
                FormTypeList.SelectedIndex = 0
            Case "reservationform"
                FormTypeList.SelectedIndex = 1
            Case "orderform"
                FormTypeList.SelectedIndex = 2
            Case "customform"
                FormTypeList.SelectedIndex = 3
            ' An unknown type leaves no selection, so the list shows no form type.
            Case Else
        End Select
    End Sub

    Private Sub FormTypeList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormTypeList.SelectedIndexChanged
        ' Ne pas exécuter si on est en train d'initialiser l'interface.
        If m_blnInitDone = False Then
            Exit Sub
        End If
        ' For the three predefined types, the undo step is pushed before "type" is changed and
        ' m_form.InitializeElements is called for that type. "customform" only changes the type
        ' and keeps the current elements.
        Select Case FormTypeList.SelectedIndex
            Case 0 ' contact form
                Call PushUndo()
                m_form.m_content("config")("type") = "contactform"
                m_form.InitializeElements("contactform")
            Case 1 ' reservation form
                Call PushUndo()
                m_form.m_content("config")("type") = "reservationform"
                m_form.InitializeElements("reservationform")
            Case 2 ' order form
                Call PushUndo()
                m_form.m_content("config")("type") = "orderform"
                m_form.InitializeElements("orderform")
            Case 3 ' custom form
                Call PushUndo()
                m_form.m_content("config")("type") = "customform"
            Case Else
        End Select
        ' The list is rebuilt after the element array may have been replaced. The button states
        ' and the editing panel follow the restored selection, and the object is redrawn last.
        FillElementsListbox()
        EnableDisableElementsListboxButtons()
        ShowCorrectEditingPanel()
        RedrawObject()
    End Sub

    ''' <summary>
    ''' The kernel is told the object's properties changed before m_form regenerates its output. The
    ''' privacy-policy button is then adjusted to the regenerated content.
    ''' </summary>
    Public Sub RedrawObject()
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_form.ReGenerate()

        AdjustPrivacyPolicyButton()
    End Sub

    ''' <summary>
    ''' Moving the selection only refreshes the buttons and the editing panel; nothing is written to
    ''' the JSON.
    ''' </summary>
    Private Sub ElementsListbox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ElementsListbox.SelectedIndexChanged
        EnableDisableElementsListboxButtons()
        ShowCorrectEditingPanel()
    End Sub

    ' Tourne le système de manière à ce que le bon panel de propriétés soit affiché pour
    ' l'élément actuellement sélectionné.
    Private Sub ShowCorrectEditingPanel()
        ' On désactive l'affichage automatique des champs, car on est en train de
        ' manipuler les champs plutôt que d'éditer les valeurs contenues dedans.
        panelInitializing = True

        ' Every panel is hidden first, so at most one stays visible. The matching panel is then
        ' moved onto PanelTextEdit's location, which makes all editors share one spot, and the
        ' control's width is set to 340.
        PanelTextEdit.Visible = False
        PanelSelectBoxEdit.Visible = False
        PanelRadioEdit.Visible = False
        PanelCheckboxEdit.Visible = False

        PanelSwitchEdit.Visible = False
        PanelSliderEdit.Visible = False
        PanelSubmitButtonEdit.Visible = False
        PanelDateEdit.Visible = False
        PanelFileUploadEdit.Visible = False

        PanelAgreeboxRGPDEdit.Visible = False

        ' Afficher la bonne page d'édition et remplir les champs avec les
        ' informations de l'objet.
        Dim index As Integer = ElementsListbox.SelectedIndex
        ' With no selection (-1), every panel stays hidden. A "separator" element matches no case
        ' and has no editor either.
        If index >= 0 Then
            Select Case m_form.m_content("elements")(index)("type").ToString()
                Case "text"
                    PanelTextEdit.Visible = True
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                Case "datepicker"
                    PanelDateEdit.Visible = True
                    PanelDateEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                Case "selectbox"
                    PanelSelectBoxEdit.Visible = True
                    PanelSelectBoxEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                Case "radiobutton"
                    PanelRadioEdit.Visible = True
                    PanelRadioEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                Case "checkbox"
                    PanelCheckboxEdit.Visible = True
                    PanelCheckboxEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                ' "agreeboxRGPD" reuses the submit-button panel, with its text box made 100 pixels
                ' tall and multiline for the longer consent text. "privacyPolicyLinkType" is the
                ' type that uses PanelAgreeboxRGPDEdit.
                Case "agreeboxRGPD"
                    PanelSubmitButtonEdit.Visible = True
                    PanelSubmitButtonEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    submitButtonText.Height = 100
                    submitButtonText.Multiline = True
                    Call FillPanelWithInfo()
                Case "privacyPolicyLinkType"
                    PanelAgreeboxRGPDEdit.Visible = True
                    PanelAgreeboxRGPDEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                Case "switch"
                    PanelSwitchEdit.Visible = True
                    PanelSwitchEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                Case "slider"
                    PanelSliderEdit.Visible = True
                    PanelSliderEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                Case "submit"
                    PanelSubmitButtonEdit.Visible = True
                    PanelSubmitButtonEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    submitButtonText.Multiline = False
                    Call FillPanelWithInfo()
                Case "fileupload"
                    PanelFileUploadEdit.Visible = True
                    PanelFileUploadEdit.Location = PanelTextEdit.Location
                    Me.Size = New System.Drawing.Size(340, Me.Size.Height)
                    Call FillPanelWithInfo()
                Case Else
            End Select
        End If

        ' The flag is lowered only after FillPanelWithInfo, so the change events raised while the
        ' fields were filled have already been ignored.
        panelInitializing = False
    End Sub


    ' Rempli l'un des panel d'édition avec les informations enregistrées dans l'objet
    Private Sub FillPanelWithInfo()
        ' The caller must ensure a valid selection, since the index goes straight into the
        ' elements array.
        Dim index As Integer = ElementsListbox.SelectedIndex
        Dim data As JsonData = m_form.m_content("elements")(index)
        Dim obj As LitJson.JsonData
        Select Case data("type").ToString()
            Case "text"
                EditTextCaption.Text = data("caption").ToString
                EditTextDefaultValue.Text = data("defaultValue").ToString
                ' "multiline" and "validation" are stored as digit strings, for example "1". They
                ' are converted to combo indices, so a stored "3" selects the fourth validation
                ' entry.
                EditTextMultiline.SelectedIndex = Convert.ToInt32(data("multiline").ToString)
                EditTextValidation.SelectedIndex = Convert.ToInt32(data("validation").ToString)
            Case "datepicker"
                EditDateCaption.Text = data("caption").ToString
                EditDateDefaultValue.Text = data("defaultValue").ToString
            Case "selectbox"
                EditSelectCaption.Text = data("caption").ToString
                FillSelectOptionsFromObject()
            Case "radiobutton"
                EditRadioCaption.Text = data("caption").ToString
                FillRadioOptionsFromObject()
            Case "checkbox"
                EditCheckboxCaption.Text = data("caption").ToString
                FillCheckboxOptionsFromObject()
            Case "privacyPolicyLinkType"

                ' Without a stored "privacy-policy-branch", m_branch starts as a new branch that
                ' opens in "_blank". Otherwise it is rebuilt from the stored JSON through
                ' JsonDataToCLMBranch. The link text box then shows the branch's RelatifLinkTo.
                obj = If(data.ContainsKey("privacy-policy-branch"), data("privacy-policy-branch"), Nothing)
                If obj Is Nothing Then
                    m_branch = New LMHypKernelWrp11.CLMBranch
                    m_branch.BrowserWindowName = "_blank"
                Else
                    m_branch = JsonDataToCLMBranch(obj, m_kernel)
                End If
                agreeboxRGPDText.Text = data("caption").ToString
                agreeboxRGPDPrivacyPolicyTitleText.Text = If(data.ContainsKey("privacy-policy-title"), data("privacy-policy-title").ToString, "")
                agreeboxRGPDPrivacyPolicyLinkText.Text = m_branch.RelatifLinkTo
            Case "agreeboxRGPD"
                ' For this type, the text edited in the shared submit-button box is the first
                ' entry of "choices", not "caption".
                submitButtonText.Text = data("choices")(0).ToString
            Case "switch"
                EditSwitchCaption.Text = data("caption").ToString
                EditSwitchChoice1.Text = data("choice1Caption").ToString
                EditSwitchChoice2.Text = data("choice2Caption").ToString
                ' The default-choice combo is refilled with the current choice captions first, so
                ' the stored "defaultValue" index (0 or 1) points at an existing item.
                FillSwitchDefaultChoiceWithCorrectValues()
                EditSwitchDefaultChoice.SelectedIndex = Convert.ToInt32(data("defaultValue").ToString)
            Case "slider"
                EditSliderCaption.Text = data("caption").ToString
                EditSliderDefaultValue.Text = data("defaultValue").ToString
                EditSliderMin.Value = Convert.ToInt32(data("min").ToString)
                EditSliderMax.Value = Convert.ToInt32(data("max").ToString)
            Case "submit"
                submitButtonText.Text = data("caption").ToString
            Case "fileupload"
                EditFileCaption.Text = data("caption").ToString
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' The two items follow the element's own choice1Caption and choice2Caption, so index 0 or 1
    ''' matches the switch's stored "defaultValue".
    ''' </summary>
    Private Sub FillSwitchDefaultChoiceWithCorrectValues()
        Dim index As Integer = ElementsListbox.SelectedIndex
        EditSwitchDefaultChoice.Items.Clear()
        EditSwitchDefaultChoice.Items.Add(m_form.m_content("elements")(index)("choice1Caption").ToString)
        EditSwitchDefaultChoice.Items.Add(m_form.m_content("elements")(index)("choice2Caption").ToString)
    End Sub

    ' Active / Désactive les boutons HAUT / BAS / SUPPRIMER en fonction
    ' du contexte.
    Private Sub EnableDisableElementsListboxButtons()
        ' Example with 3 items: selecting index 0 enables only Down and Delete, index 2 enables
        ' only Up and Delete, and no selection (-1) disables all three.
        If ElementsListbox.Items.Count = 0 Then
            UpButton.Enabled = False
            DownButton.Enabled = False
            DeleteButton.Enabled = False
        Else
            ' Le bouton HAUT doit être désactivé si on est sur le premier
            ' élément.
            If ElementsListbox.SelectedIndex <= 0 Then
                UpButton.Enabled = False
            Else
                UpButton.Enabled = True
            End If

            ' Le bouton BAS doit être désactivé si on est sur le dernier
            ' élément de la liste.
            If (ElementsListbox.SelectedIndex = -1) Or (ElementsListbox.SelectedIndex = ElementsListbox.Items.Count - 1) Then
                DownButton.Enabled = False
            Else
                DownButton.Enabled = True
            End If

            ' Le bouton supprimer doit être désactivé si aucun élément n'est
            ' sélectionné.
            If ElementsListbox.SelectedIndex = -1 Then
                DeleteButton.Enabled = False
            Else
                DeleteButton.Enabled = True
            End If
        End If
    End Sub

    ' Déplace un élément vers le haut d'une position.
    Private Sub MoveElementUp(ByVal index As Integer)
        ' Rebuilds the array with the item at index swapped with the one before it. Example:
        ' [A,B,C] with index 2 adds A, then at i=1 adds C and B and skips i=2, giving [A,C,B].
        ' With index 0, no position matches and the copy is unchanged.
        Dim newlist As New JsonData
        If m_form.m_content("elements").Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer = 0
        Dim iMax As Integer = m_form.m_content("elements").Count - 1
        For i = 0 To iMax
            If i = index - 1 Then
                newlist.Add(m_form.m_content("elements")(i + 1))
                newlist.Add(m_form.m_content("elements")(i))
                ' Advancing the loop variable skips the element already added by the swap, so it
                ' is not copied twice.
                i = i + 1
            Else
                newlist.Add(m_form.m_content("elements")(i))
            End If
        Next
        ' The undo step is taken after the new list is built but before it replaces "elements", so
        ' the snapshot still holds the old order.
        Call PushUndo()
        m_form.m_content("elements") = newlist
    End Sub

    ' Déplace un élément vers le bas d'une position.
    Private Sub MoveElementDown(ByVal index As Integer)
        ' Same rebuild as MoveElementUp, but the swap happens at index itself: [A,B,C] with index
        ' 0 becomes [B,A,C]. The index must be below the last position because elements(i + 1) is
        ' read, which is why DownButton is disabled on the last item.
        Dim newlist As New JsonData
        If m_form.m_content("elements").Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer = 0
        Dim iMax As Integer = m_form.m_content("elements").Count - 1
        For i = 0 To iMax
            If i = index Then
                newlist.Add(m_form.m_content("elements")(i + 1))
                newlist.Add(m_form.m_content("elements")(i))
                i = i + 1
            Else
                newlist.Add(m_form.m_content("elements")(i))
            End If
        Next
        Call PushUndo()
        m_form.m_content("elements") = newlist
    End Sub

    ''' <summary>
    ''' FillElementsListbox restores the old index, which now holds the neighbour. The selection is
    ''' then moved to index - 1 so it follows the moved element before the buttons and panel are
    ''' refreshed.
    ''' </summary>
    Private Sub UpButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpButton.Click
        Dim index As Integer = ElementsListbox.SelectedIndex
        MoveElementUp(index)
        FillElementsListbox()
        ElementsListbox.SelectedIndex = index - 1
        EnableDisableElementsListboxButtons()
        ShowCorrectEditingPanel()
        RedrawObject()
    End Sub

    ''' <summary>
    ''' As with Up, the selection is moved to index + 1 after the rebuild so it stays on the element
    ''' that was moved down.
    ''' </summary>
    Private Sub DownButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownButton.Click
        Dim index As Integer = ElementsListbox.SelectedIndex
        MoveElementDown(index)
        FillElementsListbox()
        ElementsListbox.SelectedIndex = index + 1
        EnableDisableElementsListboxButtons()
        ShowCorrectEditingPanel()
        RedrawObject()
    End Sub

    ''' <summary>
    ''' When the type was not already custom, setting index 3 raises
    ''' FormTypeList_SelectedIndexChanged. That handler pushes its own undo step, sets "customform"
    ''' and redraws before the deletion below, so one delete can record two undo steps.
    ''' </summary>
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        ' Force user choice to be a custom formular (not an official one such as contact, order,
        ' reservation form...)
        FormTypeList.SelectedIndex = 3
        ' Delete item in the formular
        Dim index As Integer = ElementsListbox.SelectedIndex
        Dim i As Integer = 0
        Dim newlist As JsonData = New JsonData
        ' SetJsonType(Array) keeps "elements" a JSON array even when the only element is deleted. An empty
        ' JsonData that never receives an Add is not typed as an array.
        newlist.SetJsonType(JsonType.Array)
        ' Every element except the selected one is copied in order. With nothing selected (-1), no
        ' index matches and the array is copied whole.
        For i = 0 To m_form.m_content("elements").Count - 1
            If Not (i = index) Then
                newlist.Add(m_form.m_content("elements")(i))
            End If
        Next
        Call PushUndo()
        m_form.m_content("elements") = newlist
        ' After deletion, the old index is kept only if it still exists. Deleting index 0 of 3
        ' selects the former second element, while deleting index 2 of 3 leaves nothing selected.
        Call FillElementsListbox()
        EnableDisableElementsListboxButtons()
        ShowCorrectEditingPanel()
        RedrawObject()
    End Sub

    ''' <summary>
    ''' The undo step is pushed through the kernel for the whole object before m_form.AddFormElement
    ''' changes it.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' Force user choice to be a custom formular (not an official one such as contact, order,
        ' reservation form...)
        Call m_kernel.PushUndoModifyObject(m_objwrp, False)
        Select Case ElementTypeComboBox.SelectedIndex
            Case 0
                m_form.AddFormElement("text")
            Case 1
                m_form.AddFormElement("selectbox")
            Case 2
                m_form.AddFormElement("radiobutton")
            Case 3
                m_form.AddFormElement("checkbox")
            Case 4
                m_form.AddFormElement("submit")
            Case 5
                m_form.AddFormElement("separator")
            Case 6
                m_form.AddFormElement("datepicker")
            Case 7
                m_form.AddFormElement("fileupload")
            Case 8
                m_form.AddFormElement("agreeboxRGPD")
            Case 9
                m_form.AddFormElement("privacyPolicyLinkType")
            Case Else
                ' An unexpected index leaves before the form type is forced to custom.
                Exit Sub
        End Select
        ' The form type is switched to custom only after the element was added, so the handler
        ' raised here rebuilds the list and redraws with the new element already present.
        FormTypeList.SelectedIndex = 3
        Call FillElementsListbox()
        EnableDisableElementsListboxButtons()
        ShowCorrectEditingPanel()
        RedrawObject()
    End Sub

    ''' <summary>
    ''' One handler serves the text, date and file-upload fields. It redraws only if an edit set
    ''' changedSomething, then clears the flag so the next field starts clean.
    ''' </summary>
    Private Sub EditTextCaption_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTextDefaultValue.Leave, EditTextCaption.Leave, EditDateDefaultValue.Leave, EditDateCaption.Leave, EditFileCaption.Leave
        If changedSomething Then
            RedrawObject()
            changedSomething = False
        End If
    End Sub


    ''' <summary>
    ''' Bound to KeyUp rather than TextChanged, so it reacts only to typing and not to
    ''' FillPanelWithInfo loading the field, which is why it needs no panelInitializing check.
    ''' </summary>
    Private Sub EditTextCaption_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EditTextCaption.KeyUp
        ' The undo step is pushed only when the caption actually differs, so keys that change
        ' nothing, such as arrows, add no undo entry.
        If m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption").ToString <> EditTextCaption.Text Then
            Call PushUndo()
            m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption") = EditTextCaption.Text
            changedSomething = True
        End If
        ' "variableName" is kept equal to the caption, so the list row for this element shows the
        ' new caption once FillElementsListbox rebuilds it. The redraw waits for the Leave
        ' handler.
        If m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName").ToString <> EditTextCaption.Text Then
            m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName") = EditTextCaption.Text
            changedSomething = True
        End If

        Call FillElementsListbox()

    End Sub

    Private Sub EditTextMultiline_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTextMultiline.SelectedIndexChanged
        If panelInitializing Then
            Exit Sub
        End If
        ' The combo index and the stored value are compared as strings. With "1" stored, picking
        ' index 1 compares "1" with "1" and does nothing.
        If EditTextMultiline.SelectedIndex.ToString = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("multiline").ToString Then
            Exit Sub
        End If

        Select Case EditTextMultiline.SelectedIndex
            Case -1
                Exit Sub
            Case 0 ' Not multiline
                Call PushUndo()
                m_form.m_content("elements")(ElementsListbox.SelectedIndex)("multiline") = "0"
            Case 1 ' Multiline
                Call PushUndo()
                m_form.m_content("elements")(ElementsListbox.SelectedIndex)("multiline") = "1"
        End Select
        RedrawObject()
    End Sub

    Private Sub EditTextDefaultValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTextDefaultValue.TextChanged
        If panelInitializing Then
            Exit Sub
        End If
        ' The new default value goes into the JSON at once, while the redraw waits for the Leave
        ' handler through changedSomething.
        If m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").ToString <> EditTextDefaultValue.Text Then
            Call PushUndo()
            m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue") = EditTextDefaultValue.Text
            changedSomething = True
        End If
    End Sub

    Private Sub EditSwitchDefaultChoice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSwitchDefaultChoice.SelectedIndexChanged
        If panelInitializing Then
            Exit Sub
        End If
        ' The choice index is stored as a digit string ("0" or "1"), and unlike the text fields
        ' the object is redrawn immediately.
        If m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").ToString = EditSwitchDefaultChoice.SelectedIndex.ToString Then
            Exit Sub
        End If
        Call PushUndo()
        m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue") = EditSwitchDefaultChoice.SelectedIndex.ToString
        RedrawObject()
    End Sub

    Private Sub EditSwitchCaption_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSwitchCaption.TextChanged
        If panelInitializing Then
            Exit Sub
        End If
        ' Caption and variableName are checked separately and each difference pushes its own undo
        ' step, so a keystroke that changes both records two. The list is rebuilt so the row shows
        ' the new name.
        If m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption").ToString <> EditSwitchCaption.Text Then
            Call PushUndo()
            m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption") = EditSwitchCaption.Text
            changedSomething = True
        End If
        If m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName").ToString <> EditSwitchCaption.Text Then
            Call PushUndo()
            m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName") = EditSwitchCaption.Text
            changedSomething = True
        End If

        Call FillElementsListbox()

    End Sub

    ''' <summary>
    ''' Redraws once when the caption field loses focus, if the caption handler recorded a change.
    ''' </summary>
    Private Sub EditSwitchCaption_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSwitchCaption.Leave
        If changedSomething Then
            RedrawObject()
            changedSomething = False
        End If
    End Sub

    Private Sub EditSwitchChoice1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSwitchChoice1.TextChanged
        If panelInitializing Then
            Exit Sub
        End If
        ' After a new first choice caption is stored, the default-choice combo is refilled so it
        ' lists the new caption. Refilling clears its selection, so the stored "defaultValue" is
        ' selected again.
        If m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choice1Caption").ToString <> EditSwitchChoice1.Text Then
            Call PushUndo()
            m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choice1Caption") = EditSwitchChoice1.Text
            changedSomething = True
            FillSwitchDefaultChoiceWithCorrectValues()
            EditSwitchDefaultChoice.SelectedIndex = Convert.ToInt32(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").ToString)
        End If
    End Sub

    ''' <summary>
    ''' Redraws once when the first choice field loses focus, if its handler recorded a change.
    ''' </summary>
    Private Sub EditSwitchChoice1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSwitchChoice1.Leave
        If changedSomething Then
            RedrawObject()
            changedSomething = False
        End If
    End Sub

    Private Sub EditSwitchChoice2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSwitchChoice2.TextChanged
        If panelInitializing Then
            Exit Sub
        End If
        ' Same steps as for the first choice: store choice2Caption, rebuild the default-choice
        ' items, then reselect the stored "defaultValue".
        If m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choice2Caption").ToString <> EditSwitchChoice2.Text Then
            Call PushUndo()
            m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choice2Caption") = EditSwitchChoice2.Text
            changedSomething = True
            FillSwitchDefaultChoiceWithCorrectValues()
            EditSwitchDefaultChoice.SelectedIndex = Convert.ToInt32(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").ToString)
        End If
    End Sub

    ''' <summary>
    ''' Redraws once when the second choice field loses focus, if its handler recorded a change.
    ''' </summary>
    Private Sub EditSwitchChoice2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSwitchChoice2.Leave
        If changedSomething Then
            RedrawObject()
            changedSomething = False
        End If
    End Sub

End Class
