Partial Class FormFileNotFound
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents txtPage As System.Windows.Forms.TextBox
    Friend WithEvents lblObject As System.Windows.Forms.Label
    Friend WithEvents txtObject As System.Windows.Forms.TextBox
    Friend WithEvents radDelete As System.Windows.Forms.RadioButton
    Friend WithEvents radIgnore As System.Windows.Forms.RadioButton
    Friend WithEvents radStop As System.Windows.Forms.RadioButton
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblMessage = New System.Windows.Forms.Label
        Me.lblFile = New System.Windows.Forms.Label
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.lblPage = New System.Windows.Forms.Label
        Me.txtPage = New System.Windows.Forms.TextBox
        Me.lblObject = New System.Windows.Forms.Label
        Me.txtObject = New System.Windows.Forms.TextBox
        Me.radDelete = New System.Windows.Forms.RadioButton
        Me.radIgnore = New System.Windows.Forms.RadioButton
        Me.radStop = New System.Windows.Forms.RadioButton
        Me.butOK = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(12, 12)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(396, 20)
        Me.lblMessage.Text = "A file used by an object was not found."
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(12, 42)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(70, 20)
        Me.lblFile.Text = "File:"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(88, 40)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.ReadOnly = True
        Me.txtFile.Size = New System.Drawing.Size(320, 20)
        Me.txtFile.TabStop = False
        '
        'lblPage
        '
        Me.lblPage.Location = New System.Drawing.Point(12, 68)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(70, 20)
        Me.lblPage.Text = "Page:"
        '
        'txtPage
        '
        Me.txtPage.Location = New System.Drawing.Point(88, 66)
        Me.txtPage.Name = "txtPage"
        Me.txtPage.ReadOnly = True
        Me.txtPage.Size = New System.Drawing.Size(320, 20)
        Me.txtPage.TabStop = False
        '
        'lblObject
        '
        Me.lblObject.Location = New System.Drawing.Point(12, 94)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(70, 20)
        Me.lblObject.Text = "Object:"
        '
        'txtObject
        '
        Me.txtObject.Location = New System.Drawing.Point(88, 92)
        Me.txtObject.Name = "txtObject"
        Me.txtObject.ReadOnly = True
        Me.txtObject.Size = New System.Drawing.Size(320, 20)
        Me.txtObject.TabStop = False
        '
        'radDelete
        '
        Me.radDelete.Location = New System.Drawing.Point(12, 124)
        Me.radDelete.Name = "radDelete"
        Me.radDelete.Size = New System.Drawing.Size(396, 22)
        Me.radDelete.TabIndex = 0
        Me.radDelete.Text = "Delete the link to this file"
        '
        'radIgnore
        '
        Me.radIgnore.Checked = True
        Me.radIgnore.Location = New System.Drawing.Point(12, 148)
        Me.radIgnore.Name = "radIgnore"
        Me.radIgnore.Size = New System.Drawing.Size(396, 22)
        Me.radIgnore.TabIndex = 1
        Me.radIgnore.TabStop = True
        Me.radIgnore.Text = "Ignore and continue"
        '
        'radStop
        '
        Me.radStop.Location = New System.Drawing.Point(12, 172)
        Me.radStop.Name = "radStop"
        Me.radStop.Size = New System.Drawing.Size(396, 22)
        Me.radStop.TabIndex = 2
        Me.radStop.Text = "Stop"
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(242, 206)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(80, 24)
        Me.butOK.TabIndex = 3
        Me.butOK.Text = "OK"
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(328, 206)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(80, 24)
        Me.butCancel.TabIndex = 4
        Me.butCancel.Text = "Cancel"
        '
        'FormFileNotFound
        '
        Me.AcceptButton = Me.butOK
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(420, 242)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.lblPage)
        Me.Controls.Add(Me.txtPage)
        Me.Controls.Add(Me.lblObject)
        Me.Controls.Add(Me.txtObject)
        Me.Controls.Add(Me.radDelete)
        Me.Controls.Add(Me.radIgnore)
        Me.Controls.Add(Me.radStop)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFileNotFound"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "File not found"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
