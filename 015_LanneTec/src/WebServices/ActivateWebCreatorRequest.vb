Imports System.Text.Json.Serialization

''' <summary>
''' The body that ApiClient.ActivateWebCreatorRequest posts to activate a serial number on a
''' machine for a client. Attributes give the service's JSON names.
''' </summary>
Public Class ActivateWebCreatorRequest
    <JsonPropertyName("language")>
    Public Property Language As String

    ''' <summary>0 when the client is not known yet.</summary>
    <JsonPropertyName("id_client")>
    Public Property IDClient As Integer

    <JsonPropertyName("first_name")>
    Public Property FirstName As String

    <JsonPropertyName("last_name")>
    Public Property LastName As String

    <JsonPropertyName("email")>
    Public Property Email As String

    <JsonPropertyName("serial_number")>
    Public Property SerialNumber As String

    <JsonPropertyName("activation_key")>
    Public Property Activationkey As String

    <JsonPropertyName("id_machine")>
    Public Property IdMachine As String

    <JsonPropertyName("company")>
    Public Property Company As String

    <JsonPropertyName("address1")>
    Public Property Address1 As String

    <JsonPropertyName("address2")>
    Public Property Address2 As String

    <JsonPropertyName("city")>
    Public Property City As String

    <JsonPropertyName("zip")>
    Public Property Zip As String

    <JsonPropertyName("state")>
    Public Property State As String

    <JsonPropertyName("country")>
    Public Property Country As String

    <JsonPropertyName("opt_in")>
    Public Property OptIn As Boolean

    <JsonPropertyName("phone")>
    Public Property Phone As String

    <JsonPropertyName("fax")>
    Public Property Fax As String
End Class
