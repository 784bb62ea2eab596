' A drop-down editor for meta tag text, hosted through IWindowsFormsEditorService. The caller sets
' m_service and EditText and shows the control. OK or Cancel then sets DialogResult and closes the
' drop-down, and the caller reads EditText. The generator button opens a modal form whose text
' replaces the box content.
Imports System.Windows.Forms.Design
Public Class UCMetatagsEditor

    ''' <summary>
    ''' Must be set before OK or Cancel is clicked, since both call CloseDropDown on it.
    ''' </summary>
    Public m_service As IWindowsFormsEditorService

    ''' <summary>
    ''' InitializeComponent must run first, so that the controls exist when LMInitControls walks
    ''' them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '-- Init all controls
        VBHelpers.LMInitControls(Controls)

    End Sub

    Public Property EditText() As String
        Get
            Return Txt.Text
        End Get
        Set(ByVal Value As String)
            Txt.Text = Value
        End Set
    End Property

    Public Property TxtBackColor() As Color
        Get
            Return Txt.BackColor
        End Get
        Set(ByVal Value As Color)
            Txt.BackColor = Value
        End Set
    End Property

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' The result is set before the drop-down closes, so it is in place when the caller checks
        ' it.
        Me.DialogResult = DialogResult.OK
        m_service.CloseDropDown()
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
        m_service.CloseDropDown()
    End Sub

    Private Sub ButMetaGenerator_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButMetaGenerator.Click
        Dim Metagenerator As New FormMetaGenerator
        Metagenerator.ShowDialog()
        ' If the generator is not confirmed, the text stays unchanged; the form is disposed either
        ' way.
        If Metagenerator.blnOkPressed = True Then
            Txt.Text = Metagenerator.generatedtexte
        End If
        Metagenerator.Dispose()
    End Sub
End Class
