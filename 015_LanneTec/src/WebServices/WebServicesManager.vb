Imports System.Net
Imports System.Web
Imports Newtonsoft.Json

''' <summary>
''' The account on the vendor's web services: the access token and e-mail of the signed-in user,
''' shared by every manager of the process, and the addresses sent to the services (token, user
''' interface language, page language). A service's own manager derives from this class and finds
''' its description through GetService.
''' </summary>
<CLSCompliant(False)>
Public Class WebServicesManager
    Private Shared s_accessToken As String = ""
    Private Shared s_email As String = ""

    Protected m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>The description of the derived class's service, fetched on first use.</summary>
    Protected serviceJson As WebServiceDescription

    Public Sub New(ByRef kernel As LMHypKernelWrp11.CLMKernel)
        m_kernel = kernel
    End Sub

    ''' <summary>
    ''' The service a derived manager stands for, taken from its class name:
    ''' PhotogalleryWebService is "photogallery".
    ''' </summary>
    Protected Overridable ReadOnly Property serviceName As String
        Get
            Dim name As String = Me.GetType().Name
            If name.EndsWith("WebService") Then name = name.Substring(0, name.Length - "WebService".Length)
            Return name.ToLowerInvariant()
        End Get
    End Property

    Public Function GetIsMobile() As Boolean
        Return LMWebCreatorCommon.Context.CoreCtx.IsMobile
    End Function

    Public Function getAccessToken() As String
        Return s_accessToken
    End Function

    Public Sub SetAccessToken(accessToken As String)
        s_accessToken = If(accessToken, "")
    End Sub

    Public Sub RemoveAccessToken()
        s_accessToken = ""
    End Sub

    Public Function getEmail() As String
        Return s_email
    End Function

    Public Sub SetWebserviceEmail(email As String)
        s_email = If(email, "")
    End Sub

    Public Function IsConnected() As Boolean
        Return s_accessToken <> ""
    End Function

    ''' <summary>
    ''' Asks the user to sign in or register when there is no access token. It shows a dialog, so
    ''' it runs on the UI thread before any request that needs the token. Returns whether a token
    ''' is held afterwards.
    ''' </summary>
    Public Function CheckAccessToken() As Boolean
        If Not IsConnected() AndAlso Not LMWebCreatorCommon.Context.CoreCtx.IsHeadLess Then
            Using f As New WebServiceLoginOrRegisterForm(Me)
                f.ShowDialog()
            End Using
        End If
        Return IsConnected()
    End Function

    ''' <summary>The application's language without its region: "fr" for "fr-FR".</summary>
    Private Function GetLanguage() As String
        Dim lang As String = ""
        m_kernel.GetAppliactionLanguage(lang)
        If lang Is Nothing Then Return ""
        Return lang.Split("-"c)(0)
    End Function

    ''' <summary>
    ''' The language the page's content is written in, which the services echo back in a route's
    ''' pageLang. The kernel tells only the application's language, which the page takes.
    ''' </summary>
    Public Function GetPageLanguage() As String
        Return GetLanguage()
    End Function

    ''' <summary>
    ''' Sets one query parameter of url, replacing a parameter of that name already there and
    ''' keeping any fragment at the end. The value is escaped.
    ''' </summary>
    Public Function AddParameterToUrl(url As String, name As String, value As String) As String
        Dim fragment As String = ""
        Dim hash As Integer = url.IndexOf("#"c)
        If hash >= 0 Then
            fragment = url.Substring(hash)
            url = url.Substring(0, hash)
        End If
        Dim query As String = ""
        Dim mark As Integer = url.IndexOf("?"c)
        If mark >= 0 Then
            query = url.Substring(mark + 1)
            url = url.Substring(0, mark)
        End If
        Dim parts As New List(Of String)
        For Each part As String In query.Split("&"c)
            If part <> "" AndAlso HttpUtility.UrlDecode(part.Split("="c)(0)) <> name Then parts.Add(part)
        Next
        parts.Add(Uri.EscapeDataString(name) & "=" & Uri.EscapeDataString(If(value, "")))
        Return url & "?" & String.Join("&", parts) & fragment
    End Function

    ''' <summary>Adds the user interface language ("locale"), so the service answers in it.</summary>
    Public Function InjectLocale(url As String) As String
        Return AddParameterToUrl(url, "locale", GetLanguage())
    End Function

    ''' <summary>Adds the page's language ("pageLang"), so the routes returned are for it.</summary>
    Public Function InjectPageLanguage(url As String) As String
        Return AddParameterToUrl(url, "pageLang", GetPageLanguage())
    End Function

    ''' <summary>Adds the access token ("access_token"); without one the url is left as it is.</summary>
    Public Function InjectAccessToken(url As String) As String
        If Not IsConnected() Then Return url
        Return AddParameterToUrl(url, "access_token", s_accessToken)
    End Function

    ''' <summary>
    ''' Fetches the description of a service (its routes) for the signed-in user. Returns Nothing
    ''' when the services do not know it; other failures throw.
    ''' </summary>
    Protected Function GetService(name As String) As WebServiceDescription
        Dim url As String = BelreRio.SystemUrls.WEBSERVICES_URL & "/api/services/" & Uri.EscapeDataString(name)
        Try
            Dim response As String = WebRequestHelper.GetRequest(InjectLocale(InjectAccessToken(url)))
            Return JsonConvert.DeserializeObject(Of WebServiceDescription)(response)
        Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse AndAlso
                CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.NotFound
            Return Nothing
        End Try
    End Function
End Class

''' <summary>A service as the web services describe it: its name and the addresses of its pages.</summary>
Public Class WebServiceDescription
    Public Property name As String
    Public Property route As WebServiceRoute
End Class

Public Class WebServiceRoute
    ''' <summary>The JSON list of the user's instances of the service.</summary>
    Public Property list As String
    ''' <summary>The page where the user manages the instances.</summary>
    Public Property edit As String
End Class
