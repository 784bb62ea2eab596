<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMaskAdmin
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butOpen As System.Windows.Forms.Button
    Friend WithEvents butDel As System.Windows.Forms.Button
    Friend WithEvents butAdd As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents butModify As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panImage As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents radImage As System.Windows.Forms.RadioButton
    Friend WithEvents radGreyValue As System.Windows.Forms.RadioButton
    Friend WithEvents txtGreyValue As System.Windows.Forms.TextBox
    Friend WithEvents panGreyValue As System.Windows.Forms.Panel
    Private WithEvents txtSource As LMUtilRes11.LMPathBox
    Private WithEvents ListViewMasks As System.Windows.Forms.ListView
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMaskAdmin))
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.butOpen = New System.Windows.Forms.Button()
        Me.txtSource = New LMUtilRes11.LMPathBox()
        Me.ListViewMasks = New System.Windows.Forms.ListView()
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.butDel = New System.Windows.Forms.Button()
        Me.butAdd = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butModify = New System.Windows.Forms.Button()
        Me.radImage = New System.Windows.Forms.RadioButton()
        Me.radGreyValue = New System.Windows.Forms.RadioButton()
        Me.txtGreyValue = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.panGreyValue = New System.Windows.Forms.Panel()
        Me.panImage = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panGreyValue.SuspendLayout()
        Me.panImage.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        Me.ImageUtilList.Images.SetKeyName(1, "")
        Me.ImageUtilList.Images.SetKeyName(2, "")
        Me.ImageUtilList.Images.SetKeyName(3, "")
        '
        'butOpen
        '
        Me.butOpen.AccessibleDescription = Nothing
        Me.butOpen.AccessibleName = Nothing
        resources.ApplyResources(Me.butOpen, "butOpen")
        Me.butOpen.BackgroundImage = Nothing
        Me.butOpen.Font = Nothing
        Me.butOpen.ImageList = Me.ImageUtilList
        Me.butOpen.Name = "butOpen"
        Me.ToolTip1.SetToolTip(Me.butOpen, resources.GetString("butOpen.ToolTip"))
        '
        'txtSource
        '
        Me.txtSource.AccessibleDescription = Nothing
        Me.txtSource.AccessibleName = Nothing
        resources.ApplyResources(Me.txtSource, "txtSource")
        Me.txtSource.BackgroundImage = Nothing
        Me.txtSource.Font = Nothing
        Me.txtSource.Name = "txtSource"
        Me.ToolTip1.SetToolTip(Me.txtSource, resources.GetString("txtSource.ToolTip"))
        '
        'ListViewMasks
        '
        Me.ListViewMasks.AccessibleDescription = Nothing
        Me.ListViewMasks.AccessibleName = Nothing
        resources.ApplyResources(Me.ListViewMasks, "ListViewMasks")
        Me.ListViewMasks.BackgroundImage = Nothing
        Me.ListViewMasks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader1})
        Me.ListViewMasks.Font = Nothing
        Me.ListViewMasks.FullRowSelect = True
        Me.ListViewMasks.HideSelection = False
        Me.ListViewMasks.Name = "ListViewMasks"
        Me.ToolTip1.SetToolTip(Me.ListViewMasks, resources.GetString("ListViewMasks.ToolTip"))
        Me.ListViewMasks.UseCompatibleStateImageBehavior = False
        Me.ListViewMasks.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'butDel
        '
        Me.butDel.AccessibleDescription = Nothing
        Me.butDel.AccessibleName = Nothing
        resources.ApplyResources(Me.butDel, "butDel")
        Me.butDel.BackgroundImage = Nothing
        Me.butDel.Font = Nothing
        Me.butDel.ImageList = Me.ImageUtilList
        Me.butDel.Name = "butDel"
        Me.ToolTip1.SetToolTip(Me.butDel, resources.GetString("butDel.ToolTip"))
        '
        'butAdd
        '
        Me.butAdd.AccessibleDescription = Nothing
        Me.butAdd.AccessibleName = Nothing
        resources.ApplyResources(Me.butAdd, "butAdd")
        Me.butAdd.BackgroundImage = Nothing
        Me.butAdd.Font = Nothing
        Me.butAdd.ImageList = Me.ImageUtilList
        Me.butAdd.Name = "butAdd"
        Me.ToolTip1.SetToolTip(Me.butAdd, resources.GetString("butAdd.ToolTip"))
        '
        'butCancel
        '
        Me.butCancel.AccessibleDescription = Nothing
        Me.butCancel.AccessibleName = Nothing
        resources.ApplyResources(Me.butCancel, "butCancel")
        Me.butCancel.BackgroundImage = Nothing
        Me.butCancel.Font = Nothing
        Me.butCancel.Name = "butCancel"
        Me.ToolTip1.SetToolTip(Me.butCancel, resources.GetString("butCancel.ToolTip"))
        '
        'butOK
        '
        Me.butOK.AccessibleDescription = Nothing
        Me.butOK.AccessibleName = Nothing
        resources.ApplyResources(Me.butOK, "butOK")
        Me.butOK.BackgroundImage = Nothing
        Me.butOK.Font = Nothing
        Me.butOK.Name = "butOK"
        Me.ToolTip1.SetToolTip(Me.butOK, resources.GetString("butOK.ToolTip"))
        '
        'butModify
        '
        Me.butModify.AccessibleDescription = Nothing
        Me.butModify.AccessibleName = Nothing
        resources.ApplyResources(Me.butModify, "butModify")
        Me.butModify.BackgroundImage = Nothing
        Me.butModify.Font = Nothing
        Me.butModify.ImageList = Me.ImageUtilList
        Me.butModify.Name = "butModify"
        Me.ToolTip1.SetToolTip(Me.butModify, resources.GetString("butModify.ToolTip"))
        '
        'radImage
        '
        Me.radImage.AccessibleDescription = Nothing
        Me.radImage.AccessibleName = Nothing
        resources.ApplyResources(Me.radImage, "radImage")
        Me.radImage.BackgroundImage = Nothing
        Me.radImage.Checked = True
        Me.radImage.Font = Nothing
        Me.radImage.Name = "radImage"
        Me.radImage.TabStop = True
        Me.ToolTip1.SetToolTip(Me.radImage, resources.GetString("radImage.ToolTip"))
        '
        'radGreyValue
        '
        Me.radGreyValue.AccessibleDescription = Nothing
        Me.radGreyValue.AccessibleName = Nothing
        resources.ApplyResources(Me.radGreyValue, "radGreyValue")
        Me.radGreyValue.BackgroundImage = Nothing
        Me.radGreyValue.Font = Nothing
        Me.radGreyValue.Name = "radGreyValue"
        Me.ToolTip1.SetToolTip(Me.radGreyValue, resources.GetString("radGreyValue.ToolTip"))
        '
        'txtGreyValue
        '
        Me.txtGreyValue.AccessibleDescription = Nothing
        Me.txtGreyValue.AccessibleName = Nothing
        resources.ApplyResources(Me.txtGreyValue, "txtGreyValue")
        Me.txtGreyValue.BackgroundImage = Nothing
        Me.txtGreyValue.Font = Nothing
        Me.txtGreyValue.Name = "txtGreyValue"
        Me.ToolTip1.SetToolTip(Me.txtGreyValue, resources.GetString("txtGreyValue.ToolTip"))
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        'panGreyValue
        '
        Me.panGreyValue.AccessibleDescription = Nothing
        Me.panGreyValue.AccessibleName = Nothing
        resources.ApplyResources(Me.panGreyValue, "panGreyValue")
        Me.panGreyValue.BackgroundImage = Nothing
        Me.panGreyValue.Controls.Add(Me.txtGreyValue)
        Me.panGreyValue.Controls.Add(Me.Label1)
        Me.panGreyValue.Font = Nothing
        Me.panGreyValue.Name = "panGreyValue"
        Me.ToolTip1.SetToolTip(Me.panGreyValue, resources.GetString("panGreyValue.ToolTip"))
        '
        'panImage
        '
        Me.panImage.AccessibleDescription = Nothing
        Me.panImage.AccessibleName = Nothing
        resources.ApplyResources(Me.panImage, "panImage")
        Me.panImage.BackgroundImage = Nothing
        Me.panImage.Controls.Add(Me.txtSource)
        Me.panImage.Controls.Add(Me.butOpen)
        Me.panImage.Font = Nothing
        Me.panImage.Name = "panImage"
        Me.ToolTip1.SetToolTip(Me.panImage, resources.GetString("panImage.ToolTip"))
        '
        'Panel2
        '
        Me.Panel2.AccessibleDescription = Nothing
        Me.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackgroundImage = Nothing
        Me.Panel2.Font = Nothing
        Me.Panel2.Name = "Panel2"
        Me.ToolTip1.SetToolTip(Me.Panel2, resources.GetString("Panel2.ToolTip"))
        '
        'FormMaskAdmin
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.panImage)
        Me.Controls.Add(Me.panGreyValue)
        Me.Controls.Add(Me.radGreyValue)
        Me.Controls.Add(Me.radImage)
        Me.Controls.Add(Me.butModify)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Controls.Add(Me.butAdd)
        Me.Controls.Add(Me.butDel)
        Me.Controls.Add(Me.ListViewMasks)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormMaskAdmin"
        Me.ShowInTaskbar = False
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.panGreyValue.ResumeLayout(False)
        Me.panGreyValue.PerformLayout()
        Me.panImage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
