' Form shown as a drop-down inside a Windows Forms property editor; the OK and Cancel buttons
' record the result in DialogResult and close the drop-down through m_service.
Imports System.Windows.Forms

Public Class UCMsgSpeed
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Must be assigned by the code that opens this form before either button is clicked, because
    ''' both handlers call it.
    ''' </summary>
    Public m_service As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        LMInitControls(Controls)
    End Sub


    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        Me.DialogResult = DialogResult.OK
        m_service.CloseDropDown()
    End Sub


    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
        m_service.CloseDropDown()
    End Sub
End Class
