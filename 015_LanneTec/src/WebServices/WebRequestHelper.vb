Imports System.Net
Imports System.Text
Imports Newtonsoft.Json

''' <summary>
''' Plain requests to the web services, answered with the body as text. An answer with an error
''' status throws WebException.
''' </summary>
Public Class WebRequestHelper

    Private Shared Function CreateClient() As WebClient
        Dim client As New WebClient()
        client.Encoding = Encoding.UTF8
        client.Headers(HttpRequestHeader.Accept) = "application/json"
        Return client
    End Function

    Public Shared Function GetRequest(url As String) As String
        Using client = CreateClient()
            Return client.DownloadString(url)
        End Using
    End Function

    ''' <summary>Posts the parameters as one JSON object.</summary>
    Public Shared Function PostRequest(url As String, parameters As Dictionary(Of String, Object)) As String
        Using client = CreateClient()
            client.Headers(HttpRequestHeader.ContentType) = "application/json"
            Return client.UploadString(url, "POST", JsonConvert.SerializeObject(parameters))
        End Using
    End Function
End Class
