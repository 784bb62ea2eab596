Partial Class FormMenuName
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ButOk As System.Windows.Forms.Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMenuName As System.Windows.Forms.TextBox

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ButOk = New System.Windows.Forms.Button
        Me.ButCancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtMenuName = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 20)
        Me.Label2.Text = "Menu name:"
        '
        'txtMenuName
        '
        Me.txtMenuName.Location = New System.Drawing.Point(112, 12)
        Me.txtMenuName.Name = "txtMenuName"
        Me.txtMenuName.Size = New System.Drawing.Size(216, 20)
        Me.txtMenuName.TabIndex = 0
        '
        'ButOk
        '
        Me.ButOk.Location = New System.Drawing.Point(162, 46)
        Me.ButOk.Name = "ButOk"
        Me.ButOk.Size = New System.Drawing.Size(80, 24)
        Me.ButOk.TabIndex = 1
        Me.ButOk.Text = "OK"
        '
        'ButCancel
        '
        Me.ButCancel.Location = New System.Drawing.Point(248, 46)
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.Size = New System.Drawing.Size(80, 24)
        Me.ButCancel.TabIndex = 2
        Me.ButCancel.Text = "Cancel"
        '
        'FormMenuName
        '
        Me.ClientSize = New System.Drawing.Size(340, 82)
        Me.Controls.Add(Me.txtMenuName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButOk)
        Me.Controls.Add(Me.ButCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMenuName"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Menu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
