''' <summary>
''' Holds plain data records: a Mask pairs a file name with a color, and a SrcMask groups masks for
''' one file in a collection made by its constructor. StopWatchDebug times work from construction or
''' the last Start and appends the elapsed time to a log file.
''' </summary>
Public Class Mask
    Public Filename As String
    Public Color As String
End Class

Public Class SrcMask
    Public Sub New()
        Masks = New Microsoft.VisualBasic.Collection
    End Sub
    Public Filename As String
    Public Masks As Microsoft.VisualBasic.Collection
End Class

Public Class StopWatchDebug

    Private m_start As DateTime
    Private m_sw As New System.Diagnostics.Stopwatch

    Sub New()
        Start()
    End Sub

    Sub Start()
        m_sw.Reset()
        m_sw.Start()
    End Sub

    Function Elapsed() As Long
        Return m_sw.ElapsedMilliseconds
    End Function

    Sub Log(kern As LMHypKernelWrp11.CLMKernel, msg As String, reset As Boolean)
        ' Any file error is skipped, so logging never stops the caller. With reset the log is
        ' truncated; otherwise the line is appended.
        On Error Resume Next
        Dim filename As String = "F:\Work\time.log"

        Dim omode As OpenMode = OpenMode.Append
        If reset Then
            omode = OpenMode.Output
        End If

        Dim f As Integer = FreeFile()
        FileOpen(f, filename, omode, OpenAccess.Write, OpenShare.LockWrite)

        Dim s As String = Elapsed().ToString
        ' Padding to five characters keeps values up to 99999 milliseconds right-aligned in the
        ' log.
        s = s.PadLeft(5)

        Print(f, Format(Now, "yyyy-MM-dd HH:mm:ss") & " - " & s & " - " & msg & vbCrLf)
        FileClose(f)
    End Sub

End Class
