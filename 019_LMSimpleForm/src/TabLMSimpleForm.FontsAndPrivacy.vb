' Event handlers of the form editor control that write panel edits into the JSON form definition
' held in m_form.m_content. The three text-box handlers update the element selected in
' ElementsListbox and set changedSomething, while the Leave handlers redraw once when focus
' leaves. The font buttons record a kernel-level undo, run the font chooser on a stored font
' string, then notify the kernel and regenerate the form. The privacy-policy handlers show a page
' chooser and store the chosen page as a serialized branch on privacyPolicyLinkType elements. Each
' TextChanged handler returns early while panelInitializing is set, so filling the panel writes
' nothing back.
Imports LitJson

Partial Public Class TabLMSimpleForm
    Inherits System.Windows.Forms.UserControl

    Private Sub EditDateDefaultValue_TextChanged(sender As Object, e As EventArgs) Handles EditDateDefaultValue.TextChanged
        If panelInitializing Then
            Return
        End If

        ' Comparing with the stored value means an undo entry is pushed only when the text really
        ' differs.
        Dim oldText As String = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").ToString()
        Dim newText As String = EditDateDefaultValue.Text
        If Not oldText = newText Then
            ' The undo snapshot is taken before the write, so it still holds the old default
            ' value.
            PushUndo()
            m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue") = newText
            changedSomething = True
        End If

    End Sub

    Private Sub TextFontButton_Click(sender As Object, e As EventArgs) Handles TextFontButton.Click
        'global modify transaction
        m_kernel.PushUndoModifyObject(CObj(m_objwrp), False)

        ' The CLogFont is built with empty values and only carries the font string. The value
        ' written back below is whatever logFont.fontcolorStr holds after ChooseFontStr returns.
        Dim logFont As LMUtilRes11.CLogFont = New LMUtilRes11.CLogFont("", 0, 0)
        logFont.fontcolorStr = m_form.m_content("config")("textfontcolorStr").ToString()
        Dim fc As New LanneTec.FormChooseFont(m_kernel)
        fc.ChooseFontStr(logFont.fontcolorStr)
        fc.Dispose()
        m_form.m_content("config")("textfontcolorStr") = logFont.fontcolorStr
        ' The kernel is told about the property change before the form is regenerated from the
        ' updated config.
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_form.ReGenerate()
    End Sub

    Private Sub SubmitFontButton_Click(sender As Object, e As EventArgs) Handles SubmitFontButton.Click
        'global modify transaction
        m_kernel.PushUndoModifyObject(CObj(m_objwrp), False)

        Dim logFont As LMUtilRes11.CLogFont = New LMUtilRes11.CLogFont("", 0, 0)
        logFont.fontcolorStr = m_form.m_content("config")("submitfontcolorStr").ToString()
        Dim fc As New LanneTec.FormChooseFont(m_kernel)
        fc.ChooseFontStr(logFont.fontcolorStr)
        fc.Dispose()
        m_form.m_content("config")("submitfontcolorStr") = logFont.fontcolorStr
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        m_form.ReGenerate()

    End Sub

    Private Sub agreeboxRGPDText_TextChanged(sender As Object, e As EventArgs) Handles agreeboxRGPDText.TextChanged
        If panelInitializing Then
            Return
        End If

        Dim ob As JsonData = m_form.m_content("elements")(ElementsListbox.SelectedIndex)
        ' Here PushUndo runs before the comparison, so every TextChanged event pushes an undo
        ' entry, even when the caption is unchanged.
        PushUndo()
        ' OrElse stops at a missing key, so ob("caption") is only read once the key is known to
        ' exist.
        If (Not ob.ContainsKey("caption")) OrElse Not ob("caption").ToString() = agreeboxRGPDText.Text Then
            ob("caption") = agreeboxRGPDText.Text
            changedSomething = True
        End If
    End Sub

    ''' <summary>
    ''' The redraw is deferred to Leave, so a typing session costs one redraw rather than one per
    ''' keystroke. Clearing the flag stops a second redraw on the next Leave.
    ''' </summary>
    Private Sub agreeboxRGPDText_Leave(sender As Object, e As EventArgs) Handles agreeboxRGPDText.Leave
        If changedSomething Then
            RedrawObject()
            changedSomething = False
        End If
    End Sub

    Private Sub agreeboxRGPDPrivacyPolicyTitleText_TextChanged(sender As Object, e As EventArgs) Handles agreeboxRGPDPrivacyPolicyTitleText.TextChanged
        If panelInitializing Then
            Return
        End If

        Dim ob As JsonData = m_form.m_content("elements")(ElementsListbox.SelectedIndex)
        PushUndo()
        If (Not ob.ContainsKey("privacy-policy-title")) OrElse Not ob("privacy-policy-title").ToString() = agreeboxRGPDPrivacyPolicyTitleText.Text Then
            ob("privacy-policy-title") = agreeboxRGPDPrivacyPolicyTitleText.Text
            changedSomething = True
        End If
    End Sub

    Private Sub agreeboxRGPDPrivacyPolicyTitleText_Leave(sender As Object, e As EventArgs) Handles agreeboxRGPDPrivacyPolicyTitleText.Leave
        If changedSomething Then
            RedrawObject()
            changedSomething = False
        End If
    End Sub


    ''' <summary>
    ''' Looks at every element. For example, with two privacyPolicyLinkType elements where only one
    ''' has a branch, the button is enabled and the label turns red. With no such elements, the
    ''' button and label are disabled.
    ''' </summary>
    Private Sub AdjustPrivacyPolicyButton()
        Dim hadPPLinkType As Boolean = False
        Dim allhadBranch As Boolean = True
        For Each ob As JsonData In m_form.m_content("elements")
            If ob("type").ToString() = "privacyPolicyLinkType" Then
                hadPPLinkType = True
                Dim dt As JsonData = If(ob.ContainsKey("privacy-policy-branch"), ob("privacy-policy-branch"), Nothing)
                If dt Is Nothing Then
                    allhadBranch = False
                End If
            End If
        Next

        PrivacyPolicyButton.Enabled = hadPPLinkType
        PrivacyPolicyButtonLabel.Enabled = hadPPLinkType
        PrivacyPolicyButtonLabel.ForeColor = If(hadPPLinkType And Not allhadBranch, Color.Red, SystemColors.ControlText)
    End Sub

    ''' <summary>
    ''' Sets the link target of the selected element only, starting from the current m_branch. The
    ''' undo entry is pushed before the dialog opens, so a cancelled dialog still leaves one.
    ''' </summary>
    Private Sub agreeboxRGPDLinkEditBtn_Click(sender As Object, e As EventArgs) Handles agreeboxRGPDPrivacyPolicyLinkBtn.Click
        Dim locale As String
        m_kernel.GetAppliactionLanguage(locale)
        PushUndo()
        Dim openfrm As New LanneTec.FormPageChooser
        openfrm.PageName = m_branch.LinkTo

        ' The first open application form owns the dialog, so the dialog is modal to it.
        openfrm.ShowDialog(Windows.Forms.Application.OpenForms(0))
        If openfrm.DialogResult = System.Windows.Forms.DialogResult.OK Then
            'send to the object
            m_branch.LinkTo = openfrm.PageName
            Dim cont As JsonData = m_form.m_content("elements")(ElementsListbox.SelectedIndex)
            cont("privacy-policy-branch") = Helpers.CLMBranchToJsonData(m_branch)
            FillPanelWithInfo()
            RedrawObject()
            ' RedrawObject has just run, so the pending-change flag is cleared to avoid a second
            ' redraw on Leave.
            changedSomething = False
        End If
        openfrm.Dispose()
        openfrm = Nothing

    End Sub

    Private Sub PrivacyPolicyButton_Click(sender As Object, e As EventArgs) Handles PrivacyPolicyButton.Click
        Dim locale As String = ""
        m_kernel.GetAppliactionLanguage(locale)
        PushUndo()
        ' Takes its starting branch from the first link element that has one, then stops looking.
        For Each ob As JsonData In m_form.m_content("elements")
            If ob("type").ToString() = "privacyPolicyLinkType" Then
                Dim dt As JsonData = If(ob.ContainsKey("privacy-policy-branch"), ob("privacy-policy-branch"), Nothing)
                If dt IsNot Nothing Then
                    m_branch = Helpers.JsonDataToCLMBranch(dt, m_kernel)
                    Exit For
                End If
            End If
        Next

        ' When no element holds a branch, any m_branch left from earlier is kept. Only when there
        ' is none does a new branch open in "_blank".
        If m_branch Is Nothing Then
            m_branch = New LMHypKernelWrp11.CLMBranch
            m_branch.BrowserWindowName = "_blank"
        End If


        Dim openfrm As New LanneTec.FormPageChooser
        openfrm.PageName = m_branch.LinkTo

        openfrm.ShowDialog(Windows.Forms.Application.OpenForms(0))
        If openfrm.DialogResult = System.Windows.Forms.DialogResult.OK Then
            'send to the object
            m_branch.LinkTo = openfrm.PageName
            ' Every privacyPolicyLinkType element gets the same branch, so all privacy links point
            ' to one page.
            For Each ob As JsonData In m_form.m_content("elements")
                If ob("type").ToString() = "privacyPolicyLinkType" Then
                    ob("privacy-policy-branch") = Helpers.CLMBranchToJsonData(m_branch)
                End If
            Next
            ' A SelectedIndex of -1 means no element is selected, so the panel is refilled only
            ' when there is a selection.
            If ElementsListbox.SelectedIndex > -1 Then
                FillPanelWithInfo()
            End If
            RedrawObject()
        End If
        openfrm.Dispose()
        openfrm = Nothing
    End Sub

End Class
