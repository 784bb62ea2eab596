<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TabObjWeb
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextCode As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TabObjWeb))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextCode = New System.Windows.Forms.TextBox()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.LnkCookiesHelp = New System.Windows.Forms.LinkLabel()
        Me.chkRequireCookies = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ButClear = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelTop.SuspendLayout()
        Me.PanelBottom.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TextCode
        '
        resources.ApplyResources(Me.TextCode, "TextCode")
        Me.TextCode.Name = "TextCode"
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.Label1)
        Me.PanelTop.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.PanelTop, "PanelTop")
        Me.PanelTop.Name = "PanelTop"
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.LnkCookiesHelp)
        Me.PanelBottom.Controls.Add(Me.chkRequireCookies)
        Me.PanelBottom.Controls.Add(Me.Panel2)
        Me.PanelBottom.Controls.Add(Me.ButClear)
        resources.ApplyResources(Me.PanelBottom, "PanelBottom")
        Me.PanelBottom.Name = "PanelBottom"
        '
        'LnkCookiesHelp
        '
        resources.ApplyResources(Me.LnkCookiesHelp, "LnkCookiesHelp")
        Me.LnkCookiesHelp.Name = "LnkCookiesHelp"
        Me.LnkCookiesHelp.TabStop = True
        '
        'chkRequireCookies
        '
        resources.ApplyResources(Me.chkRequireCookies, "chkRequireCookies")
        Me.chkRequireCookies.Name = "chkRequireCookies"
        Me.chkRequireCookies.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'ButClear
        '
        resources.ApplyResources(Me.ButClear, "ButClear")
        Me.ButClear.Name = "ButClear"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TextCode)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'TabObjWeb
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelTop)
        resources.ApplyResources(Me, "$this")
        Me.Name = "TabObjWeb"
        Me.PanelTop.ResumeLayout(False)
        Me.PanelBottom.ResumeLayout(False)
        Me.PanelBottom.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelTop As Panel
    Friend WithEvents PanelBottom As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents chkRequireCookies As CheckBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents ButClear As Button
    Friend WithEvents LnkCookiesHelp As LinkLabel
End Class
