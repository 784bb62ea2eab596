' Edits the link stored on a branch object held in m_branch: a web address, e-mail, phone number,
' page, anchor, gadget or file, plus its browser target, popup window options, delay and title.
' FillControls copies the branch into the controls and sets m_blnInitDone only at the end, so
' handlers that check the flag ignore the control changes made while loading. Each link button
' follows one order: show a dialog, call m_kernel.PushUndoLink, call ResetBranch to clear the old
' link fields, then write LinkTo and refresh with ManageControlStates. Text boxes commit on
' LostFocus or Enter and revert on Escape. Iframe targets are stored as the iframe object name
' followed by "Inner".
Imports System.IO
Imports System.Resources

<System.CLSCompliant(False)> Public Class LMTabWCBranch
    Inherits LMTabBranch

    ''' <summary>
    ''' All dialog titles, prompts and error messages are looked up by key in the "LanneTec.strings"
    ''' resources of this assembly.
    ''' </summary>
    Dim ResMan As New ResourceManager("LanneTec.strings", Me.GetType().Assembly)

#Region "OpenFile custom dialog"
    'Changes the caption and filter used by the standard openfiledialog control for html files

    Dim OpenFile As New ClassOpenFile

#End Region

    ''' <summary>
    ''' Stays False while FillControls fills the controls. The check box, target combo, iframe combo
    ''' and link text handlers do nothing until it is True, so loading neither pushes undo entries
    ''' nor writes values back to the branch.
    ''' </summary>
    Dim m_blnInitDone As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Runs after InitializeComponent so the designer-created child controls are already in
        ' Controls when the collection is passed.
        VBHelpers.LMInitControlsButton(Me.Controls)


    End Sub

#Region "events"

    ''' <summary>
    ''' Does nothing when m_branch is Nothing. The flag is cleared first because the assignments
    ''' below raise change events.
    ''' </summary>
    Public Overrides Sub FillControls()
        If m_branch Is Nothing = False Then
            m_blnInitDone = False

            ' The iframe combo is rebuilt on every fill. It lists each kernel object whose dllname
            ' is "LMIFRAME.DLL".
            cboIFrameName.Items.Clear()
            Dim strIFrameObjs(), strLink, strWindowName As String
            Dim objFromBranch, obj As LMHypKernelWrp11.CLMObject
            Dim intTemp() As Integer
            Dim p, intNumDbl As Integer
            Dim retval() As String
            Dim GadgetName As String

            m_kernel.GetListObjectName(strIFrameObjs)
            For Each strTemp As String In strIFrameObjs
                m_kernel.GetObjectFromName(strTemp, objFromBranch)
                If Not objFromBranch Is Nothing Then
                    If objFromBranch.dllname = "LMIFRAME.DLL" Then
                        'IFrame
                        obj = objFromBranch
                        cboIFrameName.Items.Add(obj.objectname)
                    End If
                End If
            Next

            txtLink.Text = ""
            txtDelay.Text = m_branch.delay
            txtWindowName.Text = m_branch.BrowserWindowName

            ' Maps the window name to a target index: "_self" and empty give 0, "_parent" 1,
            ' "_top" 2 and "_blank" 3. Any other name is read either as an iframe target (index 5)
            ' or as a named window (index 4).
            strWindowName = m_branch.BrowserWindowName

            If strWindowName = "_self" Then
                cboTarget.SelectedIndex = 0
            ElseIf strWindowName = "" Then
                cboTarget.SelectedIndex = 0
            ElseIf strWindowName = "_parent" Then
                cboTarget.SelectedIndex = 1
            ElseIf strWindowName = "_top" Then
                cboTarget.SelectedIndex = 2
            ElseIf strWindowName = "_blank" Then
                cboTarget.SelectedIndex = 3
            Else
                Dim objIFrameNameFromWindowName As LMHypKernelWrp11.CLMObject
                Dim strNameFromWinName As String

                strNameFromWinName = m_branch.BrowserWindowName
                ' An iframe target is stored as the object name plus "Inner", so "Frame1Inner" is
                ' looked up as "Frame1". A name without the suffix is looked up unchanged.
                If strNameFromWinName.EndsWith("Inner") Then
                    strNameFromWinName = strNameFromWinName.Substring(0, strNameFromWinName.Length - "Inner".Length)
                End If

                m_kernel.GetObjectFromName(strNameFromWinName, objIFrameNameFromWindowName)


                ' Only an existing LMIFRAME.DLL object counts as an iframe target. Any other name,
                ' including one with an "Inner" suffix whose object is not an iframe, falls to
                ' Named.
                If objIFrameNameFromWindowName Is Nothing = False AndAlso objIFrameNameFromWindowName.dllname = "LMIFRAME.DLL" Then
                    'IFrame
                    cboTarget.SelectedIndex = 5
                    cboIFrameName.Text = objIFrameNameFromWindowName.objectname
                Else
                    'Named
                    cboTarget.SelectedIndex = 4
                End If


            End If


            ' Popup options are read from the branch only when the target opens a new window.
            ' Otherwise the defaults are shown, and FillControlsWithDefaultValues also empties the
            ' txtWindowName text set above.
            If OpensInNewWindow() = True Then
                chkDimension.Checked = m_branch.BrowserSetDefaultWH
                ' Width and height are copied only when a custom size is set. Otherwise txtWidth
                ' and txtHeight keep their previous text.
                If chkDimension.Checked = True Then
                    txtWidth.Text = m_branch.BrowserW
                    txtHeight.Text = m_branch.BrowserH
                End If
                chkResizable.Checked = m_branch.BrowserResizeEnable
                chkMenuBar.Checked = m_branch.BrowserMenuBar
                chkToolBar.Checked = m_branch.BrowserToolBar
                chkStatusBar.Checked = m_branch.BrowserStatus
                chkScrollbars.Checked = m_branch.BrowserScrollBar
            Else
                FillControlsWithDefaultValues()

            End If

            txtTitle.Text = m_branch.Title
            ' The upper-cased copy is used only for the prefix and suffix tests. Every displayed
            ' value comes from the original LinkTo.
            strLink = m_branch.LinkTo.ToUpper

            ' The early exit skips the end of the method, so the control states and the init flag
            ' are set here as well.
            If strLink = "" Then
                'desactiver le bouton de suppression du lien
                txtLink.Text = ""
                ManageControlStates()
                m_blnInitDone = True
                Exit Sub
            End If

            ' These tests are separate Ifs rather than ElseIf, so a later match overwrites
            ' txtLink. The gadget and page-plus-anchor cases therefore take precedence over the
            ' earlier ones.
            If strLink.StartsWith("MAILTO") = True Then
                'adresse e-mail
                txtLink.Text = m_branch.LinkTo
            End If
            If strLink.StartsWith("TEL:") Then
                'numero telephone
                txtLink.Text = m_branch.LinkTo
            End If
            If strLink.StartsWith("#ANCHOR_") = True Then
                txtLink.Text = m_branch.LinkTo
            End If
            If strLink.StartsWith("JAVASCRIPT:") = True Then
                txtLink.Text = m_branch.LinkTo
            End If
            If VBHelpers.IsExternalLink(strLink) = True Then
                'lien externe
                txtLink.Text = m_branch.LinkTo

            End If
            If strLink.EndsWith("PAG") = True Then
                txtLink.Text = m_branch.LinkTo
            End If
            If strLink.EndsWith("EXE") = True Then
                txtLink.Text = m_branch.LinkTo
            End If
            If strLink.EndsWith("COM") = True Then
                txtLink.Text = m_branch.LinkTo
            End If
            ' GetListGadget returns parallel arrays in which intTemp(p) is the ID of the name
            ' retval(p). The loop finds the name for the branch's GadgetID, so the user sees
            ' "GADGET : name" rather than the stored ID.
            If strLink.StartsWith("GADGET") = True And m_branch.GadgetID > 0 Then
                m_kernel.GetListGadget(intTemp, retval)
                p = 0
                intNumDbl = UBound(intTemp)
                Do While p <= intNumDbl
                    If intTemp(p) = m_branch.GadgetID Then
                        GadgetName = retval(p)
                    End If
                    p += 1
                Loop
                txtLink.Text = "GADGET : " & GadgetName
            End If

            ' A page link with an anchor keeps the anchor in Parameter, as butAnchor_Click stores
            ' it. The two are joined for display, so LinkTo "toto.pag" with Parameter "#ANCHOR_P1"
            ' shows "toto.pag#ANCHOR_P1".
            If m_branch.Parameter.ToUpper.StartsWith("#ANCHOR_") = True And strLink.EndsWith(".PAG") Then
                'lien vers page Web + ancre !

                txtLink.Text = m_branch.LinkTo & m_branch.Parameter
            End If

            ' Any link that matched none of the tests above is shown as stored.
            If txtLink.Text = "" Then
                txtLink.Text = m_branch.LinkTo
            End If

            ManageControlStates()
            m_blnInitDone = True

        End If

    End Sub

    ''' <summary>
    ''' Returns True for "_blank" and for any custom name not ending in "Inner". Returns False for
    ''' "_self", empty, "_parent", "_top" and iframe targets. ManageControlStates enables the popup
    ''' settings group for the matching Blank and Named targets.
    ''' </summary>
    Private Function OpensInNewWindow() As Boolean

        Select Case m_branch.BrowserWindowName
            Case "_self", ""
                Return False
            Case "_parent"
                Return False
            Case "_top"
                Return False
            Case "_blank"
                Return True
            Case Else
                'true = new window!
                If m_branch.BrowserWindowName.EndsWith("Inner") Then
                    Return False
                End If
                Return True

        End Select

    End Function

    Private Sub butURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butURL.Click, lblUrl.Click
        Dim strLast As String = ""

        ' The prompt is prefilled with the current text only when the existing link is external.
        ' For a mail, page or gadget link it starts empty.
        If VBHelpers.IsExternalLink(m_branch.LinkTo) = True Then
            strLast = txtLink.Text
        End If

        Dim strTitle = ResMan.GetString("RES_URLTITLE")
        Dim strText = ResMan.GetString("RES_URLTEXT")
        Dim strURL As String = InputBox(strText, strTitle, strLast)

        If strURL <> "" Then
            If strURL.ToUpper.StartsWith("WWW.") Then
                strURL = "https://" & strURL
            End If
            ' Input is accepted without a warning when it is an external link or contains "./" as
            ' a relative path.
            If VBHelpers.IsExternalLink(strURL) = False And strURL.Contains("./") = False Then MsgBox(ResMan.GetString("RES_URL_BAD_FORMAT"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            ' The undo snapshot is pushed before ResetBranch, so undo restores the link as it was
            ' before this edit.
            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = strURL
            m_branch.LinkTo = strURL
            ManageControlStates()
        End If
    End Sub

    Private Sub butEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butEmail.Click, lblEmail.Click
        Dim strLast As String
        strLast = ""
        ' Treats a Nothing text as empty so the ToUpper call below cannot fail on it.
        txtLink.Text = If(txtLink.Text = Nothing, "", txtLink.Text)
        If txtLink.Text.ToUpper.StartsWith("MAILTO") = True Then
            ' Mid is 1-based, so starting at 8 drops the seven characters of "mailto:". For
            ' example, "mailto:x" prefills "x".
            strLast = Mid(txtLink.Text, 8)
        End If

        Dim strTitle = ResMan.GetString("RES_EmailTitle")
        Dim strText = ResMan.GetString("RES_EmailText")
        Dim strEmail As String = InputBox(strText, strTitle, strLast)

        If strEmail <> "" Then
            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = "mailto:" & strEmail
            m_branch.LinkTo = txtLink.Text
            ManageControlStates()
        End If
    End Sub

    ''' <summary>
    ''' Clears every link-related field so a new link does not inherit an old gadget ID, anchor
    ''' Parameter or program flags. The window target is kept, except that an empty one becomes
    ''' "_self". It pushes no undo entry, so each caller pushes one first.
    ''' </summary>
    Private Sub ResetBranch()
        m_branch.LinkTo = ""
        m_branch.GadgetID = 0
        m_branch.BrowserOpenInNewWindow = False
        m_branch.CmdShow = True
        m_branch.IsProgDependant = False
        m_branch.IsCloseApp = False
        m_branch.Parameter = ""
        If m_branch.BrowserWindowName = "" Then
            m_branch.BrowserWindowName = "_self"
        End If
        ManageControlStates()
    End Sub

    Private Sub butDelLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelLink.Click
        ' Deleting is undoable like any other link change.
        m_kernel.PushUndoLink(m_branch, False)

        txtLink.Text = ""
        ResetBranch()
        ManageControlStates()
    End Sub

    Private Sub butPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPage.Click, lblPage.Click
        Dim dlg As New FormPageChooser

        ' The chooser starts from the current link text. It is owned by the first open form so
        ' that it stays above the application window.
        dlg.PageName = txtLink.Text
        dlg.ShowDialog(Application.OpenForms(0))

        If dlg.DialogResult = DialogResult.OK Then
            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = dlg.PageName
            ' ResetBranch has already cleared Parameter, so a page chosen here carries no anchor.
            m_branch.LinkTo = dlg.PageName
            ManageControlStates()
        End If
        dlg.Dispose()

    End Sub

    Private Sub butGadget_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butGadget.Click, lblGadget.Click
        Dim dlg As New FormGadget(m_kernel)
        Dim GadgetID() As Integer
        Dim GadgetName() As String
        Dim p, intNumDbl As Integer

        m_kernel.GetListGadget(GadgetID, GadgetName)
        ' The list starts with the entries at indexes 0, 1, 5, 7, 8, 6, 2 and 4 in that order.
        ' After them come the entries from index 12 upward whose ID is not 4. Entries 3 and 9 to
        ' 11 are not offered.
        dlg.lbGadgets.Items.Add(GadgetName(0))
        dlg.lbGadgets.Items.Add(GadgetName(1))
        dlg.lbGadgets.Items.Add(GadgetName(5))
        dlg.lbGadgets.Items.Add(GadgetName(7))
        dlg.lbGadgets.Items.Add(GadgetName(8))
        dlg.lbGadgets.Items.Add(GadgetName(6))
        dlg.lbGadgets.Items.Add(GadgetName(2))
        dlg.lbGadgets.Items.Add(GadgetName(4))

        '4 = smart object -> on enlève !
        intNumDbl = UBound(GadgetID)
        p = 12 ' la taille du menu en haut
        Do While p <= intNumDbl
            If GadgetID(p) <> 4 Then
                dlg.lbGadgets.Items.Add(GadgetName(p))
            End If
            p += 1
        Loop

        ' Preselects the entry whose ID matches the branch's GadgetID, but only when the current
        ' link is a gadget link.
        If txtLink.Text.ToUpper.StartsWith("GADGET") = True Then
            p = 0
            intNumDbl = UBound(GadgetID)
            Do While p <= intNumDbl
                If GadgetID(p) = m_branch.GadgetID Then
                    dlg.lbGadgets.SelectedItem = GadgetName(p)
                End If
                p += 1
            Loop
        End If
        dlg.ShowDialog(Application.OpenForms(0))

        If dlg.blnOkPressed = True Then
            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            p = 0
            intNumDbl = UBound(GadgetName)

            ' Maps the chosen name back to its ID. The loop does not stop at the first match, so
            ' when names repeat, the last index with that name supplies the ID.
            Do While p <= intNumDbl
                If GadgetName(p) = dlg.lbGadgets.SelectedItem Then
                    m_branch.GadgetID = GadgetID(p)
                End If
                p += 1
            Loop

            txtLink.Text = "GADGET : " + dlg.lbGadgets.SelectedItem
            ' The text box shows the gadget name, while LinkTo stores the numeric ID, for example
            ' "GADGET : 15". FillControls resolves the ID back to a name.
            m_branch.LinkTo = "GADGET : " & m_branch.GadgetID
            ManageControlStates()
        End If
        dlg.Dispose()

    End Sub

    Private Sub butAnchor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butAnchor.Click, lblAnchor.Click
        Dim dlg As New FormAnchorPageChooser

        dlg.AnchorName = txtLink.Text
        dlg.ShowDialog(Application.OpenForms(0))

        If dlg.DialogResult = DialogResult.OK Then
            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = dlg.AnchorName
            Dim strPage As String
            Dim strAnchor As String
            ' An anchor alone becomes LinkTo. A page with an anchor is split, storing the page in
            ' LinkTo and the anchor in Parameter, which is the form FillControls joins again for
            ' display.
            SplitPageAnchor(txtLink.Text, strPage, strAnchor)
            If strPage = "" Then
                'indiquer l'ancre
                m_branch.LinkTo = strAnchor
            Else
                'indiquer une mienne + l'ancre
                m_branch.LinkTo = strPage
                m_branch.Parameter = strAnchor
            End If


            ManageControlStates()
        End If

        dlg.Dispose()

    End Sub

    Public Sub SplitPageAnchor(ByVal link As String, ByRef page As String, ByRef anchor As String)
        'Splits a path into a page anchor composition.
        'ex : #ANCHOR_P1 -> ""  /  #ANCHOR_P1
        'ex : toto.pag#ANCHOR_P1 -> toto.pag  /  #ANCHOR_P1
        Dim lngIndexOf As Long

        ' Both outputs are reset first, so every early exit leaves them empty. A link shorter than
        ' 4 characters, such as "abc", or one without "#ANCHOR_" yields "" and "".
        page = ""
        anchor = ""
        If link.Length < 4 Then Exit Sub
        ' The search is case-sensitive, so a lowercase "#anchor_" is not treated as an anchor.
        lngIndexOf = link.IndexOf("#ANCHOR_")

        If lngIndexOf = -1 Then Exit Sub

        'ici c'est l'ancre
        If lngIndexOf = 0 Then
            anchor = link
            Exit Sub
        End If

        page = link.Substring(0, lngIndexOf)
        anchor = link.Substring(lngIndexOf)

    End Sub

    Private Sub butFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFile.Click, lblFile.Click
        Dim strBefore As String
        strBefore = txtLink.Text

        ' The kernel is handed to the shared dialog helper before each use.
        OpenFile.m_kernel = m_kernel
        strBefore = OpenFile.GetLinkFile(Me, strBefore, True)

        ' Nothing changes when the dialog returns empty or returns the link already shown.
        If strBefore <> "" And strBefore <> txtLink.Text Then
            ' Page files are refused here with an error message. The page button handles them
            ' instead.
            If strBefore.ToUpper.EndsWith(".PAG") Then
                MsgBox(ResMan.GetString("RES_DONT_LINK_TO_PAGE"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                Exit Sub
            End If

            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = strBefore
            m_branch.LinkTo = strBefore
            ManageControlStates()

        End If

    End Sub

    ''' <summary>
    ''' Defaults used when the target does not open a new window: custom size off, 640 by 480, every
    ''' window feature on and no window name. Only the controls change here, not the branch.
    ''' </summary>
    Private Sub FillControlsWithDefaultValues()
        chkDimension.Checked = False
        txtWidth.Text = "640"
        txtHeight.Text = "480"
        chkResizable.Checked = True
        chkMenuBar.Checked = True
        chkToolBar.Checked = True
        chkStatusBar.Checked = True
        chkScrollbars.Checked = True
        txtWindowName.Text = ""
    End Sub


    Private Sub chkDimension_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDimension.CheckedChanged
        If m_blnInitDone = True Then
            If m_kernel Is Nothing = False Then
                ' The undo snapshot is taken before the flag changes. ManageControlStates then
                ' enables or disables width and height to follow the new check state.
                m_kernel.PushUndoLink(m_branch, False)

                ManageControlStates()

                If m_branch Is Nothing = False Then
                    m_branch.BrowserSetDefaultWH = chkDimension.Checked
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This handler and the next three share one pattern: only after init, push undo, then copy one
    ''' check state into the matching branch property.
    ''' </summary>
    Private Sub chkMenuBar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMenuBar.CheckedChanged
        If m_blnInitDone = True Then
            If m_kernel Is Nothing = False Then
                m_kernel.PushUndoLink(m_branch, False)

                If m_branch Is Nothing = False Then
                    m_branch.BrowserMenuBar = chkMenuBar.Checked

                End If
            End If
        End If
    End Sub

    Private Sub chkResizable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkResizable.CheckedChanged
        If m_blnInitDone = True Then
            If m_kernel Is Nothing = False Then
                m_kernel.PushUndoLink(m_branch, False)

                If m_branch Is Nothing = False Then
                    m_branch.BrowserResizeEnable = chkResizable.Checked

                End If
            End If
        End If

    End Sub

    Private Sub chkScrollbars_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkScrollbars.CheckedChanged
        If m_blnInitDone = True Then
            If m_kernel Is Nothing = False Then
                m_kernel.PushUndoLink(m_branch, False)

                If m_branch Is Nothing = False Then
                    m_branch.BrowserScrollBar = chkScrollbars.Checked

                End If
            End If
        End If
    End Sub

    Private Sub chkToolBar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkToolBar.CheckedChanged
        If m_blnInitDone = True Then
            If m_kernel Is Nothing = False Then
                m_kernel.PushUndoLink(m_branch, False)

                If m_branch Is Nothing = False Then
                    m_branch.BrowserToolBar = chkToolBar.Checked
                End If
            End If
        End If

    End Sub

    Private Sub chkStatusBar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStatusBar.CheckedChanged
        If m_blnInitDone = True Then
            If m_kernel Is Nothing = False Then
                m_kernel.PushUndoLink(m_branch, False)

                If m_branch Is Nothing = False Then
                    m_branch.BrowserStatus = chkStatusBar.Checked
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the delete button in step with the link text once loading is done.
    ''' </summary>
    Private Sub txtLink_TextChanged() Handles txtLink.TextChanged
        If m_blnInitDone = True Then
            ManageControlStates()
        End If
    End Sub

    Private Sub txtDelay_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelay.KeyUp
        ' Enter commits through the LostFocus handler without waiting for focus to leave. Escape
        ' restores the stored value and puts the caret at the end.
        If e.KeyCode = Keys.Enter Then
            txtDelay_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            txtDelay.Text = m_branch.delay
            'positions cursor at end of text
            txtDelay.SelectionStart = txtDelay.Text.Length
        End If
    End Sub

    Private Sub txtDelay_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDelay.LostFocus
        Try
            Dim intNewDelay As Single
            ' CSng throws on text that is not a number. The Catch then restores the stored delay.
            intNewDelay = CSng(txtDelay.Text)

            ' Negative delays are clamped, so "-2" is stored as 0. An undo entry is pushed only
            ' when the value actually changes.
            If intNewDelay < 0 Then intNewDelay = 0

            If m_branch.delay <> intNewDelay Then
                m_kernel.PushUndoLink(m_branch, False)
                m_branch.delay = intNewDelay
            End If
        Catch
            txtDelay.Text = m_branch.delay
            're-init
            txtDelay.SelectionStart = txtDelay.Text.Length
        End Try
    End Sub

    Private Sub txtWidth_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWidth.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtWidth_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            txtWidth.Text = m_branch.BrowserW
            'positions cursor at end of text
            txtWidth.SelectionStart = txtWidth.Text.Length
        End If
    End Sub

    Private Sub txtWidth_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWidth.LostFocus
        If m_branch Is Nothing = False Then
            Try
                Dim intNewWidth As Integer
                ' CInt rounds fractional text and throws on text that is not a number, which falls
                ' to the Catch and restores the stored width.
                intNewWidth = CInt(txtWidth.Text)

                ' Width is clamped to 0..5000, so "9000" is stored as 5000.
                If intNewWidth < 0 Then intNewWidth = 0
                If intNewWidth > 5000 Then intNewWidth = 5000


                If m_branch.BrowserW <> intNewWidth Then
                    m_kernel.PushUndoLink(m_branch, False)
                    m_branch.BrowserW = intNewWidth

                End If
            Catch
                txtWidth.Text = m_branch.BrowserW
                're-init
                txtWidth.SelectionStart = txtWidth.Text.Length
            End Try
        End If
    End Sub

    Private Sub txtHeight_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHeight.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtHeight_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            txtHeight.Text = m_branch.BrowserH
            'positions cursor at end of text
            txtHeight.SelectionStart = txtHeight.Text.Length
        End If
    End Sub

    Private Sub txtHeight_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHeight.LostFocus
        If m_branch Is Nothing = False Then
            Try
                Dim intNewHeight As Integer
                ' Parsed and rounded like the width. Failing text restores the stored height.
                intNewHeight = CInt(txtHeight.Text)

                ' Height is clamped to 0..5000, like the width.
                If intNewHeight < 0 Then intNewHeight = 0
                If intNewHeight > 5000 Then intNewHeight = 5000

                If m_branch.BrowserH <> intNewHeight Then
                    m_kernel.PushUndoLink(m_branch, False)
                    m_branch.BrowserH = intNewHeight

                End If


            Catch
                txtHeight.Text = m_branch.BrowserH
                're-init
                txtHeight.SelectionStart = txtHeight.Text.Length
            End Try
        End If
    End Sub

    Private Sub txtTitle_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTitle.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtTitle_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            txtTitle.Text = m_branch.Title
            'positions cursor at end of text
            txtTitle.SelectionStart = txtTitle.Text.Length
        End If
    End Sub


    Private Sub txtTitle_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTitle.LostFocus
        If m_branch Is Nothing = False Then
            Try
                ' Any text is accepted as a title. An undo entry is pushed only when it differs
                ' from the stored title.
                If m_branch.Title <> txtTitle.Text Then
                    m_kernel.PushUndoLink(m_branch, False)
                    m_branch.Title = txtTitle.Text

                End If


            Catch
                txtTitle.Text = m_branch.Title
                're-init
                txtTitle.SelectionStart = txtTitle.Text.Length
            End Try
        End If
    End Sub

    Private Sub txtWindowName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWindowName.KeyUp
        If e.KeyCode = Keys.Enter Then
            txtWindowName_LostFocus(Nothing, Nothing)
        End If

    End Sub

    Private Sub txtWindowName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWindowName.LostFocus
        If m_branch Is Nothing = False Then
            Try
                'test que le nom n'est pas deja utilise mais comme nom d'objet
                Dim objutil As New VBHelpers, bl As Boolean
                ' A non-empty name must pass IsObjectNameValid. When it fails, the message is
                ' shown and the branch is left unchanged, while the text box keeps the typed text.
                If txtWindowName.Text <> "" Then
                    bl = objutil.IsObjectNameValid(m_kernel, txtWindowName.Text)
                    If bl = False Then
                        MsgBox(ResMan.GetString("RES_GENERAL_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                        Exit Sub
                    End If
                End If

                If m_branch.BrowserWindowName <> txtWindowName.Text Then
                    m_kernel.PushUndoLink(m_branch, False)
                    ' An emptied window name is stored as "_blank", so the branch never holds an
                    ' empty custom name from this box.
                    If txtWindowName.Text = "" Then
                        m_branch.BrowserWindowName = "_blank"
                    Else
                        m_branch.BrowserWindowName = txtWindowName.Text
                    End If

                End If

            Catch
            End Try
        End If
    End Sub

    Private Sub cboTarget_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTarget.SelectedIndexChanged
        If m_blnInitDone = True Then
            m_kernel.PushUndoLink(m_branch, False)

            ' The combo index is cast to TARGETS, so the item order in cboTarget must match the
            ' enum.
            Select Case CType(cboTarget.SelectedIndex, TARGETS)            '_self = 0
                '_parent = 1
                '_top = 2
                '_blank = 3
                'Named = 4

            Case TARGETS.SELF

                txtWindowName.Text = "_self"
                m_branch.BrowserWindowName = "_self"

            Case TARGETS.PARENT

                txtWindowName.Text = "_parent"
                m_branch.BrowserWindowName = "_parent"
            Case TARGETS.TOP

                txtWindowName.Text = "_top"
                m_branch.BrowserWindowName = "_top"

            Case TARGETS.BLANK
                txtWindowName.Text = "_blank"
                m_branch.BrowserWindowName = "_blank"

            Case TARGETS.NAMED

                ' A named window cannot be empty or start with "_", the prefix of the reserved
                ' targets. Such text is cleared and "_blank" is stored instead, so typing "_top"
                ' here stores "_blank".
                If txtWindowName.Text = "" Then
                    txtWindowName.Text = ""
                    m_branch.BrowserWindowName = "_blank"
                ElseIf txtWindowName.Text.StartsWith("_") Then
                    txtWindowName.Text = ""
                    m_branch.BrowserWindowName = "_blank"
                Else
                    m_branch.BrowserWindowName = txtWindowName.Text
                End If

            Case TARGETS.IFRAME
                ' When no iframe is selected yet, the first one is picked. An iframe named by the
                ' current window name, after its "Inner" suffix is removed, is preferred when it
                ' is in the list.
                If cboIFrameName.SelectedIndex = -1 And cboIFrameName.Items.Count > 0 Then
                    cboIFrameName.SelectedIndex = 0

                    Dim strNameFromWinName As String

                    strNameFromWinName = m_branch.BrowserWindowName
                    If strNameFromWinName.EndsWith("Inner") Then
                        strNameFromWinName = strNameFromWinName.Substring(0, strNameFromWinName.Length - "Inner".Length)
                    End If
                    If cboIFrameName.Items.Contains(strNameFromWinName) Then
                        cboIFrameName.Text = strNameFromWinName

                    End If
                End If

                txtWindowName.Text = ""
                ' Iframe targets are stored as the iframe name plus "Inner", the form that
                ' FillControls and OpensInNewWindow recognise.
                m_branch.BrowserWindowName = cboIFrameName.Text & "Inner"

            End Select

            ManageControlStates()
        End If


    End Sub

    Private Sub ManageControlStates()

        PanWindow.Enabled = True


        ' The window name box and the iframe combo are enabled only for the Named and IFrame
        ' targets.
        If cboTarget.SelectedIndex = TARGETS.NAMED Or cboTarget.SelectedIndex = TARGETS.IFRAME Then
            Label8.Enabled = True
            txtWindowName.Enabled = True
            cboIFrameName.Enabled = True
        Else
            Label8.Enabled = False
            txtWindowName.Enabled = False
            cboIFrameName.Enabled = False
        End If


        ' Popup window settings apply only to targets that open a new window, Blank and Named,
        ' which match the cases where OpensInNewWindow returns True.
        If cboTarget.SelectedIndex = TARGETS.BLANK Or cboTarget.SelectedIndex = TARGETS.NAMED Then
            GroupBoxSettings.Enabled = True
        Else
            GroupBoxSettings.Enabled = False
        End If

        ' The iframe combo and the window name text box share one place. Only the one that suits
        ' the target is visible.
        If cboTarget.SelectedIndex = TARGETS.IFRAME Then
            cboIFrameName.Visible = True
            txtWindowName.Visible = False
        Else
            cboIFrameName.Visible = False
            txtWindowName.Visible = True
        End If

        ' This assignment replaces the state set above, so the iframe combo is enabled whenever it
        ' has items, whatever the target.
        cboIFrameName.Enabled = cboIFrameName.Items.Count > 0

        If txtLink.Text = "" Then
            butDelLink.Enabled = False
        Else
            butDelLink.Enabled = True
        End If

        ' Width and height can be edited only when the custom size check box is on.
        If chkDimension.Checked = False Then
            txtWidth.Enabled = False
            txtHeight.Enabled = False
        Else
            txtWidth.Enabled = True
            txtHeight.Enabled = True
        End If

    End Sub

    Private Sub cboIFrameName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboIFrameName.SelectedIndexChanged
        ' An index of -1 is ignored. A write and an undo entry happen only when the derived "name
        ' + Inner" differs from the stored window name.
        If m_blnInitDone = True AndAlso cboIFrameName.SelectedIndex <> -1 Then
            If m_branch.BrowserWindowName <> cboIFrameName.Text & "Inner" Then
                m_kernel.PushUndoLink(m_branch, False)
                m_branch.BrowserWindowName = cboIFrameName.Text & "Inner"
            End If
        End If
    End Sub

    Private Sub butPhone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPhone.Click, lblPhoneCall.Click
        Dim strLast As String

        strLast = ""
        If txtLink.Text.ToUpper.StartsWith("TEL:") = True Then
            ' Mid is 1-based, so starting at 5 drops the four characters of "tel:". For example,
            ' "tel:123" prefills "123".
            strLast = Mid(txtLink.Text, 5)
        End If

        Dim strTitle = ResMan.GetString("RES_PhoneTitle")
        Dim strText = ResMan.GetString("RES_PhoneText")
        Dim strEmail As String = InputBox(strText, strTitle, strLast)

        If strEmail <> "" Then
            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            ' The number is stored as typed behind a lowercase "tel:" prefix, which FillControls
            ' recognises in any case.
            txtLink.Text = "tel:" & strEmail
            m_branch.LinkTo = txtLink.Text
            ManageControlStates()
        End If

    End Sub

#End Region

End Class
