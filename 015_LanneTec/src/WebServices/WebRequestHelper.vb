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

    ''' <summary>
    ''' The address a request for the vendor's services goes to. The setting WEBSERVICES_STANDIN
    ''' (an environment variable holding a base address such as http://127.0.0.1:8765) takes the
    ''' place of the scheme and host of the vendor's addresses (hosts under .example); without it,
    ''' or for any other host, the address is left as it is.
    ''' </summary>
    Public Shared Function ResolveUrl(url As String) As String
        Dim standIn As String = Environment.GetEnvironmentVariable("WEBSERVICES_STANDIN")
        Dim address As Uri = Nothing
        If String.IsNullOrEmpty(standIn) OrElse Not Uri.TryCreate(url, UriKind.Absolute, address) OrElse Not address.Host.EndsWith(".example") Then Return url
        Return standIn.TrimEnd("/"c) & address.PathAndQuery & address.Fragment
    End Function

    Public Shared Function GetRequest(url As String) As String
        Using client = CreateClient()
            Return client.DownloadString(ResolveUrl(url))
        End Using
    End Function

    ''' <summary>Posts the parameters as one JSON object.</summary>
    Public Shared Function PostRequest(url As String, parameters As Dictionary(Of String, Object)) As String
        Using client = CreateClient()
            client.Headers(HttpRequestHeader.ContentType) = "application/json"
            Return client.UploadString(ResolveUrl(url), "POST", JsonConvert.SerializeObject(parameters))
        End Using
    End Function
End Class
