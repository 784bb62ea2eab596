Partial Class FormMenu
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButOk As System.Windows.Forms.Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents TabControlGlobal As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine1 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine3 As LMUtilRes11.LMShadowLine
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents rad2D As System.Windows.Forms.RadioButton
    Friend WithEvents radImage As System.Windows.Forms.RadioButton
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents radHorz As System.Windows.Forms.RadioButton
    Friend WithEvents radVert As System.Windows.Forms.RadioButton
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine7 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine8 As LMUtilRes11.LMShadowLine
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtRootWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtRootHeight As System.Windows.Forms.TextBox
    Friend WithEvents radRootFixed As System.Windows.Forms.RadioButton
    Friend WithEvents radRootVariable As System.Windows.Forms.RadioButton
    Friend WithEvents radRootLargest As System.Windows.Forms.RadioButton
    Friend WithEvents txtSubWidth As System.Windows.Forms.TextBox
    Friend WithEvents txtSubHeight As System.Windows.Forms.TextBox
    Friend WithEvents radSubFixed As System.Windows.Forms.RadioButton
    Friend WithEvents radSubLargest As System.Windows.Forms.RadioButton
    Friend WithEvents txtFrameThickness As System.Windows.Forms.TextBox
    Friend WithEvents radNone As System.Windows.Forms.RadioButton
    Friend WithEvents rad3D As System.Windows.Forms.RadioButton
    Friend WithEvents radSimple As System.Windows.Forms.RadioButton
    Friend WithEvents lblThickness As System.Windows.Forms.Label
    Friend WithEvents panSubFixed As System.Windows.Forms.Panel
    Friend WithEvents panRootFixed As System.Windows.Forms.Panel
    Friend WithEvents panFramePreview As System.Windows.Forms.Panel
    Friend WithEvents lblFrameColor As System.Windows.Forms.Label
    Friend WithEvents butFrameColor As System.Windows.Forms.Button
    Friend WithEvents UcItemProps1 As UCItemProps
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine4 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkAutoOpen As System.Windows.Forms.CheckBox
    Friend WithEvents txtOffsetX As System.Windows.Forms.TextBox
    Friend WithEvents txtOffsetY As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine2 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine5 As LMUtilRes11.LMShadowLine
    Friend WithEvents txtPosX As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtPosY As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine6 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine9 As LMUtilRes11.LMShadowLine
    Friend WithEvents UcItems1 As UCItems
    Friend WithEvents txtFilename As LMUtilRes11.LMPathBox
    Friend WithEvents butMenuManager As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMenu))
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButOk = New System.Windows.Forms.Button()
        Me.ButCancel = New System.Windows.Forms.Button()
        Me.TabControlGlobal = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.butMenuManager = New System.Windows.Forms.Button()
        Me.txtFilename = New LMUtilRes11.LMPathBox()
        Me.UcItems1 = New UCItems()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtPosY = New System.Windows.Forms.TextBox()
        Me.txtPosX = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LmShadowLine5 = New LMUtilRes11.LMShadowLine()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LmShadowLine2 = New LMUtilRes11.LMShadowLine()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.radHorz = New System.Windows.Forms.RadioButton()
        Me.radVert = New System.Windows.Forms.RadioButton()
        Me.LmShadowLine3 = New LMUtilRes11.LMShadowLine()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LmShadowLine1 = New LMUtilRes11.LMShadowLine()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LmShadowLine9 = New LMUtilRes11.LMShadowLine()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LmShadowLine6 = New LMUtilRes11.LMShadowLine()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.rad2D = New System.Windows.Forms.RadioButton()
        Me.radImage = New System.Windows.Forms.RadioButton()
        Me.UcItemProps1 = New UCItemProps()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.panFramePreview = New System.Windows.Forms.Panel()
        Me.txtFrameThickness = New System.Windows.Forms.TextBox()
        Me.lblFrameColor = New System.Windows.Forms.Label()
        Me.butFrameColor = New System.Windows.Forms.Button()
        Me.radNone = New System.Windows.Forms.RadioButton()
        Me.rad3D = New System.Windows.Forms.RadioButton()
        Me.radSimple = New System.Windows.Forms.RadioButton()
        Me.lblThickness = New System.Windows.Forms.Label()
        Me.chkAutoOpen = New System.Windows.Forms.CheckBox()
        Me.txtOffsetX = New System.Windows.Forms.TextBox()
        Me.txtOffsetY = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.LmShadowLine4 = New LMUtilRes11.LMShadowLine()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.LmShadowLine8 = New LMUtilRes11.LMShadowLine()
        Me.LmShadowLine7 = New LMUtilRes11.LMShadowLine()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.panRootFixed = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtRootHeight = New System.Windows.Forms.TextBox()
        Me.txtRootWidth = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.radRootFixed = New System.Windows.Forms.RadioButton()
        Me.radRootVariable = New System.Windows.Forms.RadioButton()
        Me.radRootLargest = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.panSubFixed = New System.Windows.Forms.Panel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtSubHeight = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtSubWidth = New System.Windows.Forms.TextBox()
        Me.radSubFixed = New System.Windows.Forms.RadioButton()
        Me.radSubLargest = New System.Windows.Forms.RadioButton()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.TabControlGlobal.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.panRootFixed.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.panSubFixed.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.Controls.Add(Me.ButOk)
        Me.Panel1.Controls.Add(Me.ButCancel)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        Me.ToolTip1.SetToolTip(Me.Panel1, resources.GetString("Panel1.ToolTip"))
        '
        'ButOk
        '
        Me.ButOk.AccessibleDescription = Nothing
        Me.ButOk.AccessibleName = Nothing
        resources.ApplyResources(Me.ButOk, "ButOk")
        Me.ButOk.BackgroundImage = Nothing
        Me.ButOk.Font = Nothing
        Me.ButOk.Name = "ButOk"
        Me.ToolTip1.SetToolTip(Me.ButOk, resources.GetString("ButOk.ToolTip"))
        '
        'ButCancel
        '
        Me.ButCancel.AccessibleDescription = Nothing
        Me.ButCancel.AccessibleName = Nothing
        resources.ApplyResources(Me.ButCancel, "ButCancel")
        Me.ButCancel.BackgroundImage = Nothing
        Me.ButCancel.Font = Nothing
        Me.ButCancel.Name = "ButCancel"
        Me.ToolTip1.SetToolTip(Me.ButCancel, resources.GetString("ButCancel.ToolTip"))
        '
        'TabControlGlobal
        '
        Me.TabControlGlobal.AccessibleDescription = Nothing
        Me.TabControlGlobal.AccessibleName = Nothing
        resources.ApplyResources(Me.TabControlGlobal, "TabControlGlobal")
        Me.TabControlGlobal.BackgroundImage = Nothing
        Me.TabControlGlobal.Controls.Add(Me.TabPage1)
        Me.TabControlGlobal.Controls.Add(Me.TabPage3)
        Me.TabControlGlobal.Controls.Add(Me.TabPage2)
        Me.TabControlGlobal.Cursor = System.Windows.Forms.Cursors.Default
        Me.TabControlGlobal.Font = Nothing
        Me.TabControlGlobal.Name = "TabControlGlobal"
        Me.TabControlGlobal.SelectedIndex = 0
        Me.ToolTip1.SetToolTip(Me.TabControlGlobal, resources.GetString("TabControlGlobal.ToolTip"))
        '
        'TabPage1
        '
        Me.TabPage1.AccessibleDescription = Nothing
        Me.TabPage1.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackgroundImage = Nothing
        Me.TabPage1.Controls.Add(Me.butMenuManager)
        Me.TabPage1.Controls.Add(Me.txtFilename)
        Me.TabPage1.Controls.Add(Me.UcItems1)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.txtPosY)
        Me.TabPage1.Controls.Add(Me.txtPosX)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.LmShadowLine5)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.LmShadowLine2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Panel3)
        Me.TabPage1.Controls.Add(Me.LmShadowLine3)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.LmShadowLine1)
        Me.TabPage1.Controls.Add(Me.txtName)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Font = Nothing
        Me.TabPage1.Name = "TabPage1"
        Me.ToolTip1.SetToolTip(Me.TabPage1, resources.GetString("TabPage1.ToolTip"))
        '
        'butMenuManager
        '
        Me.butMenuManager.AccessibleDescription = Nothing
        Me.butMenuManager.AccessibleName = Nothing
        resources.ApplyResources(Me.butMenuManager, "butMenuManager")
        Me.butMenuManager.BackgroundImage = Nothing
        Me.butMenuManager.Font = Nothing
        Me.butMenuManager.ImageList = Me.ImageUtilList
        Me.butMenuManager.Name = "butMenuManager"
        Me.ToolTip1.SetToolTip(Me.butMenuManager, resources.GetString("butMenuManager.ToolTip"))
        '
        'txtFilename
        '
        Me.txtFilename.AccessibleDescription = Nothing
        Me.txtFilename.AccessibleName = Nothing
        resources.ApplyResources(Me.txtFilename, "txtFilename")
        Me.txtFilename.BackgroundImage = Nothing
        Me.txtFilename.Font = Nothing
        Me.txtFilename.Name = "txtFilename"
        Me.ToolTip1.SetToolTip(Me.txtFilename, resources.GetString("txtFilename.ToolTip"))
        '
        'UcItems1
        '
        Me.UcItems1.AccessibleDescription = Nothing
        Me.UcItems1.AccessibleName = Nothing
        resources.ApplyResources(Me.UcItems1, "UcItems1")
        Me.UcItems1.BackgroundImage = Nothing
        Me.UcItems1.Name = "UcItems1"
        Me.ToolTip1.SetToolTip(Me.UcItems1, resources.GetString("UcItems1.ToolTip"))
        '
        'Label18
        '
        Me.Label18.AccessibleDescription = Nothing
        Me.Label18.AccessibleName = Nothing
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Font = Nothing
        Me.Label18.Name = "Label18"
        Me.ToolTip1.SetToolTip(Me.Label18, resources.GetString("Label18.ToolTip"))
        '
        'txtPosY
        '
        Me.txtPosY.AccessibleDescription = Nothing
        Me.txtPosY.AccessibleName = Nothing
        resources.ApplyResources(Me.txtPosY, "txtPosY")
        Me.txtPosY.BackgroundImage = Nothing
        Me.txtPosY.Font = Nothing
        Me.txtPosY.Name = "txtPosY"
        Me.ToolTip1.SetToolTip(Me.txtPosY, resources.GetString("txtPosY.ToolTip"))
        '
        'txtPosX
        '
        Me.txtPosX.AccessibleDescription = Nothing
        Me.txtPosX.AccessibleName = Nothing
        resources.ApplyResources(Me.txtPosX, "txtPosX")
        Me.txtPosX.BackgroundImage = Nothing
        Me.txtPosX.Font = Nothing
        Me.txtPosX.Name = "txtPosX"
        Me.ToolTip1.SetToolTip(Me.txtPosX, resources.GetString("txtPosX.ToolTip"))
        '
        'Label15
        '
        Me.Label15.AccessibleDescription = Nothing
        Me.Label15.AccessibleName = Nothing
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Font = Nothing
        Me.Label15.Name = "Label15"
        Me.ToolTip1.SetToolTip(Me.Label15, resources.GetString("Label15.ToolTip"))
        '
        'Label10
        '
        Me.Label10.AccessibleDescription = Nothing
        Me.Label10.AccessibleName = Nothing
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Font = Nothing
        Me.Label10.Name = "Label10"
        Me.ToolTip1.SetToolTip(Me.Label10, resources.GetString("Label10.ToolTip"))
        '
        'LmShadowLine5
        '
        Me.LmShadowLine5.AccessibleDescription = Nothing
        Me.LmShadowLine5.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine5, "LmShadowLine5")
        Me.LmShadowLine5.BackgroundImage = Nothing
        Me.LmShadowLine5.Font = Nothing
        Me.LmShadowLine5.Name = "LmShadowLine5"
        Me.LmShadowLine5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine5, resources.GetString("LmShadowLine5.ToolTip"))
        '
        'Label9
        '
        Me.Label9.AccessibleDescription = Nothing
        Me.Label9.AccessibleName = Nothing
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Font = Nothing
        Me.Label9.Name = "Label9"
        Me.ToolTip1.SetToolTip(Me.Label9, resources.GetString("Label9.ToolTip"))
        '
        'LmShadowLine2
        '
        Me.LmShadowLine2.AccessibleDescription = Nothing
        Me.LmShadowLine2.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine2, "LmShadowLine2")
        Me.LmShadowLine2.BackgroundImage = Nothing
        Me.LmShadowLine2.Font = Nothing
        Me.LmShadowLine2.Name = "LmShadowLine2"
        Me.LmShadowLine2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine2, resources.GetString("LmShadowLine2.ToolTip"))
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'Label11
        '
        Me.Label11.AccessibleDescription = Nothing
        Me.Label11.AccessibleName = Nothing
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Font = Nothing
        Me.Label11.Name = "Label11"
        Me.ToolTip1.SetToolTip(Me.Label11, resources.GetString("Label11.ToolTip"))
        '
        'Panel3
        '
        Me.Panel3.AccessibleDescription = Nothing
        Me.Panel3.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.BackgroundImage = Nothing
        Me.Panel3.Controls.Add(Me.radHorz)
        Me.Panel3.Controls.Add(Me.radVert)
        Me.Panel3.Font = Nothing
        Me.Panel3.Name = "Panel3"
        Me.ToolTip1.SetToolTip(Me.Panel3, resources.GetString("Panel3.ToolTip"))
        '
        'radHorz
        '
        Me.radHorz.AccessibleDescription = Nothing
        Me.radHorz.AccessibleName = Nothing
        resources.ApplyResources(Me.radHorz, "radHorz")
        Me.radHorz.BackgroundImage = Nothing
        Me.radHorz.Checked = True
        Me.radHorz.Font = Nothing
        Me.radHorz.Name = "radHorz"
        Me.radHorz.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radHorz, resources.GetString("radHorz.ToolTip"))
        '
        'radVert
        '
        Me.radVert.AccessibleDescription = Nothing
        Me.radVert.AccessibleName = Nothing
        resources.ApplyResources(Me.radVert, "radVert")
        Me.radVert.BackgroundImage = Nothing
        Me.radVert.Font = Nothing
        Me.radVert.Name = "radVert"
        Me.ToolTip1.SetToolTip(Me.radVert, resources.GetString("radVert.ToolTip"))
        '
        'LmShadowLine3
        '
        Me.LmShadowLine3.AccessibleDescription = Nothing
        Me.LmShadowLine3.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine3, "LmShadowLine3")
        Me.LmShadowLine3.BackgroundImage = Nothing
        Me.LmShadowLine3.Font = Nothing
        Me.LmShadowLine3.Name = "LmShadowLine3"
        Me.LmShadowLine3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine3, resources.GetString("LmShadowLine3.ToolTip"))
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        Me.ToolTip1.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'LmShadowLine1
        '
        Me.LmShadowLine1.AccessibleDescription = Nothing
        Me.LmShadowLine1.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine1, "LmShadowLine1")
        Me.LmShadowLine1.BackgroundImage = Nothing
        Me.LmShadowLine1.Font = Nothing
        Me.LmShadowLine1.Name = "LmShadowLine1"
        Me.LmShadowLine1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine1, resources.GetString("LmShadowLine1.ToolTip"))
        '
        'txtName
        '
        Me.txtName.AccessibleDescription = Nothing
        Me.txtName.AccessibleName = Nothing
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.BackgroundImage = Nothing
        Me.txtName.Font = Nothing
        Me.txtName.Name = "txtName"
        Me.ToolTip1.SetToolTip(Me.txtName, resources.GetString("txtName.ToolTip"))
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'TabPage3
        '
        Me.TabPage3.AccessibleDescription = Nothing
        Me.TabPage3.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.BackgroundImage = Nothing
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.LmShadowLine9)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.LmShadowLine6)
        Me.TabPage3.Controls.Add(Me.Panel4)
        Me.TabPage3.Controls.Add(Me.UcItemProps1)
        Me.TabPage3.Font = Nothing
        Me.TabPage3.Name = "TabPage3"
        Me.ToolTip1.SetToolTip(Me.TabPage3, resources.GetString("TabPage3.ToolTip"))
        '
        'Label16
        '
        Me.Label16.AccessibleDescription = Nothing
        Me.Label16.AccessibleName = Nothing
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Font = Nothing
        Me.Label16.Name = "Label16"
        Me.ToolTip1.SetToolTip(Me.Label16, resources.GetString("Label16.ToolTip"))
        '
        'LmShadowLine9
        '
        Me.LmShadowLine9.AccessibleDescription = Nothing
        Me.LmShadowLine9.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine9, "LmShadowLine9")
        Me.LmShadowLine9.BackgroundImage = Nothing
        Me.LmShadowLine9.Font = Nothing
        Me.LmShadowLine9.Name = "LmShadowLine9"
        Me.LmShadowLine9.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine9, resources.GetString("LmShadowLine9.ToolTip"))
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Font = Nothing
        Me.Label7.Name = "Label7"
        Me.ToolTip1.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        '
        'LmShadowLine6
        '
        Me.LmShadowLine6.AccessibleDescription = Nothing
        Me.LmShadowLine6.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine6, "LmShadowLine6")
        Me.LmShadowLine6.BackgroundImage = Nothing
        Me.LmShadowLine6.Font = Nothing
        Me.LmShadowLine6.Name = "LmShadowLine6"
        Me.LmShadowLine6.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine6, resources.GetString("LmShadowLine6.ToolTip"))
        '
        'Panel4
        '
        Me.Panel4.AccessibleDescription = Nothing
        Me.Panel4.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.BackgroundImage = Nothing
        Me.Panel4.Controls.Add(Me.rad2D)
        Me.Panel4.Controls.Add(Me.radImage)
        Me.Panel4.Font = Nothing
        Me.Panel4.Name = "Panel4"
        Me.ToolTip1.SetToolTip(Me.Panel4, resources.GetString("Panel4.ToolTip"))
        '
        'rad2D
        '
        Me.rad2D.AccessibleDescription = Nothing
        Me.rad2D.AccessibleName = Nothing
        resources.ApplyResources(Me.rad2D, "rad2D")
        Me.rad2D.BackgroundImage = Nothing
        Me.rad2D.Checked = True
        Me.rad2D.Font = Nothing
        Me.rad2D.Name = "rad2D"
        Me.rad2D.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rad2D, resources.GetString("rad2D.ToolTip"))
        '
        'radImage
        '
        Me.radImage.AccessibleDescription = Nothing
        Me.radImage.AccessibleName = Nothing
        resources.ApplyResources(Me.radImage, "radImage")
        Me.radImage.BackgroundImage = Nothing
        Me.radImage.Font = Nothing
        Me.radImage.Name = "radImage"
        Me.ToolTip1.SetToolTip(Me.radImage, resources.GetString("radImage.ToolTip"))
        '
        'UcItemProps1
        '
        Me.UcItemProps1.AccessibleDescription = Nothing
        Me.UcItemProps1.AccessibleName = Nothing
        resources.ApplyResources(Me.UcItemProps1, "UcItemProps1")
        Me.UcItemProps1.BackgroundImage = Nothing
        Me.UcItemProps1.Name = "UcItemProps1"
        Me.ToolTip1.SetToolTip(Me.UcItemProps1, resources.GetString("UcItemProps1.ToolTip"))
        '
        'TabPage2
        '
        Me.TabPage2.AccessibleDescription = Nothing
        Me.TabPage2.AccessibleName = Nothing
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.BackgroundImage = Nothing
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Panel9)
        Me.TabPage2.Controls.Add(Me.chkAutoOpen)
        Me.TabPage2.Controls.Add(Me.txtOffsetX)
        Me.TabPage2.Controls.Add(Me.txtOffsetY)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label24)
        Me.TabPage2.Controls.Add(Me.LmShadowLine4)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.LmShadowLine8)
        Me.TabPage2.Controls.Add(Me.LmShadowLine7)
        Me.TabPage2.Controls.Add(Me.Panel8)
        Me.TabPage2.Controls.Add(Me.Panel7)
        Me.TabPage2.Font = Nothing
        Me.TabPage2.Name = "TabPage2"
        Me.ToolTip1.SetToolTip(Me.TabPage2, resources.GetString("TabPage2.ToolTip"))
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        Me.ToolTip1.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        Me.ToolTip1.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'Panel9
        '
        Me.Panel9.AccessibleDescription = Nothing
        Me.Panel9.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel9, "Panel9")
        Me.Panel9.BackgroundImage = Nothing
        Me.Panel9.Controls.Add(Me.panFramePreview)
        Me.Panel9.Controls.Add(Me.txtFrameThickness)
        Me.Panel9.Controls.Add(Me.lblFrameColor)
        Me.Panel9.Controls.Add(Me.butFrameColor)
        Me.Panel9.Controls.Add(Me.radNone)
        Me.Panel9.Controls.Add(Me.rad3D)
        Me.Panel9.Controls.Add(Me.radSimple)
        Me.Panel9.Controls.Add(Me.lblThickness)
        Me.Panel9.Font = Nothing
        Me.Panel9.Name = "Panel9"
        Me.ToolTip1.SetToolTip(Me.Panel9, resources.GetString("Panel9.ToolTip"))
        '
        'panFramePreview
        '
        Me.panFramePreview.AccessibleDescription = Nothing
        Me.panFramePreview.AccessibleName = Nothing
        resources.ApplyResources(Me.panFramePreview, "panFramePreview")
        Me.panFramePreview.BackgroundImage = Nothing
        Me.panFramePreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFramePreview.Font = Nothing
        Me.panFramePreview.Name = "panFramePreview"
        Me.ToolTip1.SetToolTip(Me.panFramePreview, resources.GetString("panFramePreview.ToolTip"))
        '
        'txtFrameThickness
        '
        Me.txtFrameThickness.AccessibleDescription = Nothing
        Me.txtFrameThickness.AccessibleName = Nothing
        resources.ApplyResources(Me.txtFrameThickness, "txtFrameThickness")
        Me.txtFrameThickness.BackgroundImage = Nothing
        Me.txtFrameThickness.Font = Nothing
        Me.txtFrameThickness.Name = "txtFrameThickness"
        Me.ToolTip1.SetToolTip(Me.txtFrameThickness, resources.GetString("txtFrameThickness.ToolTip"))
        '
        'lblFrameColor
        '
        Me.lblFrameColor.AccessibleDescription = Nothing
        Me.lblFrameColor.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFrameColor, "lblFrameColor")
        Me.lblFrameColor.Font = Nothing
        Me.lblFrameColor.Name = "lblFrameColor"
        Me.ToolTip1.SetToolTip(Me.lblFrameColor, resources.GetString("lblFrameColor.ToolTip"))
        '
        'butFrameColor
        '
        Me.butFrameColor.AccessibleDescription = Nothing
        Me.butFrameColor.AccessibleName = Nothing
        resources.ApplyResources(Me.butFrameColor, "butFrameColor")
        Me.butFrameColor.BackgroundImage = Nothing
        Me.butFrameColor.Font = Nothing
        Me.butFrameColor.ImageList = Me.ImageUtilList
        Me.butFrameColor.Name = "butFrameColor"
        Me.ToolTip1.SetToolTip(Me.butFrameColor, resources.GetString("butFrameColor.ToolTip"))
        '
        'radNone
        '
        Me.radNone.AccessibleDescription = Nothing
        Me.radNone.AccessibleName = Nothing
        resources.ApplyResources(Me.radNone, "radNone")
        Me.radNone.BackgroundImage = Nothing
        Me.radNone.Font = Nothing
        Me.radNone.Name = "radNone"
        Me.ToolTip1.SetToolTip(Me.radNone, resources.GetString("radNone.ToolTip"))
        '
        'rad3D
        '
        Me.rad3D.AccessibleDescription = Nothing
        Me.rad3D.AccessibleName = Nothing
        resources.ApplyResources(Me.rad3D, "rad3D")
        Me.rad3D.BackgroundImage = Nothing
        Me.rad3D.Font = Nothing
        Me.rad3D.Name = "rad3D"
        Me.ToolTip1.SetToolTip(Me.rad3D, resources.GetString("rad3D.ToolTip"))
        '
        'radSimple
        '
        Me.radSimple.AccessibleDescription = Nothing
        Me.radSimple.AccessibleName = Nothing
        resources.ApplyResources(Me.radSimple, "radSimple")
        Me.radSimple.BackgroundImage = Nothing
        Me.radSimple.Font = Nothing
        Me.radSimple.Name = "radSimple"
        Me.ToolTip1.SetToolTip(Me.radSimple, resources.GetString("radSimple.ToolTip"))
        '
        'lblThickness
        '
        Me.lblThickness.AccessibleDescription = Nothing
        Me.lblThickness.AccessibleName = Nothing
        resources.ApplyResources(Me.lblThickness, "lblThickness")
        Me.lblThickness.Font = Nothing
        Me.lblThickness.Name = "lblThickness"
        Me.ToolTip1.SetToolTip(Me.lblThickness, resources.GetString("lblThickness.ToolTip"))
        '
        'chkAutoOpen
        '
        Me.chkAutoOpen.AccessibleDescription = Nothing
        Me.chkAutoOpen.AccessibleName = Nothing
        resources.ApplyResources(Me.chkAutoOpen, "chkAutoOpen")
        Me.chkAutoOpen.BackgroundImage = Nothing
        Me.chkAutoOpen.Font = Nothing
        Me.chkAutoOpen.Name = "chkAutoOpen"
        Me.ToolTip1.SetToolTip(Me.chkAutoOpen, resources.GetString("chkAutoOpen.ToolTip"))
        '
        'txtOffsetX
        '
        Me.txtOffsetX.AccessibleDescription = Nothing
        Me.txtOffsetX.AccessibleName = Nothing
        resources.ApplyResources(Me.txtOffsetX, "txtOffsetX")
        Me.txtOffsetX.BackgroundImage = Nothing
        Me.txtOffsetX.Font = Nothing
        Me.txtOffsetX.Name = "txtOffsetX"
        Me.ToolTip1.SetToolTip(Me.txtOffsetX, resources.GetString("txtOffsetX.ToolTip"))
        '
        'txtOffsetY
        '
        Me.txtOffsetY.AccessibleDescription = Nothing
        Me.txtOffsetY.AccessibleName = Nothing
        resources.ApplyResources(Me.txtOffsetY, "txtOffsetY")
        Me.txtOffsetY.BackgroundImage = Nothing
        Me.txtOffsetY.Font = Nothing
        Me.txtOffsetY.Name = "txtOffsetY"
        Me.ToolTip1.SetToolTip(Me.txtOffsetY, resources.GetString("txtOffsetY.ToolTip"))
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        Me.ToolTip1.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        '
        'Label24
        '
        Me.Label24.AccessibleDescription = Nothing
        Me.Label24.AccessibleName = Nothing
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Font = Nothing
        Me.Label24.Name = "Label24"
        Me.ToolTip1.SetToolTip(Me.Label24, resources.GetString("Label24.ToolTip"))
        '
        'LmShadowLine4
        '
        Me.LmShadowLine4.AccessibleDescription = Nothing
        Me.LmShadowLine4.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine4, "LmShadowLine4")
        Me.LmShadowLine4.BackgroundImage = Nothing
        Me.LmShadowLine4.Font = Nothing
        Me.LmShadowLine4.Name = "LmShadowLine4"
        Me.LmShadowLine4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine4, resources.GetString("LmShadowLine4.ToolTip"))
        '
        'Label12
        '
        Me.Label12.AccessibleDescription = Nothing
        Me.Label12.AccessibleName = Nothing
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Font = Nothing
        Me.Label12.Name = "Label12"
        Me.ToolTip1.SetToolTip(Me.Label12, resources.GetString("Label12.ToolTip"))
        '
        'LmShadowLine8
        '
        Me.LmShadowLine8.AccessibleDescription = Nothing
        Me.LmShadowLine8.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine8, "LmShadowLine8")
        Me.LmShadowLine8.BackgroundImage = Nothing
        Me.LmShadowLine8.Font = Nothing
        Me.LmShadowLine8.Name = "LmShadowLine8"
        Me.LmShadowLine8.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine8, resources.GetString("LmShadowLine8.ToolTip"))
        '
        'LmShadowLine7
        '
        Me.LmShadowLine7.AccessibleDescription = Nothing
        Me.LmShadowLine7.AccessibleName = Nothing
        resources.ApplyResources(Me.LmShadowLine7, "LmShadowLine7")
        Me.LmShadowLine7.BackgroundImage = Nothing
        Me.LmShadowLine7.Font = Nothing
        Me.LmShadowLine7.Name = "LmShadowLine7"
        Me.LmShadowLine7.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LmShadowLine7, resources.GetString("LmShadowLine7.ToolTip"))
        '
        'Panel8
        '
        Me.Panel8.AccessibleDescription = Nothing
        Me.Panel8.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.BackgroundImage = Nothing
        Me.Panel8.Controls.Add(Me.panRootFixed)
        Me.Panel8.Controls.Add(Me.radRootFixed)
        Me.Panel8.Controls.Add(Me.radRootVariable)
        Me.Panel8.Controls.Add(Me.radRootLargest)
        Me.Panel8.Controls.Add(Me.Label13)
        Me.Panel8.Font = Nothing
        Me.Panel8.Name = "Panel8"
        Me.ToolTip1.SetToolTip(Me.Panel8, resources.GetString("Panel8.ToolTip"))
        '
        'panRootFixed
        '
        Me.panRootFixed.AccessibleDescription = Nothing
        Me.panRootFixed.AccessibleName = Nothing
        resources.ApplyResources(Me.panRootFixed, "panRootFixed")
        Me.panRootFixed.BackgroundImage = Nothing
        Me.panRootFixed.Controls.Add(Me.Label17)
        Me.panRootFixed.Controls.Add(Me.txtRootHeight)
        Me.panRootFixed.Controls.Add(Me.txtRootWidth)
        Me.panRootFixed.Controls.Add(Me.Label21)
        Me.panRootFixed.Font = Nothing
        Me.panRootFixed.Name = "panRootFixed"
        Me.ToolTip1.SetToolTip(Me.panRootFixed, resources.GetString("panRootFixed.ToolTip"))
        '
        'Label17
        '
        Me.Label17.AccessibleDescription = Nothing
        Me.Label17.AccessibleName = Nothing
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Font = Nothing
        Me.Label17.Name = "Label17"
        Me.ToolTip1.SetToolTip(Me.Label17, resources.GetString("Label17.ToolTip"))
        '
        'txtRootHeight
        '
        Me.txtRootHeight.AccessibleDescription = Nothing
        Me.txtRootHeight.AccessibleName = Nothing
        resources.ApplyResources(Me.txtRootHeight, "txtRootHeight")
        Me.txtRootHeight.BackgroundImage = Nothing
        Me.txtRootHeight.Font = Nothing
        Me.txtRootHeight.Name = "txtRootHeight"
        Me.ToolTip1.SetToolTip(Me.txtRootHeight, resources.GetString("txtRootHeight.ToolTip"))
        '
        'txtRootWidth
        '
        Me.txtRootWidth.AccessibleDescription = Nothing
        Me.txtRootWidth.AccessibleName = Nothing
        resources.ApplyResources(Me.txtRootWidth, "txtRootWidth")
        Me.txtRootWidth.BackgroundImage = Nothing
        Me.txtRootWidth.Font = Nothing
        Me.txtRootWidth.Name = "txtRootWidth"
        Me.ToolTip1.SetToolTip(Me.txtRootWidth, resources.GetString("txtRootWidth.ToolTip"))
        '
        'Label21
        '
        Me.Label21.AccessibleDescription = Nothing
        Me.Label21.AccessibleName = Nothing
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Font = Nothing
        Me.Label21.Name = "Label21"
        Me.ToolTip1.SetToolTip(Me.Label21, resources.GetString("Label21.ToolTip"))
        '
        'radRootFixed
        '
        Me.radRootFixed.AccessibleDescription = Nothing
        Me.radRootFixed.AccessibleName = Nothing
        resources.ApplyResources(Me.radRootFixed, "radRootFixed")
        Me.radRootFixed.BackgroundImage = Nothing
        Me.radRootFixed.Font = Nothing
        Me.radRootFixed.Name = "radRootFixed"
        Me.ToolTip1.SetToolTip(Me.radRootFixed, resources.GetString("radRootFixed.ToolTip"))
        '
        'radRootVariable
        '
        Me.radRootVariable.AccessibleDescription = Nothing
        Me.radRootVariable.AccessibleName = Nothing
        resources.ApplyResources(Me.radRootVariable, "radRootVariable")
        Me.radRootVariable.BackgroundImage = Nothing
        Me.radRootVariable.Font = Nothing
        Me.radRootVariable.Name = "radRootVariable"
        Me.ToolTip1.SetToolTip(Me.radRootVariable, resources.GetString("radRootVariable.ToolTip"))
        '
        'radRootLargest
        '
        Me.radRootLargest.AccessibleDescription = Nothing
        Me.radRootLargest.AccessibleName = Nothing
        resources.ApplyResources(Me.radRootLargest, "radRootLargest")
        Me.radRootLargest.BackgroundImage = Nothing
        Me.radRootLargest.Checked = True
        Me.radRootLargest.Font = Nothing
        Me.radRootLargest.Name = "radRootLargest"
        Me.radRootLargest.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radRootLargest, resources.GetString("radRootLargest.ToolTip"))
        '
        'Label13
        '
        Me.Label13.AccessibleDescription = Nothing
        Me.Label13.AccessibleName = Nothing
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Font = Nothing
        Me.Label13.Name = "Label13"
        Me.ToolTip1.SetToolTip(Me.Label13, resources.GetString("Label13.ToolTip"))
        '
        'Panel7
        '
        Me.Panel7.AccessibleDescription = Nothing
        Me.Panel7.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.BackgroundImage = Nothing
        Me.Panel7.Controls.Add(Me.panSubFixed)
        Me.Panel7.Controls.Add(Me.radSubFixed)
        Me.Panel7.Controls.Add(Me.radSubLargest)
        Me.Panel7.Controls.Add(Me.Label14)
        Me.Panel7.Font = Nothing
        Me.Panel7.Name = "Panel7"
        Me.ToolTip1.SetToolTip(Me.Panel7, resources.GetString("Panel7.ToolTip"))
        '
        'panSubFixed
        '
        Me.panSubFixed.AccessibleDescription = Nothing
        Me.panSubFixed.AccessibleName = Nothing
        resources.ApplyResources(Me.panSubFixed, "panSubFixed")
        Me.panSubFixed.BackgroundImage = Nothing
        Me.panSubFixed.Controls.Add(Me.Label22)
        Me.panSubFixed.Controls.Add(Me.txtSubHeight)
        Me.panSubFixed.Controls.Add(Me.Label23)
        Me.panSubFixed.Controls.Add(Me.txtSubWidth)
        Me.panSubFixed.Font = Nothing
        Me.panSubFixed.Name = "panSubFixed"
        Me.ToolTip1.SetToolTip(Me.panSubFixed, resources.GetString("panSubFixed.ToolTip"))
        '
        'Label22
        '
        Me.Label22.AccessibleDescription = Nothing
        Me.Label22.AccessibleName = Nothing
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Font = Nothing
        Me.Label22.Name = "Label22"
        Me.ToolTip1.SetToolTip(Me.Label22, resources.GetString("Label22.ToolTip"))
        '
        'txtSubHeight
        '
        Me.txtSubHeight.AccessibleDescription = Nothing
        Me.txtSubHeight.AccessibleName = Nothing
        resources.ApplyResources(Me.txtSubHeight, "txtSubHeight")
        Me.txtSubHeight.BackgroundImage = Nothing
        Me.txtSubHeight.Font = Nothing
        Me.txtSubHeight.Name = "txtSubHeight"
        Me.ToolTip1.SetToolTip(Me.txtSubHeight, resources.GetString("txtSubHeight.ToolTip"))
        '
        'Label23
        '
        Me.Label23.AccessibleDescription = Nothing
        Me.Label23.AccessibleName = Nothing
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Font = Nothing
        Me.Label23.Name = "Label23"
        Me.ToolTip1.SetToolTip(Me.Label23, resources.GetString("Label23.ToolTip"))
        '
        'txtSubWidth
        '
        Me.txtSubWidth.AccessibleDescription = Nothing
        Me.txtSubWidth.AccessibleName = Nothing
        resources.ApplyResources(Me.txtSubWidth, "txtSubWidth")
        Me.txtSubWidth.BackgroundImage = Nothing
        Me.txtSubWidth.Font = Nothing
        Me.txtSubWidth.Name = "txtSubWidth"
        Me.ToolTip1.SetToolTip(Me.txtSubWidth, resources.GetString("txtSubWidth.ToolTip"))
        '
        'radSubFixed
        '
        Me.radSubFixed.AccessibleDescription = Nothing
        Me.radSubFixed.AccessibleName = Nothing
        resources.ApplyResources(Me.radSubFixed, "radSubFixed")
        Me.radSubFixed.BackgroundImage = Nothing
        Me.radSubFixed.Font = Nothing
        Me.radSubFixed.Name = "radSubFixed"
        Me.ToolTip1.SetToolTip(Me.radSubFixed, resources.GetString("radSubFixed.ToolTip"))
        '
        'radSubLargest
        '
        Me.radSubLargest.AccessibleDescription = Nothing
        Me.radSubLargest.AccessibleName = Nothing
        resources.ApplyResources(Me.radSubLargest, "radSubLargest")
        Me.radSubLargest.BackgroundImage = Nothing
        Me.radSubLargest.Checked = True
        Me.radSubLargest.Font = Nothing
        Me.radSubLargest.Name = "radSubLargest"
        Me.radSubLargest.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radSubLargest, resources.GetString("radSubLargest.ToolTip"))
        '
        'Label14
        '
        Me.Label14.AccessibleDescription = Nothing
        Me.Label14.AccessibleName = Nothing
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Font = Nothing
        Me.Label14.Name = "Label14"
        Me.ToolTip1.SetToolTip(Me.Label14, resources.GetString("Label14.ToolTip"))
        '
        'FormMenu
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.TabControlGlobal)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMenu"
        Me.ShowInTaskbar = False
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.Panel1.ResumeLayout(False)
        Me.TabControlGlobal.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.panRootFixed.ResumeLayout(False)
        Me.panRootFixed.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.panSubFixed.ResumeLayout(False)
        Me.panSubFixed.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
