<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSelectPresetStyles
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSelectPresetStyles))
        Me.presetStylesCombo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ApplySyleButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'presetStylesCombo
        '
        resources.ApplyResources(Me.presetStylesCombo, "presetStylesCombo")
        Me.presetStylesCombo.FormattingEnabled = True
        Me.presetStylesCombo.Name = "presetStylesCombo"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ApplySyleButton
        '
        resources.ApplyResources(Me.ApplySyleButton, "ApplySyleButton")
        Me.ApplySyleButton.Name = "ApplySyleButton"
        Me.ApplySyleButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'CancelButton
        '
        resources.ApplyResources(Me.CancelButton, "CancelButton")
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'FormSelectPresetStyles
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ApplySyleButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.presetStylesCombo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSelectPresetStyles"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents presetStylesCombo As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ApplySyleButton As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents CancelButton As Button
End Class
