<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectProject3
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectProject3))
        Me.panelEmptyPage = New System.Windows.Forms.Panel()
        Me.LabelEmptyText = New System.Windows.Forms.Label()
        Me.IconEmpty = New System.Windows.Forms.PictureBox()
        Me.panelTemplateCreator = New System.Windows.Forms.Panel()
        Me.LabelTemplateText = New System.Windows.Forms.Label()
        Me.IconTemplate = New System.Windows.Forms.PictureBox()
        Me.panelLegacyTemplate = New System.Windows.Forms.Panel()
        Me.labelLegacyText = New System.Windows.Forms.Label()
        Me.PanelWC6 = New System.Windows.Forms.Panel()
        Me.IconWC6 = New System.Windows.Forms.PictureBox()
        Me.LabelWC6Text = New System.Windows.Forms.Label()
        Me.PanelWC4 = New System.Windows.Forms.Panel()
        Me.IconWC4 = New System.Windows.Forms.PictureBox()
        Me.LabelWC4Text = New System.Windows.Forms.Label()
        Me.PanelWC5 = New System.Windows.Forms.Panel()
        Me.IconWC5 = New System.Windows.Forms.PictureBox()
        Me.LabelWC5Text = New System.Windows.Forms.Label()
        Me.PanelWC7 = New System.Windows.Forms.Panel()
        Me.IconWC7 = New System.Windows.Forms.PictureBox()
        Me.labelWC7Text = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.panelProject = New System.Windows.Forms.Panel()
        Me.OnedriveLabel = New System.Windows.Forms.Label()
        Me.buttonCancel = New System.Windows.Forms.Button()
        Me.buttonNext = New System.Windows.Forms.Button()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.TextBoxFolder = New LMUtilRes11.LMPathBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextProjectName = New System.Windows.Forms.TextBox()
        Me.buttonBrowse = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.m_UCCreatePage = New LanneTec.UCCreatePage()
        Me.panelEmptyPage.SuspendLayout()
        CType(Me.IconEmpty, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTemplateCreator.SuspendLayout()
        CType(Me.IconTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelLegacyTemplate.SuspendLayout()
        Me.PanelWC6.SuspendLayout()
        CType(Me.IconWC6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelWC4.SuspendLayout()
        CType(Me.IconWC4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelWC5.SuspendLayout()
        CType(Me.IconWC5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelWC7.SuspendLayout()
        CType(Me.IconWC7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelProject.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelEmptyPage
        '
        resources.ApplyResources(Me.panelEmptyPage, "panelEmptyPage")
        Me.panelEmptyPage.BackColor = System.Drawing.Color.White
        Me.panelEmptyPage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelEmptyPage.Controls.Add(Me.LabelEmptyText)
        Me.panelEmptyPage.Controls.Add(Me.IconEmpty)
        Me.panelEmptyPage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.panelEmptyPage.Name = "panelEmptyPage"
        '
        'LabelEmptyText
        '
        Me.LabelEmptyText.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LabelEmptyText, "LabelEmptyText")
        Me.LabelEmptyText.ForeColor = System.Drawing.Color.Black
        Me.LabelEmptyText.Name = "LabelEmptyText"
        '
        'IconEmpty
        '
        resources.ApplyResources(Me.IconEmpty, "IconEmpty")
        Me.IconEmpty.Name = "IconEmpty"
        Me.IconEmpty.TabStop = False
        '
        'panelTemplateCreator
        '
        resources.ApplyResources(Me.panelTemplateCreator, "panelTemplateCreator")
        Me.panelTemplateCreator.BackColor = System.Drawing.Color.White
        Me.panelTemplateCreator.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelTemplateCreator.Controls.Add(Me.LabelTemplateText)
        Me.panelTemplateCreator.Controls.Add(Me.IconTemplate)
        Me.panelTemplateCreator.Cursor = System.Windows.Forms.Cursors.Hand
        Me.panelTemplateCreator.Name = "panelTemplateCreator"
        '
        'LabelTemplateText
        '
        Me.LabelTemplateText.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LabelTemplateText, "LabelTemplateText")
        Me.LabelTemplateText.ForeColor = System.Drawing.Color.Black
        Me.LabelTemplateText.Name = "LabelTemplateText"
        '
        'IconTemplate
        '
        Me.IconTemplate.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.IconTemplate, "IconTemplate")
        Me.IconTemplate.Name = "IconTemplate"
        Me.IconTemplate.TabStop = False
        '
        'panelLegacyTemplate
        '
        Me.panelLegacyTemplate.BackColor = System.Drawing.Color.White
        Me.panelLegacyTemplate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelLegacyTemplate.Controls.Add(Me.labelLegacyText)
        Me.panelLegacyTemplate.Controls.Add(Me.PanelWC6)
        Me.panelLegacyTemplate.Controls.Add(Me.PanelWC4)
        Me.panelLegacyTemplate.Controls.Add(Me.PanelWC5)
        Me.panelLegacyTemplate.Controls.Add(Me.PanelWC7)
        Me.panelLegacyTemplate.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.panelLegacyTemplate, "panelLegacyTemplate")
        Me.panelLegacyTemplate.Name = "panelLegacyTemplate"
        '
        'labelLegacyText
        '
        Me.labelLegacyText.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.labelLegacyText, "labelLegacyText")
        Me.labelLegacyText.ForeColor = System.Drawing.Color.Black
        Me.labelLegacyText.Name = "labelLegacyText"
        '
        'PanelWC6
        '
        Me.PanelWC6.BackColor = System.Drawing.Color.Transparent
        Me.PanelWC6.Controls.Add(Me.IconWC6)
        Me.PanelWC6.Controls.Add(Me.LabelWC6Text)
        resources.ApplyResources(Me.PanelWC6, "PanelWC6")
        Me.PanelWC6.Name = "PanelWC6"
        '
        'IconWC6
        '
        resources.ApplyResources(Me.IconWC6, "IconWC6")
        Me.IconWC6.Name = "IconWC6"
        Me.IconWC6.TabStop = False
        '
        'LabelWC6Text
        '
        Me.LabelWC6Text.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LabelWC6Text, "LabelWC6Text")
        Me.LabelWC6Text.Name = "LabelWC6Text"
        '
        'PanelWC4
        '
        Me.PanelWC4.BackColor = System.Drawing.Color.Transparent
        Me.PanelWC4.Controls.Add(Me.IconWC4)
        Me.PanelWC4.Controls.Add(Me.LabelWC4Text)
        resources.ApplyResources(Me.PanelWC4, "PanelWC4")
        Me.PanelWC4.Name = "PanelWC4"
        '
        'IconWC4
        '
        resources.ApplyResources(Me.IconWC4, "IconWC4")
        Me.IconWC4.Name = "IconWC4"
        Me.IconWC4.TabStop = False
        '
        'LabelWC4Text
        '
        Me.LabelWC4Text.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LabelWC4Text, "LabelWC4Text")
        Me.LabelWC4Text.Name = "LabelWC4Text"
        '
        'PanelWC5
        '
        Me.PanelWC5.BackColor = System.Drawing.Color.Transparent
        Me.PanelWC5.Controls.Add(Me.IconWC5)
        Me.PanelWC5.Controls.Add(Me.LabelWC5Text)
        resources.ApplyResources(Me.PanelWC5, "PanelWC5")
        Me.PanelWC5.Name = "PanelWC5"
        '
        'IconWC5
        '
        resources.ApplyResources(Me.IconWC5, "IconWC5")
        Me.IconWC5.Name = "IconWC5"
        Me.IconWC5.TabStop = False
        '
        'LabelWC5Text
        '
        Me.LabelWC5Text.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LabelWC5Text, "LabelWC5Text")
        Me.LabelWC5Text.Name = "LabelWC5Text"
        '
        'PanelWC7
        '
        Me.PanelWC7.BackColor = System.Drawing.Color.Transparent
        Me.PanelWC7.Controls.Add(Me.IconWC7)
        Me.PanelWC7.Controls.Add(Me.labelWC7Text)
        resources.ApplyResources(Me.PanelWC7, "PanelWC7")
        Me.PanelWC7.Name = "PanelWC7"
        '
        'IconWC7
        '
        resources.ApplyResources(Me.IconWC7, "IconWC7")
        Me.IconWC7.Name = "IconWC7"
        Me.IconWC7.TabStop = False
        '
        'labelWC7Text
        '
        Me.labelWC7Text.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.labelWC7Text, "labelWC7Text")
        Me.labelWC7Text.ImageList = Me.ImageList1
        Me.labelWC7Text.Name = "labelWC7Text"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'panelProject
        '
        Me.panelProject.Controls.Add(Me.OnedriveLabel)
        Me.panelProject.Controls.Add(Me.buttonCancel)
        Me.panelProject.Controls.Add(Me.buttonNext)
        Me.panelProject.Controls.Add(Me.LabelTitle)
        Me.panelProject.Controls.Add(Me.TextBoxFolder)
        Me.panelProject.Controls.Add(Me.Label8)
        Me.panelProject.Controls.Add(Me.Label7)
        Me.panelProject.Controls.Add(Me.TextProjectName)
        Me.panelProject.Controls.Add(Me.buttonBrowse)
        resources.ApplyResources(Me.panelProject, "panelProject")
        Me.panelProject.Name = "panelProject"
        '
        'OnedriveLabel
        '
        resources.ApplyResources(Me.OnedriveLabel, "OnedriveLabel")
        Me.OnedriveLabel.Name = "OnedriveLabel"
        '
        'buttonCancel
        '
        resources.ApplyResources(Me.buttonCancel, "buttonCancel")
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.UseVisualStyleBackColor = True
        '
        'buttonNext
        '
        resources.ApplyResources(Me.buttonNext, "buttonNext")
        Me.buttonNext.Name = "buttonNext"
        Me.buttonNext.UseVisualStyleBackColor = True
        '
        'LabelTitle
        '
        resources.ApplyResources(Me.LabelTitle, "LabelTitle")
        Me.LabelTitle.Name = "LabelTitle"
        '
        'TextBoxFolder
        '
        resources.ApplyResources(Me.TextBoxFolder, "TextBoxFolder")
        Me.TextBoxFolder.Name = "TextBoxFolder"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'TextProjectName
        '
        resources.ApplyResources(Me.TextProjectName, "TextProjectName")
        Me.TextProjectName.Name = "TextProjectName"
        '
        'buttonBrowse
        '
        resources.ApplyResources(Me.buttonBrowse, "buttonBrowse")
        Me.buttonBrowse.ImageList = Me.ImageList1
        Me.buttonBrowse.Name = "buttonBrowse"
        Me.buttonBrowse.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog1
        '
        resources.ApplyResources(Me.FolderBrowserDialog1, "FolderBrowserDialog1")
        '
        'm_UCCreatePage
        '
        Me.m_UCCreatePage.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.m_UCCreatePage, "m_UCCreatePage")
        Me.m_UCCreatePage.Name = "m_UCCreatePage"
        '
        'FormSelectProject3
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panelLegacyTemplate)
        Me.Controls.Add(Me.panelTemplateCreator)
        Me.Controls.Add(Me.panelEmptyPage)
        Me.Controls.Add(Me.m_UCCreatePage)
        Me.Controls.Add(Me.panelProject)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSelectProject3"
        Me.panelEmptyPage.ResumeLayout(False)
        CType(Me.IconEmpty, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTemplateCreator.ResumeLayout(False)
        CType(Me.IconTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelLegacyTemplate.ResumeLayout(False)
        Me.PanelWC6.ResumeLayout(False)
        CType(Me.IconWC6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelWC4.ResumeLayout(False)
        CType(Me.IconWC4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelWC5.ResumeLayout(False)
        CType(Me.IconWC5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelWC7.ResumeLayout(False)
        CType(Me.IconWC7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelProject.ResumeLayout(False)
        Me.panelProject.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panelEmptyPage As Panel
    Friend WithEvents panelTemplateCreator As Panel
    Friend WithEvents panelLegacyTemplate As Panel
    Friend WithEvents panelProject As Panel
    Friend WithEvents LabelTitle As Label
    Friend WithEvents TextBoxFolder As LMUtilRes11.LMPathBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents TextProjectName As TextBox
    Friend WithEvents buttonBrowse As Button
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents buttonNext As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents m_UCCreatePage As UCCreatePage
    Friend WithEvents buttonCancel As Button
    Friend WithEvents IconEmpty As PictureBox
    Friend WithEvents IconWC7 As PictureBox
    Friend WithEvents IconTemplate As PictureBox
    Friend WithEvents LabelEmptyText As Label
    Friend WithEvents LabelTemplateText As Label
    Friend WithEvents labelWC7Text As Label
    Friend WithEvents PanelWC7 As Panel
    Friend WithEvents PanelWC4 As Panel
    Friend WithEvents IconWC4 As PictureBox
    Friend WithEvents LabelWC4Text As Label
    Friend WithEvents PanelWC5 As Panel
    Friend WithEvents IconWC5 As PictureBox
    Friend WithEvents LabelWC5Text As Label
    Friend WithEvents PanelWC6 As Panel
    Friend WithEvents IconWC6 As PictureBox
    Friend WithEvents LabelWC6Text As Label
    Friend WithEvents labelLegacyText As Label
    Friend WithEvents OnedriveLabel As Label
End Class
