' Holds an immutable pair of strings, a display text and a separate value, both set only by the
' constructor.
Namespace Model
Public Class AnimationType
    Private mText As String
    Private mValue As String

    Public Sub New(ByVal pText As String, ByVal pValue As String)
        mText = pText
        mValue = pValue
    End Sub

    Public ReadOnly Property Text() As String
        Get
            Return mText
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            Return mValue
        End Get
    End Property

    ''' <summary>
    ''' Controls that show items through ToString display Text rather than Value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mText
    End Function

End Class
End Namespace
