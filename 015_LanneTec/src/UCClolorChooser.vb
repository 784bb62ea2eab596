' Drop-down editor panel with up to two colour combos, each preset from a constructor string and
' hidden when that string is empty; OK and Cancel set a DialogResult and ask the editor service to
' close the drop-down.
Imports System.Windows.Forms.Design

Public Class UCClolorChooser


    ''' <summary>
    ''' Set from the constructor; both button handlers use it to close the drop-down.
    ''' </summary>
    Public m_service As IWindowsFormsEditorService

    Sub New(ByVal service As IWindowsFormsEditorService, ByVal color1 As String, ByVal color2 As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.m_service = service


        UcLibColorCombo1.Init(LMWebCreatorCommon.Context.AppCtx.Kernel)
        UcLibColorCombo1.Couleur = color1

        ' An empty string hides this combo rather than presetting it.
        If color1 = "" Then
            UcLibColorCombo1.Visible = False
        Else
            UcLibColorCombo1.Couleur = color1

        End If

        UcLibColorCombo2.Init(LMWebCreatorCommon.Context.AppCtx.Kernel)

        If color2 = "" Then
            UcLibColorCombo2.Visible = False
        Else
            UcLibColorCombo2.Couleur = color2
        End If

        LMInitControls(Me.Controls)


    End Sub

    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click


        ' The result is set before CloseDropDown, so it is already recorded when the drop-down
        ' closes.
        Me.DialogResult = DialogResult.OK
        m_service.CloseDropDown()

    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click

        Me.DialogResult = DialogResult.Cancel
        m_service.CloseDropDown()

    End Sub


End Class
