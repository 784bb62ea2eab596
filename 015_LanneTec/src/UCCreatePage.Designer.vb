<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCCreatePage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCCreatePage))
        Me.TextTitle = New System.Windows.Forms.TextBox()
        Me.PanelPage = New System.Windows.Forms.Panel()
        Me.TextPageName = New System.Windows.Forms.TextBox()
        Me.LabelEmpty = New System.Windows.Forms.Label()
        Me.cboExtention = New System.Windows.Forms.ComboBox()
        Me.LabelIndexLangage = New System.Windows.Forms.Label()
        Me.butNewFolder = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cboFolders = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LabelSubFolder = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.cboStartPage = New System.Windows.Forms.ComboBox()
        Me.ListViewStyleV5 = New System.Windows.Forms.ListView()
        Me.ButPrevious = New System.Windows.Forms.Button()
        Me.ButNext = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.PanelButtonPreviousNext = New System.Windows.Forms.Panel()
        Me.BtnCreate = New System.Windows.Forms.Button()
        Me.ButFinish = New System.Windows.Forms.Button()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabStyle = New System.Windows.Forms.TabPage()
        Me.PanelStyleFill = New System.Windows.Forms.Panel()
        Me.ListViewStyleV7 = New System.Windows.Forms.ListView()
        Me.ListViewStyleV6 = New System.Windows.Forms.ListView()
        Me.ListViewStyleVx = New System.Windows.Forms.ListView()
        Me.PanelStyleTop = New System.Windows.Forms.Panel()
        Me.RadioStyleV7 = New System.Windows.Forms.RadioButton()
        Me.RadioStyleV6 = New System.Windows.Forms.RadioButton()
        Me.RadioStyleVx = New System.Windows.Forms.RadioButton()
        Me.RadioStyleV5 = New System.Windows.Forms.RadioButton()
        Me.TabPage = New System.Windows.Forms.TabPage()
        Me.ListViewPage = New System.Windows.Forms.ListView()
        Me.TabTheme = New System.Windows.Forms.TabPage()
        Me.PanelThemeFill = New System.Windows.Forms.Panel()
        Me.ListViewThemeColorFix = New System.Windows.Forms.ListView()
        Me.ListViewThemeEmpty = New System.Windows.Forms.ListView()
        Me.ListViewThemeAbstract = New System.Windows.Forms.ListView()
        Me.PanelThemeTop = New System.Windows.Forms.Panel()
        Me.RadioThemeAbstract = New System.Windows.Forms.RadioButton()
        Me.RadioThemeColorFix = New System.Windows.Forms.RadioButton()
        Me.TabColor = New System.Windows.Forms.TabPage()
        Me.PanelBackPreview = New System.Windows.Forms.Panel()
        Me.PanelPreview = New UCCreatePage.LMPanel()
        Me.UcPalette1 = New UCPalette()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.ImageListStyleThumbs = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.LabelStep2 = New System.Windows.Forms.Label()
        Me.LabelStep = New System.Windows.Forms.Label()
        Me.PanelTopLeft = New System.Windows.Forms.Panel()
        Me.PanelPage.SuspendLayout()
        Me.PanelButtonPreviousNext.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.TabStyle.SuspendLayout()
        Me.PanelStyleFill.SuspendLayout()
        Me.PanelStyleTop.SuspendLayout()
        Me.TabPage.SuspendLayout()
        Me.TabTheme.SuspendLayout()
        Me.PanelThemeFill.SuspendLayout()
        Me.PanelThemeTop.SuspendLayout()
        Me.TabColor.SuspendLayout()
        Me.PanelBackPreview.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextTitle
        '
        resources.ApplyResources(Me.TextTitle, "TextTitle")
        Me.TextTitle.Name = "TextTitle"
        '
        'PanelPage
        '
        resources.ApplyResources(Me.PanelPage, "PanelPage")
        Me.PanelPage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelPage.Controls.Add(Me.TextPageName)
        Me.PanelPage.Controls.Add(Me.LabelEmpty)
        Me.PanelPage.Controls.Add(Me.cboExtention)
        Me.PanelPage.Controls.Add(Me.LabelIndexLangage)
        Me.PanelPage.Controls.Add(Me.butNewFolder)
        Me.PanelPage.Controls.Add(Me.cboFolders)
        Me.PanelPage.Controls.Add(Me.Label11)
        Me.PanelPage.Controls.Add(Me.LabelSubFolder)
        Me.PanelPage.Controls.Add(Me.TextTitle)
        Me.PanelPage.Controls.Add(Me.Label12)
        Me.PanelPage.Controls.Add(Me.Label13)
        Me.PanelPage.Controls.Add(Me.cboLanguage)
        Me.PanelPage.Controls.Add(Me.cboStartPage)
        Me.PanelPage.Name = "PanelPage"
        '
        'TextPageName
        '
        resources.ApplyResources(Me.TextPageName, "TextPageName")
        Me.TextPageName.Name = "TextPageName"
        '
        'LabelEmpty
        '
        resources.ApplyResources(Me.LabelEmpty, "LabelEmpty")
        Me.LabelEmpty.Name = "LabelEmpty"
        '
        'cboExtention
        '
        resources.ApplyResources(Me.cboExtention, "cboExtention")
        Me.cboExtention.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboExtention.Items.AddRange(New Object() {resources.GetString("cboExtention.Items"), resources.GetString("cboExtention.Items1"), resources.GetString("cboExtention.Items2"), resources.GetString("cboExtention.Items3")})
        Me.cboExtention.Name = "cboExtention"
        '
        'LabelIndexLangage
        '
        resources.ApplyResources(Me.LabelIndexLangage, "LabelIndexLangage")
        Me.LabelIndexLangage.Name = "LabelIndexLangage"
        '
        'butNewFolder
        '
        resources.ApplyResources(Me.butNewFolder, "butNewFolder")
        Me.butNewFolder.Cursor = System.Windows.Forms.Cursors.Default
        Me.butNewFolder.ImageList = Me.ImageList1
        Me.butNewFolder.Name = "butNewFolder"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "")
        '
        'cboFolders
        '
        resources.ApplyResources(Me.cboFolders, "cboFolders")
        Me.cboFolders.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFolders.Name = "cboFolders"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'LabelSubFolder
        '
        resources.ApplyResources(Me.LabelSubFolder, "LabelSubFolder")
        Me.LabelSubFolder.Name = "LabelSubFolder"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'cboLanguage
        '
        resources.ApplyResources(Me.cboLanguage, "cboLanguage")
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Name = "cboLanguage"
        '
        'cboStartPage
        '
        resources.ApplyResources(Me.cboStartPage, "cboStartPage")
        Me.cboStartPage.Items.AddRange(New Object() {resources.GetString("cboStartPage.Items"), resources.GetString("cboStartPage.Items1"), resources.GetString("cboStartPage.Items2"), resources.GetString("cboStartPage.Items3"), resources.GetString("cboStartPage.Items4"), resources.GetString("cboStartPage.Items5"), resources.GetString("cboStartPage.Items6"), resources.GetString("cboStartPage.Items7")})
        Me.cboStartPage.Name = "cboStartPage"
        '
        'ListViewStyleV5
        '
        resources.ApplyResources(Me.ListViewStyleV5, "ListViewStyleV5")
        Me.ListViewStyleV5.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewStyleV5.HideSelection = False
        Me.ListViewStyleV5.MultiSelect = False
        Me.ListViewStyleV5.Name = "ListViewStyleV5"
        Me.ListViewStyleV5.OwnerDraw = True
        Me.ListViewStyleV5.UseCompatibleStateImageBehavior = False
        '
        'ButPrevious
        '
        resources.ApplyResources(Me.ButPrevious, "ButPrevious")
        Me.ButPrevious.Name = "ButPrevious"
        Me.ButPrevious.UseVisualStyleBackColor = True
        '
        'ButNext
        '
        resources.ApplyResources(Me.ButNext, "ButNext")
        Me.ButNext.Name = "ButNext"
        Me.ButNext.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        resources.ApplyResources(Me.FolderBrowserDialog1, "FolderBrowserDialog1")
        '
        'PanelButtonPreviousNext
        '
        resources.ApplyResources(Me.PanelButtonPreviousNext, "PanelButtonPreviousNext")
        Me.PanelButtonPreviousNext.Controls.Add(Me.BtnCreate)
        Me.PanelButtonPreviousNext.Controls.Add(Me.ButFinish)
        Me.PanelButtonPreviousNext.Controls.Add(Me.ButNext)
        Me.PanelButtonPreviousNext.Controls.Add(Me.ButPrevious)
        Me.PanelButtonPreviousNext.Name = "PanelButtonPreviousNext"
        '
        'BtnCreate
        '
        resources.ApplyResources(Me.BtnCreate, "BtnCreate")
        Me.BtnCreate.Name = "BtnCreate"
        Me.BtnCreate.UseVisualStyleBackColor = True
        '
        'ButFinish
        '
        resources.ApplyResources(Me.ButFinish, "ButFinish")
        Me.ButFinish.Name = "ButFinish"
        Me.ButFinish.UseVisualStyleBackColor = True
        '
        'TabControl
        '
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.TabControl.Controls.Add(Me.TabStyle)
        Me.TabControl.Controls.Add(Me.TabPage)
        Me.TabControl.Controls.Add(Me.TabTheme)
        Me.TabControl.Controls.Add(Me.TabColor)
        Me.TabControl.Multiline = True
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        '
        'TabStyle
        '
        resources.ApplyResources(Me.TabStyle, "TabStyle")
        Me.TabStyle.Controls.Add(Me.PanelStyleFill)
        Me.TabStyle.Controls.Add(Me.PanelStyleTop)
        Me.TabStyle.Name = "TabStyle"
        Me.TabStyle.UseVisualStyleBackColor = True
        '
        'PanelStyleFill
        '
        resources.ApplyResources(Me.PanelStyleFill, "PanelStyleFill")
        Me.PanelStyleFill.Controls.Add(Me.ListViewStyleV7)
        Me.PanelStyleFill.Controls.Add(Me.ListViewStyleV6)
        Me.PanelStyleFill.Controls.Add(Me.ListViewStyleV5)
        Me.PanelStyleFill.Controls.Add(Me.ListViewStyleVx)
        Me.PanelStyleFill.Name = "PanelStyleFill"
        '
        'ListViewStyleV7
        '
        resources.ApplyResources(Me.ListViewStyleV7, "ListViewStyleV7")
        Me.ListViewStyleV7.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewStyleV7.HideSelection = False
        Me.ListViewStyleV7.MultiSelect = False
        Me.ListViewStyleV7.Name = "ListViewStyleV7"
        Me.ListViewStyleV7.OwnerDraw = True
        Me.ListViewStyleV7.UseCompatibleStateImageBehavior = False
        '
        'ListViewStyleV6
        '
        resources.ApplyResources(Me.ListViewStyleV6, "ListViewStyleV6")
        Me.ListViewStyleV6.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewStyleV6.HideSelection = False
        Me.ListViewStyleV6.MultiSelect = False
        Me.ListViewStyleV6.Name = "ListViewStyleV6"
        Me.ListViewStyleV6.OwnerDraw = True
        Me.ListViewStyleV6.UseCompatibleStateImageBehavior = False
        '
        'ListViewStyleVx
        '
        resources.ApplyResources(Me.ListViewStyleVx, "ListViewStyleVx")
        Me.ListViewStyleVx.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewStyleVx.HideSelection = False
        Me.ListViewStyleVx.MultiSelect = False
        Me.ListViewStyleVx.Name = "ListViewStyleVx"
        Me.ListViewStyleVx.OwnerDraw = True
        Me.ListViewStyleVx.UseCompatibleStateImageBehavior = False
        '
        'PanelStyleTop
        '
        resources.ApplyResources(Me.PanelStyleTop, "PanelStyleTop")
        Me.PanelStyleTop.Controls.Add(Me.RadioStyleV7)
        Me.PanelStyleTop.Controls.Add(Me.RadioStyleV6)
        Me.PanelStyleTop.Controls.Add(Me.RadioStyleVx)
        Me.PanelStyleTop.Controls.Add(Me.RadioStyleV5)
        Me.PanelStyleTop.Name = "PanelStyleTop"
        '
        'RadioStyleV7
        '
        resources.ApplyResources(Me.RadioStyleV7, "RadioStyleV7")
        Me.RadioStyleV7.Checked = True
        Me.RadioStyleV7.Name = "RadioStyleV7"
        Me.RadioStyleV7.TabStop = True
        Me.RadioStyleV7.UseVisualStyleBackColor = True
        '
        'RadioStyleV6
        '
        resources.ApplyResources(Me.RadioStyleV6, "RadioStyleV6")
        Me.RadioStyleV6.Name = "RadioStyleV6"
        Me.RadioStyleV6.UseVisualStyleBackColor = True
        '
        'RadioStyleVx
        '
        resources.ApplyResources(Me.RadioStyleVx, "RadioStyleVx")
        Me.RadioStyleVx.Name = "RadioStyleVx"
        Me.RadioStyleVx.UseVisualStyleBackColor = True
        '
        'RadioStyleV5
        '
        resources.ApplyResources(Me.RadioStyleV5, "RadioStyleV5")
        Me.RadioStyleV5.Name = "RadioStyleV5"
        Me.RadioStyleV5.UseVisualStyleBackColor = True
        '
        'TabPage
        '
        resources.ApplyResources(Me.TabPage, "TabPage")
        Me.TabPage.Controls.Add(Me.ListViewPage)
        Me.TabPage.Controls.Add(Me.PanelPage)
        Me.TabPage.Name = "TabPage"
        Me.TabPage.UseVisualStyleBackColor = True
        '
        'ListViewPage
        '
        resources.ApplyResources(Me.ListViewPage, "ListViewPage")
        Me.ListViewPage.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewPage.HideSelection = False
        Me.ListViewPage.MultiSelect = False
        Me.ListViewPage.Name = "ListViewPage"
        Me.ListViewPage.OwnerDraw = True
        Me.ListViewPage.UseCompatibleStateImageBehavior = False
        '
        'TabTheme
        '
        resources.ApplyResources(Me.TabTheme, "TabTheme")
        Me.TabTheme.Controls.Add(Me.PanelThemeFill)
        Me.TabTheme.Controls.Add(Me.PanelThemeTop)
        Me.TabTheme.Name = "TabTheme"
        Me.TabTheme.UseVisualStyleBackColor = True
        '
        'PanelThemeFill
        '
        resources.ApplyResources(Me.PanelThemeFill, "PanelThemeFill")
        Me.PanelThemeFill.Controls.Add(Me.ListViewThemeColorFix)
        Me.PanelThemeFill.Controls.Add(Me.ListViewThemeEmpty)
        Me.PanelThemeFill.Controls.Add(Me.ListViewThemeAbstract)
        Me.PanelThemeFill.Name = "PanelThemeFill"
        '
        'ListViewThemeColorFix
        '
        resources.ApplyResources(Me.ListViewThemeColorFix, "ListViewThemeColorFix")
        Me.ListViewThemeColorFix.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewThemeColorFix.HideSelection = False
        Me.ListViewThemeColorFix.MultiSelect = False
        Me.ListViewThemeColorFix.Name = "ListViewThemeColorFix"
        Me.ListViewThemeColorFix.OwnerDraw = True
        Me.ListViewThemeColorFix.UseCompatibleStateImageBehavior = False
        '
        'ListViewThemeEmpty
        '
        resources.ApplyResources(Me.ListViewThemeEmpty, "ListViewThemeEmpty")
        Me.ListViewThemeEmpty.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewThemeEmpty.HideSelection = False
        Me.ListViewThemeEmpty.MultiSelect = False
        Me.ListViewThemeEmpty.Name = "ListViewThemeEmpty"
        Me.ListViewThemeEmpty.OwnerDraw = True
        Me.ListViewThemeEmpty.UseCompatibleStateImageBehavior = False
        '
        'ListViewThemeAbstract
        '
        resources.ApplyResources(Me.ListViewThemeAbstract, "ListViewThemeAbstract")
        Me.ListViewThemeAbstract.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewThemeAbstract.HideSelection = False
        Me.ListViewThemeAbstract.MultiSelect = False
        Me.ListViewThemeAbstract.Name = "ListViewThemeAbstract"
        Me.ListViewThemeAbstract.OwnerDraw = True
        Me.ListViewThemeAbstract.UseCompatibleStateImageBehavior = False
        '
        'PanelThemeTop
        '
        resources.ApplyResources(Me.PanelThemeTop, "PanelThemeTop")
        Me.PanelThemeTop.Controls.Add(Me.RadioThemeAbstract)
        Me.PanelThemeTop.Controls.Add(Me.RadioThemeColorFix)
        Me.PanelThemeTop.Name = "PanelThemeTop"
        '
        'RadioThemeAbstract
        '
        resources.ApplyResources(Me.RadioThemeAbstract, "RadioThemeAbstract")
        Me.RadioThemeAbstract.Name = "RadioThemeAbstract"
        Me.RadioThemeAbstract.TabStop = True
        Me.RadioThemeAbstract.UseVisualStyleBackColor = True
        '
        'RadioThemeColorFix
        '
        resources.ApplyResources(Me.RadioThemeColorFix, "RadioThemeColorFix")
        Me.RadioThemeColorFix.Checked = True
        Me.RadioThemeColorFix.Name = "RadioThemeColorFix"
        Me.RadioThemeColorFix.TabStop = True
        Me.RadioThemeColorFix.UseVisualStyleBackColor = True
        '
        'TabColor
        '
        resources.ApplyResources(Me.TabColor, "TabColor")
        Me.TabColor.Controls.Add(Me.PanelBackPreview)
        Me.TabColor.Controls.Add(Me.UcPalette1)
        Me.TabColor.Name = "TabColor"
        Me.TabColor.UseVisualStyleBackColor = True
        '
        'PanelBackPreview
        '
        resources.ApplyResources(Me.PanelBackPreview, "PanelBackPreview")
        Me.PanelBackPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelBackPreview.Controls.Add(Me.PanelPreview)
        Me.PanelBackPreview.Name = "PanelBackPreview"
        '
        'PanelPreview
        '
        resources.ApplyResources(Me.PanelPreview, "PanelPreview")
        Me.PanelPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelPreview.Name = "PanelPreview"
        '
        'UcPalette1
        '
        resources.ApplyResources(Me.UcPalette1, "UcPalette1")
        Me.UcPalette1.m_progridpalette = Nothing
        Me.UcPalette1.Name = "UcPalette1"
        '
        'PanelBottom
        '
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Controls.Add(Me.PanelButtonPreviousNext)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'ImageListStyleThumbs
        '
        Me.ImageListStyleThumbs.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.ImageListStyleThumbs, "ImageListStyleThumbs")
        Me.ImageListStyleThumbs.TransparentColor = System.Drawing.Color.Transparent
        '
        'PanelTop
        '
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Controls.Add(Me.LabelStep2)
        Me.PanelTop.Controls.Add(Me.LabelStep)
        Me.PanelTop.Controls.Add(Me.PanelTopLeft)
        Me.PanelTop.Name = "PanelTop"
        '
        'LabelStep2
        '
        resources.ApplyResources(Me.LabelStep2, "LabelStep2")
        Me.LabelStep2.Name = "LabelStep2"
        '
        'LabelStep
        '
        resources.ApplyResources(Me.LabelStep, "LabelStep")
        Me.LabelStep.Name = "LabelStep"
        '
        'PanelTopLeft
        '
        resources.ApplyResources(Me.PanelTopLeft, "PanelTopLeft")
        Me.PanelTopLeft.Name = "PanelTopLeft"
        '
        'UCCreatePage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "UCCreatePage"
        Me.PanelPage.ResumeLayout(False)
        Me.PanelPage.PerformLayout()
        Me.PanelButtonPreviousNext.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.TabStyle.ResumeLayout(False)
        Me.PanelStyleFill.ResumeLayout(False)
        Me.PanelStyleTop.ResumeLayout(False)
        Me.PanelStyleTop.PerformLayout()
        Me.TabPage.ResumeLayout(False)
        Me.TabTheme.ResumeLayout(False)
        Me.PanelThemeFill.ResumeLayout(False)
        Me.PanelThemeTop.ResumeLayout(False)
        Me.PanelThemeTop.PerformLayout()
        Me.TabColor.ResumeLayout(False)
        Me.PanelBackPreview.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ListViewStyleV5 As System.Windows.Forms.ListView
    Friend WithEvents LabelSubFolder As System.Windows.Forms.Label
    Friend WithEvents PanelPage As System.Windows.Forms.Panel
    Friend WithEvents ButPrevious As System.Windows.Forms.Button
    Friend WithEvents ButNext As System.Windows.Forms.Button
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabStyle As System.Windows.Forms.TabPage
    Friend WithEvents TabTheme As System.Windows.Forms.TabPage
    Friend WithEvents butNewFolder As System.Windows.Forms.Button
    Friend WithEvents cboFolders As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents LabelIndexLangage As System.Windows.Forms.Label
    Friend WithEvents cboStartPage As System.Windows.Forms.ComboBox
    Friend WithEvents ImageListStyleThumbs As System.Windows.Forms.ImageList
    Public WithEvents cboExtention As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage As System.Windows.Forms.TabPage
    Friend WithEvents TabColor As System.Windows.Forms.TabPage
    Friend WithEvents PanelButtonPreviousNext As System.Windows.Forms.Panel
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents LabelStep As System.Windows.Forms.Label
    Friend WithEvents ListViewThemeColorFix As System.Windows.Forms.ListView
    Friend WithEvents ListViewPage As System.Windows.Forms.ListView
    Friend WithEvents ListViewThemeEmpty As System.Windows.Forms.ListView
    Friend WithEvents LabelEmpty As System.Windows.Forms.Label
    Friend WithEvents UcPalette1 As UCPalette
    Friend WithEvents PanelPreview As UCCreatePage.LMPanel
    Friend WithEvents PanelBackPreview As System.Windows.Forms.Panel
    Friend WithEvents TextPageName As System.Windows.Forms.TextBox
    Friend WithEvents ButFinish As System.Windows.Forms.Button
    Friend WithEvents ListViewThemeAbstract As System.Windows.Forms.ListView
    Friend WithEvents PanelThemeTop As System.Windows.Forms.Panel
    Friend WithEvents PanelThemeFill As System.Windows.Forms.Panel
    Friend WithEvents RadioThemeAbstract As System.Windows.Forms.RadioButton
    Friend WithEvents RadioThemeColorFix As System.Windows.Forms.RadioButton
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelTopLeft As System.Windows.Forms.Panel
    Friend WithEvents ListViewStyleVx As System.Windows.Forms.ListView
    Friend WithEvents PanelStyleFill As System.Windows.Forms.Panel
    Friend WithEvents PanelStyleTop As System.Windows.Forms.Panel
    Friend WithEvents RadioStyleVx As System.Windows.Forms.RadioButton
    Friend WithEvents RadioStyleV5 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelStep2 As System.Windows.Forms.Label
    Friend WithEvents ListViewStyleV6 As System.Windows.Forms.ListView
    Friend WithEvents RadioStyleV6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioStyleV7 As System.Windows.Forms.RadioButton
    Friend WithEvents ListViewStyleV7 As System.Windows.Forms.ListView
    Friend WithEvents BtnCreate As System.Windows.Forms.Button

End Class
