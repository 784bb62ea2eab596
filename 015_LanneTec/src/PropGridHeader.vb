' Draws a fixed-height header whose two buttons switch an attached PropertyGrid between
' categorized and alphabetical sorting. SetPropGrid must be called before either button is
' clicked, because the click handlers read the stored grid. Images 0 and 3 show categorized mode
' as active, and images 1 and 2 show alphabetical mode.
Partial Public Class PropGridHeader

    Dim propGrid As System.Windows.Forms.PropertyGrid
    Sub New()
        Me.InitializeComponent()
        ' Until a grid is attached, the buttons show the alphabetical-mode images.
        Me.PBCat.Image = Me.ImageListPG.Images(1)
        Me.PCAlpha.Image = Me.ImageListPG.Images(2)
    End Sub

    Public Sub SetPropGrid(ByRef grid As System.Windows.Forms.PropertyGrid)
        Me.propGrid = grid
        If Me.propGrid.PropertySort = System.Windows.Forms.PropertySort.Alphabetical Then
            Me.PBCat.Image = Me.ImageListPG.Images(1)
            Me.PCAlpha.Image = Me.ImageListPG.Images(2)
        Else
            Me.PBCat.Image = Me.ImageListPG.Images(0)
            Me.PCAlpha.Image = Me.ImageListPG.Images(3)
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Gives a raised look: light edges on the top and left, dark edges on the right and
        ' bottom, inside a box of Width-1 by Height-1.
        e.Graphics.FillRectangle(System.Drawing.SystemBrushes.Control, 0, 0, Me.Width - 1, Me.Height - 1)
        e.Graphics.DrawLine(System.Drawing.SystemPens.ControlLightLight, 0, 0, Me.Width - 1, 0)
        e.Graphics.DrawLine(System.Drawing.SystemPens.ControlLightLight, 0, 0, 0, Me.Height - 1)
        e.Graphics.DrawLine(System.Drawing.SystemPens.ControlDark, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
        e.Graphics.DrawLine(System.Drawing.SystemPens.ControlDark, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)
        Me.Invalidate()
        ' Every resize forces the height back to 26 pixels.
        Me.Height = 26
    End Sub

    Private Sub PBCat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PBCat.Click
        ' This acts only when leaving alphabetical mode, so repeated clicks change nothing.
        If Me.propGrid.PropertySort = System.Windows.Forms.PropertySort.Alphabetical Then
            Me.propGrid.PropertySort = System.Windows.Forms.PropertySort.CategorizedAlphabetical
            Me.PBCat.Image = Me.ImageListPG.Images(0)
            Me.PCAlpha.Image = Me.ImageListPG.Images(3)
        End If
    End Sub

    Private Sub PCAlpha_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PCAlpha.Click
        ' Any sort other than Alphabetical, such as Categorized or NoSort, is switched to
        ' Alphabetical.
        If Me.propGrid.PropertySort <> System.Windows.Forms.PropertySort.Alphabetical Then
            Me.propGrid.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
            Me.PBCat.Image = Me.ImageListPG.Images(1)
            Me.PCAlpha.Image = Me.ImageListPG.Images(2)
        End If
    End Sub

End Class
