<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormChooseFont
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormChooseFont))
        Me.panFont = New System.Windows.Forms.Panel
        Me.ComboTextColor = New System.Windows.Forms.ComboBox
        Me.LabelColor = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.butCancel = New System.Windows.Forms.Button
        Me.butOK = New System.Windows.Forms.Button
        Me.cboFontFace = New System.Windows.Forms.ComboBox
        Me.cboFontSize = New System.Windows.Forms.ComboBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.Label53 = New System.Windows.Forms.Label
        Me.chkItalic = New System.Windows.Forms.CheckBox
        Me.chkUnderline = New System.Windows.Forms.CheckBox
        Me.chkBold = New System.Windows.Forms.CheckBox
        Me.panFont.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'panFont
        '
        resources.ApplyResources(Me.panFont, "panFont")
        Me.panFont.Controls.Add(Me.ComboTextColor)
        Me.panFont.Controls.Add(Me.LabelColor)
        Me.panFont.Controls.Add(Me.Panel1)
        Me.panFont.Controls.Add(Me.cboFontFace)
        Me.panFont.Controls.Add(Me.cboFontSize)
        Me.panFont.Controls.Add(Me.Label52)
        Me.panFont.Controls.Add(Me.Label53)
        Me.panFont.Controls.Add(Me.chkItalic)
        Me.panFont.Controls.Add(Me.chkUnderline)
        Me.panFont.Controls.Add(Me.chkBold)
        Me.panFont.Name = "panFont"
        '
        'ComboTextColor
        '
        resources.ApplyResources(Me.ComboTextColor, "ComboTextColor")
        Me.ComboTextColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboTextColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboTextColor.FormattingEnabled = True
        Me.ComboTextColor.Name = "ComboTextColor"
        '
        'LabelColor
        '
        resources.ApplyResources(Me.LabelColor, "LabelColor")
        Me.LabelColor.Name = "LabelColor"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Name = "Panel1"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.butCancel)
        Me.Panel2.Controls.Add(Me.butOK)
        Me.Panel2.Name = "Panel2"
        '
        'butCancel
        '
        resources.ApplyResources(Me.butCancel, "butCancel")
        Me.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butCancel.Name = "butCancel"
        '
        'butOK
        '
        resources.ApplyResources(Me.butOK, "butOK")
        Me.butOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butOK.Name = "butOK"
        '
        'cboFontFace
        '
        resources.ApplyResources(Me.cboFontFace, "cboFontFace")
        Me.cboFontFace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFontFace.FormattingEnabled = True
        Me.cboFontFace.Name = "cboFontFace"
        '
        'cboFontSize
        '
        resources.ApplyResources(Me.cboFontSize, "cboFontSize")
        Me.cboFontSize.FormattingEnabled = True
        Me.cboFontSize.Items.AddRange(New Object() {resources.GetString("cboFontSize.Items"), resources.GetString("cboFontSize.Items1"), resources.GetString("cboFontSize.Items2"), resources.GetString("cboFontSize.Items3"), resources.GetString("cboFontSize.Items4"), resources.GetString("cboFontSize.Items5"), resources.GetString("cboFontSize.Items6"), resources.GetString("cboFontSize.Items7"), resources.GetString("cboFontSize.Items8"), resources.GetString("cboFontSize.Items9"), resources.GetString("cboFontSize.Items10"), resources.GetString("cboFontSize.Items11"), resources.GetString("cboFontSize.Items12"), resources.GetString("cboFontSize.Items13")})
        Me.cboFontSize.Name = "cboFontSize"
        '
        'Label52
        '
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        '
        'Label53
        '
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.Name = "Label53"
        '
        'chkItalic
        '
        resources.ApplyResources(Me.chkItalic, "chkItalic")
        Me.chkItalic.Name = "chkItalic"
        Me.chkItalic.UseVisualStyleBackColor = True
        '
        'chkUnderline
        '
        resources.ApplyResources(Me.chkUnderline, "chkUnderline")
        Me.chkUnderline.Name = "chkUnderline"
        Me.chkUnderline.UseVisualStyleBackColor = True
        '
        'chkBold
        '
        resources.ApplyResources(Me.chkBold, "chkBold")
        Me.chkBold.Name = "chkBold"
        Me.chkBold.UseVisualStyleBackColor = True
        '
        'FormChooseFont
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.butCancel
        Me.Controls.Add(Me.panFont)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormChooseFont"
        Me.panFont.ResumeLayout(False)
        Me.panFont.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panFont As System.Windows.Forms.Panel
    Friend WithEvents cboFontFace As System.Windows.Forms.ComboBox
    Friend WithEvents cboFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents chkItalic As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents chkBold As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents butCancel As System.Windows.Forms.Button
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents ComboTextColor As System.Windows.Forms.ComboBox
    Friend WithEvents LabelColor As System.Windows.Forms.Label
End Class
