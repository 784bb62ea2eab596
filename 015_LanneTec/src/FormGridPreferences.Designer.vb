<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGridPreferences
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents butOK As System.Windows.Forms.Button
    Friend WithEvents butCancel As System.Windows.Forms.Button


    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbSnapToGrid As System.Windows.Forms.CheckBox
    Friend WithEvents nGridWidth As KernManage.CNumData
    Friend WithEvents nGridHeight As KernManage.CNumData
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormGridPreferences))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbSnapToGrid = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.butOK = New System.Windows.Forms.Button()
        Me.butCancel = New System.Windows.Forms.Button()
        Me.nGridWidth = New KernManage.CNumData()
        Me.nGridHeight = New KernManage.CNumData()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.Controls.Add(Me.butOK)
        Me.Panel1.Controls.Add(Me.butCancel)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'cbSnapToGrid
        '
        resources.ApplyResources(Me.cbSnapToGrid, "cbSnapToGrid")
        Me.cbSnapToGrid.AccessibleDescription = Nothing
        Me.cbSnapToGrid.AccessibleName = Nothing
        Me.cbSnapToGrid.BackgroundImage = Nothing
        Me.cbSnapToGrid.Font = Nothing
        Me.cbSnapToGrid.Name = "cbSnapToGrid"
        Me.cbSnapToGrid.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'butOK
        '
        resources.ApplyResources(Me.butOK, "butOK")
        Me.butOK.AccessibleDescription = Nothing
        Me.butOK.AccessibleName = Nothing
        Me.butOK.BackgroundImage = Nothing
        Me.butOK.Font = Nothing
        Me.butOK.Name = "butOK"
        '
        'butCancel
        '
        resources.ApplyResources(Me.butCancel, "butCancel")
        Me.butCancel.AccessibleDescription = Nothing
        Me.butCancel.AccessibleName = Nothing
        Me.butCancel.BackgroundImage = Nothing
        Me.butCancel.Font = Nothing
        Me.butCancel.Name = "butCancel"
        '
        'nGridWidth
        '
        resources.ApplyResources(Me.nGridWidth, "nGridWidth")
        Me.nGridWidth.AccessibleDescription = Nothing
        Me.nGridWidth.AccessibleName = Nothing
        Me.nGridWidth.BackgroundImage = Nothing
        Me.nGridWidth.Font = Nothing
        Me.nGridWidth.Name = "nGridWidth"
        '
        'nGridHeight
        '
        resources.ApplyResources(Me.nGridHeight, "nGridHeight")
        Me.nGridHeight.AccessibleDescription = Nothing
        Me.nGridHeight.AccessibleName = Nothing
        Me.nGridHeight.BackgroundImage = Nothing
        Me.nGridHeight.Font = Nothing
        Me.nGridHeight.Name = "nGridHeight"
        '
        'FormGridPreferences
        '
        resources.ApplyResources(Me, "$this")
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.nGridHeight)
        Me.Controls.Add(Me.nGridWidth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbSnapToGrid)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormGridPreferences"
        Me.ShowInTaskbar = False
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
