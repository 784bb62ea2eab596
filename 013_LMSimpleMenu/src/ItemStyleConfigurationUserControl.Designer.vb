<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemStyleConfigurationUserControl
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ItemStyleConfigurationUserControl))
        Me.TextStyleGroupBox = New System.Windows.Forms.GroupBox()
        Me.TextAlignTextPosition = New LMUtilRes11.LMTextPos()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.FontBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BackgroundGroupBox = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ColorCombo = New LanneTec.UCLibColorCombo()
        Me.GradientColorCombo = New LanneTec.UCLibColorCombo()
        Me.GradientComboBox = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.HoverColorCombo = New LanneTec.UCLibColorCombo()
        Me.HoverGradientComboBox = New System.Windows.Forms.ComboBox()
        Me.HoverGradientColorCombo = New LanneTec.UCLibColorCombo()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.HoverFontButton = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LayoutGroupBox = New System.Windows.Forms.GroupBox()
        Me.SpacingNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ShowCaretCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.CornerGroupBox = New System.Windows.Forms.GroupBox()
        Me.BorderRadiusNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.BorderRadiusStyleComboBox = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BorderGroupBox = New System.Windows.Forms.GroupBox()
        Me.BorderThicknessNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.BorderColorCombo = New LanneTec.UCLibColorCombo()
        Me.BorderStyleCombo = New System.Windows.Forms.ComboBox()
        Me.BorderSyleLabel = New System.Windows.Forms.Label()
        Me.BorderThicknessLabel = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.NormalTabPage = New System.Windows.Forms.TabPage()
        Me.HoverTabPage = New System.Windows.Forms.TabPage()
        Me.TextStyleGroupBox.SuspendLayout()
        Me.BackgroundGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.LayoutGroupBox.SuspendLayout()
        CType(Me.SpacingNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CornerGroupBox.SuspendLayout()
        CType(Me.BorderRadiusNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BorderGroupBox.SuspendLayout()
        CType(Me.BorderThicknessNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.NormalTabPage.SuspendLayout()
        Me.HoverTabPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextStyleGroupBox
        '
        resources.ApplyResources(Me.TextStyleGroupBox, "TextStyleGroupBox")
        Me.TextStyleGroupBox.Controls.Add(Me.TextAlignTextPosition)
        Me.TextStyleGroupBox.Controls.Add(Me.Label51)
        Me.TextStyleGroupBox.Controls.Add(Me.FontBtn)
        Me.TextStyleGroupBox.Controls.Add(Me.Label1)
        Me.TextStyleGroupBox.Name = "TextStyleGroupBox"
        Me.TextStyleGroupBox.TabStop = False
        '
        'TextAlignTextPosition
        '
        resources.ApplyResources(Me.TextAlignTextPosition, "TextAlignTextPosition")
        Me.TextAlignTextPosition.Name = "TextAlignTextPosition"
        Me.TextAlignTextPosition.Position = 0
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'FontBtn
        '
        resources.ApplyResources(Me.FontBtn, "FontBtn")
        Me.FontBtn.Name = "FontBtn"
        Me.FontBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'BackgroundGroupBox
        '
        resources.ApplyResources(Me.BackgroundGroupBox, "BackgroundGroupBox")
        Me.BackgroundGroupBox.Controls.Add(Me.Label2)
        Me.BackgroundGroupBox.Controls.Add(Me.ColorCombo)
        Me.BackgroundGroupBox.Controls.Add(Me.GradientColorCombo)
        Me.BackgroundGroupBox.Controls.Add(Me.GradientComboBox)
        Me.BackgroundGroupBox.Name = "BackgroundGroupBox"
        Me.BackgroundGroupBox.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ColorCombo
        '
        resources.ApplyResources(Me.ColorCombo, "ColorCombo")
        Me.ColorCombo.CheckBoxTrans = False
        Me.ColorCombo.ComboOffsetX = 70
        Me.ColorCombo.Couleur = "GlobalColor1"
        Me.ColorCombo.HideTrans = False
        Me.ColorCombo.LabelOffsetX = 0
        Me.ColorCombo.Name = "ColorCombo"
        Me.ColorCombo.NoPalette = False
        '
        'GradientColorCombo
        '
        resources.ApplyResources(Me.GradientColorCombo, "GradientColorCombo")
        Me.GradientColorCombo.CheckBoxTrans = False
        Me.GradientColorCombo.ComboOffsetX = 70
        Me.GradientColorCombo.Couleur = "GlobalColor1"
        Me.GradientColorCombo.HideTrans = False
        Me.GradientColorCombo.LabelOffsetX = 0
        Me.GradientColorCombo.Name = "GradientColorCombo"
        Me.GradientColorCombo.NoPalette = False
        '
        'GradientComboBox
        '
        resources.ApplyResources(Me.GradientComboBox, "GradientComboBox")
        Me.GradientComboBox.FormattingEnabled = True
        Me.GradientComboBox.Name = "GradientComboBox"
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.HoverColorCombo)
        Me.GroupBox1.Controls.Add(Me.HoverGradientComboBox)
        Me.GroupBox1.Controls.Add(Me.HoverGradientColorCombo)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'HoverColorCombo
        '
        resources.ApplyResources(Me.HoverColorCombo, "HoverColorCombo")
        Me.HoverColorCombo.CheckBoxTrans = False
        Me.HoverColorCombo.ComboOffsetX = 70
        Me.HoverColorCombo.Couleur = "GlobalColor1"
        Me.HoverColorCombo.HideTrans = False
        Me.HoverColorCombo.LabelOffsetX = 0
        Me.HoverColorCombo.Name = "HoverColorCombo"
        Me.HoverColorCombo.NoPalette = False
        '
        'HoverGradientComboBox
        '
        resources.ApplyResources(Me.HoverGradientComboBox, "HoverGradientComboBox")
        Me.HoverGradientComboBox.FormattingEnabled = True
        Me.HoverGradientComboBox.Name = "HoverGradientComboBox"
        '
        'HoverGradientColorCombo
        '
        resources.ApplyResources(Me.HoverGradientColorCombo, "HoverGradientColorCombo")
        Me.HoverGradientColorCombo.CheckBoxTrans = False
        Me.HoverGradientColorCombo.ComboOffsetX = 70
        Me.HoverGradientColorCombo.Couleur = "GlobalColor1"
        Me.HoverGradientColorCombo.HideTrans = False
        Me.HoverGradientColorCombo.LabelOffsetX = 0
        Me.HoverGradientColorCombo.Name = "HoverGradientColorCombo"
        Me.HoverGradientColorCombo.NoPalette = False
        '
        'GroupBox2
        '
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Controls.Add(Me.HoverFontButton)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'HoverFontButton
        '
        resources.ApplyResources(Me.HoverFontButton, "HoverFontButton")
        Me.HoverFontButton.Name = "HoverFontButton"
        Me.HoverFontButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'LayoutGroupBox
        '
        resources.ApplyResources(Me.LayoutGroupBox, "LayoutGroupBox")
        Me.LayoutGroupBox.Controls.Add(Me.SpacingNumericUpDown)
        Me.LayoutGroupBox.Controls.Add(Me.ShowCaretCheckBox)
        Me.LayoutGroupBox.Controls.Add(Me.Label8)
        Me.LayoutGroupBox.Name = "LayoutGroupBox"
        Me.LayoutGroupBox.TabStop = False
        '
        'SpacingNumericUpDown
        '
        resources.ApplyResources(Me.SpacingNumericUpDown, "SpacingNumericUpDown")
        Me.SpacingNumericUpDown.Name = "SpacingNumericUpDown"
        '
        'ShowCaretCheckBox
        '
        resources.ApplyResources(Me.ShowCaretCheckBox, "ShowCaretCheckBox")
        Me.ShowCaretCheckBox.Name = "ShowCaretCheckBox"
        Me.ShowCaretCheckBox.UseVisualStyleBackColor = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'CornerGroupBox
        '
        resources.ApplyResources(Me.CornerGroupBox, "CornerGroupBox")
        Me.CornerGroupBox.Controls.Add(Me.BorderRadiusNumericUpDown)
        Me.CornerGroupBox.Controls.Add(Me.BorderRadiusStyleComboBox)
        Me.CornerGroupBox.Controls.Add(Me.Label18)
        Me.CornerGroupBox.Controls.Add(Me.Label6)
        Me.CornerGroupBox.Name = "CornerGroupBox"
        Me.CornerGroupBox.TabStop = False
        '
        'BorderRadiusNumericUpDown
        '
        resources.ApplyResources(Me.BorderRadiusNumericUpDown, "BorderRadiusNumericUpDown")
        Me.BorderRadiusNumericUpDown.Name = "BorderRadiusNumericUpDown"
        '
        'BorderRadiusStyleComboBox
        '
        resources.ApplyResources(Me.BorderRadiusStyleComboBox, "BorderRadiusStyleComboBox")
        Me.BorderRadiusStyleComboBox.FormattingEnabled = True
        Me.BorderRadiusStyleComboBox.Name = "BorderRadiusStyleComboBox"
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'BorderGroupBox
        '
        resources.ApplyResources(Me.BorderGroupBox, "BorderGroupBox")
        Me.BorderGroupBox.Controls.Add(Me.BorderThicknessNumericUpDown)
        Me.BorderGroupBox.Controls.Add(Me.BorderColorCombo)
        Me.BorderGroupBox.Controls.Add(Me.BorderStyleCombo)
        Me.BorderGroupBox.Controls.Add(Me.BorderSyleLabel)
        Me.BorderGroupBox.Controls.Add(Me.BorderThicknessLabel)
        Me.BorderGroupBox.Name = "BorderGroupBox"
        Me.BorderGroupBox.TabStop = False
        '
        'BorderThicknessNumericUpDown
        '
        resources.ApplyResources(Me.BorderThicknessNumericUpDown, "BorderThicknessNumericUpDown")
        Me.BorderThicknessNumericUpDown.Name = "BorderThicknessNumericUpDown"
        '
        'BorderColorCombo
        '
        resources.ApplyResources(Me.BorderColorCombo, "BorderColorCombo")
        Me.BorderColorCombo.CheckBoxTrans = False
        Me.BorderColorCombo.ComboOffsetX = 70
        Me.BorderColorCombo.Couleur = "GlobalColor1"
        Me.BorderColorCombo.HideTrans = False
        Me.BorderColorCombo.LabelOffsetX = 0
        Me.BorderColorCombo.Name = "BorderColorCombo"
        Me.BorderColorCombo.NoPalette = False
        '
        'BorderStyleCombo
        '
        resources.ApplyResources(Me.BorderStyleCombo, "BorderStyleCombo")
        Me.BorderStyleCombo.FormattingEnabled = True
        Me.BorderStyleCombo.Name = "BorderStyleCombo"
        '
        'BorderSyleLabel
        '
        resources.ApplyResources(Me.BorderSyleLabel, "BorderSyleLabel")
        Me.BorderSyleLabel.Name = "BorderSyleLabel"
        '
        'BorderThicknessLabel
        '
        resources.ApplyResources(Me.BorderThicknessLabel, "BorderThicknessLabel")
        Me.BorderThicknessLabel.Name = "BorderThicknessLabel"
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.NormalTabPage)
        Me.TabControl1.Controls.Add(Me.HoverTabPage)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'NormalTabPage
        '
        resources.ApplyResources(Me.NormalTabPage, "NormalTabPage")
        Me.NormalTabPage.Controls.Add(Me.TextStyleGroupBox)
        Me.NormalTabPage.Controls.Add(Me.BackgroundGroupBox)
        Me.NormalTabPage.Name = "NormalTabPage"
        Me.NormalTabPage.UseVisualStyleBackColor = True
        '
        'HoverTabPage
        '
        resources.ApplyResources(Me.HoverTabPage, "HoverTabPage")
        Me.HoverTabPage.Controls.Add(Me.GroupBox1)
        Me.HoverTabPage.Controls.Add(Me.GroupBox2)
        Me.HoverTabPage.Name = "HoverTabPage"
        Me.HoverTabPage.UseVisualStyleBackColor = True
        '
        'ItemStyleConfigurationUserControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.LayoutGroupBox)
        Me.Controls.Add(Me.BorderGroupBox)
        Me.Controls.Add(Me.CornerGroupBox)
        Me.Name = "ItemStyleConfigurationUserControl"
        Me.TextStyleGroupBox.ResumeLayout(False)
        Me.BackgroundGroupBox.ResumeLayout(False)
        Me.BackgroundGroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.LayoutGroupBox.ResumeLayout(False)
        Me.LayoutGroupBox.PerformLayout()
        CType(Me.SpacingNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CornerGroupBox.ResumeLayout(False)
        Me.CornerGroupBox.PerformLayout()
        CType(Me.BorderRadiusNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BorderGroupBox.ResumeLayout(False)
        Me.BorderGroupBox.PerformLayout()
        CType(Me.BorderThicknessNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.NormalTabPage.ResumeLayout(False)
        Me.HoverTabPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CornerGroupBox As GroupBox
    Friend WithEvents BorderRadiusStyleComboBox As ComboBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents BorderGroupBox As GroupBox
    Friend WithEvents BorderColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents BorderStyleCombo As ComboBox
    Friend WithEvents BorderSyleLabel As Label
    Friend WithEvents BorderThicknessLabel As Label
    Friend WithEvents FontBtn As Button
    Friend WithEvents BackgroundGroupBox As GroupBox
    Friend WithEvents ColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents GradientColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents Label8 As Label
    Friend WithEvents GradientComboBox As ComboBox
    Friend WithEvents TextStyleGroupBox As GroupBox
    Friend WithEvents TextAlignTextPosition As LMUtilRes11.LMTextPos
    Friend WithEvents Label51 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents ShowCaretCheckBox As CheckBox
    Friend WithEvents LayoutGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents HoverColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents HoverGradientColorCombo As LanneTec.UCLibColorCombo
    Friend WithEvents HoverGradientComboBox As ComboBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents HoverFontButton As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents NormalTabPage As TabPage
    Friend WithEvents HoverTabPage As TabPage
    Friend WithEvents BorderRadiusNumericUpDown As NumericUpDown
    Friend WithEvents BorderThicknessNumericUpDown As NumericUpDown
    Friend WithEvents SpacingNumericUpDown As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents Label4 As Label
End Class
