Imports System.Windows.Forms
Imports System.Drawing
Public Class PositionDlgInPropertygrid

    Public Sub Position(ByVal propertygrid As PropertyGrid, ByVal dlg As Form)

        Dim pos As New Point

        Dim x, y As Object
        Dim topleft, botoom As Point
        Dim r As Rectangle


        x = propertygrid.ContextMenuDefaultLocation.X
        y = propertygrid.ContextMenuDefaultLocation.Y


        topleft = New Point
        topleft.X = 0
        topleft.Y = 0
        topleft = propertygrid.PointToScreen(topleft)

        botoom = New Point
        botoom.X = propertygrid.Width
        botoom.Y = propertygrid.Height

        botoom = propertygrid.PointToScreen(botoom)

        pos.X = topleft.X + 2 * (x - topleft.X)
        pos.Y = y + (Windows.Forms.Control.DefaultFont.Height / 2 + 0.5) + 2

        If (pos.X + dlg.Size.Width > botoom.X) Then
            pos.X = botoom.X - dlg.Size.Width
        End If

        Dim i As Object

        For i = 0 To System.Windows.Forms.Screen.AllScreens.Length - 1

            r = System.Windows.Forms.Screen.AllScreens(i).WorkingArea

            If ((x >= r.X) And (x <= r.Right) And (y >= r.Y) And (y <= r.Bottom)) Then
                Exit For
            End If

        Next


        If pos.X < r.X Then
            pos.X = r.X
        Else
            If (pos.X + dlg.Size.Width > r.Right) Then
                pos.X = r.Right - dlg.Size.Width
            End If

        End If
        If (pos.Y < r.Y) Then
            pos.Y = r.Y
        Else
            If (pos.Y + dlg.Size.Height > r.Bottom) Then
                pos.Y = y - dlg.Size.Height - (Windows.Forms.Control.DefaultFont.Height / 2 + 0.5) - 2
            End If
        End If

        dlg.Location = pos



    End Sub
End Class
