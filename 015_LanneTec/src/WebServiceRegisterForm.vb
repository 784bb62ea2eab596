' Shows the account registration web page inside the form. The constructor stores the serial
' number and activation key, and InitWebBrowser then adds a docked WebBrowser and navigates it to
' the register address. That address gets the serial and key as parameters through the manager,
' has its locale injected, and is resolved through WebRequestHelper before navigation. The closing
' and load handlers do nothing.
Imports Microsoft.Win32
Imports CefSharp

Public Partial Class WebServiceRegisterForm
    Inherits Form
    Protected webServicesManager As WebServicesManager
    Protected serialNumber As String
    Protected activationKey As String
    Protected WebBrowser As System.Windows.Forms.WebBrowser

    Public Sub New(ByRef webServicesManager As WebServicesManager, serialNumber As String, activationKey As String)
        ' This call is required by the designer.
        Me.InitializeComponent()

        Me.serialNumber = serialNumber
        Me.activationKey = activationKey

        Me.webServicesManager = webServicesManager
        If Me.webServicesManager.GetIsMobile Then
            Dim dllFolder = New System.IO.FileInfo(Application.ExecutablePath)
            Me.Icon = New System.Drawing.Icon(dllFolder.Directory.FullName + "\mobile.ico")
        End If

        ' This is a shared property, so it switches off cross-thread checks for every control in
        ' the process, not only this form.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        InitWebBrowser()
    End Sub

    Private Sub WebBrowser_Closed(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

    Private Sub WebServiceRegisterForm_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub InitWebBrowser()
        Me.WebBrowser = New System.Windows.Forms.WebBrowser
        Me.WebBrowser.Dock = DockStyle.Fill
        Me.WebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.WebBrowser.Name = "WebBrowser"
        Me.WebBrowser.TabIndex = 0
        Me.Controls.Add(Me.WebBrowser)
        Dim registerUrl As String = "https://webservices.vendor.example/register/webcreator"
        ' Only the serial number is tested; the activation key is appended alongside it even when
        ' empty.
        If Me.serialNumber <> "" Then
            registerUrl = Me.webServicesManager.AddParameterToUrl(registerUrl, "serialNumber", Me.serialNumber)
            registerUrl = Me.webServicesManager.AddParameterToUrl(registerUrl, "activationKey", Me.activationKey)
        End If

        ' The locale is injected after the parameters are added, so it applies to the complete
        ' address.
        registerUrl = webServicesManager.InjectLocale(registerUrl)
        Me.WebBrowser.Navigate(WebRequestHelper.ResolveUrl(registerUrl))
    End Sub

End Class
