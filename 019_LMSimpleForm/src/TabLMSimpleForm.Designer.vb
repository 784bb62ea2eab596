Partial Class TabLMSimpleForm
    Inherits System.Windows.Forms.UserControl

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim FormTypeLabel As System.Windows.Forms.Label
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabLMSimpleForm))
        Me.FormTypeList = New System.Windows.Forms.ComboBox()
        Me.ElementsListbox = New System.Windows.Forms.ListBox()
        Me.UpButton = New System.Windows.Forms.Button()
        Me.DownButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.ElementTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.PanelTextEdit = New System.Windows.Forms.Panel()
        Me.EditTextValidation = New System.Windows.Forms.ComboBox()
        Me.EditTextValidationLabel = New System.Windows.Forms.Label()
        Me.EditTextMultilineLabel = New System.Windows.Forms.Label()
        Me.EditTextCaptionLabel = New System.Windows.Forms.Label()
        Me.EditTextDefaultValueLabel = New System.Windows.Forms.Label()
        Me.EditTextMultiline = New System.Windows.Forms.ComboBox()
        Me.EditTextDefaultValue = New System.Windows.Forms.TextBox()
        Me.EditTextCaption = New System.Windows.Forms.TextBox()
        Me.PanelDateEdit = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.EditDateDefaultValue = New System.Windows.Forms.TextBox()
        Me.EditDateCaption = New System.Windows.Forms.TextBox()
        Me.PanelSelectBoxEdit = New System.Windows.Forms.Panel()
        Me.EditSelectDefaultChoiceLabel = New System.Windows.Forms.Label()
        Me.EditSelectNewChoiceLabel = New System.Windows.Forms.Label()
        Me.EditSelectChoicesLabel = New System.Windows.Forms.Label()
        Me.EditSelectCaptionLabel = New System.Windows.Forms.Label()
        Me.EditSelectDeleteButton = New System.Windows.Forms.Button()
        Me.EditSelectDownButton = New System.Windows.Forms.Button()
        Me.EditSelectUpButton = New System.Windows.Forms.Button()
        Me.EditSelectChoiceAdd = New System.Windows.Forms.Button()
        Me.EditSelectNewChoice = New System.Windows.Forms.TextBox()
        Me.EditSelectChoices = New System.Windows.Forms.ListBox()
        Me.EditSelectDefaultChoice = New System.Windows.Forms.ComboBox()
        Me.EditSelectCaption = New System.Windows.Forms.TextBox()
        Me.PanelRadioEdit = New System.Windows.Forms.Panel()
        Me.EditRadioDefaultChoiceLabel = New System.Windows.Forms.Label()
        Me.EditRadioNewChoiceLabel = New System.Windows.Forms.Label()
        Me.EditRadioChoicesLabel = New System.Windows.Forms.Label()
        Me.EditRadioCaptionLabel = New System.Windows.Forms.Label()
        Me.EditRadioDeleteButton = New System.Windows.Forms.Button()
        Me.EditRadioDownButton = New System.Windows.Forms.Button()
        Me.EditRadioUpButton = New System.Windows.Forms.Button()
        Me.EditRadioChoiceAdd = New System.Windows.Forms.Button()
        Me.EditRadioNewChoice = New System.Windows.Forms.TextBox()
        Me.EditRadioChoices = New System.Windows.Forms.ListBox()
        Me.EditRadioDefaultChoice = New System.Windows.Forms.ComboBox()
        Me.EditRadioCaption = New System.Windows.Forms.TextBox()
        Me.PanelCheckboxEdit = New System.Windows.Forms.Panel()
        Me.EditCheckboxDefaultChoiceLabel = New System.Windows.Forms.Label()
        Me.EditCheckboxNewChoiceLabel = New System.Windows.Forms.Label()
        Me.EditCheckboxChoicesLabel = New System.Windows.Forms.Label()
        Me.EditCheckboxCaptionLabel = New System.Windows.Forms.Label()
        Me.EditCheckboxDeleteButton = New System.Windows.Forms.Button()
        Me.EditCheckboxDownButton = New System.Windows.Forms.Button()
        Me.EditCheckboxUpButton = New System.Windows.Forms.Button()
        Me.EditCheckboxChoiceAdd = New System.Windows.Forms.Button()
        Me.EditCheckboxNewChoice = New System.Windows.Forms.TextBox()
        Me.EditCheckboxChoices = New System.Windows.Forms.ListBox()
        Me.EditCheckboxDefaultChoice = New System.Windows.Forms.ComboBox()
        Me.EditCheckboxCaption = New System.Windows.Forms.TextBox()
        Me.PanelSwitchEdit = New System.Windows.Forms.Panel()
        Me.EditSwitchDefaultChoice = New System.Windows.Forms.ComboBox()
        Me.EditSwitchDefaultChoiceLabel = New System.Windows.Forms.Label()
        Me.EditSwitchChoice2Label = New System.Windows.Forms.Label()
        Me.EditSwitchChoice1Label = New System.Windows.Forms.Label()
        Me.EditSwitchCaptionLabel = New System.Windows.Forms.Label()
        Me.EditSwitchChoice2 = New System.Windows.Forms.TextBox()
        Me.EditSwitchChoice1 = New System.Windows.Forms.TextBox()
        Me.EditSwitchCaption = New System.Windows.Forms.TextBox()
        Me.PanelSliderEdit = New System.Windows.Forms.Panel()
        Me.EditSliderMaxLabel = New System.Windows.Forms.Label()
        Me.EditSliderMinLabel = New System.Windows.Forms.Label()
        Me.EditSliderDefaultValueLabel = New System.Windows.Forms.Label()
        Me.EditSliderCaptionLabel = New System.Windows.Forms.Label()
        Me.EditSliderMax = New System.Windows.Forms.NumericUpDown()
        Me.EditSliderMin = New System.Windows.Forms.NumericUpDown()
        Me.EditSliderDefaultValue = New System.Windows.Forms.NumericUpDown()
        Me.EditSliderCaption = New System.Windows.Forms.TextBox()
        Me.ConfigureFormButton = New System.Windows.Forms.Button()
        Me.PanelSubmitButtonEdit = New System.Windows.Forms.Panel()
        Me.submitButtonText = New System.Windows.Forms.TextBox()
        Me.submitButtonLabel = New System.Windows.Forms.Label()
        Me.TextFontButton = New System.Windows.Forms.Button()
        Me.SubmitFontButton = New System.Windows.Forms.Button()
        Me.TextFontLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelFileUploadEdit = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.EditFileCaption = New System.Windows.Forms.TextBox()
        Me.PanelAgreeboxRGPDEdit = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.agreeboxRGPDPrivacyPolicyTitleText = New System.Windows.Forms.TextBox()
        Me.agreeboxRGPDPrivacyPolicyTitleLabel = New System.Windows.Forms.Label()
        Me.agreeboxRGPDPrivacyPolicyLabel = New System.Windows.Forms.Label()
        Me.agreeboxRGPDPrivacyPolicyLinkBtn = New System.Windows.Forms.Button()
        Me.agreeboxRGPDPrivacyPolicyLinkText = New System.Windows.Forms.TextBox()
        Me.agreeboxRGPDPrivacyPolicyLinkLabel = New System.Windows.Forms.Label()
        Me.agreeboxRGPDText = New System.Windows.Forms.TextBox()
        Me.agreeboxRGPDLabel = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PrivacyPolicyButtonLabel = New System.Windows.Forms.Label()
        Me.PrivacyPolicyButton = New System.Windows.Forms.Button()
        Me.BackgroundColorCombo = New LanneTec.UCLibColorCombo()
        Me.FormColorCombo = New LanneTec.UCLibColorCombo()
        FormTypeLabel = New System.Windows.Forms.Label()
        Me.PanelTextEdit.SuspendLayout()
        Me.PanelDateEdit.SuspendLayout()
        Me.PanelSelectBoxEdit.SuspendLayout()
        Me.PanelRadioEdit.SuspendLayout()
        Me.PanelCheckboxEdit.SuspendLayout()
        Me.PanelSwitchEdit.SuspendLayout()
        Me.PanelSliderEdit.SuspendLayout()
        CType(Me.EditSliderMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EditSliderMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EditSliderDefaultValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelSubmitButtonEdit.SuspendLayout()
        Me.PanelFileUploadEdit.SuspendLayout()
        Me.PanelAgreeboxRGPDEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'FormTypeLabel
        '
        resources.ApplyResources(FormTypeLabel, "FormTypeLabel")
        FormTypeLabel.Name = "FormTypeLabel"
        '
        'FormTypeList
        '
        Me.FormTypeList.FormattingEnabled = True
        resources.ApplyResources(Me.FormTypeList, "FormTypeList")
        Me.FormTypeList.Name = "FormTypeList"
        '
        'ElementsListbox
        '
        Me.ElementsListbox.FormattingEnabled = True
        resources.ApplyResources(Me.ElementsListbox, "ElementsListbox")
        Me.ElementsListbox.Name = "ElementsListbox"
        '
        'UpButton
        '
        resources.ApplyResources(Me.UpButton, "UpButton")
        Me.UpButton.Name = "UpButton"
        Me.UpButton.UseVisualStyleBackColor = True
        '
        'DownButton
        '
        resources.ApplyResources(Me.DownButton, "DownButton")
        Me.DownButton.Name = "DownButton"
        Me.DownButton.UseVisualStyleBackColor = True
        '
        'DeleteButton
        '
        resources.ApplyResources(Me.DeleteButton, "DeleteButton")
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'ElementTypeComboBox
        '
        Me.ElementTypeComboBox.FormattingEnabled = True
        resources.ApplyResources(Me.ElementTypeComboBox, "ElementTypeComboBox")
        Me.ElementTypeComboBox.Name = "ElementTypeComboBox"
        '
        'AddButton
        '
        resources.ApplyResources(Me.AddButton, "AddButton")
        Me.AddButton.Name = "AddButton"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'PanelTextEdit
        '
        Me.PanelTextEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTextEdit.Controls.Add(Me.EditTextValidation)
        Me.PanelTextEdit.Controls.Add(Me.EditTextValidationLabel)
        Me.PanelTextEdit.Controls.Add(Me.EditTextMultilineLabel)
        Me.PanelTextEdit.Controls.Add(Me.EditTextCaptionLabel)
        Me.PanelTextEdit.Controls.Add(Me.EditTextDefaultValueLabel)
        Me.PanelTextEdit.Controls.Add(Me.EditTextMultiline)
        Me.PanelTextEdit.Controls.Add(Me.EditTextDefaultValue)
        Me.PanelTextEdit.Controls.Add(Me.EditTextCaption)
        resources.ApplyResources(Me.PanelTextEdit, "PanelTextEdit")
        Me.PanelTextEdit.Name = "PanelTextEdit"
        '
        'EditTextValidation
        '
        Me.EditTextValidation.FormattingEnabled = True
        resources.ApplyResources(Me.EditTextValidation, "EditTextValidation")
        Me.EditTextValidation.Name = "EditTextValidation"
        '
        'EditTextValidationLabel
        '
        resources.ApplyResources(Me.EditTextValidationLabel, "EditTextValidationLabel")
        Me.EditTextValidationLabel.Name = "EditTextValidationLabel"
        '
        'EditTextMultilineLabel
        '
        resources.ApplyResources(Me.EditTextMultilineLabel, "EditTextMultilineLabel")
        Me.EditTextMultilineLabel.Name = "EditTextMultilineLabel"
        '
        'EditTextCaptionLabel
        '
        resources.ApplyResources(Me.EditTextCaptionLabel, "EditTextCaptionLabel")
        Me.EditTextCaptionLabel.Name = "EditTextCaptionLabel"
        '
        'EditTextDefaultValueLabel
        '
        resources.ApplyResources(Me.EditTextDefaultValueLabel, "EditTextDefaultValueLabel")
        Me.EditTextDefaultValueLabel.Name = "EditTextDefaultValueLabel"
        '
        'EditTextMultiline
        '
        Me.EditTextMultiline.FormattingEnabled = True
        Me.EditTextMultiline.Items.AddRange(New Object() {resources.GetString("EditTextMultiline.Items"), resources.GetString("EditTextMultiline.Items1")})
        resources.ApplyResources(Me.EditTextMultiline, "EditTextMultiline")
        Me.EditTextMultiline.Name = "EditTextMultiline"
        '
        'EditTextDefaultValue
        '
        resources.ApplyResources(Me.EditTextDefaultValue, "EditTextDefaultValue")
        Me.EditTextDefaultValue.Name = "EditTextDefaultValue"
        '
        'EditTextCaption
        '
        resources.ApplyResources(Me.EditTextCaption, "EditTextCaption")
        Me.EditTextCaption.Name = "EditTextCaption"
        '
        'PanelDateEdit
        '
        Me.PanelDateEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelDateEdit.Controls.Add(Me.Label3)
        Me.PanelDateEdit.Controls.Add(Me.Label4)
        Me.PanelDateEdit.Controls.Add(Me.EditDateDefaultValue)
        Me.PanelDateEdit.Controls.Add(Me.EditDateCaption)
        resources.ApplyResources(Me.PanelDateEdit, "PanelDateEdit")
        Me.PanelDateEdit.Name = "PanelDateEdit"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'EditDateDefaultValue
        '
        resources.ApplyResources(Me.EditDateDefaultValue, "EditDateDefaultValue")
        Me.EditDateDefaultValue.Name = "EditDateDefaultValue"
        '
        'EditDateCaption
        '
        resources.ApplyResources(Me.EditDateCaption, "EditDateCaption")
        Me.EditDateCaption.Name = "EditDateCaption"
        '
        'PanelSelectBoxEdit
        '
        Me.PanelSelectBoxEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectDefaultChoiceLabel)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectNewChoiceLabel)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectChoicesLabel)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectCaptionLabel)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectDeleteButton)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectDownButton)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectUpButton)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectChoiceAdd)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectNewChoice)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectChoices)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectDefaultChoice)
        Me.PanelSelectBoxEdit.Controls.Add(Me.EditSelectCaption)
        resources.ApplyResources(Me.PanelSelectBoxEdit, "PanelSelectBoxEdit")
        Me.PanelSelectBoxEdit.Name = "PanelSelectBoxEdit"
        '
        'EditSelectDefaultChoiceLabel
        '
        resources.ApplyResources(Me.EditSelectDefaultChoiceLabel, "EditSelectDefaultChoiceLabel")
        Me.EditSelectDefaultChoiceLabel.Name = "EditSelectDefaultChoiceLabel"
        '
        'EditSelectNewChoiceLabel
        '
        resources.ApplyResources(Me.EditSelectNewChoiceLabel, "EditSelectNewChoiceLabel")
        Me.EditSelectNewChoiceLabel.Name = "EditSelectNewChoiceLabel"
        '
        'EditSelectChoicesLabel
        '
        resources.ApplyResources(Me.EditSelectChoicesLabel, "EditSelectChoicesLabel")
        Me.EditSelectChoicesLabel.Name = "EditSelectChoicesLabel"
        '
        'EditSelectCaptionLabel
        '
        resources.ApplyResources(Me.EditSelectCaptionLabel, "EditSelectCaptionLabel")
        Me.EditSelectCaptionLabel.Name = "EditSelectCaptionLabel"
        '
        'EditSelectDeleteButton
        '
        resources.ApplyResources(Me.EditSelectDeleteButton, "EditSelectDeleteButton")
        Me.EditSelectDeleteButton.Name = "EditSelectDeleteButton"
        Me.EditSelectDeleteButton.UseVisualStyleBackColor = True
        '
        'EditSelectDownButton
        '
        resources.ApplyResources(Me.EditSelectDownButton, "EditSelectDownButton")
        Me.EditSelectDownButton.Name = "EditSelectDownButton"
        Me.EditSelectDownButton.UseVisualStyleBackColor = True
        '
        'EditSelectUpButton
        '
        resources.ApplyResources(Me.EditSelectUpButton, "EditSelectUpButton")
        Me.EditSelectUpButton.Name = "EditSelectUpButton"
        Me.EditSelectUpButton.UseVisualStyleBackColor = True
        '
        'EditSelectChoiceAdd
        '
        resources.ApplyResources(Me.EditSelectChoiceAdd, "EditSelectChoiceAdd")
        Me.EditSelectChoiceAdd.Name = "EditSelectChoiceAdd"
        Me.EditSelectChoiceAdd.UseVisualStyleBackColor = True
        '
        'EditSelectNewChoice
        '
        resources.ApplyResources(Me.EditSelectNewChoice, "EditSelectNewChoice")
        Me.EditSelectNewChoice.Name = "EditSelectNewChoice"
        '
        'EditSelectChoices
        '
        Me.EditSelectChoices.FormattingEnabled = True
        resources.ApplyResources(Me.EditSelectChoices, "EditSelectChoices")
        Me.EditSelectChoices.Name = "EditSelectChoices"
        '
        'EditSelectDefaultChoice
        '
        Me.EditSelectDefaultChoice.FormattingEnabled = True
        resources.ApplyResources(Me.EditSelectDefaultChoice, "EditSelectDefaultChoice")
        Me.EditSelectDefaultChoice.Name = "EditSelectDefaultChoice"
        '
        'EditSelectCaption
        '
        resources.ApplyResources(Me.EditSelectCaption, "EditSelectCaption")
        Me.EditSelectCaption.Name = "EditSelectCaption"
        '
        'PanelRadioEdit
        '
        Me.PanelRadioEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioDefaultChoiceLabel)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioNewChoiceLabel)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioChoicesLabel)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioCaptionLabel)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioDeleteButton)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioDownButton)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioUpButton)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioChoiceAdd)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioNewChoice)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioChoices)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioDefaultChoice)
        Me.PanelRadioEdit.Controls.Add(Me.EditRadioCaption)
        resources.ApplyResources(Me.PanelRadioEdit, "PanelRadioEdit")
        Me.PanelRadioEdit.Name = "PanelRadioEdit"
        '
        'EditRadioDefaultChoiceLabel
        '
        resources.ApplyResources(Me.EditRadioDefaultChoiceLabel, "EditRadioDefaultChoiceLabel")
        Me.EditRadioDefaultChoiceLabel.Name = "EditRadioDefaultChoiceLabel"
        '
        'EditRadioNewChoiceLabel
        '
        resources.ApplyResources(Me.EditRadioNewChoiceLabel, "EditRadioNewChoiceLabel")
        Me.EditRadioNewChoiceLabel.Name = "EditRadioNewChoiceLabel"
        '
        'EditRadioChoicesLabel
        '
        resources.ApplyResources(Me.EditRadioChoicesLabel, "EditRadioChoicesLabel")
        Me.EditRadioChoicesLabel.Name = "EditRadioChoicesLabel"
        '
        'EditRadioCaptionLabel
        '
        resources.ApplyResources(Me.EditRadioCaptionLabel, "EditRadioCaptionLabel")
        Me.EditRadioCaptionLabel.Name = "EditRadioCaptionLabel"
        '
        'EditRadioDeleteButton
        '
        resources.ApplyResources(Me.EditRadioDeleteButton, "EditRadioDeleteButton")
        Me.EditRadioDeleteButton.Name = "EditRadioDeleteButton"
        Me.EditRadioDeleteButton.UseVisualStyleBackColor = True
        '
        'EditRadioDownButton
        '
        resources.ApplyResources(Me.EditRadioDownButton, "EditRadioDownButton")
        Me.EditRadioDownButton.Name = "EditRadioDownButton"
        Me.EditRadioDownButton.UseVisualStyleBackColor = True
        '
        'EditRadioUpButton
        '
        resources.ApplyResources(Me.EditRadioUpButton, "EditRadioUpButton")
        Me.EditRadioUpButton.Name = "EditRadioUpButton"
        Me.EditRadioUpButton.UseVisualStyleBackColor = True
        '
        'EditRadioChoiceAdd
        '
        resources.ApplyResources(Me.EditRadioChoiceAdd, "EditRadioChoiceAdd")
        Me.EditRadioChoiceAdd.Name = "EditRadioChoiceAdd"
        Me.EditRadioChoiceAdd.UseVisualStyleBackColor = True
        '
        'EditRadioNewChoice
        '
        resources.ApplyResources(Me.EditRadioNewChoice, "EditRadioNewChoice")
        Me.EditRadioNewChoice.Name = "EditRadioNewChoice"
        '
        'EditRadioChoices
        '
        Me.EditRadioChoices.FormattingEnabled = True
        resources.ApplyResources(Me.EditRadioChoices, "EditRadioChoices")
        Me.EditRadioChoices.Name = "EditRadioChoices"
        '
        'EditRadioDefaultChoice
        '
        Me.EditRadioDefaultChoice.FormattingEnabled = True
        resources.ApplyResources(Me.EditRadioDefaultChoice, "EditRadioDefaultChoice")
        Me.EditRadioDefaultChoice.Name = "EditRadioDefaultChoice"
        '
        'EditRadioCaption
        '
        resources.ApplyResources(Me.EditRadioCaption, "EditRadioCaption")
        Me.EditRadioCaption.Name = "EditRadioCaption"
        '
        'PanelCheckboxEdit
        '
        Me.PanelCheckboxEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxDefaultChoiceLabel)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxNewChoiceLabel)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxChoicesLabel)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxCaptionLabel)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxDeleteButton)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxDownButton)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxUpButton)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxChoiceAdd)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxNewChoice)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxChoices)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxDefaultChoice)
        Me.PanelCheckboxEdit.Controls.Add(Me.EditCheckboxCaption)
        resources.ApplyResources(Me.PanelCheckboxEdit, "PanelCheckboxEdit")
        Me.PanelCheckboxEdit.Name = "PanelCheckboxEdit"
        '
        'EditCheckboxDefaultChoiceLabel
        '
        resources.ApplyResources(Me.EditCheckboxDefaultChoiceLabel, "EditCheckboxDefaultChoiceLabel")
        Me.EditCheckboxDefaultChoiceLabel.Name = "EditCheckboxDefaultChoiceLabel"
        '
        'EditCheckboxNewChoiceLabel
        '
        resources.ApplyResources(Me.EditCheckboxNewChoiceLabel, "EditCheckboxNewChoiceLabel")
        Me.EditCheckboxNewChoiceLabel.Name = "EditCheckboxNewChoiceLabel"
        '
        'EditCheckboxChoicesLabel
        '
        resources.ApplyResources(Me.EditCheckboxChoicesLabel, "EditCheckboxChoicesLabel")
        Me.EditCheckboxChoicesLabel.Name = "EditCheckboxChoicesLabel"
        '
        'EditCheckboxCaptionLabel
        '
        resources.ApplyResources(Me.EditCheckboxCaptionLabel, "EditCheckboxCaptionLabel")
        Me.EditCheckboxCaptionLabel.Name = "EditCheckboxCaptionLabel"
        '
        'EditCheckboxDeleteButton
        '
        resources.ApplyResources(Me.EditCheckboxDeleteButton, "EditCheckboxDeleteButton")
        Me.EditCheckboxDeleteButton.Name = "EditCheckboxDeleteButton"
        Me.EditCheckboxDeleteButton.UseVisualStyleBackColor = True
        '
        'EditCheckboxDownButton
        '
        resources.ApplyResources(Me.EditCheckboxDownButton, "EditCheckboxDownButton")
        Me.EditCheckboxDownButton.Name = "EditCheckboxDownButton"
        Me.EditCheckboxDownButton.UseVisualStyleBackColor = True
        '
        'EditCheckboxUpButton
        '
        resources.ApplyResources(Me.EditCheckboxUpButton, "EditCheckboxUpButton")
        Me.EditCheckboxUpButton.Name = "EditCheckboxUpButton"
        Me.EditCheckboxUpButton.UseVisualStyleBackColor = True
        '
        'EditCheckboxChoiceAdd
        '
        resources.ApplyResources(Me.EditCheckboxChoiceAdd, "EditCheckboxChoiceAdd")
        Me.EditCheckboxChoiceAdd.Name = "EditCheckboxChoiceAdd"
        Me.EditCheckboxChoiceAdd.UseVisualStyleBackColor = True
        '
        'EditCheckboxNewChoice
        '
        resources.ApplyResources(Me.EditCheckboxNewChoice, "EditCheckboxNewChoice")
        Me.EditCheckboxNewChoice.Name = "EditCheckboxNewChoice"
        '
        'EditCheckboxChoices
        '
        Me.EditCheckboxChoices.FormattingEnabled = True
        resources.ApplyResources(Me.EditCheckboxChoices, "EditCheckboxChoices")
        Me.EditCheckboxChoices.Name = "EditCheckboxChoices"
        '
        'EditCheckboxDefaultChoice
        '
        Me.EditCheckboxDefaultChoice.FormattingEnabled = True
        resources.ApplyResources(Me.EditCheckboxDefaultChoice, "EditCheckboxDefaultChoice")
        Me.EditCheckboxDefaultChoice.Name = "EditCheckboxDefaultChoice"
        '
        'EditCheckboxCaption
        '
        resources.ApplyResources(Me.EditCheckboxCaption, "EditCheckboxCaption")
        Me.EditCheckboxCaption.Name = "EditCheckboxCaption"
        '
        'PanelSwitchEdit
        '
        Me.PanelSwitchEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSwitchEdit.Controls.Add(Me.EditSwitchDefaultChoice)
        Me.PanelSwitchEdit.Controls.Add(Me.EditSwitchDefaultChoiceLabel)
        Me.PanelSwitchEdit.Controls.Add(Me.EditSwitchChoice2Label)
        Me.PanelSwitchEdit.Controls.Add(Me.EditSwitchChoice1Label)
        Me.PanelSwitchEdit.Controls.Add(Me.EditSwitchCaptionLabel)
        Me.PanelSwitchEdit.Controls.Add(Me.EditSwitchChoice2)
        Me.PanelSwitchEdit.Controls.Add(Me.EditSwitchChoice1)
        Me.PanelSwitchEdit.Controls.Add(Me.EditSwitchCaption)
        resources.ApplyResources(Me.PanelSwitchEdit, "PanelSwitchEdit")
        Me.PanelSwitchEdit.Name = "PanelSwitchEdit"
        '
        'EditSwitchDefaultChoice
        '
        Me.EditSwitchDefaultChoice.FormattingEnabled = True
        resources.ApplyResources(Me.EditSwitchDefaultChoice, "EditSwitchDefaultChoice")
        Me.EditSwitchDefaultChoice.Name = "EditSwitchDefaultChoice"
        '
        'EditSwitchDefaultChoiceLabel
        '
        resources.ApplyResources(Me.EditSwitchDefaultChoiceLabel, "EditSwitchDefaultChoiceLabel")
        Me.EditSwitchDefaultChoiceLabel.Name = "EditSwitchDefaultChoiceLabel"
        '
        'EditSwitchChoice2Label
        '
        resources.ApplyResources(Me.EditSwitchChoice2Label, "EditSwitchChoice2Label")
        Me.EditSwitchChoice2Label.Name = "EditSwitchChoice2Label"
        '
        'EditSwitchChoice1Label
        '
        resources.ApplyResources(Me.EditSwitchChoice1Label, "EditSwitchChoice1Label")
        Me.EditSwitchChoice1Label.Name = "EditSwitchChoice1Label"
        '
        'EditSwitchCaptionLabel
        '
        resources.ApplyResources(Me.EditSwitchCaptionLabel, "EditSwitchCaptionLabel")
        Me.EditSwitchCaptionLabel.Name = "EditSwitchCaptionLabel"
        '
        'EditSwitchChoice2
        '
        resources.ApplyResources(Me.EditSwitchChoice2, "EditSwitchChoice2")
        Me.EditSwitchChoice2.Name = "EditSwitchChoice2"
        '
        'EditSwitchChoice1
        '
        resources.ApplyResources(Me.EditSwitchChoice1, "EditSwitchChoice1")
        Me.EditSwitchChoice1.Name = "EditSwitchChoice1"
        '
        'EditSwitchCaption
        '
        resources.ApplyResources(Me.EditSwitchCaption, "EditSwitchCaption")
        Me.EditSwitchCaption.Name = "EditSwitchCaption"
        '
        'PanelSliderEdit
        '
        Me.PanelSliderEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSliderEdit.Controls.Add(Me.EditSliderMaxLabel)
        Me.PanelSliderEdit.Controls.Add(Me.EditSliderMinLabel)
        Me.PanelSliderEdit.Controls.Add(Me.EditSliderDefaultValueLabel)
        Me.PanelSliderEdit.Controls.Add(Me.EditSliderCaptionLabel)
        Me.PanelSliderEdit.Controls.Add(Me.EditSliderMax)
        Me.PanelSliderEdit.Controls.Add(Me.EditSliderMin)
        Me.PanelSliderEdit.Controls.Add(Me.EditSliderDefaultValue)
        Me.PanelSliderEdit.Controls.Add(Me.EditSliderCaption)
        resources.ApplyResources(Me.PanelSliderEdit, "PanelSliderEdit")
        Me.PanelSliderEdit.Name = "PanelSliderEdit"
        '
        'EditSliderMaxLabel
        '
        resources.ApplyResources(Me.EditSliderMaxLabel, "EditSliderMaxLabel")
        Me.EditSliderMaxLabel.Name = "EditSliderMaxLabel"
        '
        'EditSliderMinLabel
        '
        resources.ApplyResources(Me.EditSliderMinLabel, "EditSliderMinLabel")
        Me.EditSliderMinLabel.Name = "EditSliderMinLabel"
        '
        'EditSliderDefaultValueLabel
        '
        resources.ApplyResources(Me.EditSliderDefaultValueLabel, "EditSliderDefaultValueLabel")
        Me.EditSliderDefaultValueLabel.Name = "EditSliderDefaultValueLabel"
        '
        'EditSliderCaptionLabel
        '
        resources.ApplyResources(Me.EditSliderCaptionLabel, "EditSliderCaptionLabel")
        Me.EditSliderCaptionLabel.Name = "EditSliderCaptionLabel"
        '
        'EditSliderMax
        '
        resources.ApplyResources(Me.EditSliderMax, "EditSliderMax")
        Me.EditSliderMax.Maximum = New Decimal(New Integer() {1661992959, 1808227885, 5, 0})
        Me.EditSliderMax.Minimum = New Decimal(New Integer() {-559939585, 902409669, 54, -2147483648})
        Me.EditSliderMax.Name = "EditSliderMax"
        '
        'EditSliderMin
        '
        resources.ApplyResources(Me.EditSliderMin, "EditSliderMin")
        Me.EditSliderMin.Maximum = New Decimal(New Integer() {-1981284353, -1966660860, 0, 0})
        Me.EditSliderMin.Minimum = New Decimal(New Integer() {-559939585, 902409669, 54, -2147483648})
        Me.EditSliderMin.Name = "EditSliderMin"
        '
        'EditSliderDefaultValue
        '
        resources.ApplyResources(Me.EditSliderDefaultValue, "EditSliderDefaultValue")
        Me.EditSliderDefaultValue.Maximum = New Decimal(New Integer() {-1981284353, -1966660860, 0, 0})
        Me.EditSliderDefaultValue.Minimum = New Decimal(New Integer() {-159383553, 46653770, 5421, -2147483648})
        Me.EditSliderDefaultValue.Name = "EditSliderDefaultValue"
        '
        'EditSliderCaption
        '
        resources.ApplyResources(Me.EditSliderCaption, "EditSliderCaption")
        Me.EditSliderCaption.Name = "EditSliderCaption"
        '
        'ConfigureFormButton
        '
        resources.ApplyResources(Me.ConfigureFormButton, "ConfigureFormButton")
        Me.ConfigureFormButton.Name = "ConfigureFormButton"
        Me.ConfigureFormButton.UseVisualStyleBackColor = True
        '
        'PanelSubmitButtonEdit
        '
        Me.PanelSubmitButtonEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSubmitButtonEdit.Controls.Add(Me.submitButtonText)
        Me.PanelSubmitButtonEdit.Controls.Add(Me.submitButtonLabel)
        resources.ApplyResources(Me.PanelSubmitButtonEdit, "PanelSubmitButtonEdit")
        Me.PanelSubmitButtonEdit.Name = "PanelSubmitButtonEdit"
        '
        'submitButtonText
        '
        resources.ApplyResources(Me.submitButtonText, "submitButtonText")
        Me.submitButtonText.Name = "submitButtonText"
        '
        'submitButtonLabel
        '
        resources.ApplyResources(Me.submitButtonLabel, "submitButtonLabel")
        Me.submitButtonLabel.Name = "submitButtonLabel"
        '
        'TextFontButton
        '
        resources.ApplyResources(Me.TextFontButton, "TextFontButton")
        Me.TextFontButton.Name = "TextFontButton"
        Me.TextFontButton.UseVisualStyleBackColor = True
        '
        'SubmitFontButton
        '
        resources.ApplyResources(Me.SubmitFontButton, "SubmitFontButton")
        Me.SubmitFontButton.Name = "SubmitFontButton"
        Me.SubmitFontButton.UseVisualStyleBackColor = True
        '
        'TextFontLabel
        '
        resources.ApplyResources(Me.TextFontLabel, "TextFontLabel")
        Me.TextFontLabel.Name = "TextFontLabel"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PanelFileUploadEdit
        '
        Me.PanelFileUploadEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelFileUploadEdit.Controls.Add(Me.Label2)
        Me.PanelFileUploadEdit.Controls.Add(Me.EditFileCaption)
        resources.ApplyResources(Me.PanelFileUploadEdit, "PanelFileUploadEdit")
        Me.PanelFileUploadEdit.Name = "PanelFileUploadEdit"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'EditFileCaption
        '
        resources.ApplyResources(Me.EditFileCaption, "EditFileCaption")
        Me.EditFileCaption.Name = "EditFileCaption"
        '
        'PanelAgreeboxRGPDEdit
        '
        Me.PanelAgreeboxRGPDEdit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.Label6)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.Label5)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.agreeboxRGPDPrivacyPolicyTitleText)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.agreeboxRGPDPrivacyPolicyTitleLabel)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.agreeboxRGPDPrivacyPolicyLabel)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.agreeboxRGPDPrivacyPolicyLinkBtn)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.agreeboxRGPDPrivacyPolicyLinkText)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.agreeboxRGPDPrivacyPolicyLinkLabel)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.agreeboxRGPDText)
        Me.PanelAgreeboxRGPDEdit.Controls.Add(Me.agreeboxRGPDLabel)
        resources.ApplyResources(Me.PanelAgreeboxRGPDEdit, "PanelAgreeboxRGPDEdit")
        Me.PanelAgreeboxRGPDEdit.Name = "PanelAgreeboxRGPDEdit"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.ForeColor = System.Drawing.Color.Red
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Name = "Label5"
        '
        'agreeboxRGPDPrivacyPolicyTitleText
        '
        resources.ApplyResources(Me.agreeboxRGPDPrivacyPolicyTitleText, "agreeboxRGPDPrivacyPolicyTitleText")
        Me.agreeboxRGPDPrivacyPolicyTitleText.Name = "agreeboxRGPDPrivacyPolicyTitleText"
        '
        'agreeboxRGPDPrivacyPolicyTitleLabel
        '
        resources.ApplyResources(Me.agreeboxRGPDPrivacyPolicyTitleLabel, "agreeboxRGPDPrivacyPolicyTitleLabel")
        Me.agreeboxRGPDPrivacyPolicyTitleLabel.Name = "agreeboxRGPDPrivacyPolicyTitleLabel"
        '
        'agreeboxRGPDPrivacyPolicyLabel
        '
        resources.ApplyResources(Me.agreeboxRGPDPrivacyPolicyLabel, "agreeboxRGPDPrivacyPolicyLabel")
        Me.agreeboxRGPDPrivacyPolicyLabel.Name = "agreeboxRGPDPrivacyPolicyLabel"
        '
        'agreeboxRGPDPrivacyPolicyLinkBtn
        '
        resources.ApplyResources(Me.agreeboxRGPDPrivacyPolicyLinkBtn, "agreeboxRGPDPrivacyPolicyLinkBtn")
        Me.agreeboxRGPDPrivacyPolicyLinkBtn.Name = "agreeboxRGPDPrivacyPolicyLinkBtn"
        Me.agreeboxRGPDPrivacyPolicyLinkBtn.UseVisualStyleBackColor = True
        '
        'agreeboxRGPDPrivacyPolicyLinkText
        '
        resources.ApplyResources(Me.agreeboxRGPDPrivacyPolicyLinkText, "agreeboxRGPDPrivacyPolicyLinkText")
        Me.agreeboxRGPDPrivacyPolicyLinkText.Name = "agreeboxRGPDPrivacyPolicyLinkText"
        '
        'agreeboxRGPDPrivacyPolicyLinkLabel
        '
        resources.ApplyResources(Me.agreeboxRGPDPrivacyPolicyLinkLabel, "agreeboxRGPDPrivacyPolicyLinkLabel")
        Me.agreeboxRGPDPrivacyPolicyLinkLabel.Name = "agreeboxRGPDPrivacyPolicyLinkLabel"
        '
        'agreeboxRGPDText
        '
        resources.ApplyResources(Me.agreeboxRGPDText, "agreeboxRGPDText")
        Me.agreeboxRGPDText.Name = "agreeboxRGPDText"
        '
        'agreeboxRGPDLabel
        '
        resources.ApplyResources(Me.agreeboxRGPDLabel, "agreeboxRGPDLabel")
        Me.agreeboxRGPDLabel.Name = "agreeboxRGPDLabel"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'PrivacyPolicyButtonLabel
        '
        resources.ApplyResources(Me.PrivacyPolicyButtonLabel, "PrivacyPolicyButtonLabel")
        Me.PrivacyPolicyButtonLabel.Name = "PrivacyPolicyButtonLabel"
        '
        'PrivacyPolicyButton
        '
        resources.ApplyResources(Me.PrivacyPolicyButton, "PrivacyPolicyButton")
        Me.PrivacyPolicyButton.Name = "PrivacyPolicyButton"
        Me.PrivacyPolicyButton.UseVisualStyleBackColor = True
        '
        'BackgroundColorCombo
        '
        Me.BackgroundColorCombo.CheckBoxTrans = False
        Me.BackgroundColorCombo.ComboOffsetX = 70
        Me.BackgroundColorCombo.Couleur = "GlobalColor1"
        resources.ApplyResources(Me.BackgroundColorCombo, "BackgroundColorCombo")
        Me.BackgroundColorCombo.HideTrans = False
        Me.BackgroundColorCombo.LabelOffsetX = 0
        Me.BackgroundColorCombo.Name = "BackgroundColorCombo"
        Me.BackgroundColorCombo.NoPalette = False
        '
        'FormColorCombo
        '
        Me.FormColorCombo.CheckBoxTrans = False
        Me.FormColorCombo.ComboOffsetX = 70
        Me.FormColorCombo.Couleur = "GlobalColor1"
        resources.ApplyResources(Me.FormColorCombo, "FormColorCombo")
        Me.FormColorCombo.HideTrans = False
        Me.FormColorCombo.LabelOffsetX = 0
        Me.FormColorCombo.Name = "FormColorCombo"
        Me.FormColorCombo.NoPalette = False
        '
        'TabLMSimpleForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PrivacyPolicyButtonLabel)
        Me.Controls.Add(Me.PrivacyPolicyButton)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PanelAgreeboxRGPDEdit)
        Me.Controls.Add(Me.PanelFileUploadEdit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextFontLabel)
        Me.Controls.Add(Me.SubmitFontButton)
        Me.Controls.Add(Me.TextFontButton)
        Me.Controls.Add(Me.PanelDateEdit)
        Me.Controls.Add(Me.BackgroundColorCombo)
        Me.Controls.Add(Me.ConfigureFormButton)
        Me.Controls.Add(Me.FormColorCombo)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.ElementTypeComboBox)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.DownButton)
        Me.Controls.Add(Me.UpButton)
        Me.Controls.Add(Me.ElementsListbox)
        Me.Controls.Add(FormTypeLabel)
        Me.Controls.Add(Me.FormTypeList)
        Me.Controls.Add(Me.PanelTextEdit)
        Me.Controls.Add(Me.PanelSwitchEdit)
        Me.Controls.Add(Me.PanelCheckboxEdit)
        Me.Controls.Add(Me.PanelRadioEdit)
        Me.Controls.Add(Me.PanelSliderEdit)
        Me.Controls.Add(Me.PanelSelectBoxEdit)
        Me.Controls.Add(Me.PanelSubmitButtonEdit)
        Me.Name = "TabLMSimpleForm"
        Me.PanelTextEdit.ResumeLayout(False)
        Me.PanelTextEdit.PerformLayout()
        Me.PanelDateEdit.ResumeLayout(False)
        Me.PanelDateEdit.PerformLayout()
        Me.PanelSelectBoxEdit.ResumeLayout(False)
        Me.PanelSelectBoxEdit.PerformLayout()
        Me.PanelRadioEdit.ResumeLayout(False)
        Me.PanelRadioEdit.PerformLayout()
        Me.PanelCheckboxEdit.ResumeLayout(False)
        Me.PanelCheckboxEdit.PerformLayout()
        Me.PanelSwitchEdit.ResumeLayout(False)
        Me.PanelSwitchEdit.PerformLayout()
        Me.PanelSliderEdit.ResumeLayout(False)
        Me.PanelSliderEdit.PerformLayout()
        CType(Me.EditSliderMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EditSliderMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EditSliderDefaultValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSubmitButtonEdit.ResumeLayout(False)
        Me.PanelSubmitButtonEdit.PerformLayout()
        Me.PanelFileUploadEdit.ResumeLayout(False)
        Me.PanelFileUploadEdit.PerformLayout()
        Me.PanelAgreeboxRGPDEdit.ResumeLayout(False)
        Me.PanelAgreeboxRGPDEdit.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
