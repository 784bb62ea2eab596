Partial Class FormLinkMask
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents butOpen As System.Windows.Forms.Button
    Friend WithEvents UcLibColorCombo1 As UCLibColorCombo
    Friend WithEvents panImage As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panGreyValue As System.Windows.Forms.Panel
    Friend WithEvents txtGreyValue As System.Windows.Forms.TextBox
    Friend WithEvents radGreyValue As System.Windows.Forms.RadioButton
    Friend WithEvents radImage As System.Windows.Forms.RadioButton
    Private WithEvents txtSource As LMUtilRes11.LMPathBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLinkMask))
        Me.butCancel = New System.Windows.Forms.Button()
        Me.butOK = New System.Windows.Forms.Button()
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.butOpen = New System.Windows.Forms.Button()
        Me.txtSource = New LMUtilRes11.LMPathBox()
        Me.UcLibColorCombo1 = New UCLibColorCombo()
        Me.panImage = New System.Windows.Forms.Panel()
        Me.panGreyValue = New System.Windows.Forms.Panel()
        Me.txtGreyValue = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.radGreyValue = New System.Windows.Forms.RadioButton()
        Me.radImage = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panImage.SuspendLayout()
        Me.panGreyValue.SuspendLayout()
        Me.SuspendLayout()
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
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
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
        'UcLibColorCombo1
        '
        Me.UcLibColorCombo1.AccessibleDescription = Nothing
        Me.UcLibColorCombo1.AccessibleName = Nothing
        resources.ApplyResources(Me.UcLibColorCombo1, "UcLibColorCombo1")
        Me.UcLibColorCombo1.BackgroundImage = Nothing
        Me.UcLibColorCombo1.CheckBoxTrans = False
        Me.UcLibColorCombo1.ComboOffsetX = 120
        Me.UcLibColorCombo1.Couleur = "GlobalColor1"
        Me.UcLibColorCombo1.HideTrans = False
        Me.UcLibColorCombo1.LabelOffsetX = 0
        Me.UcLibColorCombo1.MaximumSize = New System.Drawing.Size(1000, 22)
        Me.UcLibColorCombo1.MinimumSize = New System.Drawing.Size(20, 22)
        Me.UcLibColorCombo1.Name = "UcLibColorCombo1"
        Me.UcLibColorCombo1.NoPalette = False
        Me.ToolTip1.SetToolTip(Me.UcLibColorCombo1, resources.GetString("UcLibColorCombo1.ToolTip"))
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
        'FormLinkMask
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.panGreyValue)
        Me.Controls.Add(Me.radGreyValue)
        Me.Controls.Add(Me.radImage)
        Me.Controls.Add(Me.panImage)
        Me.Controls.Add(Me.UcLibColorCombo1)
        Me.Controls.Add(Me.butCancel)
        Me.Controls.Add(Me.butOK)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormLinkMask"
        Me.ShowInTaskbar = False
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.panImage.ResumeLayout(False)
        Me.panGreyValue.ResumeLayout(False)
        Me.panGreyValue.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
