' Shows a login dialog for a web service account. It posts the typed email and password to an
' authenticate endpoint; on success it stores the returned token and the email in the shared
' WebServicesManager and closes with DialogResult.OK. Whether the manager reports IsConnected
' decides if the form shows login or logout controls, and UpdateControls refreshes that on load
' and after logout. A forgot-password mode hides the login fields and shows a reset link, and
' either opening that link or pressing the return button restores the login layout.
Imports System.Resources
Public Class WebServiceLoginForm
    Inherits Form
    ''' <summary>
    ''' Strings are looked up in the assembly's "LanneTec.strings" resources, not in
    ''' the form's own resx.
    ''' </summary>
    Private m_ResMan As New ResourceManager("LanneTec.strings", Me.GetType.Assembly)
    Protected webServicesManager As WebServicesManager
    Private accessToken As String

    ''' <summary>
    ''' The token field starts with whatever token the manager already holds, so GetAccessToken
    ''' returns it even if the user never logs in here; the email box is likewise prefilled from the
    ''' manager.
    ''' </summary>
    Public Sub New(ByRef webServicesManager As WebServicesManager)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        Me.webServicesManager = webServicesManager
        If Me.webServicesManager.GetIsMobile Then
            Dim dllFolder = New System.IO.FileInfo(Application.ExecutablePath)
            Me.Icon = New System.Drawing.Icon(dllFolder.Directory.FullName + "\mobile.ico")
        End If
        accessToken = Me.webServicesManager.getAccessToken()
        EmailTextBox.Text = Me.webServicesManager.getEmail()
    End Sub
    Public Function GetAccessToken() As String
        Return accessToken
    End Function
    Public Function GetEmail() As String
        ' Reads the text box live rather than the manager's stored email, so it reflects what the
        ' user typed.
        Return EmailTextBox.Text
    End Function

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        ' Runs after the base Load handling, so the layout matches the manager's connection state
        ' before the form is shown.
        UpdateControls()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoginButton.Click
        feedbackLabel.Text = ""

        Dim parameters As New Dictionary(Of String, Object) From {
            {"email", Me.EmailTextBox.Text},
            {"password", Me.PasswordTextBox.Text}
        }

        Try
            ' The reply is read as a flat string-to-string dictionary; a missing "success",
            ' "accessToken" or "message" key raises KeyNotFoundException, which the Catch below
            ' turns into feedback text.
            Dim response As Dictionary(Of String, String) = Newtonsoft.Json.JsonConvert.
                DeserializeObject(Of Dictionary(Of String, String))(WebRequestHelper.PostRequest(webServicesManager.InjectLocale("https://webservices.vendor.example/api/account/authenticate"), parameters))

            If response Is Nothing Then
                ' A null result from deserialization is turned into an exception so it goes
                ' through the same Catch path as other failures.
                Throw New Exception()
            End If

            ' CBool on a string accepts "True"/"False" or numeric text, such as "1" giving True;
            ' any other text throws InvalidCastException, which is caught below.
            If CBool(response("success")) Then
                accessToken = response("accessToken")
                ' The token and email go into the shared manager before the dialog closes, so the
                ' caller sees them as soon as ShowDialog returns OK.
                webServicesManager.SetAccessToken(accessToken)
                webServicesManager.SetWebserviceEmail(Me.GetEmail())
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                feedbackLabel.ForeColor = Drawing.Color.Red
                feedbackLabel.Text = response("message")
            End If
        Catch ex As Exception
            ' Any failure here, whether network, parsing or a missing key, leaves the dialog open
            ' with the message shown in red.
            feedbackLabel.ForeColor = Drawing.Color.Red
            feedbackLabel.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Removing the token changes what IsConnected reports, so the following UpdateControls
    ''' switches the form back to the login layout.
    ''' </summary>
    Private Sub LogoutButton_Click(sender As Object, e As EventArgs) Handles LogoutButton.Click
        'Logout from web service
        webServicesManager.RemoveAccessToken()
        'Update Login Form
        UpdateControls()
    End Sub

    Private Sub UpdateControls()
        Dim IsConnected = webServicesManager.IsConnected()
        ' When connected, Logout is shown, both text boxes become read-only, and Login and
        ' forgot-password are hidden. When not connected, the reverse applies.
        LogoutButton.Visible = IsConnected
        LoginButton.Visible = Not LogoutButton.Visible
        EmailTextBox.ReadOnly = LogoutButton.Visible
        PasswordTextBox.ReadOnly = LogoutButton.Visible
        buttonForgetPassword.Visible = Not LogoutButton.Visible
        ' Links(0) must already exist. It is replaced by one link spanning the whole text, which
        ' is the locale-adjusted reset address, and LinkData carries that address for LinkClicked.
        LinkLabelReset.Links.Remove(LinkLabelReset.Links(0))
        LinkLabelReset.Text = webServicesManager.InjectLocale("https://webservices.vendor.example/resetting/request")
        LinkLabelReset.Links.Add(0, LinkLabelReset.Text.Length, LinkLabelReset.Text)
    End Sub

    Private Sub buttonForgetPassword_Click(sender As Object, e As EventArgs) Handles buttonForgetPassword.Click

        ' Switches to forgot-password mode by hiding the credential fields and showing the reset
        ' link and a return button.
        buttonForgetPassword.Visible = False
        LoginButton.Visible = False
        PasswordTextBox.Visible = False

        LabelForgot.Visible = True
        Label2.Visible = False
        LinkLabelReset.Visible = True
        ButtonReturn.Visible = True

        Label1.Visible = False
        EmailTextBox.Visible = False

    End Sub

    Private Sub LinkLabelReset_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabelReset.LinkClicked
        ' Opens the link's address through the shell's default handler, then restores the same
        ' login layout that ButtonReturn_Click sets.
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(e.Link.LinkData.ToString()))

        buttonForgetPassword.Visible = True
        LoginButton.Visible = True
        PasswordTextBox.Visible = True

        LabelForgot.Visible = False
        LinkLabelReset.Visible = False
        Label2.Visible = True
        ButtonReturn.Visible = False

        Label1.Visible = True
        EmailTextBox.Visible = True

    End Sub

    Private Sub ButtonReturn_Click(sender As Object, e As EventArgs) Handles ButtonReturn.Click

        buttonForgetPassword.Visible = True
        LoginButton.Visible = True
        PasswordTextBox.Visible = True

        LabelForgot.Visible = False
        LinkLabelReset.Visible = False
        Label2.Visible = True
        ButtonReturn.Visible = False

        Label1.Visible = True
        EmailTextBox.Visible = True

    End Sub

End Class
