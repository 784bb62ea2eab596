Imports LMHypKernelWrp11
Imports LMHypPageWRP11

Public Class LMTabGeneral

    ''' <summary>
    ''' Combo item. ToString returns Text, so the combo displays it and matches it when Text is
    ''' assigned.
    ''' </summary>
    Private Class Node

        Public Text As String
        Public Value As Integer

        Public Sub New()
        End Sub

        Public Overrides Function ToString() As String
            Return Me.Text
        End Function
    End Class


    Private m_objet As CLMObject
    Private m_kernel As CLMKernel
    Private vbhelper As New VBHelpers             ' Objet contenant des méthodes de vérification
    Private m_blnInitDone As Boolean = False
    Private ListIDApp() As Integer                 ' Liste des Id d'apparition
    Private DrawEffectApp As Boolean ' effet d'apparition à dessiner
    ''' <summary>
    ''' Parallel to the next three arrays: entry i of each describes the same frame.
    ''' </summary>
    Public m_ListBorderPhysName() As String = Nothing ' Liste des noms physiques de cadres
    Public m_ListBorderLogicName() As String = Nothing ' Liste des noms logiques de cadres
    Public m_ListBorderExtention() As String = Nothing ' Liste des types de cadre
    Public m_ListBorderPath() As String = Nothing ' Liste des emplacements des fichiers bordures

    Public Event ObjetNameChanged(OldName As String, NewName As String)

    Private ResMan As New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

    Public Sub Refresh()
        'Do Nothing
    End Sub

    ''' <summary>
    ''' Reuses the delay labels for sound objects. FillControls never sets these texts, so this can
    ''' be called before or after Init.
    ''' </summary>
    Public Sub ModifyAspectForSound()
        lblApparitionDisparition.Text = ResMan.GetString("RES_EFF_SND_TITLE")
        lblApDelay.Text = ResMan.GetString("RES_EFF_SND_ACT")
        lblDispDelay.Text = ResMan.GetString("RES_EFF_SND_DEACT")
    End Sub

    ''' <summary>
    ''' SetKernel must be called first, because the name search, the border list and FillControls
    ''' all use m_kernel.
    ''' </summary>
    Public Sub [Init](obj As CLMObject, defObjNamePrefix As String)

        Dim i As Integer ' Index générique
        Dim compteur As Integer
        Dim fini
        Dim nommable As String = ""

        ' Filling the controls raises their change events. The handlers check this flag, so no
        ' undo entry is pushed and nothing is written back until FillControls has finished.
        m_blnInitDone = False

        PanelDelayEffect.Visible = Not obj.IsRoot 'If root page then object can't pass from visible to invisible
        chkDisplayAppear.Visible = Not obj.IsRoot 'If root page then object can't pass from visible to invisible
        txtName.Enabled = Not obj.IsRoot
        LabelInitialState.Visible = Not obj.IsRoot
        LmShadowLine4.Visible = Not obj.IsRoot

        PanelDelayEffect.Visible = Not obj.IsVirtual 'If view then no effect

        'enable / Disable disp by visibility
        chkDisplayAppear.Enabled = Not obj.IsVirtual 'If view then display is control by parent

        ' This assignment replaces the two above it, so the panel's final visibility depends only
        ' on SupportsApparition.
        PanelDelayEffect.Visible = obj.SupportsApparition
        LabelFrame.Visible = obj.SupportsFrame
        cboFrameBorder.Visible = obj.SupportsFrame
        lblAlternate.Visible = obj.SupportsAlternate
        txtAlternate.Visible = obj.SupportsAlternate

        If obj.SupportsAlternate Then
            Dim tp As CLMToolTip
            tp = New CLMToolTip
            obj.GetToolTip(tp)
            txtAlternate.Text = tp.Message
        End If

        ' passe l'objet en variable globale
        m_objet = obj

        ' Initialise les champs texte
        With obj

            If .objectname = "" Then

                compteur = 1
                fini = False

                ' Candidates are the prefix plus a counter, e.g. "Button1", "Button2". A candidate
                ' is accepted only if it is a valid name, not already used and not "Page". A prefix
                ' that gives no valid name leaves the object unnamed.
                Do While fini = False

                    nommable = defObjNamePrefix & compteur

                    If vbhelper.IsObjectNameValid(m_kernel, nommable) Then
                        If m_kernel.IsObjectNameExist(nommable) = False And nommable <> "Page" Then
                            fini = True
                        Else
                            compteur = compteur + 1
                        End If
                    Else
                        Exit Do
                    End If

                Loop
                If fini Then .objectname = nommable

            End If

        End With

        ' Reads the border frame list if not yet done
        If m_ListBorderPhysName Is Nothing Then

            ' The four arrays are filled together and share one index. They are loaded once per
            ' tab instance and reused by later Init calls.
            m_kernel.GetListBorderFrames(m_ListBorderPhysName, m_ListBorderLogicName, m_ListBorderPath, m_ListBorderExtention)

        End If


        ' Fill the fields
        FillControls()

        ' From here on, user edits in the controls are applied to the object and recorded for
        ' undo.
        m_blnInitDone = True

    End Sub

    Public Sub SetKernel(newKernel As CLMKernel)
        m_kernel = newKernel
    End Sub

    '------------------
    'Rempli les champs
    '------------------
    Private Sub FillControls()

        Dim i As Integer, j As Integer ' Index génériques

        Dim NewNode As Node

        If Not m_objet Is Nothing Then

            Dim ListApp() As String

            ' Affiche le nom de l'objet
            DrawEffectApp = False
            txtName.Text = m_objet.objectname

            ' Display the frame borders in the border combobox
            cboFrameBorder.Items.Clear()

            If m_ListBorderPhysName Is Nothing Then
                cboFrameBorder.Enabled = False
            Else
                For i = 0 To UBound(m_ListBorderLogicName)
                    NewNode = New Node

                    NewNode.Text = m_ListBorderLogicName(i)
                    ' Value is an index into the parallel border arrays, not an id.
                    NewNode.Value = i

                    cboFrameBorder.Items.Add(NewNode)
                    If m_objet.BorderFrame = m_ListBorderPhysName(i) Then
                        ' With a DropDownList, setting Text selects the item whose displayed text
                        ' matches. If the object's frame is not in the list, nothing is selected.
                        cboFrameBorder.Text = m_ListBorderLogicName(i)
                    End If
                Next
            End If

            ' Affiche les effets d'apparition
            Try
                ' A failure here is ignored. ListApp then stays Nothing and the effect list is
                ' disabled.
                m_kernel.GetListEffectApp(ListIDApp, ListApp)
            Catch ex As Exception
            End Try
            cboApparitionEffect.Items.Clear()
            If ListApp Is Nothing Then
                cboApparitionEffect.Enabled = False
            Else
                For i = 0 To UBound(ListIDApp)
                    If (ListIDApp(i) >= 1 And ListIDApp(i) <= 15) Or ListIDApp(i) = 23 Or ListIDApp(i) = 28 Or ListIDApp(i) = 29 Then
                        ' No effect And Ken Burn And VideoBackground usable in web creator effect
                    Else
                        NewNode = New Node

                        NewNode.Text = ListApp(i)
                        ' Unlike the border list, Value here holds the effect id itself.
                        NewNode.Value = ListIDApp(i)
                        cboApparitionEffect.Items.Add(NewNode)
                        ' If the object's current effect is one of the excluded ids, no item is
                        ' selected.
                        If m_objet.EffectAppId = ListIDApp(i) Then
                            cboApparitionEffect.Text = ListApp(i)
                        End If
                    End If
                Next
            End If

            'Affiche si l'objet est initialement visible
            txtApparitionDelay.Text = m_objet.DelayApp
            ' CheckedChanged is ignored during the fill, so the enabled states below are set here
            ' instead.
            chkDisplayAppear.Checked = m_objet.IsInitialyVisible
            txtDisparitionDelay.Text = m_objet.DelayDisp


            ' Enable the delay fields only if the rollover effect is active
            lblApDelay.Enabled = chkDisplayAppear.Checked
            lblDispDelay.Enabled = chkDisplayAppear.Checked
            txtApparitionDelay.Enabled = chkDisplayAppear.Checked
            txtDisparitionDelay.Enabled = chkDisplayAppear.Checked

            Dim tp As CLMToolTip
            tp = New CLMToolTip
            m_objet.GetToolTip(tp)

            If tp Is Nothing Then

                ' No object => ToolTip disabled
                txtAlternate.Enabled = False
                Exit Sub

            End If
            txtAlternate.Text = tp.Message

        End If

    End Sub

    Private Sub cboFrameBorder_DrawItem(sender As Object, e As DrawItemEventArgs) Handles cboFrameBorder.DrawItem

        Dim Graph As Graphics
        Dim Address As String
        Dim bmp As Bitmap
        Dim orbox As Rectangle
        Dim brush As SolidBrush

        If Not m_kernel Is Nothing Then

            Graph = e.Graphics
            If sender.Enabled = True Then e.DrawBackground()

            If e.Index <> -1 Then
                If (e.State And DrawItemState.Selected) <> 0 Then
                    brush = SystemBrushes.HighlightText
                Else
                    brush = SystemBrushes.WindowText
                End If
                If sender.Enabled = False Then
                    brush = New SolidBrush(Color.FromArgb(&HFF, &HC0, &HC0, &HC0))
                End If

                orbox = e.Bounds
                orbox.X = orbox.X + 1
                orbox.Y = orbox.Y + 1
                orbox.Height = e.Bounds.Height - 2
                ' The preview box is 1.5 times as wide as it is high. For a 16-pixel item the box
                ' is 14 by 21, and the text starts 5 pixels to its right.
                orbox.Width = orbox.Height * 1.5

                ' Item 0 is drawn as text only. The other items show path & physical name & ".jpg"
                ' when that file exists.
                If e.Index <> 0 Then
                    Address = m_ListBorderPath(e.Index) & m_ListBorderPhysName(e.Index) & ".jpg"
                    If System.IO.File.Exists(Address) Then
                        bmp = New Bitmap(Address)
                        bmp.MakeTransparent()
                        e.Graphics.DrawImage(bmp, orbox)
                        bmp.Dispose()
                        bmp = Nothing
                    End If
                End If


                Graph.DrawString(cboFrameBorder.Items(e.Index).Text, cboFrameBorder.Font, brush, orbox.X + orbox.Width + 5, orbox.Y + 1)
                If sender.Enabled = False Then brush.Dispose()

            End If
        End If

    End Sub

    Private Sub cboFrameBorder_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFrameBorder.SelectedIndexChanged

        Dim Data As Node

        If m_blnInitDone AndAlso Not m_objet Is Nothing Then
            Data = CType(cboFrameBorder.Items(cboFrameBorder.SelectedIndex), Node)
            ' The undo snapshot is taken before the change so that it holds the previous frame.
            m_kernel.PushUndoModifyObject(m_objet, False)
            m_objet.BorderFrame = m_ListBorderPhysName(Data.Value)

            ' A new frame can change the object's size, and floating boxes are then placed again.
            m_kernel.ReflectSizeChange(m_objet.objectname)

            If m_objet.floating Then m_kernel.PlaceFloatingBoxs()
        End If

    End Sub

    Private Sub cboApparitionEffect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboApparitionEffect.SelectedIndexChanged

        Dim Data As Node

        If m_blnInitDone Then
            If Not m_objet Is Nothing Then

                Data = CType(cboApparitionEffect.Items(cboApparitionEffect.SelectedIndex), Node)
                m_kernel.PushUndoModifyObject(m_objet, False)
                m_objet.EffectAppId = Data.Value

            End If
            ' Active le dessin du bitmap dans la fenêtre de preview
            DrawEffectApp = True

            UpdatePreviewEffectApp()
        End If
    End Sub

    Private Sub txtApparitionDelay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtApparitionDelay.Validating

        ' Extracts the delay ant put it in the data member
        On Error GoTo bad_value

        Dim newDelay = m_objet.DelayApp
        newDelay = txtApparitionDelay.Text
        m_kernel.PushUndoModifyObject(m_objet, False)
        m_objet.DelayApp = newDelay
        Exit Sub

' Cancel restores the text box's last edit and lets focus leave. OK keeps focus in the field.
bad_value:

        ' Gère les erreurs
        If MsgBox(ResMan.GetString("RES_GENERAL_BAD_APP_DELAY"), MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR")) = MsgBoxResult.Cancel Then

            ' Annulation
            txtApparitionDelay.Undo()

        Else

            e.Cancel = True

        End If

    End Sub

    Private Sub txtDisparitionDelay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDisparitionDelay.Validating

        ' Extrait le délai et le met dans la propriété concernée
        On Error GoTo bad_value

        Dim newDelay = m_objet.DelayDisp
        newDelay = txtDisparitionDelay.Text
        m_kernel.PushUndoModifyObject(m_objet, False)
        m_objet.DelayDisp = newDelay
        Exit Sub

' Cancel restores the text box's last edit and lets focus leave. OK keeps focus in the field.
bad_value:

        ' Gère les erreurs
        If MsgBox(ResMan.GetString("RES_GENERAL_BAD_DISP_DELAY"), MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR")) = MsgBoxResult.Cancel Then

            ' Annulation
            txtDisparitionDelay.Undo()

        Else

            e.Cancel = True

        End If

    End Sub

    '-----------------------------------
    ' Modification du nom de l'élément
    '-----------------------------------
    Private Sub txtName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtName.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' e is passed as Nothing, which is why Validating checks e before setting Cancel.
            Call txtName_Validating(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            ' Rétablit le nom initial
            txtName.Text = m_objet.objectname
            ' Ajuste le curseur d'édition à la fin
            txtName.SelectionStart = txtName.Text.Length
        End If
    End Sub

    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating

        Dim OldName As String
        If Not m_kernel Is Nothing Then

            If txtName.Text = "" Then
                ' Message d'erreur et retour immédiat à la zone d'édition
                MsgBox(ResMan.GetString("RES_GENERAL_EMPTY_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                ' Empeche la sortie du champ
                If Not e Is Nothing Then e.Cancel = True

            ElseIf Not vbhelper.IsObjectNameValid(m_kernel, txtName.Text) Then
                ' Message d'erreur et retour immédiat à la zone d'édition
                MsgBox(ResMan.GetString("RES_GENERAL_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                ' Empeche la sortie du champ
                If Not e Is Nothing Then e.Cancel = True

            ElseIf txtName.Text <> m_objet.objectname Then

                ' Teste si le nom existe déjà
                If m_kernel.IsObjectNameExist(txtName.Text) = -1 Or txtName.Text = "Page" Then

                    ' Si oui, Message d'erreur est affiché, et retour à la zone d'édition
                    MsgBox(ResMan.GetString("RES_GENERAL_BAD_NAME_EXISTS"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                    ' Empeche la sortie du champ
                    If Not e Is Nothing Then e.Cancel = True

                Else

                    ' Change le nom
                    m_kernel.PushUndoModifyObject(m_objet, False)
                    OldName = m_objet.objectname
                    m_objet.objectname = txtName.Text

                    ' Raised after the rename, with the previous name, so that listeners can
                    ' update references to it.
                    RaiseEvent ObjetNameChanged(OldName, txtName.Text)

                End If

            End If
        End If

    End Sub

    Private Sub panApparitionPreview_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panApparitionPreview.Paint

        Dim ApId As Integer

        If cboApparitionEffect.SelectedIndex >= 0 Then
            ApId = CType(cboApparitionEffect.Items(cboApparitionEffect.SelectedIndex), Node).Value
            m_kernel.DrawEffectApp(panApparitionPreview.Handle, ApId, DrawEffectApp)
            DrawEffectApp = False
        End If
    End Sub


    Private Sub UpdatePreviewEffectApp()

        panApparitionPreview.Invalidate()
        ' Update paints at once instead of waiting for the next message loop pass.
        panApparitionPreview.Update()
    End Sub

    Private Sub butPlayEffectApp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butPlayEffectApp.Click
        DrawEffectApp = True
        UpdatePreviewEffectApp()
    End Sub

    Private Sub chkDisplayAppear_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisplayAppear.CheckedChanged
        If m_blnInitDone Then
            m_kernel.PushUndoModifyObject(m_objet, False)
            m_objet.IsInitialyVisible = chkDisplayAppear.Checked
            ' Enable the delay fields only if the rollover effect is active
            lblApDelay.Enabled = chkDisplayAppear.Checked
            lblDispDelay.Enabled = chkDisplayAppear.Checked
            txtApparitionDelay.Enabled = chkDisplayAppear.Checked
            txtDisparitionDelay.Enabled = chkDisplayAppear.Checked
        End If
    End Sub


    ''' <summary>
    ''' Validate runs the Validating handler of the field being edited, so its pending value is
    ''' stored or rejected before the parent closes.
    ''' </summary>
    Public Sub ParentClosingWithOK()
        Me.Focus()
        Me.Validate()
    End Sub

    Private Sub txtAlternate_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlternate.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Both arguments are Nothing. The handler does not use them.
            Call txtAlternate_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Rétablit le texte initial
            txtAlternate.Text = m_objet.TextToolTip
            ' Ajuste le curseur d'édition à la fin
            txtAlternate.SelectionStart = txtAlternate.Text.Length
        End If
    End Sub

    Private Sub txtAlternate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlternate.LostFocus

        Try

            ' An unchanged text returns early, so no undo entry is pushed for it.
            If m_objet.TextToolTip = txtAlternate.Text Then Exit Sub

            m_kernel.PushUndoModifyObject(m_objet, False)
            m_objet.TextToolTip = txtAlternate.Text

        Catch

            ' Any error here drops the edit without a message.
            Exit Sub

        End Try

    End Sub
End Class
