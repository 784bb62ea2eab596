<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCTextProps
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents chkTransBordure As System.Windows.Forms.CheckBox
    Friend WithEvents txtEpaisseur As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents panFrameColor As System.Windows.Forms.Panel
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents butColBordure As System.Windows.Forms.Button
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents panBackColor As System.Windows.Forms.Panel
    Friend WithEvents butColFond As System.Windows.Forms.Button
    Friend WithEvents chkTransFond As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCTextProps))
        Me.chkTransBordure = New System.Windows.Forms.CheckBox()
        Me.txtEpaisseur = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.panFrameColor = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.butColBordure = New System.Windows.Forms.Button()
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.panBackColor = New System.Windows.Forms.Panel()
        Me.butColFond = New System.Windows.Forms.Button()
        Me.chkTransFond = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'chkTransBordure
        '
        Me.chkTransBordure.AccessibleDescription = Nothing
        Me.chkTransBordure.AccessibleName = Nothing
        resources.ApplyResources(Me.chkTransBordure, "chkTransBordure")
        Me.chkTransBordure.BackgroundImage = Nothing
        Me.chkTransBordure.Font = Nothing
        Me.chkTransBordure.Name = "chkTransBordure"
        Me.ToolTip1.SetToolTip(Me.chkTransBordure, resources.GetString("chkTransBordure.ToolTip"))
        '
        'txtEpaisseur
        '
        Me.txtEpaisseur.AccessibleDescription = Nothing
        Me.txtEpaisseur.AccessibleName = Nothing
        resources.ApplyResources(Me.txtEpaisseur, "txtEpaisseur")
        Me.txtEpaisseur.BackgroundImage = Nothing
        Me.txtEpaisseur.Font = Nothing
        Me.txtEpaisseur.Name = "txtEpaisseur"
        Me.ToolTip1.SetToolTip(Me.txtEpaisseur, resources.GetString("txtEpaisseur.ToolTip"))
        '
        'Label20
        '
        Me.Label20.AccessibleDescription = Nothing
        Me.Label20.AccessibleName = Nothing
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Font = Nothing
        Me.Label20.Name = "Label20"
        Me.ToolTip1.SetToolTip(Me.Label20, resources.GetString("Label20.ToolTip"))
        '
        'Label19
        '
        Me.Label19.AccessibleDescription = Nothing
        Me.Label19.AccessibleName = Nothing
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Font = Nothing
        Me.Label19.Name = "Label19"
        Me.ToolTip1.SetToolTip(Me.Label19, resources.GetString("Label19.ToolTip"))
        '
        'panFrameColor
        '
        Me.panFrameColor.AccessibleDescription = Nothing
        Me.panFrameColor.AccessibleName = Nothing
        resources.ApplyResources(Me.panFrameColor, "panFrameColor")
        Me.panFrameColor.BackColor = System.Drawing.SystemColors.Control
        Me.panFrameColor.BackgroundImage = Nothing
        Me.panFrameColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panFrameColor.Font = Nothing
        Me.panFrameColor.Name = "panFrameColor"
        Me.ToolTip1.SetToolTip(Me.panFrameColor, resources.GetString("panFrameColor.ToolTip"))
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
        'butColBordure
        '
        Me.butColBordure.AccessibleDescription = Nothing
        Me.butColBordure.AccessibleName = Nothing
        resources.ApplyResources(Me.butColBordure, "butColBordure")
        Me.butColBordure.BackgroundImage = Nothing
        Me.butColBordure.Font = Nothing
        Me.butColBordure.ImageList = Me.ImageUtilList
        Me.butColBordure.Name = "butColBordure"
        Me.ToolTip1.SetToolTip(Me.butColBordure, resources.GetString("butColBordure.ToolTip"))
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        '
        'panBackColor
        '
        Me.panBackColor.AccessibleDescription = Nothing
        Me.panBackColor.AccessibleName = Nothing
        resources.ApplyResources(Me.panBackColor, "panBackColor")
        Me.panBackColor.BackgroundImage = Nothing
        Me.panBackColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panBackColor.Font = Nothing
        Me.panBackColor.Name = "panBackColor"
        Me.ToolTip1.SetToolTip(Me.panBackColor, resources.GetString("panBackColor.ToolTip"))
        '
        'butColFond
        '
        Me.butColFond.AccessibleDescription = Nothing
        Me.butColFond.AccessibleName = Nothing
        resources.ApplyResources(Me.butColFond, "butColFond")
        Me.butColFond.BackgroundImage = Nothing
        Me.butColFond.Font = Nothing
        Me.butColFond.ImageList = Me.ImageUtilList
        Me.butColFond.Name = "butColFond"
        Me.ToolTip1.SetToolTip(Me.butColFond, resources.GetString("butColFond.ToolTip"))
        '
        'chkTransFond
        '
        Me.chkTransFond.AccessibleDescription = Nothing
        Me.chkTransFond.AccessibleName = Nothing
        resources.ApplyResources(Me.chkTransFond, "chkTransFond")
        Me.chkTransFond.BackgroundImage = Nothing
        Me.chkTransFond.Font = Nothing
        Me.chkTransFond.Name = "chkTransFond"
        Me.ToolTip1.SetToolTip(Me.chkTransFond, resources.GetString("chkTransFond.ToolTip"))
        '
        'UCTextProps
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.txtEpaisseur)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.panFrameColor)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.butColBordure)
        Me.Controls.Add(Me.panBackColor)
        Me.Controls.Add(Me.butColFond)
        Me.Controls.Add(Me.chkTransFond)
        Me.Controls.Add(Me.chkTransBordure)
        Me.Name = "UCTextProps"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
