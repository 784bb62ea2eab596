Imports System.ComponentModel
Imports CefSharp
Imports CefSharp.Handler
Imports System.Web
Imports LitJson
Imports System.Net
Imports System.Threading.Tasks


''' <summary>
''' Hosts an embedded Chromium browser that opens a web template editor, gives the page's script a
''' bridge object named "app", and downloads and extracts the template the page asks for. On load
''' the form builds the editor address, installs a load-error handler and registers the bridge. The
''' loading-state handler toggles the progress panel and the browser, and reports non-200 responses
''' through ShowError. When page script calls app.Generate with JSON, the call is moved to the UI
''' thread, the download starts, progress callbacks fill the bar, and Finish closes the form with
''' OK. Closing clears cookies and browser storage, and any result other than OK deletes the
''' destination folder.
''' </summary>
Public Class FormTemplateCreator
    ''' <summary>
    ''' Folder the download is extracted into; FormClosing deletes it recursively unless
    ''' DialogResult is OK.
    ''' </summary>
    Public dest As String = "CHANGEME"
    Public model As String = ""
    ''' <summary>
    ''' GetPageLink reads the application language through kern, so it must be set before the form
    ''' loads.
    ''' </summary>
    <CLSCompliant(False)>
    Public kern As LMHypKernelWrp11.CLMKernel
    Dim m_ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)



    ''' <summary>
    ''' Registered as the script object "app"; page JavaScript can call its public methods once
    ''' CefSharp.BindObjectAsync('app') has run.
    ''' </summary>
    Public Class AppBridge
        Private ReadOnly form As FormTemplateCreator

        Public Sub New(form As FormTemplateCreator)
            Me.form = form
        End Sub


        Public Function dest() As String
            Return "test Func"
        End Function

        ''' <summary>
        ''' Called on a CefSharp thread, so Invoke runs form.Generate on the UI thread and waits for
        ''' it. Returns False when there is no form or Invoke throws, otherwise True.
        ''' </summary>
        Public Function Generate(json As String) As Boolean
            Try

                If form IsNot Nothing Then

                    form.Invoke(New Action(Of String)(AddressOf form.Generate), json)
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

    ''' <summary>
    ''' Raised on a browser thread, so visibility changes are marshalled before anything else runs.
    ''' </summary>
    Private Async Sub WebBrowser1_LoadingStateChanged(ByVal sender As Object, ByVal e As CefSharp.LoadingStateChangedEventArgs) Handles TCBrowser.LoadingStateChanged
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub()
                                     AdjustVisible(e.IsLoading)

                                 End Sub))
        Else
            AdjustVisible(e.IsLoading)
        End If

        ' Only the transition to a finished load goes on to bind the bridge and check the status.
        If e.IsLoading Then Return

        ' Just example how load javascript object;
        TCBrowser.ExecuteScriptAsyncWhenPageLoaded("(function() {CefSharp.BindObjectAsync('app');})();", True)
        Dim response = Await Me.TCBrowser.GetVisibleNavigationEntryAsync()
        ' A status of 0 is accepted as well as 200; a 404, for example, shows RES_ERROR followed
        ' by " 404".
        If response.HttpStatusCode <> 200 AndAlso response.HttpStatusCode <> 0 Then
            If Me.InvokeRequired Then
                Me.Invoke(New Action(Sub()
                                         ShowError(strings.RES_ERROR + " " + response.HttpStatusCode.ToString)
                                     End Sub))
            Else
                Me.ShowError(strings.RES_ERROR + " " + response.HttpStatusCode.ToString)
            End If


        End If


    End Sub

    ''' <summary>
    ''' Reports failed navigations by their error code, marshalled onto the form's UI thread.
    ''' </summary>
    Private Class CustomLoadHandler
        Inherits LoadHandler
        Private ReadOnly Form As FormTemplateCreator
        Public Sub New(ownerForm As FormTemplateCreator)
            Me.Form = ownerForm
        End Sub

        Protected Overrides Sub OnLoadError(chromiumWebBrowser As CefSharp.IWebBrowser, loadErrorArgs As CefSharp.LoadErrorEventArgs)
            If Form.InvokeRequired Then
                Form.Invoke(New Action(Sub()
                                           Form.ShowError(strings.RES_ERROR + " " + loadErrorArgs.ErrorCode.ToString)
                                       End Sub))
            Else
                Form.ShowError(strings.RES_ERROR + " " + loadErrorArgs.ErrorCode.ToString)
            End If

        End Sub
    End Class

    ''' <summary>
    ''' Appends rather than replaces, so several errors pile up. Because AdjustVisible shows the
    ''' browser only while lblError.Text is empty, the browser stays hidden until the next load
    ''' starts and clears the text.
    ''' </summary>
    Private Sub ShowError(message As String)
        lblError.Text = (lblError.Text + " " + message).Trim
        lblError.Visible = True
        TCBrowser.Visible = False
    End Sub

    ''' <summary>
    ''' Loading shows the progress panel, hides the browser and clears any error. A finished load
    ''' hides the panel and shows the browser only if no error was recorded.
    ''' </summary>
    Private Sub AdjustVisible(loading As Boolean)
        progressPanel.Visible = loading
        TCBrowser.Visible = Not loading AndAlso lblError.Text = ""
        If loading Then
            lblError.Visible = False
            lblError.Text = ""
        End If

    End Sub

    Private Sub TCBrowser_ConsoleMessage(sender As Object, e As CefSharp.ConsoleMessageEventArgs) Handles TCBrowser.ConsoleMessage


    End Sub

    Private Function GetPageLink() As String
        Dim lang As String = ""
        kern.GetAppliactionLanguage(lang)
        Dim url As String = "https://templates.example/"
        If lang.Contains("-") Then
            lang = lang.Split("-"c)(0)
        End If
        url += lang
        url += "/Template/Edit/67/"
        If LMWebCreatorCommon.Context.CoreCtx.LicenseIsValid Then
            Dim serial As String = LMWebCreatorCommon.Context.CoreCtx.SerialNumber
            url = url & "?serial=" & serial
        Else
            url += "?demo"
        End If
        url = url & "&vers=" & Reflection.Assembly.GetEntryAssembly().GetName().Version.ToString()
        Return url
    End Function

    Private Sub FormTemplateCreator_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The load handler is set before navigation starts, so an early load error still reaches
        ' ShowError.
        Me.TCBrowser.LoadHandler = New CustomLoadHandler(Me)
        Me.TCBrowser.LoadUrl(WebRequestHelper.ResolveUrl(GetPageLink))
        TCBrowser.JavascriptObjectRepository.Register("app", New AppBridge(Me), isAsync:=False, options:=New BindingOptions())

        WebPageLoading()




    End Sub


    ''' <summary>
    ''' Marquee style is used because the page load reports no percentage. The panel is centred
    ''' using the form's outer size.
    ''' </summary>
    Public Sub WebPageLoading()
        WindowState = FormWindowState.Maximized
        Me.ProgressBar1.Style = ProgressBarStyle.Marquee
        Me.Label1.Text = m_ResMan.GetString("RES_REACHING_TEMPLATECREATOR")

        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Value = 0
        Me.ProgressBar1.Maximum = 100
        Me.progressPanel.Visible = True
        Me.Label1.Visible = True
        Me.progressPanel.Left = (Me.Size.Width / 2) - (Me.progressPanel.Size.Width / 2)
        Me.progressPanel.Top = (Me.Size.Height / 2) - (Me.progressPanel.Size.Height / 2)


    End Sub

    Public Sub WebPageLoaded()
        progressPanel.Visible = False
        Label1.Visible = False
    End Sub

    Private Delegate Sub updateProgressBarDelegate(progress As Integer)
    Public Sub Generate(json As String)
        Try
            Dim Downloader As New WebDownloader


            Dim JsonObject As New JsonData
            Dim url As String
            url = CStr(JsonMapper.ToObject(json)("Download_url"))

            url = If(url.StartsWith("localhost"), "http://", "https://") & url

            ProgressBar1.Minimum = 0
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = 100
            ' Switches from the marquee to a continuous bar so the download percentages show.
            ProgressBar1.Style = ProgressBarStyle.Continuous
            Me.Label1.Visible = True
            Label1.Text = m_ResMan.GetString("RES_DOWNLOAD_IN_PROGRESS") ' "Download in progress ..."
            Me.progressPanel.Visible = True

            Me.progressPanel.Left = (Me.Size.Width / 2) - (Me.progressPanel.Size.Width / 2)
            Me.progressPanel.Top = (Me.Size.Height / 2) - (Me.progressPanel.Size.Height / 2)

            ' Finish is the completion action that closes the form with OK; the two callbacks
            ' receive progress and completion events.
            Downloader.DownloadAndExtractAsync(url, dest,
                                                    New Action(AddressOf Finish),
                                                    New Action(Of Object, Net.DownloadProgressChangedEventArgs)(AddressOf downloadUpdatedCallback),
                                                    New Action(Of Object, ComponentModel.AsyncCompletedEventArgs)(AddressOf downloadFinishedCallBack))

        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Close()
        End Try


    End Sub
    Private Sub downloadFinishedCallBack(sender As Object, e As ComponentModel.AsyncCompletedEventArgs)
        Try
            ProgressBar1.Value = 100
        Catch ex As Exception
            MsgBox(ex.Message)
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Progress may arrive off the UI thread, so the value is passed through Invoke. If that
    ''' throws, the bar is set to 100 the same way.
    ''' </summary>
    Private Sub downloadUpdatedCallback(sender As Object, e As Net.DownloadProgressChangedEventArgs)
        Try
            If Me.InvokeRequired Then
                Dim d As New updateProgressBarDelegate(AddressOf updateProgressBar)
                Me.Invoke(d, New Object() {e.ProgressPercentage})
            Else
                updateProgressBar(e.ProgressPercentage)
            End If
        Catch ex As Exception

            If Me.InvokeRequired Then
                Dim d As New updateProgressBarDelegate(AddressOf updateProgressBar)
                Me.Invoke(d, New Object() {100})
            Else
                updateProgressBar(100)
            End If

        End Try
    End Sub

    Private Sub updateProgressBar(progress As Integer)
        ProgressBar1.Value = progress
    End Sub


    Public Sub Cancel()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting OK before Close keeps FormClosing from deleting the extracted folder.
    ''' </summary>
    Public Sub Finish()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Wait blocks the UI thread until both DevTools calls finish, so storage and history are
    ''' cleared before the browser is disposed.
    ''' </summary>
    Private Sub FormTemplateCreator_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If Me.TCBrowser IsNot Nothing Then
            TCBrowser.GetCookieManager.DeleteCookies()

            'clean all caching
            Using devTools = TCBrowser.GetDevToolsClient()
                Task.Run(Async Function()
                             Await devTools.Storage.ClearDataForOriginAsync("*", "all")
                             Await devTools.Page.ResetNavigationHistoryAsync()
                         End Function).Wait()
            End Using

        End If

        ' Cancel, an error close or the window's close box all end here and remove the extracted
        ' folder.
        If DialogResult <> DialogResult.OK Then
            Me.DialogResult = DialogResult.Cancel
            If IO.Directory.Exists(dest) Then
                IO.Directory.Delete(dest, True)
            End If
        End If
    End Sub

End Class
