<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MenuLevelConfigurationUserControl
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
        Me.ElementsCroupBox = New System.Windows.Forms.GroupBox()
        Me.ToolsPannel = New System.Windows.Forms.Panel()
        Me.LevelAddBtn = New System.Windows.Forms.Button()
        Me.LevelMoveDownBtn = New System.Windows.Forms.Button()
        Me.LevelRemoveBtn = New System.Windows.Forms.Button()
        Me.LevelMoveUpBtn = New System.Windows.Forms.Button()
        Me.LevelList = New System.Windows.Forms.ListBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ElementsCroupBox.SuspendLayout()
        Me.ToolsPannel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ElementsCroupBox
        '
        Me.ElementsCroupBox.Controls.Add(Me.ToolsPannel)
        Me.ElementsCroupBox.Controls.Add(Me.LevelList)
        Me.ElementsCroupBox.Location = New System.Drawing.Point(3, 3)
        Me.ElementsCroupBox.Name = "ElementsCroupBox"
        Me.ElementsCroupBox.Size = New System.Drawing.Size(252, 325)
        Me.ElementsCroupBox.TabIndex = 23
        Me.ElementsCroupBox.TabStop = False
        Me.ElementsCroupBox.Text = "Elements"
        '
        'ToolsPannel
        '
        Me.ToolsPannel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ToolsPannel.Controls.Add(Me.LevelAddBtn)
        Me.ToolsPannel.Controls.Add(Me.LevelMoveDownBtn)
        Me.ToolsPannel.Controls.Add(Me.LevelRemoveBtn)
        Me.ToolsPannel.Controls.Add(Me.LevelMoveUpBtn)
        Me.ToolsPannel.Location = New System.Drawing.Point(6, 26)
        Me.ToolsPannel.Name = "ToolsPannel"
        Me.ToolsPannel.Size = New System.Drawing.Size(28, 295)
        Me.ToolsPannel.TabIndex = 25
        '
        'LevelAddBtn
        '
        Me.LevelAddBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelAddBtn.Image = Global.LMSimpleMenu.My.Resources.Resources.plus_16x16
        Me.LevelAddBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LevelAddBtn.Location = New System.Drawing.Point(2, 3)
        Me.LevelAddBtn.Name = "LevelAddBtn"
        Me.LevelAddBtn.Size = New System.Drawing.Size(24, 24)
        Me.LevelAddBtn.TabIndex = 14
        Me.LevelAddBtn.UseVisualStyleBackColor = True
        '
        'LevelMoveDownBtn
        '
        Me.LevelMoveDownBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelMoveDownBtn.Image = Global.LMSimpleMenu.My.Resources.Resources.arrow_down
        Me.LevelMoveDownBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LevelMoveDownBtn.Location = New System.Drawing.Point(2, 98)
        Me.LevelMoveDownBtn.Name = "LevelMoveDownBtn"
        Me.LevelMoveDownBtn.Size = New System.Drawing.Size(24, 24)
        Me.LevelMoveDownBtn.TabIndex = 19
        Me.LevelMoveDownBtn.UseVisualStyleBackColor = True
        '
        'LevelRemoveBtn
        '
        Me.LevelRemoveBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelRemoveBtn.Image = Global.LMSimpleMenu.My.Resources.Resources.cross
        Me.LevelRemoveBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LevelRemoveBtn.Location = New System.Drawing.Point(2, 29)
        Me.LevelRemoveBtn.Name = "LevelRemoveBtn"
        Me.LevelRemoveBtn.Size = New System.Drawing.Size(24, 24)
        Me.LevelRemoveBtn.TabIndex = 13
        Me.LevelRemoveBtn.UseVisualStyleBackColor = True
        '
        'LevelMoveUpBtn
        '
        Me.LevelMoveUpBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelMoveUpBtn.Image = Global.LMSimpleMenu.My.Resources.Resources.arrow_up
        Me.LevelMoveUpBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LevelMoveUpBtn.Location = New System.Drawing.Point(2, 72)
        Me.LevelMoveUpBtn.Name = "LevelMoveUpBtn"
        Me.LevelMoveUpBtn.Size = New System.Drawing.Size(24, 24)
        Me.LevelMoveUpBtn.TabIndex = 20
        Me.LevelMoveUpBtn.UseVisualStyleBackColor = True
        '
        'LevelList
        '
        Me.LevelList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LevelList.FormattingEnabled = True
        Me.LevelList.Location = New System.Drawing.Point(38, 29)
        Me.LevelList.Name = "LevelList"
        Me.LevelList.Size = New System.Drawing.Size(208, 290)
        Me.LevelList.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.LMSimpleMenu.My.Resources.Resources._next
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(255, 159)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(25, 30)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 27
        Me.PictureBox1.TabStop = False
        '
        'MenuLevelConfigurationUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ElementsCroupBox)
        Me.Name = "MenuLevelConfigurationUserControl"
        Me.Size = New System.Drawing.Size(280, 334)
        Me.ElementsCroupBox.ResumeLayout(False)
        Me.ToolsPannel.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ElementsCroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ToolsPannel As System.Windows.Forms.Panel
    Friend WithEvents LevelAddBtn As System.Windows.Forms.Button
    Friend WithEvents LevelMoveDownBtn As System.Windows.Forms.Button
    Friend WithEvents LevelRemoveBtn As System.Windows.Forms.Button
    Friend WithEvents LevelMoveUpBtn As System.Windows.Forms.Button
    Friend WithEvents LevelList As System.Windows.Forms.ListBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
