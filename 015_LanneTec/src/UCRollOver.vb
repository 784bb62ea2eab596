' Checklist drop-down for picking rollover objects. Init stores the editor service, fills
' lbRollOver with each object name the kernel reports, along with its Info text and symbol number,
' and then checks the names already selected. ButOk and ButCancel set DialogResult and close the
' drop-down through m_service, so Init must run before either button is clicked.
Imports System.Windows.Forms.Design
Imports LMHypKernelWrp11

Public Class UCRollOver

  Public m_service As IWindowsFormsEditorService

  Public Sub New()
    InitializeComponent()
    VBHelpers.LMInitControls(Me.Controls)
  End Sub

  Public Function Init(ByVal service As IWindowsFormsEditorService, ByVal kernel As CLMKernel, ByVal ListSelectedNames() As String) As System.Object
    Dim list As New ListBox
    Dim Script As New LMScriptParserPrj11.CLMScriptParser10

    m_service = service
    Init = Nothing

    ' Récupérer tous les rollover de l'app
    Dim objCount As Integer
    Dim sListeAllRollOver() As String
    Dim iListLevel() As Integer
    Dim iListType() As Integer
    Dim iListSymbNumber() As Integer
    With Me.lbRollOver
      ' The size asked of the kernel is two pixels smaller than the list item height.
      kernel.GetListObjectNameFull(sListeAllRollOver, iListLevel, iListType, iListSymbNumber, .ItemHeight - 2, .ItemHeight - 2)
      If Not sListeAllRollOver Is Nothing Then
        .BeginUpdate()
        ' Entries are read from index 1 up to the upper bound and never from index 0. They are
        ' added in reverse order, so the last kernel name becomes list row 0.
        For objCount = UBound(sListeAllRollOver) To 1 Step -1 'nb objet
          Dim ZeRolloverObj As CLMObject
          Dim ZeRolloverInfo As String = ""
          kernel.GetObjectFromName(sListeAllRollOver(objCount), ZeRolloverObj)
          If Not ZeRolloverObj Is Nothing Then
            ZeRolloverInfo = ZeRolloverObj.Info
          End If
          .Add(sListeAllRollOver(objCount), ZeRolloverInfo, , iListSymbNumber(objCount))
        Next
        'cocher ceux definits 
        If Not ListSelectedNames Is Nothing Then
          For count = 0 To UBound(ListSelectedNames)
            Dim iobjCount As Integer
            Dim iNb As Integer = UBound(sListeAllRollOver)
            For iobjCount = 1 To iNb
              If ListSelectedNames(count) = sListeAllRollOver(iobjCount) Then
                ' The row index mirrors the reverse fill: with an upper bound of 5, kernel index 5
                ' is row 0 and index 1 is row 4.
                .SetItemChecked(UBound(sListeAllRollOver) - iobjCount, True)
              End If
            Next
          Next
        End If
        Me.lbRollOver.EndUpdate()
      End If
    End With

  End Function

  Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
    Me.DialogResult = Windows.Forms.DialogResult.OK
    m_service.CloseDropDown()
  End Sub

  Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
    Me.DialogResult = Windows.Forms.DialogResult.Cancel
    m_service.CloseDropDown()
  End Sub

End Class
