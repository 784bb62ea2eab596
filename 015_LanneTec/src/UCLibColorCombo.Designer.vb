Partial Class UCLibColorCombo
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents panLabel As System.Windows.Forms.Panel
    Friend WithEvents panRight As System.Windows.Forms.Panel
    Friend WithEvents panColor As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCLibColorCombo))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.panLabel = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panRight = New System.Windows.Forms.Panel()
        Me.panColor = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.panLabel.SuspendLayout()
        Me.panRight.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'lblLabel
        '
        Me.lblLabel.AccessibleDescription = Nothing
        Me.lblLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.lblLabel, "lblLabel")
        Me.lblLabel.Font = Nothing
        Me.lblLabel.Name = "lblLabel"
        Me.ToolTip1.SetToolTip(Me.lblLabel, resources.GetString("lblLabel.ToolTip"))
        '
        'panLabel
        '
        Me.panLabel.AccessibleDescription = Nothing
        Me.panLabel.AccessibleName = Nothing
        resources.ApplyResources(Me.panLabel, "panLabel")
        Me.panLabel.BackgroundImage = Nothing
        Me.panLabel.Controls.Add(Me.lblLabel)
        Me.panLabel.Font = Nothing
        Me.panLabel.Name = "panLabel"
        Me.ToolTip1.SetToolTip(Me.panLabel, resources.GetString("panLabel.ToolTip"))
        '
        'panRight
        '
        Me.panRight.AccessibleDescription = Nothing
        Me.panRight.AccessibleName = Nothing
        resources.ApplyResources(Me.panRight, "panRight")
        Me.panRight.BackgroundImage = Nothing
        Me.panRight.Controls.Add(Me.panColor)
        Me.panRight.Controls.Add(Me.Button1)
        Me.panRight.Font = Nothing
        Me.panRight.Name = "panRight"
        Me.ToolTip1.SetToolTip(Me.panRight, resources.GetString("panRight.ToolTip"))
        '
        'panColor
        '
        Me.panColor.AccessibleDescription = Nothing
        Me.panColor.AccessibleName = Nothing
        resources.ApplyResources(Me.panColor, "panColor")
        Me.panColor.BackColor = System.Drawing.SystemColors.Control
        Me.panColor.BackgroundImage = Nothing
        Me.panColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panColor.Font = Nothing
        Me.panColor.Name = "panColor"
        Me.ToolTip1.SetToolTip(Me.panColor, resources.GetString("panColor.ToolTip"))
        '
        'Button1
        '
        Me.Button1.AccessibleDescription = Nothing
        Me.Button1.AccessibleName = Nothing
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.BackgroundImage = Nothing
        Me.Button1.Font = Nothing
        Me.Button1.ImageList = Me.ImageList1
        Me.Button1.Name = "Button1"
        Me.ToolTip1.SetToolTip(Me.Button1, resources.GetString("Button1.ToolTip"))
        Me.Button1.UseVisualStyleBackColor = True
        '
        'UCLibColorCombo
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.panLabel)
        Me.Controls.Add(Me.panRight)
        Me.MaximumSize = New System.Drawing.Size(1000, 22)
        Me.MinimumSize = New System.Drawing.Size(20, 22)
        Me.Name = "UCLibColorCombo"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.panLabel.ResumeLayout(False)
        Me.panLabel.PerformLayout()
        Me.panRight.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
