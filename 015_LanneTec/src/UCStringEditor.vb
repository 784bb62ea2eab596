Imports System.Windows.Forms.Design

Public Class UCStringEditor
  ''' <summary>
  ''' The caller must set this before showing the form, since both buttons close through it.
  ''' </summary>
  Public m_service As IWindowsFormsEditorService

  Public Sub New()
    InitializeComponent()
    ' Runs after InitializeComponent so the designer-created controls already exist in Me.Controls
    ' when the helper walks them.
    VBHelpers.LMInitControls(Me.Controls)
  End Sub

  ''' <summary>
  ''' Reads and writes the text box directly, so the value is whatever is currently typed, including
  ''' unconfirmed edits.
  ''' </summary>
  Public Property EditText() As String
    Get
      Return Me.Txt.Text
    End Get
    Set(ByVal Value As String)
      Me.Txt.Text = Value
    End Set
  End Property

  Public Property TxtBackColor() As Color
    Get
      Return Me.Txt.BackColor
    End Get
    Set(ByVal Value As Color)
      Me.Txt.BackColor = Value
    End Set
  End Property

  Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
    ' DialogResult is set before closing the drop-down so the caller can read OK once the editor
    ' service returns.
    Me.DialogResult = Windows.Forms.DialogResult.OK
    m_service.CloseDropDown()
  End Sub

  Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    m_service.CloseDropDown()
  End Sub

End Class
