' Asks for a new template name and, on OK, adds it to the caller's combo box and selects it there,
' so the caller reads the result from the combo it passed in. The Enter and Escape keys go through
' the same handlers as the OK and Cancel buttons.
Option Explicit On
Imports LanneTec.VBHelpers
Public Class FormTemplate

    ''' <summary>
    ''' The combo box belongs to the caller; this form only adds one entry to it and selects that
    ''' entry.
    ''' </summary>
    Private m_combo As ComboBox
    Public lang As String
    Public slang As String

    Private ResMan As New System.Resources.ResourceManager("LMWebCreatorMenuRes11.strings", Me.GetType().Assembly)
    Private m_kernel As LMHypKernelWrp11.CLMKernel

    Public Sub New(ByRef combo As ComboBox, ByVal lng As String, ByVal slng As String, ByVal kern As LMHypKernelWrp11.CLMKernel)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        m_combo = combo
        lang = lng
        slang = slng
        m_kernel = kern

        ' LMInitControls works on the controls that InitializeComponent creates, so it must come
        ' after that call.
        LMInitControls(Controls)

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    End Sub

    Private Sub ButOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButOk.Click

        Dim i As Integer
        ' Checks run in order: empty name, a name the kernel rejects, then a duplicate. The first
        ' failure shows a message and leaves the dialog open because DialogResult is not set.
        If txtTemplateName.Text = "" Then
            MsgBox(ResMan.GetString("RES_TEMPLATE_NAME_EMPTY"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        If New LanneTec.VBHelpers().IsObjectNameValid(m_kernel, txtTemplateName.Text) = False Then
            MsgBox(ResMan.GetString("RES_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        For i = 0 To m_combo.Items.Count - 1
            ' The comparison ignores case, so "Blue" is rejected when "BLUE" already exists.
            If UCase(txtTemplateName.Text) = UCase(m_combo.Items(i)) Then
                MsgBox(ResMan.GetString("RES_TEMPLATE_ALREADY_EXISTS"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                Exit Sub
            End If
        Next

        m_combo.Items.Add(txtTemplateName.Text)

        ' The last item is the one just added.
        m_combo.SelectedItem = m_combo.Items(m_combo.Items.Count - 1)

        DialogResult = DialogResult.OK
    End Sub

    Private Sub ButCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Escape cancels and Enter runs the OK checks after moving focus to the OK button;
        ' returning True stops default key handling, and other keys go to the base class.
        If keyData = System.Windows.Forms.Keys.Escape Then
            ButCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = System.Windows.Forms.Keys.Enter Then
            ButOk.Focus()
            ButOk_Click(Nothing, Nothing)
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)

    End Function

End Class
