Partial Public Class PropGridHeader
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PCAlpha As System.Windows.Forms.PictureBox
    Friend WithEvents PBCat As System.Windows.Forms.PictureBox
    Friend WithEvents ImageListPG As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PropGridHeader))
        Me.PCAlpha = New System.Windows.Forms.PictureBox()
        Me.PBCat = New System.Windows.Forms.PictureBox()
        Me.ImageListPG = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.PCAlpha, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBCat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PCAlpha
        '
        Me.PCAlpha.AccessibleDescription = Nothing
        Me.PCAlpha.AccessibleName = Nothing
        resources.ApplyResources(Me.PCAlpha, "PCAlpha")
        Me.PCAlpha.BackgroundImage = Nothing
        Me.PCAlpha.Font = Nothing
        Me.PCAlpha.ImageLocation = Nothing
        Me.PCAlpha.Name = "PCAlpha"
        Me.PCAlpha.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PCAlpha, resources.GetString("PCAlpha.ToolTip"))
        '
        'PBCat
        '
        Me.PBCat.AccessibleDescription = Nothing
        Me.PBCat.AccessibleName = Nothing
        resources.ApplyResources(Me.PBCat, "PBCat")
        Me.PBCat.BackgroundImage = Nothing
        Me.PBCat.Font = Nothing
        Me.PBCat.ImageLocation = Nothing
        Me.PBCat.Name = "PBCat"
        Me.PBCat.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PBCat, resources.GetString("PBCat.ToolTip"))
        '
        'ImageListPG
        '
        Me.ImageListPG.ImageStream = CType(resources.GetObject("ImageListPG.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListPG.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageListPG.Images.SetKeyName(0, "")
        Me.ImageListPG.Images.SetKeyName(1, "")
        Me.ImageListPG.Images.SetKeyName(2, "")
        Me.ImageListPG.Images.SetKeyName(3, "")
        '
        'PropGridHeader
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.PCAlpha)
        Me.Controls.Add(Me.PBCat)
        Me.Name = "PropGridHeader"
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.PCAlpha, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBCat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
