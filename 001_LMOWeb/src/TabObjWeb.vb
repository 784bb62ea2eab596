''' <summary>
''' Keeps this tab's code text box and cookie checkbox in step with an OBJOWeb's code and cookie
''' flag. The constructor stores the object, gets its kernel and application language, and
''' translates the controls. Init fills the controls once, and Reset clears that guard so a new
''' object gets loaded. Edits are written back when the text box loses focus, Return is pressed, or
''' the checkbox changes, and only when the value differs, after an undo entry is pushed.
''' </summary>
Public Class TabObjWeb
    Public m_objwrp As LMHypKernelWrp11.CLMObject
    Public m_objweb As OBJOWeb
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    Public lang, slang As String

    Private m_blnInitDone As Boolean = False


    Public Sub New(ByVal objmanage As OBJOWeb, ByVal obj As LMHypKernelWrp11.CLMObject)

        ' almacenamos el objeto LM y construimos un objecto de acceso al paquete según la base de datos local
        m_objweb = objmanage
        m_objwrp = obj
        m_objwrp.GetKernel(m_kernel)

        Dim strlang As String
        m_kernel.GetAppliactionLanguage(strlang)
        ' A hyphen is required because words(1) is read: "es-ES" gives lang "es" and slang "ES".
        Dim words() As String = Split(strlang, "-")
        lang = words(0)
        slang = words(1)

        InitializeComponent()

        ' traducimos
        Dim font As Drawing.Font
        ' The code box's font is saved and restored so it keeps its designer font whatever
        ' LMInitControls does.
        font = TextCode.Font
        LanneTec.VBHelpers.LMInitControls(Me.Controls)
        TextCode.Font = font
    End Sub


    Public Sub Init()

        If m_blnInitDone Then Exit Sub

        ' llenado de la pestaña
        FillObjWebTab()

        m_blnInitDone = True
    End Sub


    Public Sub Reset(ByVal objmanage As OBJOWeb, ByVal obj As LMHypKernelWrp11.CLMObject)

        ' almacenamos el objeto LM y construimos un objecto de acceso al paquete según la base de datos local
        m_blnInitDone = False
        m_objweb = objmanage
        m_objwrp = obj

        Init()
    End Sub


    Private Sub FillObjWebTab()

        TextCode.Text = m_objweb.m_code
        chkRequireCookies.Checked = m_objweb.m_requireCookies
    End Sub


    Private Sub ButClear_Click(sender As System.Object, e As System.EventArgs) Handles ButClear.Click

        TextCode.ResetText()
        ' Clearing alone changes only the control; the LostFocus handler commits the empty text
        ' with an undo entry.
        TextCode_LostFocus(Nothing, Nothing)
    End Sub

    Private Sub TextCode_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles TextCode.PreviewKeyDown
        Select Case e.KeyCode
            Case Keys.Return
                TextCode_LostFocus(Nothing, Nothing)
            Case Keys.A
                If e.Control Then TextCode.SelectAll()
        End Select
    End Sub

    Private Sub TextCode_LostFocus(sender As System.Object, e As System.EventArgs) Handles TextCode.LostFocus

        Try
            ' A second Return with unchanged text exits here, so no duplicate undo entry is
            ' pushed.
            If m_objweb.m_code = TextCode.Text Then Exit Sub

            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_objweb.m_code = TextCode.Text
        Catch

        End Try
    End Sub

    Private Sub chkRequireCookies_CheckedChanged(sender As Object, e As EventArgs) Handles chkRequireCookies.CheckedChanged
        Try
            ' FillObjWebTab setting Checked also raises this event, but the values then match, so
            ' no undo entry results.
            If m_objweb.m_requireCookies = chkRequireCookies.Checked Then Exit Sub

            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_objweb.m_requireCookies = chkRequireCookies.Checked

        Catch

        End Try
    End Sub

    Private Sub LnkCokiesHelp_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkCookiesHelp.LinkClicked
        ' Mono 6 no longer hands a URL to the desktop's opener itself; xdg-open does it there.
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start("xdg-open", BelreRio.links.CookieHelp)
        Else
            Process.Start(BelreRio.links.CookieHelp)
        End If
    End Sub
End Class
