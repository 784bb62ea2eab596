' A WinForms property tab edits one popup model (OBJPopup) that belongs to a kernel object.
' FillPopupTab copies the model into the controls, and each control's handler writes its value
' back. Every handler that changes a model field first pushes an undo entry on the kernel for the
' object. Only the source, caption, background color and title edits also call
' ReflectPropertyChange with the object's name. While the controls are being filled, m_blnInitDone
' is False, so change events raised by that filling return without touching the model or the undo
' stack. Text boxes commit on Enter or on losing focus, and revert to the model value on Escape.
Imports LMPopup.OBJPopup
Public Class TabPopup
    ''' <summary>
    ''' Kernel object being edited; it goes to PushUndoModifyObject, and its objectname goes to
    ''' ReflectPropertyChange and to the object chooser.
    ''' </summary>
    Public m_objwrp As LMHypKernelWrp11.CLMObject
    ''' <summary>
    ''' Popup model whose fields the tab shows and writes; Reset replaces it.
    ''' </summary>
    Public m_Popup As OBJPopup
    ''' <summary>
    ''' Kernel used for undo entries, change notification, the language lookup, the color control
    ''' and the URL and object dialogs.
    ''' </summary>
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    Public lang As String
    Public slang As String
    ''' <summary>
    ''' The kernel is fetched before InitializeComponent.
    ''' appLanguage must contain a hyphen: "fr-FR" gives lang "fr" and slang "FR". Without a hyphen,
    ''' slanguage(1) throws IndexOutOfRangeException.
    ''' </summary>
    Sub New(ByVal objmanage As OBJPopup, ByVal obj As LMHypKernelWrp11.CLMObject)

        m_Popup = objmanage
        m_objwrp = obj
        m_objwrp.GetKernel(m_kernel)
        Dim appLanguage As String
        ' appLanguage is declared without a value and is filled by this call before it is split.
        m_kernel.GetAppliactionLanguage(appLanguage)
        Dim slanguage As String() = appLanguage.Split("-")
        lang = slanguage(0)
        slang = slanguage(1)
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        InitializeComponent()
        ' Runs after InitializeComponent, since only then does Me.Controls hold the designer's
        ' controls.
        LanneTec.VBHelpers.LMInitControls(Me.Controls)

    End Sub
    ''' <summary>
    ''' False until FillPopupTab has finished. The CheckedChanged, SelectedIndexChanged and
    ''' SettingChanged handlers test it, so values set while filling are not recorded as user edits,
    ''' and those handlers stay inert if Init was never called.
    ''' </summary>
    Dim m_blnInitDone As Boolean = False

    ''' <summary>
    ''' Fills the controls only on the first call; later calls do nothing until Reset clears the
    ''' flag.
    ''' </summary>
    Public Sub Init()
        If m_blnInitDone Then Return
       
        ' The flag is set after filling, not before, so events raised by FillPopupTab still see
        ' False.
        FillPopupTab()
        m_blnInitDone = True

    End Sub
    ''' <summary>
    ''' Points the cached tab at another popup and fills it again; m_kernel is kept.
    ''' </summary>
    Public Sub Reset(ByVal objmanage As OBJPopup, ByVal obj As LMHypKernelWrp11.CLMObject)
        ' Cleared first so that Init does not return early and the refill below stays unrecorded.
        m_blnInitDone = False
        m_Popup = objmanage
        m_objwrp = obj
        Init()
    End Sub
    ''' <summary>
    ''' Resource lookup over the LMPopup.strings resources embedded in this class's assembly.
    ''' </summary>
    Dim ResMan As System.Resources.ResourceManager = New System.Resources.ResourceManager("LMPopup.strings", Me.GetType().Assembly)
    ''' <summary>
    ''' Reloads the combo from the popup's effect list, then selects the first item whose m_effect
    ''' equals effect. With no match, the selection is left as FillCombo set it. Every item must be
    ''' a jQueryEffect, or the cast in the loop throws.
    ''' </summary>
    Private Sub SetEffect(ByVal ComboEffect As ComboBox, ByVal effect As String)
        m_Popup.m_ListjQueryEffects.FillCombo(ComboEffect)

        'Select Current closrff
        For i As Integer = 0 To ComboEffect.Items.Count - 1
            Dim item As OBJPopup.jQueryEffect = ComboEffect.Items(i)
            If item.m_effect = effect Then
                ' Setting SelectedIndex can raise SelectedIndexChanged; during filling, the
                ' m_blnInitDone check turns that into a no-op.
                ComboEffect.SelectedIndex = i
                Exit For
            End If
        Next

    End Sub
    ''' <summary>
    ''' Copies each model field into its control. Integer fields such as sizes, opacity and
    ''' durations reach Text through implicit conversion, so a width of 300 shows as "300".
    ''' </summary>
    Private Sub FillPopupTab()
        Me.TextTitle.Text = Me.m_Popup.m_popuptitle
        Me.txtSrc.Text = Me.m_Popup.m_src
        Me.CheckModal.Checked = Me.m_Popup.m_modal
        Me.CheckCaption.Checked = Me.m_Popup.m_caption
        Me.CheckMoveable.Checked = Me.m_Popup.m_moveable
        Me.CheckSizeable.Checked = Me.m_Popup.m_sizeable
        Me.TextOpacity.Text = Me.m_Popup.m_modalopacity
        Me.CheckCenter.Checked = Me.m_Popup.m_center
        Me.TextMinWidth.Text = Me.m_Popup.m_popopMinSize.Width
        Me.TextMinHeight.Text = Me.m_Popup.m_popopMinSize.Height
        Me.TextMaxWidth.Text = Me.m_Popup.m_popopMaxSize.Width
        Me.TextMaxHeight.Text = Me.m_Popup.m_popopMaxSize.Height
        Me.CheckCloseOnEscape.Checked = Me.m_Popup.m_closeonescape
        Me.CheckCloseClickOutside.Checked = Me.m_Popup.m_closeclickoutside
        ' The color control is initialised with the kernel before its color is set, and this
        ' happens again on every fill.
        Me.UcLibColorMargin.Init(Me.m_kernel)
        Me.UcLibColorMargin.Couleur = Me.m_Popup.m_BackgroundColor
        SetEffect(Me.ComboOpenEffect, Me.m_Popup.m_EffectOpen)
        Me.TextOpenEffectDuration.Text = Me.m_Popup.m_EffectOpenDuration
        SetEffect(Me.ComboCloseEffect, Me.m_Popup.m_EffectClose)
        Me.TextCloseEffectDuration.Text = Me.m_Popup.m_EffectCloseDuration
        ' Panel states are set here directly because the CheckModal and CheckSizeable handlers
        ' return early while m_blnInitDone is False, so they have not applied them.
        Me.PanelModal.Enabled = Me.CheckModal.Checked
        Me.PanelWindowSize.Enabled = Me.CheckSizeable.Checked
    End Sub

    ''' <summary>
    ''' Lets the user pick an object and stores its name with an "OBJ:" prefix, which is how
    ''' butUrl_Click recognises an object source. A cancelled dialog changes nothing.
    ''' </summary>
    Private Sub butObj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butObj.Click
        Dim objdialog As New LanneTec.FormObjectChooser(Me.m_kernel, True, m_objwrp.objectname)
        objdialog.ObjectName = Me.txtSrc.Text
        ' The dialog's owner is the first open form, so at least one form must be open when the
        ' button is clicked.
        objdialog.ShowDialog(System.Windows.Forms.Application.OpenForms(0))
        If objdialog.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.txtSrc.Text = "OBJ:" & objdialog.ObjectName
            m_kernel.PushUndoModifyObject(m_objwrp, False)

            Me.m_Popup.m_src = Me.txtSrc.Text
            m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
        End If
    End Sub

    ''' <summary>
    ''' Stores the chosen page name as the source without any prefix; a cancelled dialog changes
    ''' nothing.
    ''' </summary>
    Private Sub butPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPage.Click
        Dim objdialog As New LanneTec.FormPageChooser()
        objdialog.PageName = Me.txtSrc.Text
        objdialog.ShowDialog(System.Windows.Forms.Application.OpenForms(0))
        If objdialog.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.txtSrc.Text = objdialog.PageName
            m_kernel.PushUndoModifyObject(m_objwrp, False)

            Me.m_Popup.m_src = Me.txtSrc.Text
            m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
        End If
    End Sub

    Private Sub butUrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butUrl.Click
        Dim objdialog As New LanneTec.FormURL(Me.m_kernel)
        ' The URL box is prefilled only when the source is neither a page nor an object.
        ' "Home.PAG" lowers to "home.pag" and "OBJ:Btn" contains "OBJ:", so both give an empty
        ' box, while any other source text is passed through unchanged.
        If txtSrc.Text.ToLower.EndsWith(".pag") Then
            objdialog.txtURL.Text = ""
        ElseIf txtSrc.Text.IndexOf("OBJ:") >= 0 Then
            objdialog.txtURL.Text = ""
        Else
            objdialog.txtURL.Text = Me.txtSrc.Text
        End If
        objdialog.ShowDialog(System.Windows.Forms.Application.OpenForms(0))
        If objdialog.DialogResult = Windows.Forms.DialogResult.OK Then
            Me.txtSrc.Text = objdialog.txtURL.Text
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_src = Me.txtSrc.Text
            Me.m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
        End If
    End Sub

    ''' <summary>
    ''' Also enables the modal settings panel to match the checkbox before recording the change.
    ''' </summary>
    Private Sub CheckModal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckModal.CheckedChanged
        If Not m_blnInitDone Then Return
        Me.PanelModal.Enabled = Me.CheckModal.Checked
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Me.m_Popup.m_modal = Me.CheckModal.Checked
    End Sub

    ''' <summary>
    ''' Enter commits through the LostFocus handler with empty arguments. Escape restores the model
    ''' value and moves the caret to the end. The size, duration and title boxes below follow the
    ''' same pattern.
    ''' </summary>
    Private Sub TextOpacity_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextOpacity.KeyUp
        If e.KeyCode = Keys.Enter Then TextOpacity_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            Me.TextOpacity.Text = Me.m_Popup.m_modalopacity
            Me.TextOpacity.SelectionStart = Me.TextOpacity.Text.Length
        End If
    End Sub
    Private Sub TextOpacity_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextOpacity.LostFocus
        ' CInt rounds to even, so "12.5" gives 12 and "13.5" gives 14. Text such as "abc" or ""
        ' throws; the empty Catch swallows it, so the model keeps its old value and the box keeps
        ' the rejected text.
        Try
            ' An unchanged value returns before the undo push. With opacity 50, committing "50"
            ' records nothing, while "60" pushes one entry and then stores 60.
            If Me.m_Popup.m_modalopacity = CInt(Me.TextOpacity.Text) Then Return
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_modalopacity = CInt(Me.TextOpacity.Text)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Caption is one of the edits that also asks the kernel to reflect the change.
    ''' </summary>
    Private Sub CheckCaption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckCaption.CheckedChanged
        If Not m_blnInitDone Then Return
        
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Me.m_Popup.m_caption = Me.CheckCaption.Checked
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
    End Sub

    Private Sub CheckMoveable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckMoveable.CheckedChanged
        If Not m_blnInitDone Then Return
        
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Me.m_Popup.m_moveable = Me.CheckMoveable.Checked
        Me.m_Popup.m_sizeable = Me.CheckSizeable.Checked
    End Sub

    ''' <summary>
    ''' Enables the size panel to follow the checkbox before recording the change.
    ''' </summary>
    Private Sub CheckSizeable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSizeable.CheckedChanged
        If Not m_blnInitDone Then Return
        Me.PanelWindowSize.Enabled = Me.CheckSizeable.Checked
       
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Me.m_Popup.m_sizeable = Me.CheckSizeable.Checked
    End Sub

    Private Sub CheckCloseOnEscape_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckCloseOnEscape.CheckedChanged
        If Not m_blnInitDone Then Return

        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Me.m_Popup.m_closeonescape = Me.CheckCloseOnEscape.Checked
    End Sub

    Private Sub CheckCloseClickOutside_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckCloseClickOutside.CheckedChanged
        If Not m_blnInitDone Then Return
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Me.m_Popup.m_closeclickoutside = Me.CheckCloseClickOutside.Checked
    End Sub

    Private Sub CheckCenter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckCenter.CheckedChanged
        If Not m_blnInitDone Then Return

        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Me.m_Popup.m_center = Me.CheckCenter.Checked
    End Sub

    Private Sub TextMinWidth_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextMinWidth.KeyUp
        If e.KeyCode = Keys.Enter Then TextMinWidth_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            Me.TextMinWidth.Text = Me.m_Popup.m_popopMinSize.Width
            Me.TextMinWidth.SelectionStart = Me.TextMinWidth.Text.Length
        End If
    End Sub
    ''' <summary>
    ''' Writes into the Width of m_popopMinSize, using the same parsing and unchanged-value check as
    ''' opacity.
    ''' </summary>
    Private Sub TextMinWidth_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextMinWidth.LostFocus
        Try
            If Me.m_Popup.m_popopMinSize.Width = CInt(Me.TextMinWidth.Text) Then Return
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_popopMinSize.Width = CInt(Me.TextMinWidth.Text)
        Catch
        End Try
    End Sub

    Private Sub TextMinHeight_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextMinHeight.KeyUp
        If e.KeyCode = Keys.Enter Then TextMinHeight_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            Me.TextMinHeight.Text = Me.m_Popup.m_popopMinSize.Height
            Me.TextMinHeight.SelectionStart = Me.TextMinHeight.Text.Length
        End If
    End Sub
    Private Sub TextMinHeight_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextMinHeight.LostFocus
        Try
            If Me.m_Popup.m_popopMinSize.Height = CInt(Me.TextMinHeight.Text) Then Return
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_popopMinSize.Height = CInt(Me.TextMinHeight.Text)
        Catch
        End Try
    End Sub

    Private Sub TextMaxWidth_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextMaxWidth.KeyUp
        If e.KeyCode = Keys.Enter Then TextMaxWidth_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            Me.TextMaxWidth.Text = Me.m_Popup.m_popopMaxSize.Width
            Me.TextMaxWidth.SelectionStart = Me.TextMaxWidth.Text.Length
        End If
    End Sub
    ''' <summary>
    ''' Maximum width and height follow the minimum-size handlers, but on m_popopMaxSize.
    ''' </summary>
    Private Sub TextMaxWidth_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextMaxWidth.LostFocus
        Try
            If Me.m_Popup.m_popopMaxSize.Width = CInt(Me.TextMaxWidth.Text) Then Return
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_popopMaxSize.Width = CInt(Me.TextMaxWidth.Text)
        Catch
        End Try
    End Sub

    Private Sub TextMaxHeight_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextMaxHeight.KeyUp
        If e.KeyCode = Keys.Enter Then TextMaxHeight_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            Me.TextMaxHeight.Text = Me.m_Popup.m_popopMaxSize.Height
            Me.TextMaxHeight.SelectionStart = Me.TextMaxHeight.Text.Length
        End If
    End Sub
    Private Sub TextMaxHeight_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextMaxHeight.LostFocus
        Try
            If Me.m_Popup.m_popopMaxSize.Height = CInt(Me.TextMaxHeight.Text) Then Return
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_popopMaxSize.Height = CInt(Me.TextMaxHeight.Text)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Raised when the color control reports a change. The guard skips any event raised by setting
    ''' Couleur during filling.
    ''' </summary>
    Private Sub UcLibBorderColor_SettingChanged() Handles UcLibColorMargin.SettingChanged
        If Not m_blnInitDone Then Return
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Me.m_Popup.m_BackgroundColor = Me.UcLibColorMargin.Couleur
        m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)
    End Sub

    Private Sub TextOpenEffectDuration_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextOpenEffectDuration.KeyUp
        If e.KeyCode = Keys.Enter Then TextOpenEffectDuration_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            Me.TextOpenEffectDuration.Text = Me.m_Popup.m_EffectOpenDuration
            Me.TextOpenEffectDuration.SelectionStart = Me.TextOpenEffectDuration.Text.Length
        End If
    End Sub
    ''' <summary>
    ''' Durations use the same integer parsing, silent rejection and unchanged-value check as
    ''' opacity.
    ''' </summary>
    Private Sub TextOpenEffectDuration_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextOpenEffectDuration.LostFocus
        Try
            If Me.m_Popup.m_EffectOpenDuration = CInt(Me.TextOpenEffectDuration.Text) Then Return
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_EffectOpenDuration = CInt(Me.TextOpenEffectDuration.Text)
        Catch
        End Try
    End Sub

    Private Sub TextCloseEffectDuration_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextCloseEffectDuration.KeyUp
        If e.KeyCode = Keys.Enter Then TextCloseEffectDuration_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            Me.TextCloseEffectDuration.Text = Me.m_Popup.m_EffectCloseDuration
            Me.TextCloseEffectDuration.SelectionStart = Me.TextCloseEffectDuration.Text.Length
        End If
    End Sub
    Private Sub TextCloseEffectDuration_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextCloseEffectDuration.LostFocus
        Try
            If Me.m_Popup.m_EffectCloseDuration = CInt(Me.TextCloseEffectDuration.Text) Then Return
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_EffectCloseDuration = CInt(Me.TextCloseEffectDuration.Text)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The undo entry is pushed before the selected item is read. The selection is cast to
    ''' jQueryEffect, and only its m_effect string is stored.
    ''' </summary>
    Private Sub ComboOpenEffect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboOpenEffect.SelectedIndexChanged
        If Not m_blnInitDone Then Return
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Dim item As OBJPopup.jQueryEffect = Me.ComboOpenEffect.SelectedItem
        Me.m_Popup.m_EffectOpen = item.m_effect
    End Sub

    Private Sub ComboCloseEffect_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCloseEffect.SelectedIndexChanged
        If Not m_blnInitDone Then Return
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        Dim item As OBJPopup.jQueryEffect = Me.ComboCloseEffect.SelectedItem
        Me.m_Popup.m_EffectClose = item.m_effect
    End Sub

    ''' <summary>
    ''' Escape restores the stored title, which discards any uncommitted typing.
    ''' </summary>
    Private Sub TextTitle_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextTitle.KeyUp
        If e.KeyCode = Keys.Enter Then TextTitle_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            Me.TextTitle.Text = Me.m_Popup.m_popuptitle
            Me.TextTitle.SelectionStart = Me.TextTitle.Text.Length
        End If
    End Sub
    ''' <summary>
    ''' The title is compared as plain text without conversion, so only an actual change pushes
    ''' undo, stores the title and reflects it to the kernel.
    ''' </summary>
    Private Sub TextTitle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextTitle.LostFocus
        Try
            If Me.m_Popup.m_popuptitle = Me.TextTitle.Text Then Return
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            Me.m_Popup.m_popuptitle = Me.TextTitle.Text
            m_kernel.ReflectPropertyChange(Me.m_objwrp.objectname)

        Catch
        End Try
    End Sub

   
End Class
