' Holds a text file as a list of its lines, loaded in the constructor and written back by SaveAs,
' so callers can find and edit lines by index in between. LocateTag returns the index of the first
' line containing a tag, and its start overload lets a caller continue searching after an earlier
' match.
Option Explicit On
Imports System.IO

Public Class FileArray
    Inherits ArrayList

    Public Sub New(ByVal filename As String)
        ' Reads the file with the default encoding and adds one element for each line, without
        ' line terminators; an empty file gives an empty list.
        Dim sr As New StreamReader(filename)
        Do While sr.EndOfStream = False
            Add(sr.ReadLine)
        Loop

        sr.Close()
    End Sub

    '----------------------------------------------------------------------------------------
    ' Save ArrayList
    '----------------------------------------------------------------------------------------
    Public Sub SaveAs(ByVal filename As String)
        ' Overwrites any existing file and writes each element as one line, so a load followed by
        ' SaveAs keeps the line order.
        Dim sw As New StreamWriter(filename)
        Dim line As String
        For Each line In Me
            sw.WriteLine(line)
        Next

        sw.Close()
    End Sub

    '----------------------------------------------------------------------------------------
    ' Localize tag
    '----------------------------------------------------------------------------------------
    Public Function LocateTag(tag As String) As Integer
        Return LocateTag(tag, 0)
    End Function

    '----------------------------------------------------------------------------------------
    ' Localize tag
    '----------------------------------------------------------------------------------------
    Public Function LocateTag(tag As String, start As Integer) As Integer
        Dim i As Integer
        ' A start at or beyond Count skips the loop and returns -1; a negative start makes Me(i)
        ' throw ArgumentOutOfRangeException.
        For i = start To Count - 1
            ' The match is a case-insensitive substring test. For example, with the lines a and
            ' <Title>x, LocateTag("title") returns 1.
            If Me(i).ToString.ToUpper.Contains(tag.ToUpper) Then
                Return i
            End If
        Next i

        Return -1
    End Function

End Class
