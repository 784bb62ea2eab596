' Models the JSON array returned by the hosting fetch. The response is itself a list, and each
' element describes one hosting account. Snake_case keys are mapped onto properties through
' JsonPropertyName.
Imports System.Text.Json.Serialization

Public Class FetchHostingResponse
    Inherits List(Of FetchHostingItem)

    Public Class FetchHostingItem
        Public Property Username As String
        Public Property Password As String

        <JsonPropertyName("host")>
        Public Property Servername As String

        <JsonPropertyName("remote_folder")>
        Public Property RemoteFolder As String

        <JsonPropertyName("created_date")>
        Public Property Regdate As Date

        <JsonPropertyName("server_ip")>
        Public Property Serverip As String

        Public Property Domain As String
    End Class

End Class
