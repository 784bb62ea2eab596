' Talks to a remote JSON web API. Each public method builds a request object, posts it as JSON to
' a relative path and reads the reply. Every call gets its own HttpClient from CreateClient and
' disposes it when the call ends, so calls share no connection state and need no set order.
' Failure handling differs per method: CheckOk returns a Boolean, SendCrashReport throws on a
' non-success status, activation returns an ApiResult, and the two lookups throw HttpException
' carrying the status code and body.
Imports System.Net.Http.Json
Imports System.Text.Json.Serialization
Imports System.Web
Imports System.Net.Http

Public Class ApiClient
    ' Endpoint relativo
    Private Const NewCrashReportPath As String = "crash-reports/new"
    Private Const ActivateWebCreatorPath As String = "activation/activate-webcreator-legacy"
    Private Const GetClientBySerialAndEmailPath As String = "activation/get-client"
    Private Const FetchHostingPath As String = "hosting/fetch"
    Private Const CheckOkPath As String = "ok"

    ''' <summary>
    ''' The base URL passes through WebRequestHelper.ResolveUrl before it becomes the BaseAddress,
    ''' and the Accept header asks the server for JSON.
    ''' </summary>
    Private Shared Function CreateClient() As HttpClient
        Dim client As New HttpClient()
        client.BaseAddress = New Uri(WebRequestHelper.ResolveUrl("https://wcapi.vendor.example"))
        client.DefaultRequestHeaders.Add("Accept", "application/json")
        Return client
    End Function

    Public Async Function CheckOk() As Threading.Tasks.Task(Of Boolean)
        Using apiClient = CreateClient()
            ' Posts an empty JSON object "{}" as the body. Only the status is used and the
            ' response body is ignored.
            Dim response = Await apiClient.PostAsync(CheckOkPath, JsonContent.Create(New Object))
            Return response.IsSuccessStatusCode
        End Using
    End Function

    Public Async Function SendCrashReport(request As NewCrashReportRequest) As Task
        Using apiClient = CreateClient()
            Dim response = Await apiClient.PostAsync(NewCrashReportPath, JsonContent.Create(request))
            ' A non-2xx reply throws HttpRequestException to the caller, and nothing is returned
            ' on success.
            response.EnsureSuccessStatusCode()
        End Using
    End Function

    Public Async Function ActivateWebCreatorRequest(
        ByVal language As String,
        ByVal idClient As Integer,
        ByVal fname As String,
        ByVal lname As String,
        ByVal email As String,
        ByVal serial As String,
        ByVal key As String,
        ByVal idmachine As String,
        ByVal company As String,
        ByVal address1 As String,
        ByVal address2 As String,
        ByVal city As String,
        ByVal zip As String,
        ByVal state As String,
        ByVal country As String,
        ByVal optIn As Boolean,
        ByVal phone As String,
        ByVal fax As String
    ) As Task(Of ApiResult(Of String))

        Dim request = New ActivateWebCreatorRequest With {
            .Language = language,
            .IDClient = If(idClient <= 0, 0, idClient),
            .FirstName = fname,
            .LastName = lname,
            .Email = email,
            .SerialNumber = serial,
            .Activationkey = key,
            .IdMachine = idmachine,
            .Company = company,
            .Address1 = address1,
            .Address2 = address2,
            .City = city,
            .Zip = zip,
            .State = state,
            .Country = country,
            .OptIn = optIn,
            .Phone = phone,
            .Fax = fax
        }

        Dim httpResponseMessage As HttpResponseMessage = Nothing

        Using apiClient = CreateClient()
            httpResponseMessage = Await apiClient.PostAsync(ActivateWebCreatorPath, JsonContent.Create(request))

            ' HTTP errors do not throw here. A success returns the raw body text, not parsed JSON,
            ' as Result. A failure such as 404 returns that number and the body text through Fail.
            ' Network errors still propagate as exceptions.
            If httpResponseMessage.IsSuccessStatusCode Then
                Dim activationkey = Await httpResponseMessage.Content.ReadAsStringAsync()
                Return ApiResult(Of String).Success(activationkey)
            Else
                Return ApiResult(Of String).Fail(CInt(httpResponseMessage.StatusCode), Await httpResponseMessage.Content.ReadAsStringAsync())
            End If
        End Using
    End Function

    Public Async Function GetClientBySerialAndEmail(serial As String, email As String) As Task(Of GetClientBySerialAndEmailResponse)
        Dim request = New GetClientBySerialAndEmailRequest With {
            .SerialNumber = serial,
            .Email = email
        }

        Using apiClient = CreateClient()
            Dim response = Await apiClient.PostAsync(GetClientBySerialAndEmailPath, JsonContent.Create(request))
            If Not response.IsSuccessStatusCode Then
                ' Builds an HttpException from the numeric status and the body text, so callers
                ' must catch it rather than test a result.
                Throw New HttpException(CInt(response.StatusCode), Await response.Content.ReadAsStringAsync())
            End If
            ' The body is deserialized as JSON into the response type. A JSON null body yields
            ' Nothing.
            Return Await response.Content.ReadFromJsonAsync(Of GetClientBySerialAndEmailResponse)()
        End Using
    End Function

    Public Async Function FetchHosting(serial As String, activateKey As String) As Task(Of FetchHostingResponse)
        Dim request = New FetchHostingRequest With {
            .SerialNumber = serial,
            .ActivationKey = activateKey
        }

        Using apiClient = CreateClient()
            Dim response = Await apiClient.PostAsync(FetchHostingPath, JsonContent.Create(request))
            If Not response.IsSuccessStatusCode Then
                Throw New HttpException(CInt(response.StatusCode), Await response.Content.ReadAsStringAsync())
            End If
            Return Await response.Content.ReadFromJsonAsync(Of FetchHostingResponse)()
        End Using
    End Function

End Class

''' <summary>
''' The private constructor means instances come only from Success or Fail. After Success,
''' StatusCode stays 0 and ErrorMessage stays Nothing. After Fail, Result keeps the default value of
''' t.
''' </summary>
Public Class ApiResult(Of t)
    Private Sub New()
    End Sub

    Public Property IsSuccess As Boolean
    Public Property Result As t

    Public Property StatusCode As Integer
    Public Property ErrorMessage As String

    Public Shared Function Success(result As t) As ApiResult(Of t)
        Return New ApiResult(Of t)() With {
            .IsSuccess = True,
            .Result = result
        }
    End Function
    Public Shared Function Fail(statusCode As Integer, errorMsg As String) As ApiResult(Of t)
        Return New ApiResult(Of t)() With {
            .IsSuccess = False,
            .StatusCode = statusCode,
            .ErrorMessage = errorMsg
        }
    End Function
End Class
