<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TabSimpleButton
    Inherits System.Windows.Forms.UserControl

    'UserControl1 remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabSimpleButton))
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.IconSizeSelection = New System.Windows.Forms.ComboBox()
        Me.IconPanel = New System.Windows.Forms.Panel()
        Me.ImagePanel = New System.Windows.Forms.Panel()
        Me.txtFilename = New LMUtilRes11.LMPathBox()
        Me.butFNSelUp = New System.Windows.Forms.Button()
        Me.IconColorSelection = New LanneTec.UCLibColorCombo()
        Me.IconSelectionComboBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.iconSizeLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LmShadowLine2 = New LMUtilRes11.LMShadowLine()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BorderRadiusLabel = New System.Windows.Forms.Label()
        Me.BorderRadiusNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.BorderThicknessComboBox = New System.Windows.Forms.ComboBox()
        Me.BorderThicknessLabel = New System.Windows.Forms.Label()
        Me.UCBorderStyleCSS = New LanneTec.UCLibColorCombo()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LmShadowLine1 = New LMUtilRes11.LMShadowLine()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonSizeSelection = New System.Windows.Forms.ComboBox()
        Me.UCStyleCSS1 = New LanneTec.UCLibColorCombo()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ImageRadio = New System.Windows.Forms.RadioButton()
        Me.NoneRadio = New System.Windows.Forms.RadioButton()
        Me.LibraryRadio = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LmShadowLine3 = New LMUtilRes11.LMShadowLine()
        Me.ButPrjH1 = New System.Windows.Forms.Button()
        Me.IconPositionSelection = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtRaised = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.UcManageNameAndAlt1 = New LanneTec.UCManageNameAndAlt()
        Me.IconPanel.SuspendLayout()
        Me.ImagePanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.BorderRadiusNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "font.bmp")
        '
        'IconSizeSelection
        '
        resources.ApplyResources(Me.IconSizeSelection, "IconSizeSelection")
        Me.IconSizeSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IconSizeSelection.FormattingEnabled = True
        Me.IconSizeSelection.Name = "IconSizeSelection"
        '
        'IconPanel
        '
        Me.IconPanel.Controls.Add(Me.ImagePanel)
        Me.IconPanel.Controls.Add(Me.IconColorSelection)
        Me.IconPanel.Controls.Add(Me.IconSelectionComboBox)
        Me.IconPanel.Controls.Add(Me.Label1)
        Me.IconPanel.Controls.Add(Me.iconSizeLabel)
        Me.IconPanel.Controls.Add(Me.IconSizeSelection)
        resources.ApplyResources(Me.IconPanel, "IconPanel")
        Me.IconPanel.Name = "IconPanel"
        '
        'ImagePanel
        '
        resources.ApplyResources(Me.ImagePanel, "ImagePanel")
        Me.ImagePanel.Controls.Add(Me.txtFilename)
        Me.ImagePanel.Controls.Add(Me.butFNSelUp)
        Me.ImagePanel.Name = "ImagePanel"
        '
        'txtFilename
        '
        resources.ApplyResources(Me.txtFilename, "txtFilename")
        Me.txtFilename.Name = "txtFilename"
        '
        'butFNSelUp
        '
        resources.ApplyResources(Me.butFNSelUp, "butFNSelUp")
        Me.butFNSelUp.Name = "butFNSelUp"
        '
        'IconColorSelection
        '
        resources.ApplyResources(Me.IconColorSelection, "IconColorSelection")
        Me.IconColorSelection.CheckBoxTrans = False
        Me.IconColorSelection.ComboOffsetX = 64
        Me.IconColorSelection.Couleur = "GlobalColor1"
        Me.IconColorSelection.HideTrans = False
        Me.IconColorSelection.LabelOffsetX = 0
        Me.IconColorSelection.Name = "IconColorSelection"
        Me.IconColorSelection.NoPalette = False
        '
        'IconSelectionComboBox
        '
        resources.ApplyResources(Me.IconSelectionComboBox, "IconSelectionComboBox")
        Me.IconSelectionComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.IconSelectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IconSelectionComboBox.FormattingEnabled = True
        Me.IconSelectionComboBox.Name = "IconSelectionComboBox"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'iconSizeLabel
        '
        resources.ApplyResources(Me.iconSizeLabel, "iconSizeLabel")
        Me.iconSizeLabel.Name = "iconSizeLabel"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'LmShadowLine2
        '
        resources.ApplyResources(Me.LmShadowLine2, "LmShadowLine2")
        Me.LmShadowLine2.Name = "LmShadowLine2"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BorderRadiusLabel)
        Me.Panel1.Controls.Add(Me.BorderRadiusNumericUpDown)
        Me.Panel1.Controls.Add(Me.BorderThicknessComboBox)
        Me.Panel1.Controls.Add(Me.BorderThicknessLabel)
        Me.Panel1.Controls.Add(Me.UCBorderStyleCSS)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.LmShadowLine1)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.ButtonSizeSelection)
        Me.Panel1.Controls.Add(Me.UCStyleCSS1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'BorderRadiusLabel
        '
        resources.ApplyResources(Me.BorderRadiusLabel, "BorderRadiusLabel")
        Me.BorderRadiusLabel.Name = "BorderRadiusLabel"
        '
        'BorderRadiusNumericUpDown
        '
        resources.ApplyResources(Me.BorderRadiusNumericUpDown, "BorderRadiusNumericUpDown")
        Me.BorderRadiusNumericUpDown.Name = "BorderRadiusNumericUpDown"
        AddHandler Me.BorderRadiusNumericUpDown.ValueChanged, AddressOf Me.BorderRadiusNumericUpDown_ValueChanged
        '
        'BorderThicknessComboBox
        '
        resources.ApplyResources(Me.BorderThicknessComboBox, "BorderThicknessComboBox")
        Me.BorderThicknessComboBox.FormattingEnabled = True
        Me.BorderThicknessComboBox.Name = "BorderThicknessComboBox"
        '
        'BorderThicknessLabel
        '
        resources.ApplyResources(Me.BorderThicknessLabel, "BorderThicknessLabel")
        Me.BorderThicknessLabel.Name = "BorderThicknessLabel"
        '
        'UCBorderStyleCSS
        '
        resources.ApplyResources(Me.UCBorderStyleCSS, "UCBorderStyleCSS")
        Me.UCBorderStyleCSS.CheckBoxTrans = False
        Me.UCBorderStyleCSS.ComboOffsetX = 64
        Me.UCBorderStyleCSS.Couleur = "GlobalColor2"
        Me.UCBorderStyleCSS.HideTrans = False
        Me.UCBorderStyleCSS.LabelOffsetX = 0
        Me.UCBorderStyleCSS.Name = "UCBorderStyleCSS"
        Me.UCBorderStyleCSS.NoPalette = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'LmShadowLine1
        '
        resources.ApplyResources(Me.LmShadowLine1, "LmShadowLine1")
        Me.LmShadowLine1.Name = "LmShadowLine1"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ButtonSizeSelection
        '
        resources.ApplyResources(Me.ButtonSizeSelection, "ButtonSizeSelection")
        Me.ButtonSizeSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ButtonSizeSelection.FormattingEnabled = True
        Me.ButtonSizeSelection.Name = "ButtonSizeSelection"
        '
        'UCStyleCSS1
        '
        resources.ApplyResources(Me.UCStyleCSS1, "UCStyleCSS1")
        Me.UCStyleCSS1.CheckBoxTrans = False
        Me.UCStyleCSS1.ComboOffsetX = 64
        Me.UCStyleCSS1.Couleur = "GlobalColor1"
        Me.UCStyleCSS1.HideTrans = False
        Me.UCStyleCSS1.LabelOffsetX = 0
        Me.UCStyleCSS1.Name = "UCStyleCSS1"
        Me.UCStyleCSS1.NoPalette = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.LmShadowLine2)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ImageRadio)
        Me.Panel4.Controls.Add(Me.NoneRadio)
        Me.Panel4.Controls.Add(Me.LibraryRadio)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        '
        'ImageRadio
        '
        resources.ApplyResources(Me.ImageRadio, "ImageRadio")
        Me.ImageRadio.Name = "ImageRadio"
        Me.ImageRadio.TabStop = True
        Me.ImageRadio.UseVisualStyleBackColor = True
        '
        'NoneRadio
        '
        resources.ApplyResources(Me.NoneRadio, "NoneRadio")
        Me.NoneRadio.Name = "NoneRadio"
        Me.NoneRadio.TabStop = True
        Me.NoneRadio.UseVisualStyleBackColor = True
        '
        'LibraryRadio
        '
        resources.ApplyResources(Me.LibraryRadio, "LibraryRadio")
        Me.LibraryRadio.Name = "LibraryRadio"
        Me.LibraryRadio.TabStop = True
        Me.LibraryRadio.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label9)
        Me.Panel3.Controls.Add(Me.LmShadowLine3)
        Me.Panel3.Controls.Add(Me.ButPrjH1)
        Me.Panel3.Controls.Add(Me.IconPositionSelection)
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.txtRaised)
        Me.Panel3.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Name = "Panel3"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'LmShadowLine3
        '
        resources.ApplyResources(Me.LmShadowLine3, "LmShadowLine3")
        Me.LmShadowLine3.Name = "LmShadowLine3"
        '
        'ButPrjH1
        '
        resources.ApplyResources(Me.ButPrjH1, "ButPrjH1")
        Me.ButPrjH1.ImageList = Me.ImageUtilList
        Me.ButPrjH1.Name = "ButPrjH1"
        Me.ButPrjH1.UseVisualStyleBackColor = True
        '
        'IconPositionSelection
        '
        resources.ApplyResources(Me.IconPositionSelection, "IconPositionSelection")
        Me.IconPositionSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IconPositionSelection.FormattingEnabled = True
        Me.IconPositionSelection.Name = "IconPositionSelection"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtRaised
        '
        resources.ApplyResources(Me.txtRaised, "txtRaised")
        Me.txtRaised.Name = "txtRaised"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'UcManageNameAndAlt1
        '
        resources.ApplyResources(Me.UcManageNameAndAlt1, "UcManageNameAndAlt1")
        Me.UcManageNameAndAlt1.Name = "UcManageNameAndAlt1"
        '
        'TabSimpleButton
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.UcManageNameAndAlt1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.IconPanel)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "TabSimpleButton"
        Me.IconPanel.ResumeLayout(False)
        Me.IconPanel.PerformLayout()
        Me.ImagePanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.BorderRadiusNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageUtilList As ImageList
    Public WithEvents IconColorSelection As LanneTec.UCLibColorCombo
    Friend WithEvents IconSizeSelection As ComboBox
    Friend WithEvents IconPanel As Panel
    Friend WithEvents ImagePanel As Panel
    Friend WithEvents Label5 As Label
    Friend WithEvents txtFilename As LMUtilRes11.LMPathBox
    Friend WithEvents butFNSelUp As Button
    Friend WithEvents IconSelectionComboBox As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents iconSizeLabel As Label
    Friend WithEvents LmShadowLine2 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label8 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents BorderThicknessComboBox As ComboBox
    Friend WithEvents BorderThicknessLabel As Label
    Public WithEvents UCBorderStyleCSS As LanneTec.UCLibColorCombo
    Friend WithEvents Label4 As Label
    Friend WithEvents LmShadowLine1 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label3 As Label
    Friend WithEvents ButtonSizeSelection As ComboBox
    Public WithEvents UCStyleCSS1 As LanneTec.UCLibColorCombo
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Label9 As Label
    Friend WithEvents LmShadowLine3 As LMUtilRes11.LMShadowLine
    Friend WithEvents ButPrjH1 As Button
    Friend WithEvents IconPositionSelection As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtRaised As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents UcManageNameAndAlt1 As LanneTec.UCManageNameAndAlt
    Friend WithEvents Panel4 As Panel
    Friend WithEvents ImageRadio As RadioButton
    Friend WithEvents NoneRadio As RadioButton
    Friend WithEvents LibraryRadio As RadioButton
    Friend WithEvents BorderRadiusLabel As Label
    Friend WithEvents BorderRadiusNumericUpDown As NumericUpDown
    Friend WithEvents Panel3 As Panel
End Class
