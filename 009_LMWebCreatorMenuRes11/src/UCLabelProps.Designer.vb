Imports LMUtilRes11

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCLabelProps
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtVert As System.Windows.Forms.TextBox
    Friend WithEvents txtHorz As System.Windows.Forms.TextBox
    Friend WithEvents tpPosition As LMUtilRes11.LMTextPos
    Friend WithEvents radEmbossed As System.Windows.Forms.RadioButton
    Friend WithEvents radNone As System.Windows.Forms.RadioButton
    Friend WithEvents butFont As System.Windows.Forms.Button
    Friend WithEvents ImageUtilList As System.Windows.Forms.ImageList
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents radEngraved As System.Windows.Forms.RadioButton
    Friend WithEvents lblHorz As System.Windows.Forms.Label
    Friend WithEvents lblVert As System.Windows.Forms.Label
    Friend WithEvents lblOffset As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCLabelProps))
        Me.txtVert = New System.Windows.Forms.TextBox
        Me.txtHorz = New System.Windows.Forms.TextBox
        Me.lblHorz = New System.Windows.Forms.Label
        Me.lblVert = New System.Windows.Forms.Label
        Me.lblOffset = New System.Windows.Forms.Label
        Me.tpPosition = New LMUtilRes11.LMTextPos
        Me.radEmbossed = New System.Windows.Forms.RadioButton
        Me.radNone = New System.Windows.Forms.RadioButton
        Me.butFont = New System.Windows.Forms.Button
        Me.ImageUtilList = New System.Windows.Forms.ImageList(Me.components)
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.radEngraved = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'txtVert
        '
        Me.txtVert.AccessibleDescription = Nothing
        Me.txtVert.AccessibleName = Nothing
        resources.ApplyResources(Me.txtVert, "txtVert")
        Me.txtVert.BackgroundImage = Nothing
        Me.txtVert.Font = Nothing
        Me.txtVert.Name = "txtVert"
        '
        'txtHorz
        '
        Me.txtHorz.AccessibleDescription = Nothing
        Me.txtHorz.AccessibleName = Nothing
        resources.ApplyResources(Me.txtHorz, "txtHorz")
        Me.txtHorz.BackgroundImage = Nothing
        Me.txtHorz.Font = Nothing
        Me.txtHorz.Name = "txtHorz"
        '
        'lblHorz
        '
        Me.lblHorz.AccessibleDescription = Nothing
        Me.lblHorz.AccessibleName = Nothing
        resources.ApplyResources(Me.lblHorz, "lblHorz")
        Me.lblHorz.Font = Nothing
        Me.lblHorz.Name = "lblHorz"
        '
        'lblVert
        '
        Me.lblVert.AccessibleDescription = Nothing
        Me.lblVert.AccessibleName = Nothing
        resources.ApplyResources(Me.lblVert, "lblVert")
        Me.lblVert.Font = Nothing
        Me.lblVert.Name = "lblVert"
        '
        'lblOffset
        '
        Me.lblOffset.AccessibleDescription = Nothing
        Me.lblOffset.AccessibleName = Nothing
        resources.ApplyResources(Me.lblOffset, "lblOffset")
        Me.lblOffset.Font = Nothing
        Me.lblOffset.Name = "lblOffset"
        '
        'tpPosition
        '
        Me.tpPosition.AccessibleDescription = Nothing
        Me.tpPosition.AccessibleName = Nothing
        resources.ApplyResources(Me.tpPosition, "tpPosition")
        Me.tpPosition.BackgroundImage = Nothing
        Me.tpPosition.Font = Nothing
        Me.tpPosition.Name = "tpPosition"
        Me.tpPosition.Position = LMUtilRes11.LMTextPos.TextPositions.Centre_H
        '
        'radEmbossed
        '
        Me.radEmbossed.AccessibleDescription = Nothing
        Me.radEmbossed.AccessibleName = Nothing
        resources.ApplyResources(Me.radEmbossed, "radEmbossed")
        Me.radEmbossed.BackgroundImage = Nothing
        Me.radEmbossed.Font = Nothing
        Me.radEmbossed.Name = "radEmbossed"
        '
        'radNone
        '
        Me.radNone.AccessibleDescription = Nothing
        Me.radNone.AccessibleName = Nothing
        resources.ApplyResources(Me.radNone, "radNone")
        Me.radNone.BackgroundImage = Nothing
        Me.radNone.Checked = True
        Me.radNone.Font = Nothing
        Me.radNone.Name = "radNone"
        Me.radNone.TabStop = True
        '
        'butFont
        '
        Me.butFont.AccessibleDescription = Nothing
        Me.butFont.AccessibleName = Nothing
        resources.ApplyResources(Me.butFont, "butFont")
        Me.butFont.BackgroundImage = Nothing
        Me.butFont.Font = Nothing
        Me.butFont.ImageList = Me.ImageUtilList
        Me.butFont.Name = "butFont"
        '
        'ImageUtilList
        '
        Me.ImageUtilList.ImageStream = CType(resources.GetObject("ImageUtilList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageUtilList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageUtilList.Images.SetKeyName(0, "")
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Font = Nothing
        Me.Label6.Name = "Label6"
        '
        'Label8
        '
        Me.Label8.AccessibleDescription = Nothing
        Me.Label8.AccessibleName = Nothing
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Font = Nothing
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        Me.Label9.AccessibleDescription = Nothing
        Me.Label9.AccessibleName = Nothing
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Font = Nothing
        Me.Label9.Name = "Label9"
        '
        'radEngraved
        '
        Me.radEngraved.AccessibleDescription = Nothing
        Me.radEngraved.AccessibleName = Nothing
        resources.ApplyResources(Me.radEngraved, "radEngraved")
        Me.radEngraved.BackgroundImage = Nothing
        Me.radEngraved.Font = Nothing
        Me.radEngraved.Name = "radEngraved"
        '
        'UCLabelProps
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblHorz)
        Me.Controls.Add(Me.lblVert)
        Me.Controls.Add(Me.lblOffset)
        Me.Controls.Add(Me.tpPosition)
        Me.Controls.Add(Me.radEmbossed)
        Me.Controls.Add(Me.radNone)
        Me.Controls.Add(Me.butFont)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.radEngraved)
        Me.Controls.Add(Me.txtVert)
        Me.Controls.Add(Me.txtHorz)
        Me.Name = "UCLabelProps"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
