''' <summary>
''' Lets the user choose between signing in and registering, using the shared WebServicesManager.
''' Login opens WebServiceLoginForm modally; if that returns OK, this form also closes with OK,
''' otherwise it stays open. Register shows WebServiceRegisterForm with an empty serial number and
''' key, then closes this form whatever the outcome, without setting a DialogResult.
''' </summary>
Public Class WebServiceLoginOrRegisterForm
    Inherits Form

    Protected webServicesManager As WebServicesManager

    Public Sub New(ByRef webServicesManager As WebServicesManager)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        Me.webServicesManager = webServicesManager
        If Me.webServicesManager.GetIsMobile Then
            Dim dllFolder = New System.IO.FileInfo(Application.ExecutablePath)
            Me.Icon = New System.Drawing.Icon(dllFolder.Directory.FullName + "\mobile.ico")
        End If
    End Sub


    Private Sub ConnexionButton_Click(sender As Object, e As EventArgs) Handles ConnexionButton.Click
        Dim f As New WebServiceLoginForm(webServicesManager)
        If f.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
        f.Dispose()
    End Sub

    Private Sub RegisterButton_Click(sender As Object, e As EventArgs) Handles RegisterButton.Click
        Dim registerResult As Integer
        Using registerForm As New WebServiceRegisterForm(webServicesManager, "", "")
            registerResult = registerForm.ShowDialog()
        End Using
        Me.Close()
    End Sub
End Class
