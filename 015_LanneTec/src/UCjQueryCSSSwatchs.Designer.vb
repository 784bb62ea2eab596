<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCjQueryCSSSwatchs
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
        Me.ComboTheme = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ComboTheme
        '
        Me.ComboTheme.Dock = System.Windows.Forms.DockStyle.Right
        Me.ComboTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTheme.FormattingEnabled = True
        Me.ComboTheme.Location = New System.Drawing.Point(97, 0)
        Me.ComboTheme.Name = "ComboTheme"
        Me.ComboTheme.Size = New System.Drawing.Size(121, 21)
        Me.ComboTheme.TabIndex = 67
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(0, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 66
        Me.Label1.Text = "Color Palette:"
        '
        'UCjQueryCSSSwatchs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboTheme)
        Me.Controls.Add(Me.Label1)
        Me.Name = "UCjQueryCSSSwatchs"
        Me.Size = New System.Drawing.Size(218, 26)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ComboTheme As ComboBox
    Friend WithEvents Label1 As Label
End Class
