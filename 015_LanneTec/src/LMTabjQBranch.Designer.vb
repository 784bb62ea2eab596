Partial Class LMTabjQBranch
    Inherits LMTabBranch

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LMTabjQBranch))
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.butDesktopVersion = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.butPhone = New System.Windows.Forms.Button()
        Me.butFile = New System.Windows.Forms.Button()
        Me.lblAnchor = New System.Windows.Forms.Label()
        Me.butAnchor = New System.Windows.Forms.Button()
        Me.lblGadget = New System.Windows.Forms.Label()
        Me.butGadget = New System.Windows.Forms.Button()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.lblUrl = New System.Windows.Forms.Label()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.lblPage = New System.Windows.Forms.Label()
        Me.butEmail = New System.Windows.Forms.Button()
        Me.butURL = New System.Windows.Forms.Button()
        Me.butPage = New System.Windows.Forms.Button()
        Me.butDelLink = New System.Windows.Forms.Button()
        Me.LmShadowLine1 = New LMUtilRes11.LMShadowLine()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLink = New LMUtilRes11.LMPathBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDelay = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LmShadowLine2 = New LMUtilRes11.LMShadowLine()
        Me.chkDimension = New System.Windows.Forms.CheckBox()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkScrollbars = New System.Windows.Forms.CheckBox()
        Me.chkMenuBar = New System.Windows.Forms.CheckBox()
        Me.chkStatusBar = New System.Windows.Forms.CheckBox()
        Me.chkToolBar = New System.Windows.Forms.CheckBox()
        Me.chkResizable = New System.Windows.Forms.CheckBox()
        Me.txtWindowName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanWindow = New System.Windows.Forms.Panel()
        Me.GroupBoxSettings = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.cboTarget = New System.Windows.Forms.ComboBox()
        Me.cboIFrameName = New System.Windows.Forms.ComboBox()
        Me.panWindowName = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LmShadowLine3 = New LMUtilRes11.LMShadowLine()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboPageEffect = New System.Windows.Forms.ComboBox()
        Me.Panel8.SuspendLayout()
        Me.PanWindow.SuspendLayout()
        Me.GroupBoxSettings.SuspendLayout()
        Me.panWindowName.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        Me.ImageUtilList.Images.SetKeyName(2, "")
        Me.ImageUtilList.Images.SetKeyName(3, "")
        Me.ImageUtilList.Images.SetKeyName(4, "")
        Me.ImageUtilList.Images.SetKeyName(5, "")
        Me.ImageUtilList.Images.SetKeyName(6, "")
        Me.ImageUtilList.Images.SetKeyName(7, "")
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        Me.ToolTip1.SetToolTip(Me.Label43, resources.GetString("Label43.ToolTip"))
        '
        'Panel8
        '
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.Controls.Add(Me.Label11)
        Me.Panel8.Controls.Add(Me.butDesktopVersion)
        Me.Panel8.Controls.Add(Me.Label5)
        Me.Panel8.Controls.Add(Me.butPhone)
        Me.Panel8.Controls.Add(Me.butFile)
        Me.Panel8.Controls.Add(Me.lblAnchor)
        Me.Panel8.Controls.Add(Me.butAnchor)
        Me.Panel8.Controls.Add(Me.lblGadget)
        Me.Panel8.Controls.Add(Me.butGadget)
        Me.Panel8.Controls.Add(Me.lblEmail)
        Me.Panel8.Controls.Add(Me.lblUrl)
        Me.Panel8.Controls.Add(Me.lblFile)
        Me.Panel8.Controls.Add(Me.lblPage)
        Me.Panel8.Controls.Add(Me.butEmail)
        Me.Panel8.Controls.Add(Me.butURL)
        Me.Panel8.Controls.Add(Me.butPage)
        Me.Panel8.Name = "Panel8"
        Me.ToolTip1.SetToolTip(Me.Panel8, resources.GetString("Panel8.ToolTip"))
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label11.Name = "Label11"
        Me.ToolTip1.SetToolTip(Me.Label11, resources.GetString("Label11.ToolTip"))
        '
        'butDesktopVersion
        '
        resources.ApplyResources(Me.butDesktopVersion, "butDesktopVersion")
        Me.butDesktopVersion.Name = "butDesktopVersion"
        Me.ToolTip1.SetToolTip(Me.butDesktopVersion, resources.GetString("butDesktopVersion.ToolTip"))
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label5.Name = "Label5"
        Me.ToolTip1.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        '
        'butPhone
        '
        resources.ApplyResources(Me.butPhone, "butPhone")
        Me.butPhone.ImageList = Me.ImageUtilList
        Me.butPhone.Name = "butPhone"
        Me.ToolTip1.SetToolTip(Me.butPhone, resources.GetString("butPhone.ToolTip"))
        '
        'butFile
        '
        resources.ApplyResources(Me.butFile, "butFile")
        Me.butFile.ImageList = Me.ImageUtilList
        Me.butFile.Name = "butFile"
        Me.ToolTip1.SetToolTip(Me.butFile, resources.GetString("butFile.ToolTip"))
        '
        'lblAnchor
        '
        resources.ApplyResources(Me.lblAnchor, "lblAnchor")
        Me.lblAnchor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblAnchor.Name = "lblAnchor"
        Me.ToolTip1.SetToolTip(Me.lblAnchor, resources.GetString("lblAnchor.ToolTip"))
        '
        'butAnchor
        '
        resources.ApplyResources(Me.butAnchor, "butAnchor")
        Me.butAnchor.ImageList = Me.ImageUtilList
        Me.butAnchor.Name = "butAnchor"
        Me.ToolTip1.SetToolTip(Me.butAnchor, resources.GetString("butAnchor.ToolTip"))
        '
        'lblGadget
        '
        resources.ApplyResources(Me.lblGadget, "lblGadget")
        Me.lblGadget.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGadget.Name = "lblGadget"
        Me.ToolTip1.SetToolTip(Me.lblGadget, resources.GetString("lblGadget.ToolTip"))
        '
        'butGadget
        '
        resources.ApplyResources(Me.butGadget, "butGadget")
        Me.butGadget.ImageList = Me.ImageUtilList
        Me.butGadget.Name = "butGadget"
        Me.ToolTip1.SetToolTip(Me.butGadget, resources.GetString("butGadget.ToolTip"))
        '
        'lblEmail
        '
        resources.ApplyResources(Me.lblEmail, "lblEmail")
        Me.lblEmail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblEmail.Name = "lblEmail"
        Me.ToolTip1.SetToolTip(Me.lblEmail, resources.GetString("lblEmail.ToolTip"))
        '
        'lblUrl
        '
        resources.ApplyResources(Me.lblUrl, "lblUrl")
        Me.lblUrl.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblUrl.Name = "lblUrl"
        Me.ToolTip1.SetToolTip(Me.lblUrl, resources.GetString("lblUrl.ToolTip"))
        '
        'lblFile
        '
        resources.ApplyResources(Me.lblFile, "lblFile")
        Me.lblFile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblFile.Name = "lblFile"
        Me.ToolTip1.SetToolTip(Me.lblFile, resources.GetString("lblFile.ToolTip"))
        '
        'lblPage
        '
        resources.ApplyResources(Me.lblPage, "lblPage")
        Me.lblPage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPage.Name = "lblPage"
        Me.ToolTip1.SetToolTip(Me.lblPage, resources.GetString("lblPage.ToolTip"))
        '
        'butEmail
        '
        resources.ApplyResources(Me.butEmail, "butEmail")
        Me.butEmail.ImageList = Me.ImageUtilList
        Me.butEmail.Name = "butEmail"
        Me.ToolTip1.SetToolTip(Me.butEmail, resources.GetString("butEmail.ToolTip"))
        '
        'butURL
        '
        resources.ApplyResources(Me.butURL, "butURL")
        Me.butURL.ImageList = Me.ImageUtilList
        Me.butURL.Name = "butURL"
        Me.ToolTip1.SetToolTip(Me.butURL, resources.GetString("butURL.ToolTip"))
        '
        'butPage
        '
        resources.ApplyResources(Me.butPage, "butPage")
        Me.butPage.ImageList = Me.ImageUtilList
        Me.butPage.Name = "butPage"
        Me.ToolTip1.SetToolTip(Me.butPage, resources.GetString("butPage.ToolTip"))
        '
        'butDelLink
        '
        resources.ApplyResources(Me.butDelLink, "butDelLink")
        Me.butDelLink.ImageList = Me.ImageUtilList
        Me.butDelLink.Name = "butDelLink"
        Me.ToolTip1.SetToolTip(Me.butDelLink, resources.GetString("butDelLink.ToolTip"))
        '
        'LmShadowLine1
        '
        resources.ApplyResources(Me.LmShadowLine1, "LmShadowLine1")
        Me.LmShadowLine1.Name = "LmShadowLine1"
        Me.ToolTip1.SetToolTip(Me.LmShadowLine1, resources.GetString("LmShadowLine1.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'txtLink
        '
        resources.ApplyResources(Me.txtLink, "txtLink")
        Me.txtLink.Name = "txtLink"
        Me.ToolTip1.SetToolTip(Me.txtLink, resources.GetString("txtLink.ToolTip"))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.ToolTip1.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'txtDelay
        '
        resources.ApplyResources(Me.txtDelay, "txtDelay")
        Me.txtDelay.Name = "txtDelay"
        Me.ToolTip1.SetToolTip(Me.txtDelay, resources.GetString("txtDelay.ToolTip"))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.ToolTip1.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'LmShadowLine2
        '
        resources.ApplyResources(Me.LmShadowLine2, "LmShadowLine2")
        Me.LmShadowLine2.Name = "LmShadowLine2"
        Me.ToolTip1.SetToolTip(Me.LmShadowLine2, resources.GetString("LmShadowLine2.ToolTip"))
        '
        'chkDimension
        '
        resources.ApplyResources(Me.chkDimension, "chkDimension")
        Me.chkDimension.Name = "chkDimension"
        Me.ToolTip1.SetToolTip(Me.chkDimension, resources.GetString("chkDimension.ToolTip"))
        '
        'txtWidth
        '
        resources.ApplyResources(Me.txtWidth, "txtWidth")
        Me.txtWidth.Name = "txtWidth"
        Me.ToolTip1.SetToolTip(Me.txtWidth, resources.GetString("txtWidth.ToolTip"))
        '
        'txtHeight
        '
        resources.ApplyResources(Me.txtHeight, "txtHeight")
        Me.txtHeight.Name = "txtHeight"
        Me.ToolTip1.SetToolTip(Me.txtHeight, resources.GetString("txtHeight.ToolTip"))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.ToolTip1.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        Me.ToolTip1.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        '
        'chkScrollbars
        '
        resources.ApplyResources(Me.chkScrollbars, "chkScrollbars")
        Me.chkScrollbars.Checked = True
        Me.chkScrollbars.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkScrollbars.Name = "chkScrollbars"
        Me.ToolTip1.SetToolTip(Me.chkScrollbars, resources.GetString("chkScrollbars.ToolTip"))
        '
        'chkMenuBar
        '
        resources.ApplyResources(Me.chkMenuBar, "chkMenuBar")
        Me.chkMenuBar.Checked = True
        Me.chkMenuBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMenuBar.Name = "chkMenuBar"
        Me.ToolTip1.SetToolTip(Me.chkMenuBar, resources.GetString("chkMenuBar.ToolTip"))
        '
        'chkStatusBar
        '
        resources.ApplyResources(Me.chkStatusBar, "chkStatusBar")
        Me.chkStatusBar.Checked = True
        Me.chkStatusBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkStatusBar.Name = "chkStatusBar"
        Me.ToolTip1.SetToolTip(Me.chkStatusBar, resources.GetString("chkStatusBar.ToolTip"))
        '
        'chkToolBar
        '
        resources.ApplyResources(Me.chkToolBar, "chkToolBar")
        Me.chkToolBar.Checked = True
        Me.chkToolBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToolBar.Name = "chkToolBar"
        Me.ToolTip1.SetToolTip(Me.chkToolBar, resources.GetString("chkToolBar.ToolTip"))
        '
        'chkResizable
        '
        resources.ApplyResources(Me.chkResizable, "chkResizable")
        Me.chkResizable.Checked = True
        Me.chkResizable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkResizable.Name = "chkResizable"
        Me.ToolTip1.SetToolTip(Me.chkResizable, resources.GetString("chkResizable.ToolTip"))
        '
        'txtWindowName
        '
        resources.ApplyResources(Me.txtWindowName, "txtWindowName")
        Me.txtWindowName.Name = "txtWindowName"
        Me.ToolTip1.SetToolTip(Me.txtWindowName, resources.GetString("txtWindowName.ToolTip"))
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        Me.ToolTip1.SetToolTip(Me.Label8, resources.GetString("Label8.ToolTip"))
        '
        'PanWindow
        '
        resources.ApplyResources(Me.PanWindow, "PanWindow")
        Me.PanWindow.Controls.Add(Me.GroupBoxSettings)
        Me.PanWindow.Controls.Add(Me.Label15)
        Me.PanWindow.Controls.Add(Me.cboTarget)
        Me.PanWindow.Controls.Add(Me.cboIFrameName)
        Me.PanWindow.Controls.Add(Me.txtWindowName)
        Me.PanWindow.Controls.Add(Me.Label8)
        Me.PanWindow.Name = "PanWindow"
        Me.ToolTip1.SetToolTip(Me.PanWindow, resources.GetString("PanWindow.ToolTip"))
        '
        'GroupBoxSettings
        '
        resources.ApplyResources(Me.GroupBoxSettings, "GroupBoxSettings")
        Me.GroupBoxSettings.Controls.Add(Me.chkDimension)
        Me.GroupBoxSettings.Controls.Add(Me.chkMenuBar)
        Me.GroupBoxSettings.Controls.Add(Me.txtWidth)
        Me.GroupBoxSettings.Controls.Add(Me.chkResizable)
        Me.GroupBoxSettings.Controls.Add(Me.txtHeight)
        Me.GroupBoxSettings.Controls.Add(Me.chkToolBar)
        Me.GroupBoxSettings.Controls.Add(Me.Label6)
        Me.GroupBoxSettings.Controls.Add(Me.chkStatusBar)
        Me.GroupBoxSettings.Controls.Add(Me.Label7)
        Me.GroupBoxSettings.Controls.Add(Me.chkScrollbars)
        Me.GroupBoxSettings.Name = "GroupBoxSettings"
        Me.GroupBoxSettings.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBoxSettings, resources.GetString("GroupBoxSettings.ToolTip"))
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        Me.ToolTip1.SetToolTip(Me.Label15, resources.GetString("Label15.ToolTip"))
        '
        'cboTarget
        '
        resources.ApplyResources(Me.cboTarget, "cboTarget")
        Me.cboTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTarget.FormattingEnabled = True
        Me.cboTarget.Items.AddRange(New Object() {resources.GetString("cboTarget.Items"), resources.GetString("cboTarget.Items1"), resources.GetString("cboTarget.Items2"), resources.GetString("cboTarget.Items3"), resources.GetString("cboTarget.Items4"), resources.GetString("cboTarget.Items5")})
        Me.cboTarget.Name = "cboTarget"
        Me.ToolTip1.SetToolTip(Me.cboTarget, resources.GetString("cboTarget.ToolTip"))
        '
        'cboIFrameName
        '
        resources.ApplyResources(Me.cboIFrameName, "cboIFrameName")
        Me.cboIFrameName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboIFrameName.FormattingEnabled = True
        Me.cboIFrameName.Name = "cboIFrameName"
        Me.ToolTip1.SetToolTip(Me.cboIFrameName, resources.GetString("cboIFrameName.ToolTip"))
        '
        'panWindowName
        '
        resources.ApplyResources(Me.panWindowName, "panWindowName")
        Me.panWindowName.Controls.Add(Me.Label1)
        Me.panWindowName.Controls.Add(Me.LmShadowLine2)
        Me.panWindowName.Name = "panWindowName"
        Me.ToolTip1.SetToolTip(Me.panWindowName, resources.GetString("panWindowName.ToolTip"))
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        Me.ToolTip1.SetToolTip(Me.Label9, resources.GetString("Label9.ToolTip"))
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
        Me.ToolTip1.SetToolTip(Me.txtTitle, resources.GetString("txtTitle.ToolTip"))
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        Me.ToolTip1.SetToolTip(Me.Label16, resources.GetString("Label16.ToolTip"))
        '
        'LmShadowLine3
        '
        resources.ApplyResources(Me.LmShadowLine3, "LmShadowLine3")
        Me.LmShadowLine3.Name = "LmShadowLine3"
        Me.ToolTip1.SetToolTip(Me.LmShadowLine3, resources.GetString("LmShadowLine3.ToolTip"))
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        Me.ToolTip1.SetToolTip(Me.Label10, resources.GetString("Label10.ToolTip"))
        '
        'cboPageEffect
        '
        resources.ApplyResources(Me.cboPageEffect, "cboPageEffect")
        Me.cboPageEffect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPageEffect.FormattingEnabled = True
        Me.cboPageEffect.Name = "cboPageEffect"
        Me.cboPageEffect.Sorted = True
        Me.ToolTip1.SetToolTip(Me.cboPageEffect, resources.GetString("cboPageEffect.ToolTip"))
        '
        'LMTabjQBranch
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.panWindowName)
        Me.Controls.Add(Me.cboPageEffect)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.LmShadowLine3)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.PanWindow)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDelay)
        Me.Controls.Add(Me.txtLink)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label43)
        Me.Controls.Add(Me.butDelLink)
        Me.Controls.Add(Me.Panel8)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LmShadowLine1)
        Me.Name = "LMTabjQBranch"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.PanWindow.ResumeLayout(False)
        Me.PanWindow.PerformLayout()
        Me.GroupBoxSettings.ResumeLayout(False)
        Me.GroupBoxSettings.PerformLayout()
        Me.panWindowName.ResumeLayout(False)
        Me.panWindowName.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents butDesktopVersion As System.Windows.Forms.Button

    Friend WithEvents GroupBoxSettings As System.Windows.Forms.GroupBox
    Friend WithEvents cboIFrameName As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents butPhone As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cboPageEffect As System.Windows.Forms.ComboBox
    Friend WithEvents cboTarget As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine3 As LMUtilRes11.LMShadowLine
    Friend WithEvents panWindowName As System.Windows.Forms.Panel
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblUrl As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine1 As LMUtilRes11.LMShadowLine
    Friend WithEvents butEmail As System.Windows.Forms.Button
    Friend WithEvents butURL As System.Windows.Forms.Button
    Friend WithEvents butDelLink As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtLink As LMUtilRes11.LMPathBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDelay As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblGadget As System.Windows.Forms.Label
    Friend WithEvents butGadget As System.Windows.Forms.Button
    Friend WithEvents lblAnchor As System.Windows.Forms.Label
    Friend WithEvents butAnchor As System.Windows.Forms.Button
    Friend WithEvents butFile As System.Windows.Forms.Button
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents butPage As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine2 As LMUtilRes11.LMShadowLine
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkScrollbars As System.Windows.Forms.CheckBox
    Friend WithEvents chkMenuBar As System.Windows.Forms.CheckBox
    Friend WithEvents chkDimension As System.Windows.Forms.CheckBox
    Friend WithEvents chkResizable As System.Windows.Forms.CheckBox
    Friend WithEvents chkToolBar As System.Windows.Forms.CheckBox
    Friend WithEvents chkStatusBar As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtWindowName As System.Windows.Forms.TextBox
    Friend WithEvents PanWindow As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
End Class
