Partial Class LMTabAction
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler Me.lbRollOver.CheckedItemsChanged, AddressOf RollOverCheckChanged
        RemoveHandler Me.UcEventAction21.ActionsChange, AddressOf ActionsChange

        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LMTabAction))
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.lblTitreRollOVer = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LmShadowLine1 = New LMUtilRes11.LMShadowLine()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LmShadowLine3 = New LMUtilRes11.LMShadowLine()
        Me.PanelRollOver = New System.Windows.Forms.Panel()
        Me.lbRollOver = New LanneTec.LMCheckedListBox()
        Me.PanelEventAction = New System.Windows.Forms.Panel()
        Me.UcEventAction21 = New LanneTec.UCEventAction2()
        Me.PanelRollOver.SuspendLayout()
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
        'lblTitreRollOVer
        '
        resources.ApplyResources(Me.lblTitreRollOVer, "lblTitreRollOVer")
        Me.lblTitreRollOVer.Name = "lblTitreRollOVer"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'LmShadowLine1
        '
        resources.ApplyResources(Me.LmShadowLine1, "LmShadowLine1")
        Me.LmShadowLine1.Name = "LmShadowLine1"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'LmShadowLine3
        '
        resources.ApplyResources(Me.LmShadowLine3, "LmShadowLine3")
        Me.LmShadowLine3.Name = "LmShadowLine3"
        '
        'PanelRollOver
        '
        resources.ApplyResources(Me.PanelRollOver, "PanelRollOver")
        Me.PanelRollOver.Controls.Add(Me.lbRollOver)
        Me.PanelRollOver.Controls.Add(Me.lblTitreRollOVer)
        Me.PanelRollOver.Name = "PanelRollOver"
        '
        'lbRollOver
        '
        resources.ApplyResources(Me.lbRollOver, "lbRollOver")
        Me.lbRollOver.CheckOnClick = True
        Me.lbRollOver.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbRollOver.Name = "lbRollOver"
        '
        'PanelEventAction
        '
        resources.ApplyResources(Me.PanelEventAction, "PanelEventAction")
        Me.PanelEventAction.Controls.Add(Me.UcEventAction21)
        Me.PanelEventAction.Name = "PanelEventAction"
        '
        'UcEventAction21
        '
        resources.ApplyResources(Me.UcEventAction21, "UcEventAction21")
        Me.UcEventAction21.Name = "UcEventAction21"
        '
        'LMTabAction
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.LmShadowLine3)
        Me.Controls.Add(Me.LmShadowLine1)
        Me.Controls.Add(Me.PanelRollOver)
        Me.Controls.Add(Me.PanelEventAction)
        Me.Name = "LMTabAction"
        Me.PanelRollOver.ResumeLayout(False)
        Me.PanelEventAction.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbRollOver As LMCheckedListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine1 As LMUtilRes11.LMShadowLine
    Friend WithEvents lblTitreRollOVer As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents LmShadowLine3 As LMUtilRes11.LMShadowLine
    Friend WithEvents PanelRollOver As Panel
    Friend WithEvents UcEventAction21 As UCEventAction2
    Friend WithEvents PanelEventAction As Panel
End Class
