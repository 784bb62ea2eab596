Partial Class LMTabActionOnly
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler UcEventAction21.ActionsChange, AddressOf ActionsChange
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
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents UcEventAction21 As UCEventAction2
    Friend WithEvents PanelEventAction As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LMTabActionOnly))
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelEventAction = New System.Windows.Forms.Panel()
        Me.UcEventAction21 = New LanneTec.UCEventAction2()
        Me.PanelEventAction.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        '
        'PanelEventAction
        '
        Me.PanelEventAction.Controls.Add(Me.UcEventAction21)
        resources.ApplyResources(Me.PanelEventAction, "PanelEventAction")
        Me.PanelEventAction.Name = "PanelEventAction"
        '
        'UcEventAction21
        '
        resources.ApplyResources(Me.UcEventAction21, "UcEventAction21")
        Me.UcEventAction21.Name = "UcEventAction21"
        '
        'LMTabActionOnly
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelEventAction)
        Me.MinimumSize = New System.Drawing.Size(343, 274)
        Me.Name = "LMTabActionOnly"
        Me.PanelEventAction.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
