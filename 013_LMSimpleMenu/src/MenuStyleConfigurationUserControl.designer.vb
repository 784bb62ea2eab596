<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuStyleConfigurationUserControl
    Inherits System.Windows.Forms.UserControl

    'Déstructeur substitué pour nettoyer la liste des composants.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MenuStyleConfigurationUserControl))
        Me.OrientationHorizontal = New System.Windows.Forms.RadioButton()
        Me.OrientationVertical = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AnimationTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.AutodockingCheckbox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.KeepSameSizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.MenuPage = New System.Windows.Forms.TabPage()
        Me.MenuItemStyleGroupBox = New System.Windows.Forms.GroupBox()
        Me.MenuItemStyleConfigurationUserControl = New LMSimpleMenu.ItemStyleConfigurationUserControl()
        Me.SubMenuPage = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SubMenuItemStyleConfigurationUserControl = New LMSimpleMenu.ItemStyleConfigurationUserControl()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.MenuPage.SuspendLayout()
        Me.MenuItemStyleGroupBox.SuspendLayout()
        Me.SubMenuPage.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OrientationHorizontal
        '
        resources.ApplyResources(Me.OrientationHorizontal, "OrientationHorizontal")
        Me.OrientationHorizontal.Checked = True
        Me.OrientationHorizontal.Name = "OrientationHorizontal"
        Me.OrientationHorizontal.TabStop = True
        Me.OrientationHorizontal.UseVisualStyleBackColor = True
        '
        'OrientationVertical
        '
        resources.ApplyResources(Me.OrientationVertical, "OrientationVertical")
        Me.OrientationVertical.Name = "OrientationVertical"
        Me.OrientationVertical.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'AnimationTypeComboBox
        '
        resources.ApplyResources(Me.AnimationTypeComboBox, "AnimationTypeComboBox")
        Me.AnimationTypeComboBox.FormattingEnabled = True
        Me.AnimationTypeComboBox.Name = "AnimationTypeComboBox"
        '
        'AutodockingCheckbox
        '
        resources.ApplyResources(Me.AutodockingCheckbox, "AutodockingCheckbox")
        Me.AutodockingCheckbox.Name = "AutodockingCheckbox"
        Me.AutodockingCheckbox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.KeepSameSizeCheckBox)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.AutodockingCheckbox)
        Me.Panel1.Controls.Add(Me.AnimationTypeComboBox)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.OrientationVertical)
        Me.Panel1.Controls.Add(Me.OrientationHorizontal)
        Me.Panel1.Name = "Panel1"
        '
        'KeepSameSizeCheckBox
        '
        resources.ApplyResources(Me.KeepSameSizeCheckBox, "KeepSameSizeCheckBox")
        Me.KeepSameSizeCheckBox.Name = "KeepSameSizeCheckBox"
        Me.KeepSameSizeCheckBox.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.MenuPage)
        Me.TabControl1.Controls.Add(Me.SubMenuPage)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'MenuPage
        '
        resources.ApplyResources(Me.MenuPage, "MenuPage")
        Me.MenuPage.Controls.Add(Me.MenuItemStyleGroupBox)
        Me.MenuPage.Controls.Add(Me.Panel1)
        Me.MenuPage.Name = "MenuPage"
        Me.MenuPage.UseVisualStyleBackColor = True
        '
        'MenuItemStyleGroupBox
        '
        resources.ApplyResources(Me.MenuItemStyleGroupBox, "MenuItemStyleGroupBox")
        Me.MenuItemStyleGroupBox.Controls.Add(Me.MenuItemStyleConfigurationUserControl)
        Me.MenuItemStyleGroupBox.Name = "MenuItemStyleGroupBox"
        Me.MenuItemStyleGroupBox.TabStop = False
        '
        'MenuItemStyleConfigurationUserControl
        '
        resources.ApplyResources(Me.MenuItemStyleConfigurationUserControl, "MenuItemStyleConfigurationUserControl")
        Me.MenuItemStyleConfigurationUserControl.BackColor = System.Drawing.Color.Transparent
        Me.MenuItemStyleConfigurationUserControl.MenuLevel = LMSimpleMenu.ItemStyleConfigurationUserControl.MenuLevelType.[Primary]
        Me.MenuItemStyleConfigurationUserControl.Name = "MenuItemStyleConfigurationUserControl"
        '
        'SubMenuPage
        '
        resources.ApplyResources(Me.SubMenuPage, "SubMenuPage")
        Me.SubMenuPage.Controls.Add(Me.GroupBox1)
        Me.SubMenuPage.Controls.Add(Me.Panel2)
        Me.SubMenuPage.Name = "SubMenuPage"
        Me.SubMenuPage.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Controls.Add(Me.SubMenuItemStyleConfigurationUserControl)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'SubMenuItemStyleConfigurationUserControl
        '
        resources.ApplyResources(Me.SubMenuItemStyleConfigurationUserControl, "SubMenuItemStyleConfigurationUserControl")
        Me.SubMenuItemStyleConfigurationUserControl.BackColor = System.Drawing.Color.Transparent
        Me.SubMenuItemStyleConfigurationUserControl.MenuLevel = LMSimpleMenu.ItemStyleConfigurationUserControl.MenuLevelType.Secondary
        Me.SubMenuItemStyleConfigurationUserControl.Name = "SubMenuItemStyleConfigurationUserControl"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'MenuStyleConfigurationUserControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "MenuStyleConfigurationUserControl"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.MenuPage.ResumeLayout(False)
        Me.MenuItemStyleGroupBox.ResumeLayout(False)
        Me.SubMenuPage.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OrientationHorizontal As RadioButton
    Friend WithEvents OrientationVertical As RadioButton
    Friend WithEvents Label3 As Label
    Friend WithEvents AnimationTypeComboBox As ComboBox
    Friend WithEvents AutodockingCheckbox As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents MenuPage As TabPage
    Friend WithEvents SubMenuPage As TabPage
    Friend WithEvents MenuItemStyleGroupBox As GroupBox
    Friend WithEvents MenuItemStyleConfigurationUserControl As ItemStyleConfigurationUserControl
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents SubMenuItemStyleConfigurationUserControl As ItemStyleConfigurationUserControl
    Friend WithEvents Panel2 As Panel
    Friend WithEvents KeepSameSizeCheckBox As CheckBox
End Class
