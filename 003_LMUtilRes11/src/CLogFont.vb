''' <summary>
''' A font as the page objects store it: a LOGFONT written out with commas. fontStr holds the
''' thirteen numbers (height, width, escapement, orientation, weight, italic, underline, strike-out,
''' character set, output precision, clip precision, quality, pitch and family) then the face name,
''' with "~" for each space: "-21,0,0,0,400,0,0,0,0,3,2,0,34,Arial". fontcolorStr puts the colour
''' as red, green, blue before the face name: "-21,0,0,0,400,0,0,0,0,3,2,0,34,0,0,0,Arial".
''' </summary>
Public Class CLogFont
    Public lfFaceName As String
    ''' <summary>Negative: the character height in pixels.</summary>
    Public lfHeight As Integer
    Public lfWeight As Integer
    Public lfItalic As Byte
    Public lfUnderline As Byte
    Public col As Color = Color.Black

    ''' <summary>The LOGFONT numbers the parts do not read, kept as read: width, escapement,
    ''' orientation, strike-out, character set, output precision, clip precision, quality, pitch
    ''' and family.</summary>
    Private m_other() As Integer = {0, 0, 0, 0, 0, 3, 2, 0, 34}

    Public Sub New(ByVal face As String, ByVal height As Integer, ByVal weight As Integer)
        lfFaceName = If(face, "").Replace(" ", "~")
        lfHeight = height
        lfWeight = weight
    End Sub

    Private Function Numbers() As String
        Return lfHeight & "," & m_other(0) & "," & m_other(1) & "," & m_other(2) & "," & lfWeight & "," & lfItalic & "," & lfUnderline & "," &
            m_other(3) & "," & m_other(4) & "," & m_other(5) & "," & m_other(6) & "," & m_other(7) & "," & m_other(8)
    End Function

    Private Sub ReadNumbers(ByVal parts() As String)
        lfHeight = CInt(parts(0))
        m_other = {CInt(parts(1)), CInt(parts(2)), CInt(parts(3)), CInt(parts(7)), CInt(parts(8)), CInt(parts(9)), CInt(parts(10)), CInt(parts(11)), CInt(parts(12))}
        lfWeight = CInt(parts(4))
        lfItalic = CByte(parts(5))
        lfUnderline = CByte(parts(6))
        lfFaceName = parts(parts.Length - 1)
    End Sub

    Public Property fontStr() As String
        Get
            Return Numbers() & "," & lfFaceName
        End Get
        Set(ByVal Value As String)
            ReadNumbers(Value.Trim().Split(","c))
        End Set
    End Property

    Public Property fontcolorStr() As String
        Get
            Return Numbers() & "," & col.R & "," & col.G & "," & col.B & "," & lfFaceName
        End Get
        Set(ByVal Value As String)
            Dim parts() As String = Value.Trim().Split(","c)
            ReadNumbers(parts)
            If parts.Length >= 17 Then col = Color.FromArgb(CInt(parts(13)), CInt(parts(14)), CInt(parts(15)))
        End Set
    End Property

    ''' <summary>The font in pixels, so its Size is the CSS font-size in px.</summary>
    Public Function CreateFont() As Font
        Dim style As FontStyle = FontStyle.Regular
        If lfWeight >= 700 Then style = style Or FontStyle.Bold
        If lfItalic <> 0 Then style = style Or FontStyle.Italic
        If lfUnderline <> 0 Then style = style Or FontStyle.Underline
        Return New Font(lfFaceName.Replace("~", " ").Replace("""", ""), Math.Max(1, Math.Abs(lfHeight)), style, GraphicsUnit.Pixel)
    End Function

End Class
