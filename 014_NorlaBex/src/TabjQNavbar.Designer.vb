Partial Class TabjQNavbar
    Inherits System.Windows.Forms.UserControl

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
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabjQNavbar))
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ImageListPicto = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.panScroller = New System.Windows.Forms.Panel()
        Me.panProps = New System.Windows.Forms.Panel()
        Me.CheckActive = New System.Windows.Forms.CheckBox()
        Me.butLinkDelete = New System.Windows.Forms.Button()
        Me.txtCaption = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtLink = New System.Windows.Forms.TextBox()
        Me.butLink = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ButPrjH1 = New System.Windows.Forms.Button()
        Me.LmShadowLine1 = New LMUtilRes11.LMShadowLine()
        Me.UCjQueryIcon1 = New LanneTec.UCjQueryIcon()
        Me.UCjQueryIconPos = New LanneTec.UCjQueryIconPos()
        Me.UCStyleCSS2 = New LanneTec.UCLibColorCombo()
        Me.UCStyleCSS1 = New LanneTec.UCLibColorCombo()
        Me.UcManageNameAndAlt1 = New LanneTec.UCManageNameAndAlt()
        Me.TabPage1.SuspendLayout()
        Me.panProps.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'ImageListPicto
        '
        Me.ImageListPicto.ImageStream = CType(resources.GetObject("ImageListPicto.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListPicto.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListPicto.Images.SetKeyName(0, "none.png")
        Me.ImageListPicto.Images.SetKeyName(1, "arrow-l.png")
        Me.ImageListPicto.Images.SetKeyName(2, "arrow-r.png")
        Me.ImageListPicto.Images.SetKeyName(3, "arrow-u.png")
        Me.ImageListPicto.Images.SetKeyName(4, "arrow-d.png")
        Me.ImageListPicto.Images.SetKeyName(5, "delete.png")
        Me.ImageListPicto.Images.SetKeyName(6, "plus.png")
        Me.ImageListPicto.Images.SetKeyName(7, "minus.png")
        Me.ImageListPicto.Images.SetKeyName(8, "check.png")
        Me.ImageListPicto.Images.SetKeyName(9, "gear.png")
        Me.ImageListPicto.Images.SetKeyName(10, "refresh.png")
        Me.ImageListPicto.Images.SetKeyName(11, "foward.png")
        Me.ImageListPicto.Images.SetKeyName(12, "back.png")
        Me.ImageListPicto.Images.SetKeyName(13, "grid.png")
        Me.ImageListPicto.Images.SetKeyName(14, "star.png")
        Me.ImageListPicto.Images.SetKeyName(15, "alert.png")
        Me.ImageListPicto.Images.SetKeyName(16, "info.png")
        Me.ImageListPicto.Images.SetKeyName(17, "home.png")
        Me.ImageListPicto.Images.SetKeyName(18, "search.png")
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
        Me.ImageUtilList.Images.SetKeyName(6, "pencil.bmp")
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.TabPage1.Controls.Add(Me.panScroller)
        Me.TabPage1.Controls.Add(Me.panProps)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'panScroller
        '
        resources.ApplyResources(Me.panScroller, "panScroller")
        Me.panScroller.BackColor = System.Drawing.Color.White
        Me.panScroller.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panScroller.Name = "panScroller"
        '
        'panProps
        '
        resources.ApplyResources(Me.panProps, "panProps")
        Me.panProps.Controls.Add(Me.CheckActive)
        Me.panProps.Controls.Add(Me.UCjQueryIcon1)
        Me.panProps.Controls.Add(Me.butLinkDelete)
        Me.panProps.Controls.Add(Me.txtCaption)
        Me.panProps.Controls.Add(Me.Label5)
        Me.panProps.Controls.Add(Me.Label8)
        Me.panProps.Controls.Add(Me.txtLink)
        Me.panProps.Controls.Add(Me.UCjQueryIconPos)
        Me.panProps.Controls.Add(Me.butLink)
        Me.panProps.Name = "panProps"
        '
        'CheckActive
        '
        resources.ApplyResources(Me.CheckActive, "CheckActive")
        Me.CheckActive.Name = "CheckActive"
        Me.CheckActive.UseVisualStyleBackColor = True
        '
        'butLinkDelete
        '
        resources.ApplyResources(Me.butLinkDelete, "butLinkDelete")
        Me.butLinkDelete.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.butLinkDelete.ImageList = Me.ImageUtilList
        Me.butLinkDelete.Name = "butLinkDelete"
        Me.butLinkDelete.UseVisualStyleBackColor = True
        '
        'txtCaption
        '
        resources.ApplyResources(Me.txtCaption, "txtCaption")
        Me.txtCaption.Name = "txtCaption"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'txtLink
        '
        resources.ApplyResources(Me.txtLink, "txtLink")
        Me.txtLink.Name = "txtLink"
        Me.txtLink.ReadOnly = True
        '
        'butLink
        '
        resources.ApplyResources(Me.butLink, "butLink")
        Me.butLink.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.butLink.ImageList = Me.ImageUtilList
        Me.butLink.Name = "butLink"
        Me.butLink.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.ButPrjH1)
        Me.Panel1.Controls.Add(Me.UCStyleCSS2)
        Me.Panel1.Controls.Add(Me.UCStyleCSS1)
        Me.Panel1.Controls.Add(Me.LmShadowLine1)
        Me.Panel1.Name = "Panel1"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.ImageList = Me.ImageUtilList
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ButPrjH1
        '
        resources.ApplyResources(Me.ButPrjH1, "ButPrjH1")
        Me.ButPrjH1.ImageList = Me.ImageUtilList
        Me.ButPrjH1.Name = "ButPrjH1"
        Me.ButPrjH1.UseVisualStyleBackColor = True
        '
        'LmShadowLine1
        '
        resources.ApplyResources(Me.LmShadowLine1, "LmShadowLine1")
        Me.LmShadowLine1.Name = "LmShadowLine1"
        '
        'UCjQueryIcon1
        '
        resources.ApplyResources(Me.UCjQueryIcon1, "UCjQueryIcon1")
        Me.UCjQueryIcon1.Name = "UCjQueryIcon1"
        '
        'UCjQueryIconPos
        '
        resources.ApplyResources(Me.UCjQueryIconPos, "UCjQueryIconPos")
        Me.UCjQueryIconPos.Name = "UCjQueryIconPos"
        '
        'UCStyleCSS2
        '
        resources.ApplyResources(Me.UCStyleCSS2, "UCStyleCSS2")
        Me.UCStyleCSS2.CheckBoxTrans = False
        Me.UCStyleCSS2.ComboOffsetX = 64
        Me.UCStyleCSS2.Couleur = "GlobalColor1"
        Me.UCStyleCSS2.HideTrans = False
        Me.UCStyleCSS2.LabelOffsetX = 0
        Me.UCStyleCSS2.Name = "UCStyleCSS2"
        Me.UCStyleCSS2.NoPalette = False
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
        'UcManageNameAndAlt1
        '
        resources.ApplyResources(Me.UcManageNameAndAlt1, "UcManageNameAndAlt1")
        Me.UcManageNameAndAlt1.Name = "UcManageNameAndAlt1"
        '
        'TabjQNavbar
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.UcManageNameAndAlt1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label11)
        Me.Name = "TabjQNavbar"
        Me.TabPage1.ResumeLayout(False)
        Me.panProps.ResumeLayout(False)
        Me.panProps.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ImageListPicto As System.Windows.Forms.ImageList
    Friend WithEvents UcManageNameAndAlt1 As LanneTec.UCManageNameAndAlt
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents panScroller As System.Windows.Forms.Panel
    Friend WithEvents UcItemEditor1 As NorlaBex.UCItemEditor
    Friend WithEvents panProps As System.Windows.Forms.Panel
    Friend WithEvents CheckActive As System.Windows.Forms.CheckBox
    Friend WithEvents UCjQueryIcon1 As LanneTec.UCjQueryIcon
    Friend WithEvents butLinkDelete As System.Windows.Forms.Button
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtLink As System.Windows.Forms.TextBox
    Friend WithEvents butLink As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents UCjQueryIconPos As LanneTec.UCjQueryIconPos
    Public WithEvents UCStyleCSS1 As LanneTec.UCLibColorCombo
    Public WithEvents UCStyleCSS2 As LanneTec.UCLibColorCombo
    Friend WithEvents ButPrjH1 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine1 As LMUtilRes11.LMShadowLine
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
