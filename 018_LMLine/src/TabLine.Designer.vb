<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabLine
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabLine))
        Me.PanelSetting = New System.Windows.Forms.Panel()
        Me.txtThickness = New System.Windows.Forms.NumericUpDown()
        Me.PanelShadowSettings = New System.Windows.Forms.Panel()
        Me.UcLibShadowColor = New LanneTec.UCLibColorCombo()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtLightAngle = New System.Windows.Forms.TextBox()
        Me.txtElevation = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtShadowBlur = New System.Windows.Forms.TextBox()
        Me.CheckBoxEnableShadow = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbEndCap = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.UcLibGradientColor2 = New LanneTec.UCLibColorCombo()
        Me.cbStartCap = New System.Windows.Forms.ComboBox()
        Me.UcLibGradientColor1 = New LanneTec.UCLibColorCombo()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbDashCap = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbDashStyle = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelName = New System.Windows.Forms.Panel()
        Me.UcManageNameAndAlt1 = New LanneTec.UCManageNameAndAlt()
        Me.PanelSetting.SuspendLayout()
        CType(Me.txtThickness, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelShadowSettings.SuspendLayout()
        Me.PanelName.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelSetting
        '
        resources.ApplyResources(Me.PanelSetting, "PanelSetting")
        Me.PanelSetting.Controls.Add(Me.txtThickness)
        Me.PanelSetting.Controls.Add(Me.PanelShadowSettings)
        Me.PanelSetting.Controls.Add(Me.CheckBoxEnableShadow)
        Me.PanelSetting.Controls.Add(Me.Label10)
        Me.PanelSetting.Controls.Add(Me.Label9)
        Me.PanelSetting.Controls.Add(Me.cbEndCap)
        Me.PanelSetting.Controls.Add(Me.Label8)
        Me.PanelSetting.Controls.Add(Me.UcLibGradientColor2)
        Me.PanelSetting.Controls.Add(Me.cbStartCap)
        Me.PanelSetting.Controls.Add(Me.UcLibGradientColor1)
        Me.PanelSetting.Controls.Add(Me.Label3)
        Me.PanelSetting.Controls.Add(Me.cbDashCap)
        Me.PanelSetting.Controls.Add(Me.Label2)
        Me.PanelSetting.Controls.Add(Me.Label20)
        Me.PanelSetting.Controls.Add(Me.Label7)
        Me.PanelSetting.Controls.Add(Me.cbDashStyle)
        Me.PanelSetting.Controls.Add(Me.Label1)
        Me.PanelSetting.Name = "PanelSetting"
        Me.ToolTip1.SetToolTip(Me.PanelSetting, resources.GetString("PanelSetting.ToolTip"))
        '
        'txtThickness
        '
        resources.ApplyResources(Me.txtThickness, "txtThickness")
        Me.txtThickness.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.txtThickness.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtThickness.Name = "txtThickness"
        Me.ToolTip1.SetToolTip(Me.txtThickness, resources.GetString("txtThickness.ToolTip"))
        Me.txtThickness.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'PanelShadowSettings
        '
        resources.ApplyResources(Me.PanelShadowSettings, "PanelShadowSettings")
        Me.PanelShadowSettings.Controls.Add(Me.UcLibShadowColor)
        Me.PanelShadowSettings.Controls.Add(Me.Label5)
        Me.PanelShadowSettings.Controls.Add(Me.Label4)
        Me.PanelShadowSettings.Controls.Add(Me.txtLightAngle)
        Me.PanelShadowSettings.Controls.Add(Me.txtElevation)
        Me.PanelShadowSettings.Controls.Add(Me.Label6)
        Me.PanelShadowSettings.Controls.Add(Me.txtShadowBlur)
        Me.PanelShadowSettings.Name = "PanelShadowSettings"
        Me.ToolTip1.SetToolTip(Me.PanelShadowSettings, resources.GetString("PanelShadowSettings.ToolTip"))
        '
        'UcLibShadowColor
        '
        resources.ApplyResources(Me.UcLibShadowColor, "UcLibShadowColor")
        Me.UcLibShadowColor.CheckBoxTrans = False
        Me.UcLibShadowColor.ComboOffsetX = 64
        Me.UcLibShadowColor.Couleur = "GlobalColor1"
        Me.UcLibShadowColor.HideTrans = False
        Me.UcLibShadowColor.LabelOffsetX = 0
        Me.UcLibShadowColor.Name = "UcLibShadowColor"
        Me.UcLibShadowColor.NoPalette = False
        Me.ToolTip1.SetToolTip(Me.UcLibShadowColor, resources.GetString("UcLibShadowColor.ToolTip"))
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        Me.ToolTip1.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.ToolTip1.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'txtLightAngle
        '
        resources.ApplyResources(Me.txtLightAngle, "txtLightAngle")
        Me.txtLightAngle.Name = "txtLightAngle"
        Me.ToolTip1.SetToolTip(Me.txtLightAngle, resources.GetString("txtLightAngle.ToolTip"))
        '
        'txtElevation
        '
        resources.ApplyResources(Me.txtElevation, "txtElevation")
        Me.txtElevation.Name = "txtElevation"
        Me.ToolTip1.SetToolTip(Me.txtElevation, resources.GetString("txtElevation.ToolTip"))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.ToolTip1.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        '
        'txtShadowBlur
        '
        resources.ApplyResources(Me.txtShadowBlur, "txtShadowBlur")
        Me.txtShadowBlur.Name = "txtShadowBlur"
        Me.ToolTip1.SetToolTip(Me.txtShadowBlur, resources.GetString("txtShadowBlur.ToolTip"))
        '
        'CheckBoxEnableShadow
        '
        resources.ApplyResources(Me.CheckBoxEnableShadow, "CheckBoxEnableShadow")
        Me.CheckBoxEnableShadow.Name = "CheckBoxEnableShadow"
        Me.ToolTip1.SetToolTip(Me.CheckBoxEnableShadow, resources.GetString("CheckBoxEnableShadow.ToolTip"))
        Me.CheckBoxEnableShadow.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        Me.ToolTip1.SetToolTip(Me.Label10, resources.GetString("Label10.ToolTip"))
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        Me.ToolTip1.SetToolTip(Me.Label9, resources.GetString("Label9.ToolTip"))
        '
        'cbEndCap
        '
        resources.ApplyResources(Me.cbEndCap, "cbEndCap")
        Me.cbEndCap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEndCap.FormattingEnabled = True
        Me.cbEndCap.Items.AddRange(New Object() {resources.GetString("cbEndCap.Items"), resources.GetString("cbEndCap.Items1"), resources.GetString("cbEndCap.Items2"), resources.GetString("cbEndCap.Items3"), resources.GetString("cbEndCap.Items4"), resources.GetString("cbEndCap.Items5"), resources.GetString("cbEndCap.Items6"), resources.GetString("cbEndCap.Items7"), resources.GetString("cbEndCap.Items8")})
        Me.cbEndCap.Name = "cbEndCap"
        Me.ToolTip1.SetToolTip(Me.cbEndCap, resources.GetString("cbEndCap.ToolTip"))
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        Me.ToolTip1.SetToolTip(Me.Label8, resources.GetString("Label8.ToolTip"))
        '
        'UcLibGradientColor2
        '
        resources.ApplyResources(Me.UcLibGradientColor2, "UcLibGradientColor2")
        Me.UcLibGradientColor2.CheckBoxTrans = False
        Me.UcLibGradientColor2.ComboOffsetX = 64
        Me.UcLibGradientColor2.Couleur = "GlobalColor1"
        Me.UcLibGradientColor2.HideTrans = False
        Me.UcLibGradientColor2.LabelOffsetX = 0
        Me.UcLibGradientColor2.Name = "UcLibGradientColor2"
        Me.UcLibGradientColor2.NoPalette = False
        Me.ToolTip1.SetToolTip(Me.UcLibGradientColor2, resources.GetString("UcLibGradientColor2.ToolTip"))
        '
        'cbStartCap
        '
        resources.ApplyResources(Me.cbStartCap, "cbStartCap")
        Me.cbStartCap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStartCap.FormattingEnabled = True
        Me.cbStartCap.Items.AddRange(New Object() {resources.GetString("cbStartCap.Items"), resources.GetString("cbStartCap.Items1"), resources.GetString("cbStartCap.Items2"), resources.GetString("cbStartCap.Items3"), resources.GetString("cbStartCap.Items4"), resources.GetString("cbStartCap.Items5"), resources.GetString("cbStartCap.Items6"), resources.GetString("cbStartCap.Items7"), resources.GetString("cbStartCap.Items8")})
        Me.cbStartCap.Name = "cbStartCap"
        Me.ToolTip1.SetToolTip(Me.cbStartCap, resources.GetString("cbStartCap.ToolTip"))
        '
        'UcLibGradientColor1
        '
        resources.ApplyResources(Me.UcLibGradientColor1, "UcLibGradientColor1")
        Me.UcLibGradientColor1.CheckBoxTrans = False
        Me.UcLibGradientColor1.ComboOffsetX = 64
        Me.UcLibGradientColor1.Couleur = "GlobalColor1"
        Me.UcLibGradientColor1.HideTrans = False
        Me.UcLibGradientColor1.LabelOffsetX = 0
        Me.UcLibGradientColor1.Name = "UcLibGradientColor1"
        Me.UcLibGradientColor1.NoPalette = False
        Me.ToolTip1.SetToolTip(Me.UcLibGradientColor1, resources.GetString("UcLibGradientColor1.ToolTip"))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.ToolTip1.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'cbDashCap
        '
        resources.ApplyResources(Me.cbDashCap, "cbDashCap")
        Me.cbDashCap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDashCap.FormattingEnabled = True
        Me.cbDashCap.Items.AddRange(New Object() {resources.GetString("cbDashCap.Items"), resources.GetString("cbDashCap.Items1"), resources.GetString("cbDashCap.Items2")})
        Me.cbDashCap.Name = "cbDashCap"
        Me.ToolTip1.SetToolTip(Me.cbDashCap, resources.GetString("cbDashCap.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        Me.ToolTip1.SetToolTip(Me.Label20, resources.GetString("Label20.ToolTip"))
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        Me.ToolTip1.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        '
        'cbDashStyle
        '
        resources.ApplyResources(Me.cbDashStyle, "cbDashStyle")
        Me.cbDashStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDashStyle.FormattingEnabled = True
        Me.cbDashStyle.Items.AddRange(New Object() {resources.GetString("cbDashStyle.Items"), resources.GetString("cbDashStyle.Items1"), resources.GetString("cbDashStyle.Items2"), resources.GetString("cbDashStyle.Items3"), resources.GetString("cbDashStyle.Items4")})
        Me.cbDashStyle.Name = "cbDashStyle"
        Me.ToolTip1.SetToolTip(Me.cbDashStyle, resources.GetString("cbDashStyle.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        Me.ImageUtilList.Images.SetKeyName(2, "")
        Me.ImageUtilList.Images.SetKeyName(3, "")
        Me.ImageUtilList.Images.SetKeyName(4, "")
        Me.ImageUtilList.Images.SetKeyName(5, "")
        '
        'PanelName
        '
        resources.ApplyResources(Me.PanelName, "PanelName")
        Me.PanelName.Controls.Add(Me.UcManageNameAndAlt1)
        Me.PanelName.Name = "PanelName"
        Me.ToolTip1.SetToolTip(Me.PanelName, resources.GetString("PanelName.ToolTip"))
        '
        'UcManageNameAndAlt1
        '
        resources.ApplyResources(Me.UcManageNameAndAlt1, "UcManageNameAndAlt1")
        Me.UcManageNameAndAlt1.Name = "UcManageNameAndAlt1"
        Me.ToolTip1.SetToolTip(Me.UcManageNameAndAlt1, resources.GetString("UcManageNameAndAlt1.ToolTip"))
        '
        'TabLine
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelSetting)
        Me.Controls.Add(Me.PanelName)
        Me.Name = "TabLine"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.PanelSetting.ResumeLayout(False)
        Me.PanelSetting.PerformLayout()
        CType(Me.txtThickness, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelShadowSettings.ResumeLayout(False)
        Me.PanelShadowSettings.PerformLayout()
        Me.PanelName.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelName As System.Windows.Forms.Panel
    Friend WithEvents UcManageNameAndAlt1 As LanneTec.UCManageNameAndAlt
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxEnableShadow As System.Windows.Forms.CheckBox
    Friend WithEvents PanelShadowSettings As System.Windows.Forms.Panel
    Friend WithEvents txtThickness As System.Windows.Forms.NumericUpDown
    Friend WithEvents PanelSetting As System.Windows.Forms.Panel
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbDashStyle As System.Windows.Forms.ComboBox
    Public WithEvents UcLibShadowColor As LanneTec.UCLibColorCombo
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtShadowBlur As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtElevation As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtLightAngle As System.Windows.Forms.TextBox
    Public WithEvents UcLibGradientColor2 As LanneTec.UCLibColorCombo
    Public WithEvents UcLibGradientColor1 As LanneTec.UCLibColorCombo
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cbEndCap As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbStartCap As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbDashCap As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
