<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCjQueryIconPos
	Inherits System.Windows.Forms.UserControl

	'UserControl overrides dispose to clean up the component list.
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
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCjQueryIconPos))
		Me.ComboIconPos = New System.Windows.Forms.ComboBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.ImageListPicto = New System.Windows.Forms.ImageList(Me.components)
		Me.SuspendLayout()
		'
		'ComboIconPos
		'
		resources.ApplyResources(Me.ComboIconPos, "ComboIconPos")
		Me.ComboIconPos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboIconPos.FormattingEnabled = True
		Me.ComboIconPos.Name = "ComboIconPos"
		'
		'Label3
		'
		resources.ApplyResources(Me.Label3, "Label3")
		Me.Label3.Name = "Label3"
		'
		'ImageListPicto
		'
		Me.ImageListPicto.ImageStream = CType(resources.GetObject("ImageListPicto.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageListPicto.TransparentColor = System.Drawing.Color.Magenta
		Me.ImageListPicto.Images.SetKeyName(0, "none.png")
		Me.ImageListPicto.Images.SetKeyName(1, "arrow-l.png")
		Me.ImageListPicto.Images.SetKeyName(2, "arrow-r.png")
		Me.ImageListPicto.Images.SetKeyName(3, "arrow-u.png")
		Me.ImageListPicto.Images.SetKeyName(4, "arrow-d.png")
		Me.ImageListPicto.Images.SetKeyName(5, "delete.png")
		Me.ImageListPicto.Images.SetKeyName(6, "plus.png")
		Me.ImageListPicto.Images.SetKeyName(7, "minus.png")
		Me.ImageListPicto.Images.SetKeyName(8, "check.png")
		Me.ImageListPicto.Images.SetKeyName(9, "gear.png")
		Me.ImageListPicto.Images.SetKeyName(10, "refresh.png")
		Me.ImageListPicto.Images.SetKeyName(11, "foward.png")
		Me.ImageListPicto.Images.SetKeyName(12, "back.png")
		Me.ImageListPicto.Images.SetKeyName(13, "grid.png")
		Me.ImageListPicto.Images.SetKeyName(14, "star.png")
		Me.ImageListPicto.Images.SetKeyName(15, "alert.png")
		Me.ImageListPicto.Images.SetKeyName(16, "info.png")
		Me.ImageListPicto.Images.SetKeyName(17, "home.png")
		Me.ImageListPicto.Images.SetKeyName(18, "search.png")
		'
		'UCjQueryIconPos
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.ComboIconPos)
		Me.Controls.Add(Me.Label3)
		Me.Name = "UCjQueryIconPos"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

	Friend WithEvents ComboIconPos As ComboBox
	Friend WithEvents Label3 As Label
	Friend WithEvents ImageListPicto As ImageList
End Class
