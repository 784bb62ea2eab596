''' <summary>
''' A text box that holds a file path. The end of the path, where the file name is, stays in view
''' when the text is set or the box is left.
''' </summary>
Public Class LMPathBox
    Inherits TextBox

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If Not Focused Then ShowPathEnd()
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        MyBase.OnLeave(e)
        ShowPathEnd()
    End Sub

    Private Sub ShowPathEnd()
        SelectionStart = Text.Length
        SelectionLength = 0
    End Sub

End Class
