Partial Class FormGadget
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblGadgets As System.Windows.Forms.Label
    Public WithEvents lbGadgets As System.Windows.Forms.ListBox
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblGadgets = New System.Windows.Forms.Label
        Me.lbGadgets = New System.Windows.Forms.ListBox
        Me.butOK = New System.Windows.Forms.Button
        Me.butCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblGadgets
        '
        Me.lblGadgets.Location = New System.Drawing.Point(12, 10)
        Me.lblGadgets.Name = "lblGadgets"
        Me.lblGadgets.Size = New System.Drawing.Size(256, 18)
        Me.lblGadgets.Text = "Gadget opened by the link:"
        '
        'lbGadgets
        '
        Me.lbGadgets.IntegralHeight = False
        Me.lbGadgets.Location = New System.Drawing.Point(12, 30)
        Me.lbGadgets.Name = "lbGadgets"
        Me.lbGadgets.Size = New System.Drawing.Size(256, 220)
        Me.lbGadgets.TabIndex = 0
        '
        'butOK
        '
        Me.butOK.Location = New System.Drawing.Point(102, 260)
        Me.butOK.Name = "butOK"
        Me.butOK.Size = New System.Drawing.Size(80, 24)
        Me.butOK.TabIndex = 1
        Me.butOK.Text = "OK"
        '
        'butCancel
        '
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Location = New System.Drawing.Point(188, 260)
        Me.butCancel.Name = "butCancel"
        Me.butCancel.Size = New System.Drawing.Size(80, 24)
        Me.butCancel.TabIndex = 2
        Me.butCancel.Text = "Cancel"
        '
        'FormGadget
        '
        Me.AcceptButton = Me.butOK
        Me.CancelButton = Me.butCancel
        Me.ClientSize = New System.Drawing.Size(280, 296)
        Me.Controls.Add(Me.lblGadgets)
        Me.Controls.Add(Me.lbGadgets)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormGadget"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Gadget"
        Me.ResumeLayout(False)

    End Sub

End Class
