<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCPalette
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCPalette))
        Me.PanelPaletteNameRight = New System.Windows.Forms.Panel()
        Me.butPalette = New System.Windows.Forms.Button()
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelBack = New System.Windows.Forms.Panel()
        Me.PanelListbox = New System.Windows.Forms.Panel()
        Me.PanelPropGridPalette = New System.Windows.Forms.Panel()
        Me.PanelButPalette = New System.Windows.Forms.Panel()
        Me.butDelColor = New System.Windows.Forms.Button()
        Me.butAddColor = New System.Windows.Forms.Button()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelPaletteName = New System.Windows.Forms.Panel()
        Me.txtPaletteName = New LMUtilRes11.LMPathBox()
        Me.PanelPaletteNameLeft = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelStyle = New System.Windows.Forms.Panel()
        Me.cboStyles = New System.Windows.Forms.ComboBox()
        Me.PanelStyleRight = New System.Windows.Forms.Panel()
        Me.butImportPalette = New System.Windows.Forms.Button()
        Me.PanelStyleLeft = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.ImageListStyleThumbs = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelPaletteNameRight.SuspendLayout()
        Me.PanelBack.SuspendLayout()
        Me.PanelListbox.SuspendLayout()
        Me.PanelButPalette.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.PanelPaletteName.SuspendLayout()
        Me.PanelPaletteNameLeft.SuspendLayout()
        Me.PanelStyle.SuspendLayout()
        Me.PanelStyleRight.SuspendLayout()
        Me.PanelStyleLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelPaletteNameRight
        '
        resources.ApplyResources(Me.PanelPaletteNameRight, "PanelPaletteNameRight")
        Me.PanelPaletteNameRight.Controls.Add(Me.butPalette)
        Me.PanelPaletteNameRight.Name = "PanelPaletteNameRight"
        Me.ToolTip1.SetToolTip(Me.PanelPaletteNameRight, resources.GetString("PanelPaletteNameRight.ToolTip"))
        '
        'butPalette
        '
        resources.ApplyResources(Me.butPalette, "butPalette")
        Me.butPalette.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butPalette.ImageList = Me.ImageUtilList
        Me.butPalette.Name = "butPalette"
        Me.ToolTip1.SetToolTip(Me.butPalette, resources.GetString("butPalette.ToolTip"))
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
        Me.ImageUtilList.Images.SetKeyName(6, "")
        '
        'PanelBack
        '
        resources.ApplyResources(Me.PanelBack, "PanelBack")
        Me.PanelBack.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelBack.Controls.Add(Me.PanelListbox)
        Me.PanelBack.ForeColor = System.Drawing.SystemColors.Control
        Me.PanelBack.Name = "PanelBack"
        Me.ToolTip1.SetToolTip(Me.PanelBack, resources.GetString("PanelBack.ToolTip"))
        '
        'PanelListbox
        '
        resources.ApplyResources(Me.PanelListbox, "PanelListbox")
        Me.PanelListbox.Controls.Add(Me.PanelPropGridPalette)
        Me.PanelListbox.Controls.Add(Me.PanelButPalette)
        Me.PanelListbox.Controls.Add(Me.PanelTop)
        Me.PanelListbox.Name = "PanelListbox"
        Me.ToolTip1.SetToolTip(Me.PanelListbox, resources.GetString("PanelListbox.ToolTip"))
        '
        'PanelPropGridPalette
        '
        resources.ApplyResources(Me.PanelPropGridPalette, "PanelPropGridPalette")
        Me.PanelPropGridPalette.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelPropGridPalette.Name = "PanelPropGridPalette"
        Me.ToolTip1.SetToolTip(Me.PanelPropGridPalette, resources.GetString("PanelPropGridPalette.ToolTip"))
        '
        'PanelButPalette
        '
        resources.ApplyResources(Me.PanelButPalette, "PanelButPalette")
        Me.PanelButPalette.Controls.Add(Me.butDelColor)
        Me.PanelButPalette.Controls.Add(Me.butAddColor)
        Me.PanelButPalette.Name = "PanelButPalette"
        Me.ToolTip1.SetToolTip(Me.PanelButPalette, resources.GetString("PanelButPalette.ToolTip"))
        '
        'butDelColor
        '
        resources.ApplyResources(Me.butDelColor, "butDelColor")
        Me.butDelColor.ImageList = Me.ImageUtilList
        Me.butDelColor.Name = "butDelColor"
        Me.ToolTip1.SetToolTip(Me.butDelColor, resources.GetString("butDelColor.ToolTip"))
        '
        'butAddColor
        '
        resources.ApplyResources(Me.butAddColor, "butAddColor")
        Me.butAddColor.ImageList = Me.ImageUtilList
        Me.butAddColor.Name = "butAddColor"
        Me.ToolTip1.SetToolTip(Me.butAddColor, resources.GetString("butAddColor.ToolTip"))
        '
        'PanelTop
        '
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Controls.Add(Me.PanelPaletteName)
        Me.PanelTop.Controls.Add(Me.PanelStyle)
        Me.PanelTop.Name = "PanelTop"
        Me.ToolTip1.SetToolTip(Me.PanelTop, resources.GetString("PanelTop.ToolTip"))
        '
        'PanelPaletteName
        '
        resources.ApplyResources(Me.PanelPaletteName, "PanelPaletteName")
        Me.PanelPaletteName.Controls.Add(Me.txtPaletteName)
        Me.PanelPaletteName.Controls.Add(Me.PanelPaletteNameRight)
        Me.PanelPaletteName.Controls.Add(Me.PanelPaletteNameLeft)
        Me.PanelPaletteName.Name = "PanelPaletteName"
        Me.ToolTip1.SetToolTip(Me.PanelPaletteName, resources.GetString("PanelPaletteName.ToolTip"))
        '
        'txtPaletteName
        '
        resources.ApplyResources(Me.txtPaletteName, "txtPaletteName")
        Me.txtPaletteName.Name = "txtPaletteName"
        Me.ToolTip1.SetToolTip(Me.txtPaletteName, resources.GetString("txtPaletteName.ToolTip"))
        '
        'PanelPaletteNameLeft
        '
        resources.ApplyResources(Me.PanelPaletteNameLeft, "PanelPaletteNameLeft")
        Me.PanelPaletteNameLeft.Controls.Add(Me.Label1)
        Me.PanelPaletteNameLeft.Name = "PanelPaletteNameLeft"
        Me.ToolTip1.SetToolTip(Me.PanelPaletteNameLeft, resources.GetString("PanelPaletteNameLeft.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'PanelStyle
        '
        resources.ApplyResources(Me.PanelStyle, "PanelStyle")
        Me.PanelStyle.Controls.Add(Me.cboStyles)
        Me.PanelStyle.Controls.Add(Me.PanelStyleRight)
        Me.PanelStyle.Controls.Add(Me.PanelStyleLeft)
        Me.PanelStyle.Name = "PanelStyle"
        Me.ToolTip1.SetToolTip(Me.PanelStyle, resources.GetString("PanelStyle.ToolTip"))
        '
        'cboStyles
        '
        resources.ApplyResources(Me.cboStyles, "cboStyles")
        Me.cboStyles.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboStyles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStyles.Name = "cboStyles"
        Me.ToolTip1.SetToolTip(Me.cboStyles, resources.GetString("cboStyles.ToolTip"))
        '
        'PanelStyleRight
        '
        resources.ApplyResources(Me.PanelStyleRight, "PanelStyleRight")
        Me.PanelStyleRight.Controls.Add(Me.butImportPalette)
        Me.PanelStyleRight.Name = "PanelStyleRight"
        Me.ToolTip1.SetToolTip(Me.PanelStyleRight, resources.GetString("PanelStyleRight.ToolTip"))
        '
        'butImportPalette
        '
        resources.ApplyResources(Me.butImportPalette, "butImportPalette")
        Me.butImportPalette.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butImportPalette.ImageList = Me.ImageUtilList
        Me.butImportPalette.Name = "butImportPalette"
        Me.ToolTip1.SetToolTip(Me.butImportPalette, resources.GetString("butImportPalette.ToolTip"))
        '
        'PanelStyleLeft
        '
        resources.ApplyResources(Me.PanelStyleLeft, "PanelStyleLeft")
        Me.PanelStyleLeft.Controls.Add(Me.Label2)
        Me.PanelStyleLeft.Name = "PanelStyleLeft"
        Me.ToolTip1.SetToolTip(Me.PanelStyleLeft, resources.GetString("PanelStyleLeft.ToolTip"))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Name = "Label2"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        '
        'Splitter2
        '
        resources.ApplyResources(Me.Splitter2, "Splitter2")
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Splitter2, resources.GetString("Splitter2.ToolTip"))
        '
        'ImageListStyleThumbs
        '
        Me.ImageListStyleThumbs.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.ImageListStyleThumbs, "ImageListStyleThumbs")
        Me.ImageListStyleThumbs.TransparentColor = System.Drawing.Color.Transparent
        '
        'UCPalette
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelBack)
        Me.Controls.Add(Me.Splitter2)
        Me.Name = "UCPalette"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.PanelPaletteNameRight.ResumeLayout(False)
        Me.PanelBack.ResumeLayout(False)
        Me.PanelListbox.ResumeLayout(False)
        Me.PanelButPalette.ResumeLayout(False)
        Me.PanelTop.ResumeLayout(False)
        Me.PanelPaletteName.ResumeLayout(False)
        Me.PanelPaletteNameLeft.ResumeLayout(False)
        Me.PanelPaletteNameLeft.PerformLayout()
        Me.PanelStyle.ResumeLayout(False)
        Me.PanelStyleRight.ResumeLayout(False)
        Me.PanelStyleLeft.ResumeLayout(False)
        Me.PanelStyleLeft.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelPaletteNameRight As System.Windows.Forms.Panel
    Friend WithEvents butPalette As System.Windows.Forms.Button
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelBack As System.Windows.Forms.Panel
    Friend WithEvents PanelListbox As System.Windows.Forms.Panel
    Friend WithEvents PanelPropGridPalette As System.Windows.Forms.Panel
    Friend WithEvents PanelButPalette As System.Windows.Forms.Panel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents butDelColor As System.Windows.Forms.Button
    Friend WithEvents butAddColor As System.Windows.Forms.Button
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelPaletteNameLeft As System.Windows.Forms.Panel
    Friend WithEvents PanelPaletteName As System.Windows.Forms.Panel
    Friend WithEvents txtPaletteName As LMUtilRes11.LMPathBox
    Friend WithEvents cboStyles As System.Windows.Forms.ComboBox
    Friend WithEvents PanelStyle As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents ImageListStyleThumbs As System.Windows.Forms.ImageList
    Friend WithEvents PanelStyleLeft As System.Windows.Forms.Panel
    Friend WithEvents butImportPalette As System.Windows.Forms.Button
    Friend WithEvents PanelStyleRight As System.Windows.Forms.Panel

End Class
