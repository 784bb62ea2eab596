<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAdvancedMenuConfiguration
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

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAdvancedMenuConfiguration))
		Me.saveBtn = New System.Windows.Forms.Button()
		Me.editBtn = New System.Windows.Forms.Button()
		Me.txtLink = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.txtTitle = New System.Windows.Forms.TextBox()
		Me.lblTitle = New System.Windows.Forms.Label()
		Me.EditItemGroupBox = New System.Windows.Forms.GroupBox()
		Me.MenuConfigFlowLayoutPanel = New System.Windows.Forms.FlowLayoutPanel()
		Me.EditItemGroupBox.SuspendLayout()
		Me.SuspendLayout()
		'
		'saveBtn
		'
		resources.ApplyResources(Me.saveBtn, "saveBtn")
		Me.saveBtn.Name = "saveBtn"
		Me.saveBtn.UseVisualStyleBackColor = True
		'
		'editBtn
		'
		resources.ApplyResources(Me.editBtn, "editBtn")
		Me.editBtn.Name = "editBtn"
		Me.editBtn.UseVisualStyleBackColor = True
		'
		'txtLink
		'
		resources.ApplyResources(Me.txtLink, "txtLink")
		Me.txtLink.Name = "txtLink"
		'
		'Label3
		'
		resources.ApplyResources(Me.Label3, "Label3")
		Me.Label3.Name = "Label3"
		'
		'txtTitle
		'
		resources.ApplyResources(Me.txtTitle, "txtTitle")
		Me.txtTitle.Name = "txtTitle"
		'
		'lblTitle
		'
		resources.ApplyResources(Me.lblTitle, "lblTitle")
		Me.lblTitle.Name = "lblTitle"
		'
		'EditItemGroupBox
		'
		resources.ApplyResources(Me.EditItemGroupBox, "EditItemGroupBox")
		Me.EditItemGroupBox.Controls.Add(Me.saveBtn)
		Me.EditItemGroupBox.Controls.Add(Me.editBtn)
		Me.EditItemGroupBox.Controls.Add(Me.lblTitle)
		Me.EditItemGroupBox.Controls.Add(Me.txtLink)
		Me.EditItemGroupBox.Controls.Add(Me.txtTitle)
		Me.EditItemGroupBox.Controls.Add(Me.Label3)
		Me.EditItemGroupBox.Name = "EditItemGroupBox"
		Me.EditItemGroupBox.TabStop = False
		'
		'MenuConfigFlowLayoutPanel
		'
		resources.ApplyResources(Me.MenuConfigFlowLayoutPanel, "MenuConfigFlowLayoutPanel")
		Me.MenuConfigFlowLayoutPanel.BackColor = System.Drawing.SystemColors.Control
		Me.MenuConfigFlowLayoutPanel.Name = "MenuConfigFlowLayoutPanel"
		'
		'FormAdvancedMenuConfiguration
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.MenuConfigFlowLayoutPanel)
		Me.Controls.Add(Me.EditItemGroupBox)
		Me.Name = "FormAdvancedMenuConfiguration"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.EditItemGroupBox.ResumeLayout(False)
		Me.EditItemGroupBox.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents saveBtn As Button
	Friend WithEvents txtTitle As TextBox
	Friend WithEvents lblTitle As Label
	Friend WithEvents Label3 As Label
	Friend WithEvents editBtn As Button
	Friend WithEvents txtLink As TextBox
	Friend WithEvents EditItemGroupBox As GroupBox
	Friend WithEvents MenuConfigFlowLayoutPanel As FlowLayoutPanel
End Class
