<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCEventAction2
    Inherits System.Windows.Forms.UserControl

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCEventAction2))
        Me.cbEAEvents = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lbEAActions = New System.Windows.Forms.ListBox()
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lbEventAction = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ButAddAction = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ButRemoveAction = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.butDeleteAll = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lbElements = New LanneTec.LMCheckedListBox()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbEAEvents
        '
        resources.ApplyResources(Me.cbEAEvents, "cbEAEvents")
        Me.cbEAEvents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbEAEvents.Name = "cbEAEvents"
        Me.ToolTip1.SetToolTip(Me.cbEAEvents, resources.GetString("cbEAEvents.ToolTip"))
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        Me.ToolTip1.SetToolTip(Me.Label16, resources.GetString("Label16.ToolTip"))
        '
        'lbEAActions
        '
        resources.ApplyResources(Me.lbEAActions, "lbEAActions")
        Me.lbEAActions.Name = "lbEAActions"
        Me.ToolTip1.SetToolTip(Me.lbEAActions, resources.GetString("lbEAActions.ToolTip"))
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        Me.ImageUtilList.Images.SetKeyName(2, "")
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        Me.ToolTip1.SetToolTip(Me.Label14, resources.GetString("Label14.ToolTip"))
        '
        'lbEventAction
        '
        resources.ApplyResources(Me.lbEventAction, "lbEventAction")
        Me.lbEventAction.Name = "lbEventAction"
        Me.lbEventAction.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.ToolTip1.SetToolTip(Me.lbEventAction, resources.GetString("lbEventAction.ToolTip"))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.ToolTip1.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        '
        'ButAddAction
        '
        resources.ApplyResources(Me.ButAddAction, "ButAddAction")
        Me.ButAddAction.ImageList = Me.ImageUtilList
        Me.ButAddAction.Name = "ButAddAction"
        Me.ToolTip1.SetToolTip(Me.ButAddAction, resources.GetString("ButAddAction.ToolTip"))
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        Me.ToolTip1.SetToolTip(Me.Label15, resources.GetString("Label15.ToolTip"))
        '
        'ButRemoveAction
        '
        resources.ApplyResources(Me.ButRemoveAction, "ButRemoveAction")
        Me.ButRemoveAction.ImageList = Me.ImageUtilList
        Me.ButRemoveAction.Name = "ButRemoveAction"
        Me.ToolTip1.SetToolTip(Me.ButRemoveAction, resources.GetString("ButRemoveAction.ToolTip"))
        '
        'butDeleteAll
        '
        resources.ApplyResources(Me.butDeleteAll, "butDeleteAll")
        Me.butDeleteAll.ImageList = Me.ImageUtilList
        Me.butDeleteAll.Name = "butDeleteAll"
        Me.ToolTip1.SetToolTip(Me.butDeleteAll, resources.GetString("butDeleteAll.ToolTip"))
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.lbEAActions)
        Me.Panel1.Controls.Add(Me.ButAddAction)
        Me.Panel1.Name = "Panel1"
        Me.ToolTip1.SetToolTip(Me.Panel1, resources.GetString("Panel1.ToolTip"))
        '
        'Panel4
        '
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.BackColor = System.Drawing.SystemColors.Control
        Me.Panel4.Controls.Add(Me.lbEventAction)
        Me.Panel4.Controls.Add(Me.butDeleteAll)
        Me.Panel4.Controls.Add(Me.ButRemoveAction)
        Me.Panel4.Name = "Panel4"
        Me.ToolTip1.SetToolTip(Me.Panel4, resources.GetString("Panel4.ToolTip"))
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.Label14)
        Me.Panel2.Controls.Add(Me.Label15)
        Me.Panel2.Controls.Add(Me.cbEAEvents)
        Me.Panel2.Name = "Panel2"
        Me.ToolTip1.SetToolTip(Me.Panel2, resources.GetString("Panel2.ToolTip"))
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Controls.Add(Me.Label6)
        Me.Panel3.Name = "Panel3"
        Me.ToolTip1.SetToolTip(Me.Panel3, resources.GetString("Panel3.ToolTip"))
        '
        'lbElements
        '
        resources.ApplyResources(Me.lbElements, "lbElements")
        Me.lbElements.CheckOnClick = True
        Me.lbElements.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbElements.Name = "lbElements"
        Me.ToolTip1.SetToolTip(Me.lbElements, resources.GetString("lbElements.ToolTip"))
        '
        'UCEventAction2
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lbElements)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "UCEventAction2"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cbEAEvents As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lbEAActions As System.Windows.Forms.ListBox
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ButAddAction As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ButRemoveAction As System.Windows.Forms.Button
    Friend WithEvents lbElements As LanneTec.LMCheckedListBox
    Public WithEvents lbEventAction As System.Windows.Forms.ListBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents butDeleteAll As System.Windows.Forms.Button
End Class
