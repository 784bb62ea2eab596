Partial Class TabPopup
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TextTitle As System.Windows.Forms.TextBox
    Friend WithEvents CheckCloseClickOutside As System.Windows.Forms.CheckBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabPopup))
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextCloseEffectDuration = New System.Windows.Forms.TextBox()
        Me.TextOpenEffectDuration = New System.Windows.Forms.TextBox()
        Me.CheckCenter = New System.Windows.Forms.CheckBox()
        Me.ComboCloseEffect = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ComboOpenEffect = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PanelWindowSize = New System.Windows.Forms.Panel()
        Me.TextMaxHeight = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextMaxWidth = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextMinHeight = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextMinWidth = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PanelModal = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextOpacity = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckCloseOnEscape = New System.Windows.Forms.CheckBox()
        Me.CheckSizeable = New System.Windows.Forms.CheckBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.CheckMoveable = New System.Windows.Forms.CheckBox()
        Me.CheckCaption = New System.Windows.Forms.CheckBox()
        Me.CheckModal = New System.Windows.Forms.CheckBox()
        Me.butObj = New System.Windows.Forms.Button()
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.UcLibColorMargin = New LanneTec.UCLibColorCombo()
        Me.butPage = New System.Windows.Forms.Button()
        Me.butUrl = New System.Windows.Forms.Button()
        Me.txtSrc = New LMUtilRes11.LMPathBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextTitle = New System.Windows.Forms.TextBox()
        Me.CheckCloseClickOutside = New System.Windows.Forms.CheckBox()
        Me.PanelWindowSize.SuspendLayout()
        Me.PanelModal.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'TextCloseEffectDuration
        '
        resources.ApplyResources(Me.TextCloseEffectDuration, "TextCloseEffectDuration")
        Me.TextCloseEffectDuration.Name = "TextCloseEffectDuration"
        '
        'TextOpenEffectDuration
        '
        resources.ApplyResources(Me.TextOpenEffectDuration, "TextOpenEffectDuration")
        Me.TextOpenEffectDuration.Name = "TextOpenEffectDuration"
        '
        'CheckCenter
        '
        resources.ApplyResources(Me.CheckCenter, "CheckCenter")
        Me.CheckCenter.Name = "CheckCenter"
        Me.CheckCenter.UseVisualStyleBackColor = True
        '
        'ComboCloseEffect
        '
        Me.ComboCloseEffect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCloseEffect.FormattingEnabled = True
        resources.ApplyResources(Me.ComboCloseEffect, "ComboCloseEffect")
        Me.ComboCloseEffect.Name = "ComboCloseEffect"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'ComboOpenEffect
        '
        Me.ComboOpenEffect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboOpenEffect.FormattingEnabled = True
        resources.ApplyResources(Me.ComboOpenEffect, "ComboOpenEffect")
        Me.ComboOpenEffect.Name = "ComboOpenEffect"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'PanelWindowSize
        '
        Me.PanelWindowSize.Controls.Add(Me.TextMaxHeight)
        Me.PanelWindowSize.Controls.Add(Me.Label7)
        Me.PanelWindowSize.Controls.Add(Me.TextMaxWidth)
        Me.PanelWindowSize.Controls.Add(Me.Label8)
        Me.PanelWindowSize.Controls.Add(Me.Label9)
        Me.PanelWindowSize.Controls.Add(Me.TextMinHeight)
        Me.PanelWindowSize.Controls.Add(Me.Label6)
        Me.PanelWindowSize.Controls.Add(Me.TextMinWidth)
        Me.PanelWindowSize.Controls.Add(Me.Label5)
        Me.PanelWindowSize.Controls.Add(Me.Label4)
        resources.ApplyResources(Me.PanelWindowSize, "PanelWindowSize")
        Me.PanelWindowSize.Name = "PanelWindowSize"
        '
        'TextMaxHeight
        '
        resources.ApplyResources(Me.TextMaxHeight, "TextMaxHeight")
        Me.TextMaxHeight.Name = "TextMaxHeight"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TextMaxWidth
        '
        resources.ApplyResources(Me.TextMaxWidth, "TextMaxWidth")
        Me.TextMaxWidth.Name = "TextMaxWidth"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextMinHeight
        '
        resources.ApplyResources(Me.TextMinHeight, "TextMinHeight")
        Me.TextMinHeight.Name = "TextMinHeight"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'TextMinWidth
        '
        resources.ApplyResources(Me.TextMinWidth, "TextMinWidth")
        Me.TextMinWidth.Name = "TextMinWidth"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'PanelModal
        '
        Me.PanelModal.Controls.Add(Me.Label2)
        Me.PanelModal.Controls.Add(Me.TextOpacity)
        Me.PanelModal.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.PanelModal, "PanelModal")
        Me.PanelModal.Name = "PanelModal"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'TextOpacity
        '
        resources.ApplyResources(Me.TextOpacity, "TextOpacity")
        Me.TextOpacity.Name = "TextOpacity"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'CheckCloseOnEscape
        '
        resources.ApplyResources(Me.CheckCloseOnEscape, "CheckCloseOnEscape")
        Me.CheckCloseOnEscape.Name = "CheckCloseOnEscape"
        Me.CheckCloseOnEscape.UseVisualStyleBackColor = True
        '
        'CheckSizeable
        '
        resources.ApplyResources(Me.CheckSizeable, "CheckSizeable")
        Me.CheckSizeable.Name = "CheckSizeable"
        Me.CheckSizeable.UseVisualStyleBackColor = True
        '
        'Label35
        '
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        '
        'CheckMoveable
        '
        resources.ApplyResources(Me.CheckMoveable, "CheckMoveable")
        Me.CheckMoveable.Name = "CheckMoveable"
        Me.CheckMoveable.UseVisualStyleBackColor = True
        '
        'CheckCaption
        '
        resources.ApplyResources(Me.CheckCaption, "CheckCaption")
        Me.CheckCaption.Name = "CheckCaption"
        Me.CheckCaption.UseVisualStyleBackColor = True
        '
        'CheckModal
        '
        resources.ApplyResources(Me.CheckModal, "CheckModal")
        Me.CheckModal.Name = "CheckModal"
        Me.CheckModal.UseVisualStyleBackColor = True
        '
        'butObj
        '
        Me.butObj.FlatAppearance.BorderSize = 0
        resources.ApplyResources(Me.butObj, "butObj")
        Me.butObj.ForeColor = System.Drawing.SystemColors.Control
        Me.butObj.Name = "butObj"
        Me.ToolTip1.SetToolTip(Me.butObj, resources.GetString("butObj.ToolTip"))
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        Me.ImageUtilList.Images.SetKeyName(2, "Element_16x16.png")
        '
        'UcLibColorMargin
        '
        Me.UcLibColorMargin.CheckBoxTrans = False
        Me.UcLibColorMargin.ComboOffsetX = 64
        Me.UcLibColorMargin.Couleur = "GlobalColor1"
        resources.ApplyResources(Me.UcLibColorMargin, "UcLibColorMargin")
        Me.UcLibColorMargin.HideTrans = False
        Me.UcLibColorMargin.LabelOffsetX = 0
        Me.UcLibColorMargin.MaximumSize = New System.Drawing.Size(1000, 22)
        Me.UcLibColorMargin.MinimumSize = New System.Drawing.Size(20, 22)
        Me.UcLibColorMargin.Name = "UcLibColorMargin"
        Me.UcLibColorMargin.NoPalette = False
        '
        'butPage
        '
        resources.ApplyResources(Me.butPage, "butPage")
        Me.butPage.ImageList = Me.ImageUtilList
        Me.butPage.Name = "butPage"
        Me.ToolTip1.SetToolTip(Me.butPage, resources.GetString("butPage.ToolTip"))
        '
        'butUrl
        '
        resources.ApplyResources(Me.butUrl, "butUrl")
        Me.butUrl.ImageList = Me.ImageUtilList
        Me.butUrl.Name = "butUrl"
        Me.ToolTip1.SetToolTip(Me.butUrl, resources.GetString("butUrl.ToolTip"))
        '
        'txtSrc
        '
        resources.ApplyResources(Me.txtSrc, "txtSrc")
        Me.txtSrc.Name = "txtSrc"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'TextTitle
        '
        resources.ApplyResources(Me.TextTitle, "TextTitle")
        Me.TextTitle.Name = "TextTitle"
        '
        'CheckCloseClickOutside
        '
        resources.ApplyResources(Me.CheckCloseClickOutside, "CheckCloseClickOutside")
        Me.CheckCloseClickOutside.Name = "CheckCloseClickOutside"
        Me.CheckCloseClickOutside.UseVisualStyleBackColor = True
        '
        'TabPopup
        '
        Me.Controls.Add(Me.CheckCloseClickOutside)
        Me.Controls.Add(Me.TextTitle)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtSrc)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.TextCloseEffectDuration)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextOpenEffectDuration)
        Me.Controls.Add(Me.CheckCenter)
        Me.Controls.Add(Me.butUrl)
        Me.Controls.Add(Me.ComboCloseEffect)
        Me.Controls.Add(Me.butPage)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.UcLibColorMargin)
        Me.Controls.Add(Me.ComboOpenEffect)
        Me.Controls.Add(Me.butObj)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.CheckModal)
        Me.Controls.Add(Me.PanelWindowSize)
        Me.Controls.Add(Me.CheckCaption)
        Me.Controls.Add(Me.PanelModal)
        Me.Controls.Add(Me.CheckMoveable)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.CheckSizeable)
        Me.Controls.Add(Me.CheckCloseOnEscape)
        resources.ApplyResources(Me, "$this")
        Me.Name = "TabPopup"
        Me.PanelWindowSize.ResumeLayout(False)
        Me.PanelWindowSize.PerformLayout()
        Me.PanelModal.ResumeLayout(False)
        Me.PanelModal.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TextCloseEffectDuration As System.Windows.Forms.TextBox
    Friend WithEvents TextOpenEffectDuration As System.Windows.Forms.TextBox
    Friend WithEvents butUrl As System.Windows.Forms.Button
    Friend WithEvents txtSrc As LMUtilRes11.LMPathBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents butPage As System.Windows.Forms.Button
    Public WithEvents UcLibColorMargin As LanneTec.UCLibColorCombo
    Friend WithEvents butObj As System.Windows.Forms.Button
    Friend WithEvents CheckModal As System.Windows.Forms.CheckBox
    Friend WithEvents CheckMoveable As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCaption As System.Windows.Forms.CheckBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents CheckSizeable As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckCloseOnEscape As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextOpacity As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextMaxHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextMaxWidth As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextMinHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextMinWidth As System.Windows.Forms.TextBox
    Friend WithEvents PanelModal As System.Windows.Forms.Panel
    Friend WithEvents PanelWindowSize As System.Windows.Forms.Panel
    Friend WithEvents ComboOpenEffect As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ComboCloseEffect As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CheckCenter As System.Windows.Forms.CheckBox

End Class
