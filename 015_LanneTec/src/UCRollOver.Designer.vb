Partial Class UCRollOver
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCRollOver))
    Me.ButCancel = New System.Windows.Forms.Button
    Me.lbRollOver = New LMCheckedListBox
    Me.ButOk = New System.Windows.Forms.Button
    Me.Panel1 = New System.Windows.Forms.Panel
    Me.lblTitreRollOVer = New System.Windows.Forms.Label
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'ButCancel
    '
    Me.ButCancel.AccessibleDescription = Nothing
    Me.ButCancel.AccessibleName = Nothing
    resources.ApplyResources(Me.ButCancel, "ButCancel")
    Me.ButCancel.BackgroundImage = Nothing
    Me.ButCancel.Font = Nothing
    Me.ButCancel.Name = "ButCancel"
    '
    'lbRollOver
    '
    Me.lbRollOver.AccessibleDescription = Nothing
    Me.lbRollOver.AccessibleName = Nothing
    resources.ApplyResources(Me.lbRollOver, "lbRollOver")
    Me.lbRollOver.BackgroundImage = Nothing
    Me.lbRollOver.CheckOnClick = True
    Me.lbRollOver.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
    Me.lbRollOver.Font = Nothing
    Me.lbRollOver.Name = "lbRollOver"
    '
    'ButOk
    '
    Me.ButOk.AccessibleDescription = Nothing
    Me.ButOk.AccessibleName = Nothing
    resources.ApplyResources(Me.ButOk, "ButOk")
    Me.ButOk.BackgroundImage = Nothing
    Me.ButOk.Font = Nothing
    Me.ButOk.Name = "ButOk"
    '
    'Panel1
    '
    Me.Panel1.AccessibleDescription = Nothing
    Me.Panel1.AccessibleName = Nothing
    resources.ApplyResources(Me.Panel1, "Panel1")
    Me.Panel1.BackgroundImage = Nothing
    Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Panel1.Controls.Add(Me.lblTitreRollOVer)
    Me.Panel1.Controls.Add(Me.lbRollOver)
    Me.Panel1.Controls.Add(Me.ButCancel)
    Me.Panel1.Controls.Add(Me.ButOk)
    Me.Panel1.Font = Nothing
    Me.Panel1.Name = "Panel1"
    '
    'lblTitreRollOVer
    '
    Me.lblTitreRollOVer.AccessibleDescription = Nothing
    Me.lblTitreRollOVer.AccessibleName = Nothing
    resources.ApplyResources(Me.lblTitreRollOVer, "lblTitreRollOVer")
    Me.lblTitreRollOVer.Font = Nothing
    Me.lblTitreRollOVer.Name = "lblTitreRollOVer"
    '
    'UCRollOver
    '
    Me.AccessibleDescription = Nothing
    Me.AccessibleName = Nothing
    resources.ApplyResources(Me, "$this")
    Me.BackgroundImage = Nothing
    Me.ControlBox = False
    Me.Controls.Add(Me.Panel1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.Icon = Nothing
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "UCRollOver"
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ButCancel As System.Windows.Forms.Button
  Public WithEvents lbRollOver As LMCheckedListBox
  Friend WithEvents ButOk As System.Windows.Forms.Button
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents lblTitreRollOVer As System.Windows.Forms.Label

End Class
