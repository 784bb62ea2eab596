''' <summary>
''' One entry of the tab's icon list: the Font-Awesome class name stored in m_iconClassName and the
''' icon's code, the last three hex digits of its glyph in the FontAwesome font ("007" is U+F007).
''' The list draws each entry's ToString in that font, so ToString gives the glyph.
''' </summary>
Public Class IconSelection
    Public ReadOnly Property Name As String
    Public ReadOnly Property Code As String

    Public Sub New(name As String, code As String)
        Me.Name = name
        Me.Code = code
    End Sub

    Public Overrides Function ToString() As String
        Return ChrW(&HF000 + Convert.ToInt32(Code, 16))
    End Function
End Class
