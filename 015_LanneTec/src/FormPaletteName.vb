''' <summary>
''' A small dialog that asks for a new palette name and exposes the resulting file path. Filename
''' joins the directory prefix given to the constructor with the typed text and appends ".LMPAL"
''' unless the name already ends with it, compared case-insensitively. OK closes the dialog only
''' when the name is not empty and no file exists at that path. Escape and Enter go through the
''' Cancel and OK handlers. Error messages come from the "LanneTec.strings" resources.
''' </summary>
Public Class FormPaletteName

    Private ResMan As System.Resources.ResourceManager
    Private m_palettePath As String
    Public Sub New(ByVal palettePath As String)
        MyBase.New()
        ResMan = New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
        InitializeComponent()
        m_palettePath = palettePath
        LMInitControls(Me.Controls)
    End Sub

    Public ReadOnly Property Filename() As String
        Get
            ' No separator is inserted, so the prefix must end with one: "C:\pal\" and "blue" give
            ' "C:\pal\blue.LMPAL", while "blue.lmpal" is kept unchanged.
            Dim fn As String = m_palettePath & txtPaletteName.Text
            If Not fn.ToUpper.EndsWith(".LMPAL") Then fn = fn & ".LMPAL"
            Return fn
        End Get
    End Property

    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
        If txtPaletteName.Text = "" Then
            MsgBox(ResMan.GetString("RES_PALETTE_NAME_EMPTY"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        ' The check uses the name with its extension added, so typing "blue" or "blue.LMPAL" tests
        ' the same file.
        Dim wfileinfo As New System.IO.FileInfo(Filename)
        If wfileinfo.Exists Then
            MsgBox(ResMan.GetString("RES_PALETTE_ALREADY_EXISTS"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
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
    End Function 'ProcessDialogKey
End Class
