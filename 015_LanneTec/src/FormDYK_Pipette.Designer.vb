Partial Class FormDYK_Pipette
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents chkDontShow As System.Windows.Forms.CheckBox
    Friend WithEvents butOK As System.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblTip = New System.Windows.Forms.Label
        Me.chkDontShow = New System.Windows.Forms.CheckBox
        Me.butOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(356, 20)
        Me.lblTitle.Text = "Did you know?"
        '
        'lblTip
        '
        Me.lblTip.Location = New System.Drawing.Point(12, 38)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(356, 48)
        Me.lblTip.Text = "While the colour window is open, it works as a pipette: click anywhere on the page to pick the colour under the mouse pointer."
        '
        'chkDontShow
        '
        Me.chkDontShow.Location = New System.Drawing.Point(12, 94)
        Me.chkDontShow.Name = "chkDontShow"
        Me.chkDontShow.Size = New System.Drawing.Size(260, 22)
        Me.chkDontShow.TabIndex = 1
        Me.chkDontShow.Text = "Do not show this again"
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(288, 92)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(80, 24)
        Me.butOK.TabIndex = 0
        Me.butOK.Text = "OK"
        '
        'FormDYK_Pipette
        '
        Me.AcceptButton = Me.butOK
        Me.ClientSize = New System.Drawing.Size(380, 128)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblTip)
        Me.Controls.Add(Me.chkDontShow)
        Me.Controls.Add(Me.butOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDYK_Pipette"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Colour"
        Me.ResumeLayout(False)

    End Sub

End Class
