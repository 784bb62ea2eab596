Imports System.Text.Json.Serialization

''' <summary>
''' The body that ApiClient.FetchHosting posts to list the hosting accounts of a licence.
''' </summary>
Public Class FetchHostingRequest
    <JsonPropertyName("serial_number")>
    Public Property SerialNumber As String

    <JsonPropertyName("activation_key")>
    Public Property ActivationKey As String
End Class
