Imports System.Text.Json.Serialization

''' <summary>
''' The body that ApiClient.GetClientBySerialAndEmail posts to look up the client who holds a
''' serial number.
''' </summary>
Public Class GetClientBySerialAndEmailRequest
    <JsonPropertyName("serial_number")>
    Public Property SerialNumber As String

    <JsonPropertyName("email")>
    Public Property Email As String
End Class
