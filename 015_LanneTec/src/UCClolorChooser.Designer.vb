Partial Class UCClolorChooser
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

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButOk As System.Windows.Forms.Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Public WithEvents UcLibColorCombo1 As UCLibColorCombo
    Public WithEvents UcLibColorCombo2 As UCLibColorCombo
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCClolorChooser))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.UcLibColorCombo2 = New LanneTec.UCLibColorCombo()
        Me.UcLibColorCombo1 = New LanneTec.UCLibColorCombo()
        Me.ButCancel = New System.Windows.Forms.Button()
        Me.ButOk = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.UcLibColorCombo2)
        Me.Panel1.Controls.Add(Me.UcLibColorCombo1)
        Me.Panel1.Controls.Add(Me.ButCancel)
        Me.Panel1.Controls.Add(Me.ButOk)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'UcLibColorCombo2
        '
        Me.UcLibColorCombo2.AccessibleDescription = Nothing
        Me.UcLibColorCombo2.AccessibleName = Nothing
        resources.ApplyResources(Me.UcLibColorCombo2, "UcLibColorCombo2")
        Me.UcLibColorCombo2.BackgroundImage = Nothing
        Me.UcLibColorCombo2.CheckBoxTrans = False
        Me.UcLibColorCombo2.ComboOffsetX = 64
        Me.UcLibColorCombo2.Couleur = "GlobalColor1"
        Me.UcLibColorCombo2.HideTrans = False
        Me.UcLibColorCombo2.LabelOffsetX = 0
        Me.UcLibColorCombo2.MaximumSize = New System.Drawing.Size(1000, 22)
        Me.UcLibColorCombo2.MinimumSize = New System.Drawing.Size(20, 22)
        Me.UcLibColorCombo2.Name = "UcLibColorCombo2"
        Me.UcLibColorCombo2.NoPalette = False
        '
        'UcLibColorCombo1
        '
        Me.UcLibColorCombo1.AccessibleDescription = Nothing
        Me.UcLibColorCombo1.AccessibleName = Nothing
        resources.ApplyResources(Me.UcLibColorCombo1, "UcLibColorCombo1")
        Me.UcLibColorCombo1.BackgroundImage = Nothing
        Me.UcLibColorCombo1.CheckBoxTrans = False
        Me.UcLibColorCombo1.ComboOffsetX = 64
        Me.UcLibColorCombo1.Couleur = "GlobalColor1"
        Me.UcLibColorCombo1.HideTrans = False
        Me.UcLibColorCombo1.LabelOffsetX = 0
        Me.UcLibColorCombo1.MaximumSize = New System.Drawing.Size(1000, 22)
        Me.UcLibColorCombo1.MinimumSize = New System.Drawing.Size(20, 22)
        Me.UcLibColorCombo1.Name = "UcLibColorCombo1"
        Me.UcLibColorCombo1.NoPalette = False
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
        'ButOk
        '
        Me.ButOk.AccessibleDescription = Nothing
        Me.ButOk.AccessibleName = Nothing
        resources.ApplyResources(Me.ButOk, "ButOk")
        Me.ButOk.BackgroundImage = Nothing
        Me.ButOk.Font = Nothing
        Me.ButOk.Name = "ButOk"
        '
        'UCClolorChooser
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
        Me.Name = "UCClolorChooser"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
