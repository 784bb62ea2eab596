''' <summary>
''' Names two vertical move directions, Up and Dowm, as enumeration values.
''' </summary>
Public Enum MoveDirection
    Up
    Dowm
End Enum
