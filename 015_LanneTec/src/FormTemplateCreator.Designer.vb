<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormTemplateCreator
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
        Dim resources = New System.ComponentModel.ComponentResourceManager(GetType(FormTemplateCreator))
        Me.TCBrowser = New CefSharp.WinForms.ChromiumWebBrowser()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.progressPanel = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblError = New System.Windows.Forms.Label()
        Me.progressPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TCBrowser
        '
        Me.TCBrowser.ActivateBrowserOnCreation = False
        resources.ApplyResources(Me.TCBrowser, "TCBrowser")
        Me.TCBrowser.Name = "TCBrowser"
        '
        'ProgressBar1
        '
        resources.ApplyResources(Me.ProgressBar1, "ProgressBar1")
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'progressPanel
        '
        Me.progressPanel.BackColor = System.Drawing.SystemColors.Control
        Me.progressPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.progressPanel.Controls.Add(Me.Label1)
        Me.progressPanel.Controls.Add(Me.ProgressBar1)
        resources.ApplyResources(Me.progressPanel, "progressPanel")
        Me.progressPanel.Name = "progressPanel"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lblError
        '
        resources.ApplyResources(Me.lblError, "lblError")
        Me.lblError.BackColor = System.Drawing.Color.Transparent
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Name = "lblError"
        '
        'FormTemplateCreator
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.progressPanel)
        Me.Controls.Add(Me.TCBrowser)
        Me.Name = "FormTemplateCreator"
        Me.progressPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TCBrowser As CefSharp.WinForms.ChromiumWebBrowser
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents progressPanel As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents lblError As Label
End Class
