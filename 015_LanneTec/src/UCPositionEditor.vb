' Drop-down editor for an integer position, shown through the editor service in m_service, which
' the caller must set first. The first PositionChanged from TextPos sets OK and closes the
' drop-down, and Escape on either control sets Cancel and closes it.
Imports System.Windows.Forms.Design

Public Class UCPositionEditor
  Public m_service As IWindowsFormsEditorService

#Region "LMTextPos.PositionChanged"
  Private Sub lmTextPosRaised_PositionChanged() Handles TextPos.PositionChanged
    Me.DialogResult = Windows.Forms.DialogResult.OK
    m_service.CloseDropDown()
  End Sub

#End Region

  Public Property Position() As Integer
    Get
      Return Me.TextPos.Position
    End Get
    Set(ByVal Value As Integer)
      Me.TextPos.Position = Value
    End Set
  End Property

  Private Sub UCPositionEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    If e.KeyCode = System.Windows.Forms.Keys.Escape Then
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
      m_service.CloseDropDown()
    End If
  End Sub

  Private Sub TextPos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextPos.KeyDown
    ' Forwards TextPos keystrokes so Escape works the same whether focus is on the inner control
    ' or on the editor.
    UCPositionEditor_KeyDown(sender, e)
  End Sub
End Class
