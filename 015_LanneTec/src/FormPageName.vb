''' <summary>
''' Dialog that asks for a new page file name inside a given folder. Filename joins the folder and
''' the typed text and adds the .pag extension when it is missing. OK refuses an empty name or an
''' existing file with a message from the string resources and leaves the dialog open. Enter runs
''' the same check and Escape cancels.
''' </summary>
Public Class FormPageName
    Private ResMan As New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

    Dim m_pagePath As String

    Public Sub New(ByVal pagePath As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_pagePath = pagePath
        ' A trailing backslash is ensured so that Filename can simply concatenate; for example,
        ' Pages and intro give Pages\intro.pag.
        If Not m_pagePath.EndsWith("\") Then m_pagePath &= "\"

        LMInitControls(Controls)

    End Sub


    Public ReadOnly Property Filename() As String
        Get
            Dim st As String
            st = m_pagePath & txtPageName.Text
            ' The extension check ignores case, so A.PAG is kept as typed while a becomes a.pag.
            If Not st.ToUpper.EndsWith(".PAG") Then
                st = st & ".pag"
            End If
            Return st
        End Get
    End Property

    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
        Dim fi As System.IO.FileInfo
        If txtPageName.Text = "" Then
            MsgBox(ResMan.GetString("RES_PAGE_NAME_EMPTY"), _
            MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        fi = New System.IO.FileInfo(Filename)
        ' Leaving through Exit Sub keeps DialogResult unset, so the form stays open for another
        ' name.
        If fi.Exists Then
            MsgBox(ResMan.GetString("RES_PAGE_ALREADY_EXISTS"), _
            MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub

        End If
        DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Intercept Escape key
        If keyData = Keys.Escape Then
            ButCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Enter Then
            ButOk.Focus()

            ButOk_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

End Class
