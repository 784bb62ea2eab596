Partial Class FormMetaGenerator
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblKeywords As System.Windows.Forms.Label
    Friend WithEvents txtKeywords As System.Windows.Forms.TextBox
    Friend WithEvents lblAuthor As System.Windows.Forms.Label
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents lblRobots As System.Windows.Forms.Label
    Friend WithEvents cboRobots As System.Windows.Forms.ComboBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblDescription = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.lblKeywords = New System.Windows.Forms.Label
        Me.txtKeywords = New System.Windows.Forms.TextBox
        Me.lblAuthor = New System.Windows.Forms.Label
        Me.txtAuthor = New System.Windows.Forms.TextBox
        Me.lblRobots = New System.Windows.Forms.Label
        Me.cboRobots = New System.Windows.Forms.ComboBox
        Me.butOK = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Location = New System.Drawing.Point(12, 14)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(90, 20)
        Me.lblDescription.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(108, 12)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(300, 48)
        Me.txtDescription.TabIndex = 0
        '
        'lblKeywords
        '
        Me.lblKeywords.Location = New System.Drawing.Point(12, 70)
        Me.lblKeywords.Name = "lblKeywords"
        Me.lblKeywords.Size = New System.Drawing.Size(90, 20)
        Me.lblKeywords.Text = "Keywords:"
        '
        'txtKeywords
        '
        Me.txtKeywords.Location = New System.Drawing.Point(108, 68)
        Me.txtKeywords.Name = "txtKeywords"
        Me.txtKeywords.Size = New System.Drawing.Size(300, 20)
        Me.txtKeywords.TabIndex = 1
        '
        'lblAuthor
        '
        Me.lblAuthor.Location = New System.Drawing.Point(12, 98)
        Me.lblAuthor.Name = "lblAuthor"
        Me.lblAuthor.Size = New System.Drawing.Size(90, 20)
        Me.lblAuthor.Text = "Author:"
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(108, 96)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(300, 20)
        Me.txtAuthor.TabIndex = 2
        '
        'lblRobots
        '
        Me.lblRobots.Location = New System.Drawing.Point(12, 126)
        Me.lblRobots.Name = "lblRobots"
        Me.lblRobots.Size = New System.Drawing.Size(90, 20)
        Me.lblRobots.Text = "Robots:"
        '
        'cboRobots
        '
        Me.cboRobots.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRobots.Items.AddRange(New Object() {"index, follow", "noindex, follow", "index, nofollow", "noindex, nofollow"})
        Me.cboRobots.Location = New System.Drawing.Point(108, 124)
        Me.cboRobots.Name = "cboRobots"
        Me.cboRobots.Size = New System.Drawing.Size(160, 21)
        Me.cboRobots.TabIndex = 3
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(242, 158)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(80, 24)
        Me.butOK.TabIndex = 4
        Me.butOK.Text = "OK"
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(328, 158)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(80, 24)
        Me.butCancel.TabIndex = 5
        Me.butCancel.Text = "Cancel"
        '
        'FormMetaGenerator
        '
        Me.AcceptButton = Me.butOK
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(420, 194)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblKeywords)
        Me.Controls.Add(Me.txtKeywords)
        Me.Controls.Add(Me.lblAuthor)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.lblRobots)
        Me.Controls.Add(Me.cboRobots)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMetaGenerator"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Meta tags"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
