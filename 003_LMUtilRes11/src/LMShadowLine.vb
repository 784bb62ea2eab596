''' <summary>
''' A user control drawn as a two-pixel etched line: OnResize pins Height to 2, and OnPaint draws a
''' gray top row, a white bottom row and a white right edge.
''' </summary>
Public Class LMShadowLine
    Inherits System.Windows.Forms.UserControl

    Protected Overrides Sub OnResize(e As EventArgs)
        Height = 2
        MyBase.OnResize(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim pen As New Pen(Color.Gray)

        e.Graphics.DrawLine(pen, 0, 0, Width - 1, 0)
        pen.Color = Color.White
        e.Graphics.DrawLine(pen, 0, 1, Width - 1, 1)

        e.Graphics.DrawLine(pen, Width - 1, 0, Width - 1, 1)
        pen.Dispose()
    End Sub

End Class
