Option Explicit On

<ComClass(ComFileNotFound.ClassId, ComFileNotFound.InterfaceId, ComFileNotFound.EventsId)>
Public Class ComFileNotFound

    Public Const ClassId As String = "B24205FB-ECED-47D9-8B27-28657FFE8D36"
    Public Const InterfaceId As String = "F08F24D2-60CB-4F78-A97A-D6668FA59C77"
    Public Const EventsId As String = "D9D9B594-C2BE-4758-83F1-0B95BB665162"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function Execute(Filename As String, PageName As String, ObjectName As String, lang As String) As Long
        Dim frmnotfound As New FormFileNotFound(Filename, PageName, ObjectName, lang)
        ' Returns 0 to delete the link, 1 to continue, -1 to stop.
        If frmnotfound.ShowDialog = DialogResult.OK Then
            If frmnotfound.radDelete.Checked Then
                Return 0 'FIC_NOTFOUND_DELETE_LINK
            ElseIf frmnotfound.radIgnore.Checked Then
                Return 1 'FIC_NOTFOUND_CONTINUE
            ElseIf frmnotfound.radStop.Checked Then
                Return -1 'FIC_NOTFOUND_STOP
            End If
        End If
        frmnotfound.Dispose()
        frmnotfound = Nothing
        ' Any close other than OK, or OK with no option checked, is treated as stop.
        Return -1 'FIC_NOTFOUND_STOP
    End Function

End Class
