<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormWebServicesBrowser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormWebServicesBrowser))
        Me.WebBrowser1 = New CefSharp.WinForms.ChromiumWebBrowser()
        Me.lblLoading = New System.Windows.Forms.Label()
        Me.lblError = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.ActivateBrowserOnCreation = False
        resources.ApplyResources(Me.WebBrowser1, "WebBrowser1")
        Me.WebBrowser1.Name = "WebBrowser1"
        '
        'lblLoading
        '
        resources.ApplyResources(Me.lblLoading, "lblLoading")
        Me.lblLoading.BackColor = System.Drawing.Color.Transparent
        Me.lblLoading.Name = "lblLoading"
        '
        'lblError
        '
        resources.ApplyResources(Me.lblError, "lblError")
        Me.lblError.BackColor = System.Drawing.Color.Transparent
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Name = "lblError"
        '
        'FormWebServicesBrowser
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.lblLoading)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Name = "FormWebServicesBrowser"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents WebBrowser1 As CefSharp.WinForms.ChromiumWebBrowser
    Friend WithEvents lblLoading As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
End Class
