''' <summary>
''' A font as the page objects store it: face, height, weight, italic and underline, and a colour.
''' fontStr holds the font as "face height weight italic underline", with "~" for each space of the
''' face name; fontcolorStr adds the colour as " red green blue".
''' </summary>
Public Class CLogFont
    Public lfFaceName As String
    ''' <summary>Negative: the character height in pixels.</summary>
    Public lfHeight As Integer
    Public lfWeight As Integer
    Public lfItalic As Byte
    Public lfUnderline As Byte
    Public col As Color = Color.Black

    Public Sub New(ByVal face As String, ByVal height As Integer, ByVal weight As Integer)
        lfFaceName = If(face, "").Replace(" ", "~")
        lfHeight = height
        lfWeight = weight
    End Sub

    Public Property fontStr() As String
        Get
            Return lfFaceName & " " & lfHeight & " " & lfWeight & " " & lfItalic & " " & lfUnderline
        End Get
        Set(ByVal Value As String)
            Dim parts() As String = Value.Trim().Split(" "c)
            lfFaceName = parts(0)
            lfHeight = CInt(parts(1))
            lfWeight = CInt(parts(2))
            lfItalic = CByte(parts(3))
            lfUnderline = CByte(parts(4))
        End Set
    End Property

    Public Property fontcolorStr() As String
        Get
            Return fontStr & " " & col.R & " " & col.G & " " & col.B
        End Get
        Set(ByVal Value As String)
            fontStr = Value
            Dim parts() As String = Value.Trim().Split(" "c)
            If parts.Length >= 8 Then col = Color.FromArgb(CInt(parts(5)), CInt(parts(6)), CInt(parts(7)))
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
