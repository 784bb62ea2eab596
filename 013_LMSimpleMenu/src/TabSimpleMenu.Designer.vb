Partial Class TabSimpleMenu
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub

    Friend WithEvents PanelName As System.Windows.Forms.Panel
    Friend WithEvents UcManageNameAndAlt1 As LanneTec.UCManageNameAndAlt
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents instanceCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ResetStyleBtn As System.Windows.Forms.Button
    Friend WithEvents renameBtn As System.Windows.Forms.Button
    Friend WithEvents newBtn As System.Windows.Forms.Button
    Friend WithEvents ConfigureElementsButton As System.Windows.Forms.Button
    Friend WithEvents ConfigureStyleButton As System.Windows.Forms.Button
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LmShadowLine1 As LMUtilRes11.LMShadowLine

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabSimpleMenu))
        Me.PanelName = New System.Windows.Forms.Panel()
        Me.UcManageNameAndAlt1 = New LanneTec.UCManageNameAndAlt()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LmShadowLine1 = New LMUtilRes11.LMShadowLine()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DeleteButton = New System.Windows.Forms.Button()
        Me.ConfigureStyleButton = New System.Windows.Forms.Button()
        Me.ConfigureElementsButton = New System.Windows.Forms.Button()
        Me.ResetStyleBtn = New System.Windows.Forms.Button()
        Me.renameBtn = New System.Windows.Forms.Button()
        Me.newBtn = New System.Windows.Forms.Button()
        Me.instanceCombo = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelName.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelName
        '
        resources.ApplyResources(Me.PanelName, "PanelName")
        Me.PanelName.Controls.Add(Me.UcManageNameAndAlt1)
        Me.PanelName.Name = "PanelName"
        '
        'UcManageNameAndAlt1
        '
        resources.ApplyResources(Me.UcManageNameAndAlt1, "UcManageNameAndAlt1")
        Me.UcManageNameAndAlt1.Name = "UcManageNameAndAlt1"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.LmShadowLine1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.DeleteButton)
        Me.Panel1.Controls.Add(Me.ConfigureStyleButton)
        Me.Panel1.Controls.Add(Me.ConfigureElementsButton)
        Me.Panel1.Controls.Add(Me.ResetStyleBtn)
        Me.Panel1.Controls.Add(Me.renameBtn)
        Me.Panel1.Controls.Add(Me.newBtn)
        Me.Panel1.Controls.Add(Me.instanceCombo)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Name = "Panel1"
        '
        'LmShadowLine1
        '
        resources.ApplyResources(Me.LmShadowLine1, "LmShadowLine1")
        Me.LmShadowLine1.Name = "LmShadowLine1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'DeleteButton
        '
        resources.ApplyResources(Me.DeleteButton, "DeleteButton")
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'ConfigureStyleButton
        '
        resources.ApplyResources(Me.ConfigureStyleButton, "ConfigureStyleButton")
        Me.ConfigureStyleButton.Name = "ConfigureStyleButton"
        Me.ConfigureStyleButton.UseVisualStyleBackColor = True
        '
        'ConfigureElementsButton
        '
        resources.ApplyResources(Me.ConfigureElementsButton, "ConfigureElementsButton")
        Me.ConfigureElementsButton.Name = "ConfigureElementsButton"
        Me.ConfigureElementsButton.UseVisualStyleBackColor = True
        '
        'ResetStyleBtn
        '
        resources.ApplyResources(Me.ResetStyleBtn, "ResetStyleBtn")
        Me.ResetStyleBtn.Name = "ResetStyleBtn"
        Me.ResetStyleBtn.UseVisualStyleBackColor = True
        '
        'renameBtn
        '
        resources.ApplyResources(Me.renameBtn, "renameBtn")
        Me.renameBtn.Name = "renameBtn"
        Me.renameBtn.UseVisualStyleBackColor = True
        '
        'newBtn
        '
        resources.ApplyResources(Me.newBtn, "newBtn")
        Me.newBtn.Name = "newBtn"
        Me.newBtn.UseVisualStyleBackColor = True
        '
        'instanceCombo
        '
        resources.ApplyResources(Me.instanceCombo, "instanceCombo")
        Me.instanceCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.instanceCombo.FormattingEnabled = True
        Me.instanceCombo.Name = "instanceCombo"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TabSimpleMenu
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelName)
        Me.Name = "TabSimpleMenu"
        Me.PanelName.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
