Partial Class FormDelta
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblQuestion As System.Windows.Forms.Label
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents butDelta As System.Windows.Forms.Button
    Friend WithEvents butFull As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblQuestion = New System.Windows.Forms.Label
        Me.lblPath = New System.Windows.Forms.Label
        Me.butDelta = New System.Windows.Forms.Button
        Me.butFull = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblQuestion
        '
        Me.lblQuestion.Location = New System.Drawing.Point(12, 12)
        Me.lblQuestion.Name = "lblQuestion"
        Me.lblQuestion.Size = New System.Drawing.Size(396, 36)
        Me.lblQuestion.TabIndex = 0
        Me.lblQuestion.Text = "Send only the files changed since the last publication, or every file of the site?"
        '
        'lblPath
        '
        Me.lblPath.AutoEllipsis = True
        Me.lblPath.Location = New System.Drawing.Point(12, 52)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(396, 20)
        Me.lblPath.TabIndex = 1
        '
        'butDelta
        '
        Me.butDelta.Location = New System.Drawing.Point(12, 84)
        Me.butDelta.Name = "butDelta"
        Me.butDelta.Size = New System.Drawing.Size(128, 26)
        Me.butDelta.TabIndex = 2
        Me.butDelta.Text = "Changed files"
        '
        'butFull
        '
        Me.butFull.Location = New System.Drawing.Point(146, 84)
        Me.butFull.Name = "butFull"
        Me.butFull.Size = New System.Drawing.Size(128, 26)
        Me.butFull.TabIndex = 3
        Me.butFull.Text = "All files"
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.No
        Me.butCancel.Location = New System.Drawing.Point(280, 84)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(128, 26)
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        '
        'FormDelta
        '
        Me.AcceptButton = Me.butDelta
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(420, 122)
        Me.Controls.Add(Me.lblQuestion)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.butDelta)
        Me.Controls.Add(Me.butFull)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormDelta"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publish"
        Me.ResumeLayout(False)

    End Sub

End Class
