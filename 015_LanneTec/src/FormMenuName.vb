''' <summary>
''' Asks for a new menu file name in the project folder. OK closes the dialog only when the name
''' is non-empty and no such file exists.
''' </summary>
Public Class FormMenuName

    Private ResMan As System.Resources.ResourceManager
    Private m_pagePath As String

    Public Sub New(ByVal pagePath As String)
        MyBase.New()
        ResMan = New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
        InitializeComponent()
        m_pagePath = pagePath
        ' Filename appends the typed name directly, so the folder needs its trailing separator.
        If Not m_pagePath.EndsWith("\") AndAlso Not m_pagePath.EndsWith(IO.Path.DirectorySeparatorChar) Then m_pagePath &= "\"
        Label2.Text = ResMan.GetString("RES_MENU_NAME")
        VBHelpers.LMInitControls(Me.Controls)
    End Sub

    Public ReadOnly Property Filename() As String
        Get
            ' "Top" gives "<folder>\Top.MNU"; "top.mnu" is kept as typed.
            Dim fn As String = m_pagePath & txtMenuName.Text
            If Not fn.ToUpper.EndsWith(".MNU") Then fn = fn & ".MNU"
            Return fn
        End Get
    End Property

    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
        If txtMenuName.Text = "" Then
            MsgBox(ResMan.GetString("RES_MENU_NAME_EMPTY"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        If New System.IO.FileInfo(Filename).Exists Then
            MsgBox(ResMan.GetString("RES_MENU_ALREADY_EXISTS"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        ' Set only here, so after an error message the dialog stays open.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = System.Windows.Forms.Keys.Escape Then
            Me.ButCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = System.Windows.Forms.Keys.Enter Then
            Me.ButOk.Focus()
            Me.ButOk_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function
End Class
