<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCCreatePageMC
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCCreatePageMC))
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
        Me.ButPrevious = New System.Windows.Forms.Button()
        Me.ButNext = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.PanelButtonPreviousNext = New System.Windows.Forms.Panel()
        Me.ButFinish = New System.Windows.Forms.Button()
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabStyle = New System.Windows.Forms.TabPage()
        Me.PanelStyleFill = New System.Windows.Forms.Panel()
        Me.ListViewStyleV1 = New System.Windows.Forms.ListView()
        Me.PanelStyleTop = New System.Windows.Forms.Panel()
        Me.TabPage = New System.Windows.Forms.TabPage()
        Me.ListViewPage = New System.Windows.Forms.ListView()
        Me.TabColor = New System.Windows.Forms.TabPage()
        Me.PanelBackPreview = New System.Windows.Forms.Panel()
        Me.PanelPreview = New LanneTec.UCCreatePageMC.LMPanel()
        Me.UcPalette1 = New LanneTec.UCPalette()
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
        Me.TabPage.SuspendLayout()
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
        Me.PanelButtonPreviousNext.Controls.Add(Me.ButFinish)
        Me.PanelButtonPreviousNext.Controls.Add(Me.ButNext)
        Me.PanelButtonPreviousNext.Controls.Add(Me.ButPrevious)
        Me.PanelButtonPreviousNext.Name = "PanelButtonPreviousNext"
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
        Me.PanelStyleFill.Controls.Add(Me.ListViewStyleV1)
        Me.PanelStyleFill.Name = "PanelStyleFill"
        '
        'ListViewStyleV1
        '
        resources.ApplyResources(Me.ListViewStyleV1, "ListViewStyleV1")
        Me.ListViewStyleV1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewStyleV1.HideSelection = False
        Me.ListViewStyleV1.MultiSelect = False
        Me.ListViewStyleV1.Name = "ListViewStyleV1"
        Me.ListViewStyleV1.OwnerDraw = True
        Me.ListViewStyleV1.UseCompatibleStateImageBehavior = False
        '
        'PanelStyleTop
        '
        resources.ApplyResources(Me.PanelStyleTop, "PanelStyleTop")
        Me.PanelStyleTop.Name = "PanelStyleTop"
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
        'UCCreatePageMC
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.PanelBottom)
        Me.Name = "UCCreatePageMC"
        Me.PanelPage.ResumeLayout(False)
        Me.PanelPage.PerformLayout()
        Me.PanelButtonPreviousNext.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.TabStyle.ResumeLayout(False)
        Me.PanelStyleFill.ResumeLayout(False)
        Me.TabPage.ResumeLayout(False)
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
    Friend WithEvents LabelSubFolder As System.Windows.Forms.Label
    Friend WithEvents PanelPage As System.Windows.Forms.Panel
    Friend WithEvents ButPrevious As System.Windows.Forms.Button
    Friend WithEvents ButNext As System.Windows.Forms.Button
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabStyle As System.Windows.Forms.TabPage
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
    Friend WithEvents ListViewPage As System.Windows.Forms.ListView
    Friend WithEvents LabelEmpty As System.Windows.Forms.Label
    Friend WithEvents UcPalette1 As UCPalette
    Friend WithEvents PanelPreview As LMPanel
    Friend WithEvents PanelBackPreview As System.Windows.Forms.Panel
    Friend WithEvents TextPageName As System.Windows.Forms.TextBox
    Friend WithEvents ButFinish As System.Windows.Forms.Button
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelTopLeft As System.Windows.Forms.Panel
    Friend WithEvents PanelStyleFill As System.Windows.Forms.Panel
    Friend WithEvents PanelStyleTop As System.Windows.Forms.Panel
    Friend WithEvents LabelStep2 As System.Windows.Forms.Label
    Friend WithEvents ListViewStyleV1 As ListView
End Class
