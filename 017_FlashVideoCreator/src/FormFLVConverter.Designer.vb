<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFLVConverter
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFLVConverter))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel13 = New System.Windows.Forms.Panel
        Me.Panel17 = New System.Windows.Forms.Panel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.PanelQuality2 = New System.Windows.Forms.Panel
        Me.ComboQuality = New System.Windows.Forms.ComboBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.ConvertButton = New System.Windows.Forms.Button
        Me.ButClose = New System.Windows.Forms.Button
        Me.PanelQuality1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelDest = New System.Windows.Forms.Panel
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.Button2 = New System.Windows.Forms.Button
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.PanelSource = New System.Windows.Forms.Panel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel2.SuspendLayout()
        Me.Panel13.SuspendLayout()
        Me.Panel17.SuspendLayout()
        Me.PanelQuality2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.PanelQuality1.SuspendLayout()
        Me.PanelDest.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.PanelSource.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'Panel2
        '
        Me.Panel2.AccessibleDescription = Nothing
        Me.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackgroundImage = Nothing
        Me.Panel2.Controls.Add(Me.Panel13)
        Me.Panel2.Controls.Add(Me.PanelDest)
        Me.Panel2.Controls.Add(Me.PanelSource)
        Me.Panel2.Font = Nothing
        Me.Panel2.Name = "Panel2"
        '
        'Panel13
        '
        Me.Panel13.AccessibleDescription = Nothing
        Me.Panel13.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel13, "Panel13")
        Me.Panel13.BackgroundImage = Nothing
        Me.Panel13.Controls.Add(Me.Panel17)
        Me.Panel13.Controls.Add(Me.PanelQuality2)
        Me.Panel13.Controls.Add(Me.Panel4)
        Me.Panel13.Controls.Add(Me.PanelQuality1)
        Me.Panel13.Font = Nothing
        Me.Panel13.Name = "Panel13"
        '
        'Panel17
        '
        Me.Panel17.AccessibleDescription = Nothing
        Me.Panel17.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel17, "Panel17")
        Me.Panel17.BackgroundImage = Nothing
        Me.Panel17.Controls.Add(Me.ProgressBar1)
        Me.Panel17.Font = Nothing
        Me.Panel17.Name = "Panel17"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.AccessibleDescription = Nothing
        Me.ProgressBar1.AccessibleName = Nothing
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.BackgroundImage = Nothing
        Me.ProgressBar1.Font = Nothing
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Step = 1
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'PanelQuality2
        '
        Me.PanelQuality2.AccessibleDescription = Nothing
        Me.PanelQuality2.AccessibleName = Nothing
        resources.ApplyResources(Me.PanelQuality2, "PanelQuality2")
        Me.PanelQuality2.BackgroundImage = Nothing
        Me.PanelQuality2.Controls.Add(Me.ComboQuality)
        Me.PanelQuality2.Font = Nothing
        Me.PanelQuality2.Name = "PanelQuality2"
        '
        'ComboQuality
        '
        Me.ComboQuality.AccessibleDescription = Nothing
        Me.ComboQuality.AccessibleName = Nothing
        resources.ApplyResources(Me.ComboQuality, "ComboQuality")
        Me.ComboQuality.BackgroundImage = Nothing
        Me.ComboQuality.CausesValidation = False
        Me.ComboQuality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboQuality.Font = Nothing
        Me.ComboQuality.FormattingEnabled = True
        Me.ComboQuality.Items.AddRange(New Object() {resources.GetString("ComboQuality.Items"), resources.GetString("ComboQuality.Items1"), resources.GetString("ComboQuality.Items2")})
        Me.ComboQuality.Name = "ComboQuality"
        '
        'Panel4
        '
        Me.Panel4.AccessibleDescription = Nothing
        Me.Panel4.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.BackgroundImage = Nothing
        Me.Panel4.Controls.Add(Me.ConvertButton)
        Me.Panel4.Controls.Add(Me.ButClose)
        Me.Panel4.Font = Nothing
        Me.Panel4.Name = "Panel4"
        '
        'ConvertButton
        '
        Me.ConvertButton.AccessibleDescription = Nothing
        Me.ConvertButton.AccessibleName = Nothing
        resources.ApplyResources(Me.ConvertButton, "ConvertButton")
        Me.ConvertButton.BackgroundImage = Nothing
        Me.ConvertButton.Font = Nothing
        Me.ConvertButton.Name = "ConvertButton"
        Me.ConvertButton.UseVisualStyleBackColor = True
        '
        'ButClose
        '
        Me.ButClose.AccessibleDescription = Nothing
        Me.ButClose.AccessibleName = Nothing
        resources.ApplyResources(Me.ButClose, "ButClose")
        Me.ButClose.BackgroundImage = Nothing
        Me.ButClose.Font = Nothing
        Me.ButClose.Name = "ButClose"
        Me.ButClose.UseVisualStyleBackColor = True
        '
        'PanelQuality1
        '
        Me.PanelQuality1.AccessibleDescription = Nothing
        Me.PanelQuality1.AccessibleName = Nothing
        resources.ApplyResources(Me.PanelQuality1, "PanelQuality1")
        Me.PanelQuality1.BackgroundImage = Nothing
        Me.PanelQuality1.Controls.Add(Me.Label1)
        Me.PanelQuality1.Font = Nothing
        Me.PanelQuality1.Name = "PanelQuality1"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'PanelDest
        '
        Me.PanelDest.AccessibleDescription = Nothing
        Me.PanelDest.AccessibleName = Nothing
        resources.ApplyResources(Me.PanelDest, "PanelDest")
        Me.PanelDest.BackgroundImage = Nothing
        Me.PanelDest.Controls.Add(Me.Panel10)
        Me.PanelDest.Controls.Add(Me.Panel11)
        Me.PanelDest.Controls.Add(Me.Panel12)
        Me.PanelDest.Font = Nothing
        Me.PanelDest.Name = "PanelDest"
        '
        'Panel10
        '
        Me.Panel10.AccessibleDescription = Nothing
        Me.Panel10.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel10, "Panel10")
        Me.Panel10.BackgroundImage = Nothing
        Me.Panel10.Controls.Add(Me.TextBox3)
        Me.Panel10.Font = Nothing
        Me.Panel10.Name = "Panel10"
        '
        'TextBox3
        '
        Me.TextBox3.AccessibleDescription = Nothing
        Me.TextBox3.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox3, "TextBox3")
        Me.TextBox3.BackgroundImage = Nothing
        Me.TextBox3.Font = Nothing
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        '
        'Panel11
        '
        Me.Panel11.AccessibleDescription = Nothing
        Me.Panel11.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel11, "Panel11")
        Me.Panel11.BackgroundImage = Nothing
        Me.Panel11.Controls.Add(Me.Button2)
        Me.Panel11.Font = Nothing
        Me.Panel11.Name = "Panel11"
        '
        'Button2
        '
        Me.Button2.AccessibleDescription = Nothing
        Me.Button2.AccessibleName = Nothing
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.BackgroundImage = Nothing
        Me.Button2.Font = Nothing
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Panel12
        '
        Me.Panel12.AccessibleDescription = Nothing
        Me.Panel12.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel12, "Panel12")
        Me.Panel12.BackgroundImage = Nothing
        Me.Panel12.Controls.Add(Me.Label4)
        Me.Panel12.Font = Nothing
        Me.Panel12.Name = "Panel12"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'PanelSource
        '
        Me.PanelSource.AccessibleDescription = Nothing
        Me.PanelSource.AccessibleName = Nothing
        resources.ApplyResources(Me.PanelSource, "PanelSource")
        Me.PanelSource.BackgroundImage = Nothing
        Me.PanelSource.Controls.Add(Me.Panel8)
        Me.PanelSource.Controls.Add(Me.Panel7)
        Me.PanelSource.Controls.Add(Me.Panel6)
        Me.PanelSource.Font = Nothing
        Me.PanelSource.Name = "PanelSource"
        '
        'Panel8
        '
        Me.Panel8.AccessibleDescription = Nothing
        Me.Panel8.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.BackgroundImage = Nothing
        Me.Panel8.Controls.Add(Me.TextBox1)
        Me.Panel8.Font = Nothing
        Me.Panel8.Name = "Panel8"
        '
        'TextBox1
        '
        Me.TextBox1.AccessibleDescription = Nothing
        Me.TextBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.BackgroundImage = Nothing
        Me.TextBox1.Font = Nothing
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        '
        'Panel7
        '
        Me.Panel7.AccessibleDescription = Nothing
        Me.Panel7.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.BackgroundImage = Nothing
        Me.Panel7.Controls.Add(Me.BrowseButton)
        Me.Panel7.Font = Nothing
        Me.Panel7.Name = "Panel7"
        '
        'BrowseButton
        '
        Me.BrowseButton.AccessibleDescription = Nothing
        Me.BrowseButton.AccessibleName = Nothing
        resources.ApplyResources(Me.BrowseButton, "BrowseButton")
        Me.BrowseButton.BackgroundImage = Nothing
        Me.BrowseButton.Font = Nothing
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.AccessibleDescription = Nothing
        Me.Panel6.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.BackgroundImage = Nothing
        Me.Panel6.Controls.Add(Me.Label2)
        Me.Panel6.Font = Nothing
        Me.Panel6.Name = "Panel6"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'OpenFileDialog1
        '
        resources.ApplyResources(Me.OpenFileDialog1, "OpenFileDialog1")
        '
        'Timer1
        '
        '
        'FormFLVConverter
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Font = Nothing
        Me.Name = "FormFLVConverter"
        Me.Panel2.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        Me.Panel17.ResumeLayout(False)
        Me.PanelQuality2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.PanelQuality1.ResumeLayout(False)
        Me.PanelQuality1.PerformLayout()
        Me.PanelDest.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.PanelSource.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ConvertButton As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ButClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboQuality As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PanelSource As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents PanelQuality2 As System.Windows.Forms.Panel
    Friend WithEvents PanelQuality1 As System.Windows.Forms.Panel
    Friend WithEvents PanelDest As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel17 As System.Windows.Forms.Panel

End Class
