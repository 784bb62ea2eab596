<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormLibComboParams
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormLibComboParams))
        Me.panTransValue = New System.Windows.Forms.Panel
        Me.txtTransp = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.panTransCheck = New System.Windows.Forms.Panel
        Me.chkTrans = New System.Windows.Forms.CheckBox
        Me.PanelBottom = New System.Windows.Forms.Panel
        Me.panTrans = New System.Windows.Forms.Panel
        Me.panLuminosity = New System.Windows.Forms.Panel
        Me.txtLum = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.panFill = New System.Windows.Forms.Panel
        Me.PanelButtons = New System.Windows.Forms.Panel
        Me.ButCancel = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ButOK = New System.Windows.Forms.Button
        Me.PanelBack = New System.Windows.Forms.Panel
        Me.UCCPal = New LanneTec.UCChooseColorInPalette
        Me.panTransValue.SuspendLayout()
        Me.panTransCheck.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.panTrans.SuspendLayout()
        Me.panLuminosity.SuspendLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.PanelBack.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTransValue
        '
        resources.ApplyResources(Me.panTransValue, "panTransValue")
        Me.panTransValue.Controls.Add(Me.txtTransp)
        Me.panTransValue.Controls.Add(Me.Label2)
        Me.panTransValue.Controls.Add(Me.Label1)
        Me.panTransValue.Name = "panTransValue"
        '
        'txtTransp
        '
        resources.ApplyResources(Me.txtTransp, "txtTransp")
        Me.txtTransp.Name = "txtTransp"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'panTransCheck
        '
        resources.ApplyResources(Me.panTransCheck, "panTransCheck")
        Me.panTransCheck.Controls.Add(Me.chkTrans)
        Me.panTransCheck.Name = "panTransCheck"
        '
        'chkTrans
        '
        resources.ApplyResources(Me.chkTrans, "chkTrans")
        Me.chkTrans.Name = "chkTrans"
        Me.chkTrans.UseVisualStyleBackColor = True
        '
        'PanelBottom
        '
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Controls.Add(Me.panTrans)
        Me.PanelBottom.Controls.Add(Me.panLuminosity)
        Me.PanelBottom.Controls.Add(Me.Panel1)
        Me.PanelBottom.Name = "PanelBottom"
        '
        'panTrans
        '
        resources.ApplyResources(Me.panTrans, "panTrans")
        Me.panTrans.Controls.Add(Me.panTransCheck)
        Me.panTrans.Controls.Add(Me.panTransValue)
        Me.panTrans.Name = "panTrans"
        '
        'panLuminosity
        '
        resources.ApplyResources(Me.panLuminosity, "panLuminosity")
        Me.panLuminosity.Controls.Add(Me.txtLum)
        Me.panLuminosity.Controls.Add(Me.Panel2)
        Me.panLuminosity.Controls.Add(Me.LinkLabel1)
        Me.panLuminosity.Controls.Add(Me.TrackBar1)
        Me.panLuminosity.Controls.Add(Me.Label3)
        Me.panLuminosity.Name = "panLuminosity"
        '
        'txtLum
        '
        resources.ApplyResources(Me.txtLum, "txtLum")
        Me.txtLum.Name = "txtLum"
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'TrackBar1
        '
        resources.ApplyResources(Me.TrackBar1, "TrackBar1")
        Me.TrackBar1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TrackBar1.Maximum = 100
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.TickFrequency = 20
        Me.TrackBar1.Value = 50
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.panFill)
        Me.Panel1.Controls.Add(Me.PanelButtons)
        Me.Panel1.Name = "Panel1"
        '
        'panFill
        '
        resources.ApplyResources(Me.panFill, "panFill")
        Me.panFill.Name = "panFill"
        '
        'PanelButtons
        '
        resources.ApplyResources(Me.PanelButtons, "PanelButtons")
        Me.PanelButtons.Controls.Add(Me.ButCancel)
        Me.PanelButtons.Controls.Add(Me.ButOK)
        Me.PanelButtons.Name = "PanelButtons"
        '
        'ButCancel
        '
        resources.ApplyResources(Me.ButCancel, "ButCancel")
        Me.ButCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButCancel.ImageList = Me.ImageList1
        Me.ButCancel.Name = "ButCancel"
        Me.ButCancel.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "ok_16x16.bmp")
        Me.ImageList1.Images.SetKeyName(1, "delete.gif")
        '
        'ButOK
        '
        resources.ApplyResources(Me.ButOK, "ButOK")
        Me.ButOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButOK.ImageList = Me.ImageList1
        Me.ButOK.Name = "ButOK"
        Me.ButOK.UseVisualStyleBackColor = True
        '
        'PanelBack
        '
        resources.ApplyResources(Me.PanelBack, "PanelBack")
        Me.PanelBack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBack.Controls.Add(Me.UCCPal)
        Me.PanelBack.Controls.Add(Me.PanelBottom)
        Me.PanelBack.Name = "PanelBack"
        '
        'UCCPal
        '
        resources.ApplyResources(Me.UCCPal, "UCCPal")
        Me.UCCPal.Name = "UCCPal"
        '
        'FormLibComboParams
        '
        Me.AcceptButton = Me.ButOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButCancel
        Me.Controls.Add(Me.PanelBack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FormLibComboParams"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.panTransValue.ResumeLayout(False)
        Me.panTransValue.PerformLayout()
        Me.panTransCheck.ResumeLayout(False)
        Me.panTransCheck.PerformLayout()
        Me.PanelBottom.ResumeLayout(False)
        Me.panTrans.ResumeLayout(False)
        Me.panLuminosity.ResumeLayout(False)
        Me.panLuminosity.PerformLayout()
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelBack.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UCCPal As LanneTec.UCChooseColorInPalette
    Friend WithEvents panTransValue As System.Windows.Forms.Panel
    Friend WithEvents txtTransp As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panTransCheck As System.Windows.Forms.Panel
    Friend WithEvents chkTrans As System.Windows.Forms.CheckBox
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents ButOK As System.Windows.Forms.Button
    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents PanelBack As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents panFill As System.Windows.Forms.Panel
    Friend WithEvents panLuminosity As System.Windows.Forms.Panel
    Friend WithEvents txtLum As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents panTrans As System.Windows.Forms.Panel

End Class
