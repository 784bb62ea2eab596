Imports System.ComponentModel
Imports System.IO
Imports System.IO.Compression
Imports System.Net

''' <summary>Downloads a zip archive and extracts it into a folder.</summary>
Public Class WebDownloader

    ''' <summary>
    ''' Starts the download and returns at once. progress receives the download's progress;
    ''' completed is called when it ends, with the error of the download or of the extraction;
    ''' finish is called after it only when the archive was extracted into destination. The
    ''' callbacks run on the thread that called this, as WebClient raises its events there.
    ''' </summary>
    Public Sub DownloadAndExtractAsync(url As String, destination As String, finish As Action,
                                       progress As Action(Of Object, DownloadProgressChangedEventArgs),
                                       completed As Action(Of Object, AsyncCompletedEventArgs))
        Dim client As New WebClient()
        Dim archive As String = Path.GetTempFileName()

        AddHandler client.DownloadProgressChanged,
            Sub(sender, e)
                If progress IsNot Nothing Then progress(sender, e)
            End Sub

        AddHandler client.DownloadFileCompleted,
            Sub(sender, e)
                Dim result As AsyncCompletedEventArgs = e
                Try
                    If e.Error Is Nothing AndAlso Not e.Cancelled Then
                        Try
                            ZipFile.ExtractToDirectory(archive, destination)
                        Catch ex As Exception
                            result = New AsyncCompletedEventArgs(ex, False, e.UserState)
                        End Try
                    End If
                Finally
                    File.Delete(archive)
                    client.Dispose()
                End Try
                If completed IsNot Nothing Then completed(sender, result)
                If result.Error Is Nothing AndAlso Not result.Cancelled AndAlso finish IsNot Nothing Then finish()
            End Sub

        client.DownloadFileAsync(New Uri(WebRequestHelper.ResolveUrl(url)), archive)
    End Sub
End Class
