<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAdvancedMenuStyleConfigurration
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

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAdvancedMenuStyleConfigurration))
		Me.presetStylesButton = New System.Windows.Forms.Button()
		Me.Button1 = New System.Windows.Forms.Button()
		Me.Panel = New System.Windows.Forms.Panel()
		Me.SuspendLayout()
		'
		'presetStylesButton
		'
		resources.ApplyResources(Me.presetStylesButton, "presetStylesButton")
		Me.presetStylesButton.Name = "presetStylesButton"
		Me.presetStylesButton.UseVisualStyleBackColor = True
		'
		'Button1
		'
		resources.ApplyResources(Me.Button1, "Button1")
		Me.Button1.Name = "Button1"
		Me.Button1.UseVisualStyleBackColor = True
		'
		'Panel
		'
		resources.ApplyResources(Me.Panel, "Panel")
		Me.Panel.BackColor = System.Drawing.Color.Transparent
		Me.Panel.Name = "Panel"
		'
		'FormAdvancedMenuStyleConfigurration
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.Panel)
		Me.Controls.Add(Me.presetStylesButton)
		Me.Controls.Add(Me.Button1)
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Name = "FormAdvancedMenuStyleConfigurration"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents presetStylesButton As Button
	Friend WithEvents Button1 As Button
	Friend WithEvents Panel As System.Windows.Forms.Panel
End Class
