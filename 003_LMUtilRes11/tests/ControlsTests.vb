Imports System.Reflection

Public Class LMTextPosTests

    ''' <summary>
    ''' OnClick is Protected, so it is invoked by reflection on the child found by name. An unknown
    ''' name gives Nothing, and the Invoke then throws.
    ''' </summary>
    Private Shared Sub ClickCell(ByVal pos As LMTextPos, ByVal name As String)
        Dim cell As Control = pos.Controls(name)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cell, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The cells are clicked in grid order, left to right and top to bottom. Each click must raise
    ''' PositionChanged once, with Position already set when the handler reads it.
    ''' </summary>
    <Fact>
    Public Sub ClickingEachCellSetsItsCodeAndRaisesPositionChanged()
        Dim pos As New LMTextPos()
        Dim raised As Integer = 0
        Dim seen As New List(Of Integer)
        AddHandler pos.PositionChanged, Sub()
                                            raised += 1
                                            seen.Add(pos.Position)
                                        End Sub
        For Each name In {"pbTL", "pbTC", "pbTR", "pbCL", "pbCC", "pbCR", "pbBL", "pbBC", "pbBR"}
            ClickCell(pos, name)
        Next
        ' Codes by cell: centre 0, left 1, top 2, right 3, bottom 4, and the corners TL 5, TR 6,
        ' BL 7, BR 8.
        Assert.Equal({5, 2, 6, 1, 0, 3, 7, 4, 8}, seen.ToArray())
        Assert.Equal(9, raised)
    End Sub

    ''' <summary>
    ''' Setting Position in code must redraw the cells but must not raise PositionChanged. That is
    ''' the difference from a click.
    ''' </summary>
    <Fact>
    Public Sub SettingPositionShowsOnlyThatCellSelectedWithoutRaising()
        Dim pos As New LMTextPos()
        Dim raised As Boolean = False
        AddHandler pos.PositionChanged, Sub() raised = True
        pos.Position = 8
        ' For code 8, the bottom-right cell must show Images(17) and the top-left cell Images(0).
        ' The NotEqual check makes sure the two pictures really differ.
        Dim selected = pos.propImageList.Images(17)
        Dim unselected = pos.propImageList.Images(0)
        Assert.Equal(Pixels(selected), Pixels(CType(pos.Controls("pbBR"), PictureBox).Image))
        Assert.Equal(Pixels(unselected), Pixels(CType(pos.Controls("pbTL"), PictureBox).Image))
        Assert.NotEqual(Pixels(selected), Pixels(unselected))
        Assert.False(raised)
    End Sub

    ''' <summary>
    ''' Copies the image into a Bitmap and writes every pixel's ARGB value, row by row, into one
    ''' string. Two images then compare equal only when their pixels match.
    ''' </summary>
    Private Shared Function Pixels(ByVal img As Image) As String
        Dim bmp As New Bitmap(img)
        Dim sb As New Text.StringBuilder()
        For y = 0 To bmp.Height - 1
            For x = 0 To bmp.Width - 1
                sb.Append(bmp.GetPixel(x, y).ToArgb()).Append(","c)
            Next
        Next
        Return sb.ToString()
    End Function

End Class

Public Class LMShadowLineTests

    <Fact>
    Public Sub PaintsAGreyRowOverAWhiteRowAndKeepsTwoPixelsHigh()
        Dim line As New LMShadowLine()
        line.Size = New Size(20, 30)
        Assert.Equal(2, line.Height)
        Dim bmp As New Bitmap(20, 2)
        line.DrawToBitmap(bmp, New Rectangle(0, 0, 20, 2))
        ' The top row is gray and the bottom row white. Pixel (19, 0) is white, so the gray row
        ' stops before the last column.
        Assert.Equal(Color.Gray.ToArgb(), bmp.GetPixel(5, 0).ToArgb())
        Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(5, 1).ToArgb())
        Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(19, 0).ToArgb())
    End Sub

End Class

Public Class CLogFontTests

    <Fact>
    Public Sub FontWithColourRoundTripsThroughItsString()
        ' A height of -16 means 16 pixels, so CreateFont's Size is 16. A weight of 700 reaches the
        ' Bold threshold.
        Dim f As New CLogFont("Times New Roman", -16, 700)
        f.lfItalic = 1
        f.col = Color.FromArgb(10, 20, 30)
        Dim copy As New CLogFont("", 0, 0)
        copy.fontcolorStr = f.fontcolorStr
        ' Spaces in the face name are stored as "~" and stay "~" after reading.
        Assert.Equal("Times~New~Roman", copy.lfFaceName)
        Assert.Equal(-16, copy.lfHeight)
        Assert.Equal(700, copy.lfWeight)
        Assert.Equal(1, copy.lfItalic)
        Assert.Equal(0, copy.lfUnderline)
        Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), copy.col.ToArgb())
        Assert.Equal(16.0F, copy.CreateFont().Size)
        Assert.True(copy.CreateFont().Bold)
    End Sub

    <Fact>
    Public Sub ReadsTheLogFontStringsTheFontDialogsWrite()
        Dim f As New CLogFont("", 0, 0)
        f.fontcolorStr = "-21,0,0,0,400,0,0,0,0,3,2,0,34,10,20,30,Comic~Sans"
        Assert.Equal(-21, f.lfHeight)
        Assert.Equal(400, f.lfWeight)
        Assert.Equal("Comic~Sans", f.lfFaceName)
        Assert.Equal(Color.FromArgb(10, 20, 30).ToArgb(), f.col.ToArgb())
        ' fontStr leaves the colour out. Setting fontStr reads only the numbers and the face, so
        ' col keeps 10, 20, 30 and fontcolorStr still shows it.
        Assert.Equal("-21,0,0,0,400,0,0,0,0,3,2,0,34,Comic~Sans", f.fontStr)
        f.fontStr = "-13,0,0,0,700,1,0,0,0,3,2,0,34,Arial"
        Assert.Equal("-13,0,0,0,700,1,0,0,0,3,2,0,34,10,20,30,Arial", f.fontcolorStr)
    End Sub

End Class
