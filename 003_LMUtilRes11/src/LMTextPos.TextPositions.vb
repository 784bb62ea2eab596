Partial Public Class LMTextPos

    ''' <summary>The Position codes by name.</summary>
    Public Enum TextPositions
        Centre_H = POS_CENTER_CENTER
    End Enum

End Class
