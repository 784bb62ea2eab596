' A dialog for choosing a mask source, either an image file or a constant grey value from 0 to
' 255, with radio buttons that enable one input panel at a time. Init must be called with the
' kernel before the form is shown, because it passes the kernel to the file opener and the colour
' combo. The caller reads the choice through Source, which holds a file path or "Value:" plus the
' number, and the setter of Source takes the same form to fill the controls.
Imports System.Windows.Forms

Public Class FormLinkMask
    Inherits System.Windows.Forms.Form

    Dim OpenFile As New ClassOpenFile
    Dim m_kernel As LMHypKernelWrp11.CLMKernel
    Private ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)


    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez tout code d'initialisation après l'appel InitializeComponent().

    End Sub

    ''' <summary>
    ''' Hands the same kernel to the file opener, this form and the colour combo.
    ''' </summary>
    Public Sub Init(ByVal kern As LMHypKernelWrp11.CLMKernel)
        OpenFile.m_kernel = kern
        m_kernel = kern
        UcLibColorCombo1.Init(kern)
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' Image mode needs a path. Grey mode needs text that converts to a number from 0 to 255.
        If radImage.Checked And txtSource.Text = "" Then
            MsgBox(ResMan.GetString("RES_MUST_SELECT_MASK_FILE"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        ElseIf radGreyValue.Checked AndAlso (GreyValue < 0 Or GreyValue > 255 Or txtGreyValue.Text = "") Then
            MsgBox(ResMan.GetString("RES_BAD_GREY_VALUE"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        ' Hiding rather than closing keeps the form and its controls, so the caller can still read
        ' Source after the dialog returns.
        Hide()
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Hide()
    End Sub

    Private Sub butOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOpen.Click
        Dim file As String
        Try
            ' Any exception from the picker is swallowed. The text box changes only when the
            ' returned path exists, so a cancelled pick leaves the old path.
            file = OpenFile.GetImageFile(Me, txtSource.Text, True)
            If IO.File.Exists(file) Then
                txtSource.Text = file
            End If
        Catch
        End Try
    End Sub

    Private Sub radImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radImage.CheckedChanged
        panImage.Enabled = radImage.Checked
    End Sub

    Private Sub radGreyValue_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radGreyValue.CheckedChanged
        panGreyValue.Enabled = radGreyValue.Checked
    End Sub

    Public ReadOnly Property GreyValue() As Integer
        Get
            Dim val As Integer = 0
            Try
                ' Text that fails conversion, including a value too large for Integer, reads as -1,
                ' so the range check rejects it.
                val = CInt(txtGreyValue.Text)
            Catch
                val = -1
            End Try
            Return val
        End Get
    End Property

    Public Property Source() As String
        Get
            If radImage.Checked Then
                Return txtSource.Text
            Else
                ' For example, grey text "128" gives "Value:128", and text that does not convert
                ' gives "Value:-1".
                Return "Value:" & GreyValue
            End If
        End Get
        Set(ByVal Value As String)
            If Value.StartsWith("Value:") Then
                radGreyValue.Checked = True
                ' Mid is 1-based, so starting at 7 skips the six characters of "Value:". For
                ' example, "Value:128" fills in "128".
                txtGreyValue.Text = Mid(Value, 7)
            Else
                radImage.Checked = True
                txtSource.Text = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Escape and Enter always act as Cancel and OK, even when a text box has focus. The handlers
    ''' are called with Nothing as sender and event arguments.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Escape
                butCancel_Click(Nothing, Nothing)
                Return True
            Case Keys.Enter
                butOK_Click(Nothing, Nothing)
                Return True
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function


End Class
