' A drop-down editor panel whose embedded UcEventAction21 does the editing; Init must run first,
' forwarding the object, subset and event name/description lists to it and storing the editor
' service. OK notifies UcEventAction21 then closes the drop-down, Cancel only closes it;
' SaveToObject writes back through UcEventAction21.
Imports System.Windows.Forms.Design
Public Class UCEventAction
    ''' <summary>
    ''' Assigned only in Init, so Init must precede any button click.
    ''' </summary>
    Public m_service As IWindowsFormsEditorService
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        LMInitControls(Controls)
    End Sub
    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
        UcEventAction21.NotifyOK()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        m_service.CloseDropDown()
    End Sub
    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        m_service.CloseDropDown()
    End Sub


    Public Function Init(ByVal service As IWindowsFormsEditorService, ByVal _object As Object, ByVal _subset As String, ByVal _ListEventsName() As String, ByVal _ListEventsDescription() As String) As Object
        Me.UcEventAction21.Init(_object, _subset, _ListEventsName, _ListEventsDescription)

        m_service = service
        ' Always returns Nothing.
        Return Nothing
    End Function

    Public Sub SaveToObject()
        UcEventAction21.SaveToObject()
    End Sub
End Class
