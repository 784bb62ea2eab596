' Hosts a Chromium browser that loads the given URL and switches between the loading and error
' labels. After a successful load it parses the page source with HtmlAgilityPack and raises
' DocumentCompleted with the result. Load-handler errors, non-200 statuses and exceptions all go
' to ShowError, which appends to the error label and hides the browser. AdjustVisible clears that
' text whenever a new load starts.
Imports System.Windows.Forms
Imports CefSharp
Imports CefSharp.WinForms
Imports HtmlAgilityPack

Partial Public Class FormWebServicesBrowser
    ''' <summary>
    ''' With an empty URL no handler is attached and nothing loads, so only the error label shows.
    ''' </summary>
    Public Sub New(Optional url As String = "")
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If url <> "" Then
            Dim handler As New CustomLoadHandler(Me)
            WebBrowser1.LoadHandler = handler
            WebBrowser1.LoadUrl(url)
        Else
            ShowError("No URL!")
        End If
    End Sub
    Public Event DocumentCompleted(sender As Object, e As DocumentCompletedEventArgs)

    Public Class DocumentCompletedEventArgs
        Inherits EventArgs

        Public Sub New(document As HtmlAgilityPack.HtmlDocument)
            Me._Document = document
        End Sub

        Private _Document As HtmlAgilityPack.HtmlDocument
        Public Overloads ReadOnly Property Document As HtmlAgilityPack.HtmlDocument
            Get
                Return Me._Document
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Off the UI thread it re-runs itself through Invoke. Messages accumulate, so text "A" plus
    ''' message "B" gives "A B".
    ''' </summary>
    Private Sub ShowError(message As String)
        If Me.InvokeRequired Then
            Me.Invoke(Sub() ShowError(message))
        Else
            Me.lblError.Text = (Me.lblError.Text + " " + message).Trim()
            Me.lblError.Visible = True
            Me.WebBrowser1.Visible = False
        End If
    End Sub

    Private Sub AdjustVisible(loading As Boolean)
        Me.lblLoading.Visible = loading
        ' After loading, the browser stays hidden if any error text was recorded.
        Me.WebBrowser1.Visible = Not loading AndAlso Me.lblError.Text = ""
        If loading Then
            Me.lblError.Visible = False
            Me.lblError.Text = ""
        End If
    End Sub
End Class

Partial Class FormWebServicesBrowser


    Private Class CustomLoadHandler
        Inherits Handler.LoadHandler
        Private ReadOnly Form As FormWebServicesBrowser
        Public Sub New(form As FormWebServicesBrowser)
            Me.Form = form
        End Sub
        Protected Overrides Sub OnLoadError(chromiumWebBrowser As IWebBrowser, loadErrorArgs As LoadErrorEventArgs)
            Form.ShowError(strings.RES_ERROR + " " + loadErrorArgs.ErrorCode.ToString())
        End Sub
    End Class

    Private Async Sub WebBrowser1_LoadingStateChanged(sender As Object, e As LoadingStateChangedEventArgs) Handles WebBrowser1.LoadingStateChanged
        If Me.InvokeRequired Then
            ' Invoke is synchronous, so the labels are updated before the status check below.
            Me.Invoke(Sub() AdjustVisible(e.IsLoading))
        Else
            AdjustVisible(e.IsLoading)
        End If

        If Not e.IsLoading Then
            Try
                Dim mainFrameNavigationEntry As NavigationEntry = Await Me.WebBrowser1.GetVisibleNavigationEntryAsync()
                ' Any other status, including other 2xx codes, counts as an error, and no event is
                ' raised.
                If mainFrameNavigationEntry.HttpStatusCode <> 200 Then
                    Me.ShowError(strings.RES_ERROR + " " + mainFrameNavigationEntry.HttpStatusCode.ToString())
                Else
                    Dim text As String = Await Me.WebBrowser1.GetSourceAsync()
                    Dim document As New HtmlAgilityPack.HtmlDocument()
                    document.LoadHtml(text)
                    RaiseEvent DocumentCompleted(Me, New DocumentCompletedEventArgs(document))
                End If
            Catch ex As Exception
                ' In an Async Sub no caller can catch exceptions, so failures while fetching or
                ' parsing the source are reported here instead.
                Me.ShowError(strings.RES_ERROR + " " + ex.Message)
            End Try
        End If
    End Sub
End Class
