''' <summary>
''' The client that ApiClient.GetClientBySerialAndEmail returns for a serial number and e-mail.
''' </summary>
Public Class GetClientBySerialAndEmailResponse
End Class
