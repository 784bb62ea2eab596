<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabLMFormW
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabLMFormW))
        Me.lblFormType = New System.Windows.Forms.Label()
        Me.FormTypeList = New System.Windows.Forms.ComboBox()
        Me.ElementsListbox = New System.Windows.Forms.ListBox()
        Me.UpButton = New System.Windows.Forms.Button()
        Me.DownButton = New System.Windows.Forms.Button()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.ElementTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.GroupElement = New System.Windows.Forms.GroupBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblCaption = New System.Windows.Forms.Label()
        Me.txtCaption = New System.Windows.Forms.TextBox()
        Me.lblChoices = New System.Windows.Forms.Label()
        Me.txtChoices = New System.Windows.Forms.TextBox()
        Me.lblPolicyTitle = New System.Windows.Forms.Label()
        Me.txtPolicyTitle = New System.Windows.Forms.TextBox()
        Me.lblPolicyPage = New System.Windows.Forms.Label()
        Me.txtPolicyPage = New System.Windows.Forms.TextBox()
        Me.PolicyPageButton = New System.Windows.Forms.Button()
        Me.lblDefault = New System.Windows.Forms.Label()
        Me.cboDefault = New System.Windows.Forms.ComboBox()
        Me.lstDefaults = New System.Windows.Forms.CheckedListBox()
        Me.numValue = New System.Windows.Forms.NumericUpDown()
        Me.chkMultiline = New System.Windows.Forms.CheckBox()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.numMin = New System.Windows.Forms.NumericUpDown()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.numMax = New System.Windows.Forms.NumericUpDown()
        Me.lblValidation = New System.Windows.Forms.Label()
        Me.cboValidation = New System.Windows.Forms.ComboBox()
        Me.GroupColors = New System.Windows.Forms.GroupBox()
        Me.FormColorCombo = New LanneTec.UCLibColorCombo()
        Me.FontColorCombo = New LanneTec.UCLibColorCombo()
        Me.SubmitFontColorCombo = New LanneTec.UCLibColorCombo()
        Me.BackgroundColorCombo = New LanneTec.UCLibColorCombo()
        Me.GroupSubmit = New System.Windows.Forms.GroupBox()
        Me.lblTechnology = New System.Windows.Forms.Label()
        Me.cboTechnology = New System.Windows.Forms.ComboBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.lblActivationEmail = New System.Windows.Forms.Label()
        Me.txtActivationEmail = New System.Windows.Forms.TextBox()
        Me.lblRedirect = New System.Windows.Forms.Label()
        Me.txtRedirect = New System.Windows.Forms.TextBox()
        Me.lblAction = New System.Windows.Forms.Label()
        Me.txtAction = New System.Windows.Forms.TextBox()
        Me.GroupElement.SuspendLayout()
        Me.GroupColors.SuspendLayout()
        Me.GroupSubmit.SuspendLayout()
        CType(Me.numValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblFormType
        '
        resources.ApplyResources(Me.lblFormType, "lblFormType")
        Me.lblFormType.Name = "lblFormType"
        '
        'FormTypeList
        '
        Me.FormTypeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.FormTypeList, "FormTypeList")
        Me.FormTypeList.Name = "FormTypeList"
        '
        'ElementsListbox
        '
        Me.ElementsListbox.IntegralHeight = False
        resources.ApplyResources(Me.ElementsListbox, "ElementsListbox")
        Me.ElementsListbox.Name = "ElementsListbox"
        '
        'UpButton
        '
        resources.ApplyResources(Me.UpButton, "UpButton")
        Me.UpButton.Name = "UpButton"
        '
        'DownButton
        '
        resources.ApplyResources(Me.DownButton, "DownButton")
        Me.DownButton.Name = "DownButton"
        '
        'DeleteButton
        '
        resources.ApplyResources(Me.DeleteButton, "DeleteButton")
        Me.DeleteButton.Name = "DeleteButton"
        '
        'ElementTypeComboBox
        '
        Me.ElementTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.ElementTypeComboBox, "ElementTypeComboBox")
        Me.ElementTypeComboBox.Name = "ElementTypeComboBox"
        '
        'AddButton
        '
        resources.ApplyResources(Me.AddButton, "AddButton")
        Me.AddButton.Name = "AddButton"
        '
        'GroupElement
        '
        resources.ApplyResources(Me.GroupElement, "GroupElement")
        Me.GroupElement.Name = "GroupElement"
        Me.GroupElement.Controls.Add(Me.cboValidation)
        Me.GroupElement.Controls.Add(Me.lblValidation)
        Me.GroupElement.Controls.Add(Me.numMax)
        Me.GroupElement.Controls.Add(Me.lblMax)
        Me.GroupElement.Controls.Add(Me.numMin)
        Me.GroupElement.Controls.Add(Me.lblMin)
        Me.GroupElement.Controls.Add(Me.chkMultiline)
        Me.GroupElement.Controls.Add(Me.numValue)
        Me.GroupElement.Controls.Add(Me.lstDefaults)
        Me.GroupElement.Controls.Add(Me.cboDefault)
        Me.GroupElement.Controls.Add(Me.lblDefault)
        Me.GroupElement.Controls.Add(Me.PolicyPageButton)
        Me.GroupElement.Controls.Add(Me.txtPolicyPage)
        Me.GroupElement.Controls.Add(Me.lblPolicyPage)
        Me.GroupElement.Controls.Add(Me.txtPolicyTitle)
        Me.GroupElement.Controls.Add(Me.lblPolicyTitle)
        Me.GroupElement.Controls.Add(Me.txtChoices)
        Me.GroupElement.Controls.Add(Me.lblChoices)
        Me.GroupElement.Controls.Add(Me.txtCaption)
        Me.GroupElement.Controls.Add(Me.lblCaption)
        Me.GroupElement.Controls.Add(Me.txtName)
        Me.GroupElement.Controls.Add(Me.lblName)
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        '
        'lblCaption
        '
        resources.ApplyResources(Me.lblCaption, "lblCaption")
        Me.lblCaption.Name = "lblCaption"
        '
        'txtCaption
        '
        resources.ApplyResources(Me.txtCaption, "txtCaption")
        Me.txtCaption.Name = "txtCaption"
        '
        'lblChoices
        '
        resources.ApplyResources(Me.lblChoices, "lblChoices")
        Me.lblChoices.Name = "lblChoices"
        '
        'txtChoices
        '
        Me.txtChoices.Multiline = True
        Me.txtChoices.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtChoices.AcceptsReturn = True
        resources.ApplyResources(Me.txtChoices, "txtChoices")
        Me.txtChoices.Name = "txtChoices"
        '
        'lblPolicyTitle
        '
        resources.ApplyResources(Me.lblPolicyTitle, "lblPolicyTitle")
        Me.lblPolicyTitle.Name = "lblPolicyTitle"
        '
        'txtPolicyTitle
        '
        resources.ApplyResources(Me.txtPolicyTitle, "txtPolicyTitle")
        Me.txtPolicyTitle.Name = "txtPolicyTitle"
        '
        'lblPolicyPage
        '
        resources.ApplyResources(Me.lblPolicyPage, "lblPolicyPage")
        Me.lblPolicyPage.Name = "lblPolicyPage"
        '
        'txtPolicyPage
        '
        resources.ApplyResources(Me.txtPolicyPage, "txtPolicyPage")
        Me.txtPolicyPage.Name = "txtPolicyPage"
        '
        'PolicyPageButton
        '
        resources.ApplyResources(Me.PolicyPageButton, "PolicyPageButton")
        Me.PolicyPageButton.Name = "PolicyPageButton"
        '
        'lblDefault
        '
        resources.ApplyResources(Me.lblDefault, "lblDefault")
        Me.lblDefault.Name = "lblDefault"
        '
        'cboDefault
        '
        resources.ApplyResources(Me.cboDefault, "cboDefault")
        Me.cboDefault.Name = "cboDefault"
        '
        'lstDefaults
        '
        Me.lstDefaults.CheckOnClick = True
        Me.lstDefaults.IntegralHeight = False
        resources.ApplyResources(Me.lstDefaults, "lstDefaults")
        Me.lstDefaults.Name = "lstDefaults"
        '
        'numValue
        '
        Me.numValue.Minimum = New Decimal(-100000)
        Me.numValue.Maximum = New Decimal(100000)
        resources.ApplyResources(Me.numValue, "numValue")
        Me.numValue.Name = "numValue"
        '
        'chkMultiline
        '
        resources.ApplyResources(Me.chkMultiline, "chkMultiline")
        Me.chkMultiline.Name = "chkMultiline"
        '
        'lblMin
        '
        resources.ApplyResources(Me.lblMin, "lblMin")
        Me.lblMin.Name = "lblMin"
        '
        'numMin
        '
        Me.numMin.Minimum = New Decimal(-100000)
        Me.numMin.Maximum = New Decimal(100000)
        resources.ApplyResources(Me.numMin, "numMin")
        Me.numMin.Name = "numMin"
        '
        'lblMax
        '
        resources.ApplyResources(Me.lblMax, "lblMax")
        Me.lblMax.Name = "lblMax"
        '
        'numMax
        '
        Me.numMax.Minimum = New Decimal(-100000)
        Me.numMax.Maximum = New Decimal(100000)
        resources.ApplyResources(Me.numMax, "numMax")
        Me.numMax.Name = "numMax"
        '
        'lblValidation
        '
        resources.ApplyResources(Me.lblValidation, "lblValidation")
        Me.lblValidation.Name = "lblValidation"
        '
        'cboValidation
        '
        Me.cboValidation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboValidation, "cboValidation")
        Me.cboValidation.Name = "cboValidation"
        '
        'GroupColors
        '
        resources.ApplyResources(Me.GroupColors, "GroupColors")
        Me.GroupColors.Name = "GroupColors"
        Me.GroupColors.Controls.Add(Me.BackgroundColorCombo)
        Me.GroupColors.Controls.Add(Me.SubmitFontColorCombo)
        Me.GroupColors.Controls.Add(Me.FontColorCombo)
        Me.GroupColors.Controls.Add(Me.FormColorCombo)
        '
        'FormColorCombo
        '
        Me.FormColorCombo.HideTrans = True
        resources.ApplyResources(Me.FormColorCombo, "FormColorCombo")
        Me.FormColorCombo.Name = "FormColorCombo"
        '
        'FontColorCombo
        '
        Me.FontColorCombo.HideTrans = True
        resources.ApplyResources(Me.FontColorCombo, "FontColorCombo")
        Me.FontColorCombo.Name = "FontColorCombo"
        '
        'SubmitFontColorCombo
        '
        Me.SubmitFontColorCombo.HideTrans = True
        resources.ApplyResources(Me.SubmitFontColorCombo, "SubmitFontColorCombo")
        Me.SubmitFontColorCombo.Name = "SubmitFontColorCombo"
        '
        'BackgroundColorCombo
        '
        Me.BackgroundColorCombo.HideTrans = False
        resources.ApplyResources(Me.BackgroundColorCombo, "BackgroundColorCombo")
        Me.BackgroundColorCombo.Name = "BackgroundColorCombo"
        '
        'GroupSubmit
        '
        resources.ApplyResources(Me.GroupSubmit, "GroupSubmit")
        Me.GroupSubmit.Name = "GroupSubmit"
        Me.GroupSubmit.Controls.Add(Me.txtAction)
        Me.GroupSubmit.Controls.Add(Me.lblAction)
        Me.GroupSubmit.Controls.Add(Me.txtRedirect)
        Me.GroupSubmit.Controls.Add(Me.lblRedirect)
        Me.GroupSubmit.Controls.Add(Me.txtActivationEmail)
        Me.GroupSubmit.Controls.Add(Me.lblActivationEmail)
        Me.GroupSubmit.Controls.Add(Me.txtSubject)
        Me.GroupSubmit.Controls.Add(Me.lblSubject)
        Me.GroupSubmit.Controls.Add(Me.txtTo)
        Me.GroupSubmit.Controls.Add(Me.lblTo)
        Me.GroupSubmit.Controls.Add(Me.cboTechnology)
        Me.GroupSubmit.Controls.Add(Me.lblTechnology)
        '
        'lblTechnology
        '
        resources.ApplyResources(Me.lblTechnology, "lblTechnology")
        Me.lblTechnology.Name = "lblTechnology"
        '
        'cboTechnology
        '
        Me.cboTechnology.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cboTechnology, "cboTechnology")
        Me.cboTechnology.Name = "cboTechnology"
        '
        'lblTo
        '
        resources.ApplyResources(Me.lblTo, "lblTo")
        Me.lblTo.Name = "lblTo"
        '
        'txtTo
        '
        resources.ApplyResources(Me.txtTo, "txtTo")
        Me.txtTo.Name = "txtTo"
        '
        'lblSubject
        '
        resources.ApplyResources(Me.lblSubject, "lblSubject")
        Me.lblSubject.Name = "lblSubject"
        '
        'txtSubject
        '
        resources.ApplyResources(Me.txtSubject, "txtSubject")
        Me.txtSubject.Name = "txtSubject"
        '
        'lblActivationEmail
        '
        resources.ApplyResources(Me.lblActivationEmail, "lblActivationEmail")
        Me.lblActivationEmail.Name = "lblActivationEmail"
        '
        'txtActivationEmail
        '
        resources.ApplyResources(Me.txtActivationEmail, "txtActivationEmail")
        Me.txtActivationEmail.Name = "txtActivationEmail"
        '
        'lblRedirect
        '
        resources.ApplyResources(Me.lblRedirect, "lblRedirect")
        Me.lblRedirect.Name = "lblRedirect"
        '
        'txtRedirect
        '
        resources.ApplyResources(Me.txtRedirect, "txtRedirect")
        Me.txtRedirect.Name = "txtRedirect"
        '
        'lblAction
        '
        resources.ApplyResources(Me.lblAction, "lblAction")
        Me.lblAction.Name = "lblAction"
        '
        'txtAction
        '
        Me.txtAction.Multiline = True
        Me.txtAction.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        resources.ApplyResources(Me.txtAction, "txtAction")
        Me.txtAction.Name = "txtAction"
        '
        'TabLMFormW
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(Me.GroupSubmit)
        Me.Controls.Add(Me.GroupColors)
        Me.Controls.Add(Me.GroupElement)
        Me.Controls.Add(Me.AddButton)
        Me.Controls.Add(Me.ElementTypeComboBox)
        Me.Controls.Add(Me.DeleteButton)
        Me.Controls.Add(Me.DownButton)
        Me.Controls.Add(Me.UpButton)
        Me.Controls.Add(Me.ElementsListbox)
        Me.Controls.Add(Me.FormTypeList)
        Me.Controls.Add(Me.lblFormType)
        Me.Name = "TabLMFormW"
        CType(Me.numValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupElement.ResumeLayout(False)
        Me.GroupElement.PerformLayout()
        Me.GroupColors.ResumeLayout(False)
        Me.GroupColors.PerformLayout()
        Me.GroupSubmit.ResumeLayout(False)
        Me.GroupSubmit.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblFormType As System.Windows.Forms.Label
    Friend WithEvents FormTypeList As System.Windows.Forms.ComboBox
    Friend WithEvents ElementsListbox As System.Windows.Forms.ListBox
    Friend WithEvents UpButton As System.Windows.Forms.Button
    Friend WithEvents DownButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents ElementTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents GroupElement As System.Windows.Forms.GroupBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblCaption As System.Windows.Forms.Label
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents lblChoices As System.Windows.Forms.Label
    Friend WithEvents txtChoices As System.Windows.Forms.TextBox
    Friend WithEvents lblPolicyTitle As System.Windows.Forms.Label
    Friend WithEvents txtPolicyTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblPolicyPage As System.Windows.Forms.Label
    Friend WithEvents txtPolicyPage As System.Windows.Forms.TextBox
    Friend WithEvents PolicyPageButton As System.Windows.Forms.Button
    Friend WithEvents lblDefault As System.Windows.Forms.Label
    Friend WithEvents cboDefault As System.Windows.Forms.ComboBox
    Friend WithEvents lstDefaults As System.Windows.Forms.CheckedListBox
    Friend WithEvents numValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkMultiline As System.Windows.Forms.CheckBox
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents numMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents numMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblValidation As System.Windows.Forms.Label
    Friend WithEvents cboValidation As System.Windows.Forms.ComboBox
    Friend WithEvents GroupColors As System.Windows.Forms.GroupBox
    Friend WithEvents FormColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents FontColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents SubmitFontColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents BackgroundColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents GroupSubmit As System.Windows.Forms.GroupBox
    Friend WithEvents lblTechnology As System.Windows.Forms.Label
    Friend WithEvents cboTechnology As System.Windows.Forms.ComboBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents lblActivationEmail As System.Windows.Forms.Label
    Friend WithEvents txtActivationEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblRedirect As System.Windows.Forms.Label
    Friend WithEvents txtRedirect As System.Windows.Forms.TextBox
    Friend WithEvents lblAction As System.Windows.Forms.Label
    Friend WithEvents txtAction As System.Windows.Forms.TextBox

End Class
