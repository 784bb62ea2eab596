' Swap-based helpers for reordering list items one position at a time. Callers check CanMoveUp or
' CanMoveDown first, because MoveUp and MoveDown swap with the neighbour without any bounds check.
Imports System.Runtime.CompilerServices

Public Module ListExtensions

    <Extension()>
    Public Function CanMoveUp(Of T)(list As IList(Of T), indexToMove As Integer) As Boolean
        ' In a three-item list, only indexes 1 and 2 can move up. An empty list always gives
        ' False.
        Return (indexToMove > 0) And (indexToMove <= (list.Count - 1))
    End Function

    <Extension()>
    Public Function CanMoveDown(Of T)(list As IList(Of T), indexToMove As Integer) As Boolean
        ' In a three-item list, only indexes 0 and 1 can move down. For an empty list Count - 1 is
        ' -1, so this gives False.
        Return (indexToMove >= 0) And (indexToMove < (list.Count - 1))
    End Function

    <Extension()>
    Public Sub MoveUp(Of T)(list As IList(Of T), indexToMove As Integer)
        Dim swap As T = list(indexToMove - 1)
        list(indexToMove - 1) = list(indexToMove)
        list(indexToMove) = swap
    End Sub

    <Extension()>
    Public Sub MoveDown(Of T)(list As IList(Of T), indexToMove As Integer)
        Dim swap As T = list(indexToMove + 1)
        list(indexToMove + 1) = list(indexToMove)
        list(indexToMove) = swap
    End Sub

End Module
