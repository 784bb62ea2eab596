' Lists nine text anchor positions, each pairing top, middle or bottom with left, center or right.
Namespace Model
    Public Enum TextPosition
        POS_MIDDLE_CENTER
        POS_MIDDLE_LEFT
        POS_TOP_CENTER
        POS_MIDDLE_RIGHT
        POS_BOTTOM_CENTER
        POS_TOP_LEFT
        POS_TOP_RIGHT
        POS_BOTTOM_LEFT
        POS_BOTTOM_RIGHT
    End Enum

End Namespace
