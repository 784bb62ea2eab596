<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormObjectChooser
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbObjects As System.Windows.Forms.ListBox
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelCenter As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormObjectChooser))
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.PanelCenter = New System.Windows.Forms.Panel()
        Me.lbObjects = New System.Windows.Forms.ListBox()
        Me.PanelBottom.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelCenter.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.AccessibleDescription = Nothing
        Me.PanelBottom.AccessibleName = Nothing
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.BackgroundImage = Nothing
        Me.PanelBottom.Controls.Add(Me.Panel2)
        Me.PanelBottom.Font = Nothing
        Me.PanelBottom.Name = "PanelBottom"
        '
        'Panel2
        '
        Me.Panel2.AccessibleDescription = Nothing
        Me.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackgroundImage = Nothing
        Me.Panel2.Controls.Add(Me.butOK)
        Me.Panel2.Controls.Add(Me.butCancel)
        Me.Panel2.Font = Nothing
        Me.Panel2.Name = "Panel2"
        '
        'butOK
        '
        Me.butOK.AccessibleDescription = Nothing
        Me.butOK.AccessibleName = Nothing
        resources.ApplyResources(Me.butOK, "butOK")
        Me.butOK.BackgroundImage = Nothing
        Me.butOK.Font = Nothing
        Me.butOK.Name = "butOK"
        '
        'butCancel
        '
        Me.butCancel.AccessibleDescription = Nothing
        Me.butCancel.AccessibleName = Nothing
        resources.ApplyResources(Me.butCancel, "butCancel")
        Me.butCancel.BackgroundImage = Nothing
        Me.butCancel.Font = Nothing
        Me.butCancel.Name = "butCancel"
        '
        'PanelCenter
        '
        Me.PanelCenter.AccessibleDescription = Nothing
        Me.PanelCenter.AccessibleName = Nothing
        resources.ApplyResources(Me.PanelCenter, "PanelCenter")
        Me.PanelCenter.BackgroundImage = Nothing
        Me.PanelCenter.Controls.Add(Me.lbObjects)
        Me.PanelCenter.Font = Nothing
        Me.PanelCenter.Name = "PanelCenter"
        '
        'lbObjects
        '
        Me.lbObjects.AccessibleDescription = Nothing
        Me.lbObjects.AccessibleName = Nothing
        resources.ApplyResources(Me.lbObjects, "lbObjects")
        Me.lbObjects.BackgroundImage = Nothing
        Me.lbObjects.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbObjects.Font = Nothing
        Me.lbObjects.Name = "lbObjects"
        '
        'FormObjectChooser
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.PanelCenter)
        Me.Controls.Add(Me.PanelBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormObjectChooser"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.PanelBottom.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.PanelCenter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
