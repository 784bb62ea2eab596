''' <summary>
''' A settings panel for a single link branch. It shows and edits where the link points, which
''' browser window or iframe it opens in, the pop-up window's size and chrome, the title, the delay
''' and the jQuery page effect. FillControls copies m_branch into the controls while m_blnInitDone
''' is False, so that the change handlers ignore the values it sets. After loading, each edit
''' handler calls m_kernel.PushUndoLink(m_branch, False) before changing m_branch, so undo captures
''' the earlier state. The link-type buttons also call ResetBranch before writing the new link.
''' ManageControlStates then enables or shows controls according to the target combo's position (0
''' self, 1 parent, 2 top, 3 blank, 4 named, 5 iframe).
''' </summary>
<CLSCompliant(False)> _
Public Class LMTabjQBranch

#Region "Declarations"

    ''' <summary>
    ''' Looks up the localized titles, prompts and error messages from the "LanneTec.strings"
    ''' resources embedded in this control's assembly.
    ''' </summary>
    Dim ResMan As New System.Resources.ResourceManager("LanneTec.strings", Me.GetType.Assembly)
    ''' <summary>
    ''' Reused by butFile_Click for the file-link dialog; its m_kernel is assigned just before each
    ''' use.
    ''' </summary>
    Dim OpenFile As New ClassOpenFile
    ''' <summary>
    ''' False while FillControls copies branch values into the controls, so the CheckedChanged,
    ''' TextChanged and SelectedIndexChanged handlers neither push undo entries nor write back to
    ''' m_branch. It is set to True only at the end of a successful fill.
    ''' </summary>
    Dim m_blnInitDone As Boolean = False

    ''' <summary>
    ''' Combo item that shows a readable label through ToString while keeping a separate stored
    ''' value, as used for the page-effect list.
    ''' </summary>
    Public Class cItem
        Public text As String
        Public value As String
        Public Overrides Function ToString() As String
            Return text
        End Function
        Public Sub New(ByVal t As String, ByVal v As String)
            text = t
            value = v
        End Sub
    End Class

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Must follow InitializeComponent, because the child controls it receives only exist once
        ' the designer code has created them.
        VBHelpers.LMInitControlsButton(Me.Controls)

    End Sub

#End Region

#Region "Sub FillControls"

    ''' <summary>
    ''' Rebuilds every control from m_branch. It does nothing when no branch is set. Each successful
    ''' path ends with ManageControlStates followed by m_blnInitDone = True, including the early
    ''' exit for an empty link.
    ''' </summary>
    Public Overrides Sub FillControls()


        If Not (m_branch Is Nothing) Then

            Dim ObName() As String
            Dim obj As LMHypKernelWrp11.CLMObject
            Dim Element As LMHypKernelWrp11.CLMObject
            Dim LinkUpper As String

            ' Cleared first, because the assignments below raise change events that would
            ' otherwise record undo steps and write the same values back.
            m_blnInitDone = False

            cboIFrameName.Items.Clear()

            ' Lists every kernel object whose dllname is LMIFRAME.DLL as a possible iframe target.
            ' Objects the kernel cannot resolve by name are skipped.
            m_kernel.GetListObjectName(ObName)
            For Each a As String In ObName
                m_kernel.GetObjectFromName(a, obj)
                If Not (obj Is Nothing) Then
                    If obj.dllname = "LMIFRAME.DLL" Then
                        cboIFrameName.Items.Add(obj.objectname)
                    End If
                End If
            Next

            ' Emptied so the fallback near the end can tell whether any of the link-type checks
            ' filled the text box.
            txtLink.Text = ""

            txtDelay.Text = CStr(m_branch.delay)

            'TargetWindows
            txtWindowName.Text = m_branch.BrowserWindowName

            ' Maps the stored window name onto the target combo positions. An empty name counts as
            ' "_self". Any other name is checked against the iframe objects.
            Select Case m_branch.BrowserWindowName
                Case "_self", ""
                    cboTarget.SelectedIndex = 0
                Case "_parent"
                    cboTarget.SelectedIndex = 1
                Case "_top"
                    cboTarget.SelectedIndex = 2
                Case "_blank"
                    cboTarget.SelectedIndex = 3
                Case Else

                    'test if window is an iframe defined in tree object
                    Dim WinName As String

                    WinName = m_branch.BrowserWindowName
                    ' An iframe target is stored as the iframe's object name followed by "Inner",
                    ' so the suffix is removed before the lookup; for example, "Frame1Inner" is
                    ' looked up as "Frame1".
                    If WinName.EndsWith("Inner") Then
                        WinName = WinName.Substring(0, WinName.Length - "Inner".Length)
                    End If

                    ' A name that resolves to an LMIFRAME.DLL object selects position 5 and that
                    ' iframe. A name that resolves to any other object, or to nothing, is treated
                    ' as a named window at position 4.
                    m_kernel.GetObjectFromName(WinName, Element)

                    If Not (Element Is Nothing) Then
                        If Element.dllname = "LMIFRAME.DLL" Then
                            cboTarget.SelectedIndex = 5
                            cboIFrameName.Text = Element.objectname
                        Else
                            cboTarget.SelectedIndex = 4
                        End If
                    Else
                        cboTarget.SelectedIndex = 4
                    End If

            End Select

            ' Window size and chrome options are loaded only for targets that open a new window.
            ' Otherwise the defaults are shown, and FillControlsWithDefaultValues also blanks
            ' txtWindowName, which was filled just above. For example, "_self" or "Frame1Inner"
            ' ends up with an empty window-name box.
            If OpensInNewWindow() Then

                ' Width and height are copied only when custom dimensions are on. Otherwise the
                ' two text boxes keep whatever they already held.
                chkDimension.Checked = m_branch.BrowserSetDefaultWH
                If chkDimension.Checked Then
                    txtWidth.Text = CStr(m_branch.BrowserW)
                    txtHeight.Text = CStr(m_branch.BrowserH)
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
            ' The effect combo is rebuilt and preselected here while m_blnInitDone is still False,
            ' so its SelectedIndexChanged handler does not record an undo step.
            FillComboPageEffect(m_branch.jQEffect)

            ' The upper-cased copy is used only for the prefix and suffix tests. The text box
            ' always receives the original LinkTo or a value built from it.
            LinkUpper = m_branch.LinkTo.ToUpper

            ' An empty link needs no further interpretation, but control states and the init flag
            ' must still be set before leaving.
            If LinkUpper = "" Then

                txtLink.Text = ""

                ManageControlStates()
                m_blnInitDone = True
                Exit Sub
            End If
            ' Each of these checks copies LinkTo unchanged, as does the fallback at the end. Only
            ' the gadget and page-plus-anchor cases below display something different, and they
            ' overwrite whatever these lines set.
            If LinkUpper.StartsWith("MAILTO:") Then
                txtLink.Text = m_branch.LinkTo
            End If
            If LinkUpper.StartsWith("TEL:") Then
                txtLink.Text = m_branch.LinkTo
            End If
            If LinkUpper.StartsWith("#ANCHOR_") Then
                txtLink.Text = m_branch.LinkTo
            End If
            If LinkUpper.StartsWith("JAVASCRIPT:") Then
                txtLink.Text = m_branch.LinkTo
            End If
            If VBHelpers.IsExternalLink(LinkUpper) Then
                txtLink.Text = m_branch.LinkTo
            End If
            If LinkUpper.EndsWith("PAG") Then
                txtLink.Text = m_branch.LinkTo
            End If
            If LinkUpper.EndsWith("EXE") Then
                txtLink.Text = m_branch.LinkTo
            End If
            If LinkUpper.EndsWith("COM") Then
                txtLink.Text = m_branch.LinkTo
            End If

            ' A gadget link stores its numeric ID, for example "GADGET : 3". The ID is resolved
            ' through the kernel's gadget list so the box shows "GADGET : " followed by the
            ' gadget's name.
            If LinkUpper.StartsWith("GADGET") And m_branch.GadgetID > 0 Then
                Dim GadgetID() As Integer
                Dim GadgetName() As String
                Dim i As Integer
                Dim Libelle As String

                m_kernel.GetListGadget(GadgetID, GadgetName)

                For i = 0 To UBound(GadgetID)
                    If GadgetID(i) = m_branch.GadgetID Then
                        Libelle = (GadgetName(i))
                    End If
                Next i
                txtLink.Text = "GADGET : " & Libelle

            End If

            ' A page link whose Parameter holds an anchor is shown joined back together; for
            ' example, LinkTo "home.pag" with Parameter "#ANCHOR_top" shows "home.pag#ANCHOR_top".
            ' SplitPageAnchor performs the reverse split.
            If m_branch.Parameter.ToUpper().StartsWith("#ANCHOR_") And LinkUpper.EndsWith(".PAG") Then
                txtLink.Text = m_branch.LinkTo & m_branch.Parameter
            End If

            ' Covers any link that matched none of the checks above, so the stored link is always
            ' displayed.
            If txtLink.Text = "" Then
                txtLink.Text = m_branch.LinkTo
            End If

            ManageControlStates()
            m_blnInitDone = True

        End If

    End Sub

    ''' <summary> a branch opens in a new window when its browser window name is "_blank" or a named window that is not an iframe </summary>
    Private Function OpensInNewWindow() As Boolean

        ' "_self", "_parent", "_top" and an empty name reuse an existing window, and a name ending
        ' in "Inner" is an iframe. "_blank" and every other name count as a new window.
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

                If m_branch.BrowserWindowName.EndsWith("Inner") Then
                    Return False
                Else
                    Return True
                End If

        End Select

    End Function

#End Region

#Region "type buttons : URL/EMail/Gadget etc"

    ''' <summary>
    ''' Asks for a URL, prefilled with the current text only when the stored link is already
    ''' external. On Cancel or empty input the function falls through and returns Nothing, which VB
    ''' compares equal to "", so the callers' s &lt;&gt; "" checks skip it.
    ''' </summary>
    Private Function getURLStrResp() As String
        Dim s As String = ""

        If VBHelpers.IsExternalLink(m_branch.LinkTo) Then
            s = txtLink.Text
        End If

        'propose previous link
        Dim a As String = ResMan.GetString("RES_URLTITLE")
        Dim b As String = ResMan.GetString("RES_URLTEXT")

        s = InputBox(b, a, s)

        If (s <> "") Then

            If s.ToUpper().StartsWith("WWW.") Then
                s = "https://" & s
            End If

            ' A value that is neither external nor relative (containing "./") only raises a
            ' warning. The value is still returned and stored.
            If Not VBHelpers.IsExternalLink(s) And Not s.Contains("./") Then
                MsgBox(ResMan.GetString("RES_URL_BAD_FORMAT"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            End If

            Return s
        End If
    End Function
    ''' <summary>
    ''' Used by both the button and its label.
    ''' </summary>
    Private Sub butURL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butURL.Click, lblUrl.Click
        Dim s As String = ""

        s = getURLStrResp()

        If s <> "" Then
            ' Every link-type handler records undo before ResetBranch, so undoing restores the
            ' branch as it was before the old link was cleared.
            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = s
            m_branch.LinkTo = s

            ManageControlStates()
        End If
    End Sub
    Private Sub butEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butEmail.Click, lblEmail.Click
        Dim s As String = ""
        Dim a As Object
        Dim b As Object

        If txtLink.Text.ToUpper().StartsWith("MAILTO:") Then
            s = Mid(txtLink.Text, 8)
        End If

        'propose previous link
        a = ResMan.GetString("RES_EmailTitle")
        b = ResMan.GetString("RES_EmailText")
        s = InputBox(b, a, s)

        If (s <> "") Then

            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = "mailto:" & s
            m_branch.LinkTo = txtLink.Text
            ManageControlStates()
        End If

    End Sub
    ''' <summary>
    ''' Clears every field a previous link type may have set, such as the gadget ID, the anchor
    ''' Parameter or the application flags, so switching link types leaves nothing stale. It does
    ''' not touch the target window or size settings.
    ''' </summary>
    Private Sub ResetBranch()

        m_branch.LinkTo = ""
        m_branch.GadgetID = 0
        m_branch.BrowserOpenInNewWindow = False
        m_branch.CmdShow = True
        m_branch.IsProgDependant = False
        m_branch.IsCloseApp = False
        m_branch.Parameter = ""

        ManageControlStates()

    End Sub
    ''' <summary>
    ''' Empties both the text box and the branch link. An undo entry is recorded first.
    ''' </summary>
    Private Sub butDelLink_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butDelLink.Click

        m_kernel.PushUndoLink(m_branch, False)
        txtLink.Text = ""

        ResetBranch()

        ManageControlStates()

    End Sub
    ''' <summary>
    ''' The chooser starts with the current link text as its page. Nothing changes unless it closes
    ''' with OK.
    ''' </summary>
    Private Sub butPage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butPage.Click, lblPage.Click
        Dim f As New FormPageChooser

        f.PageName = txtLink.Text
        f.ShowDialog(Application.OpenForms.Item(0))

        If f.DialogResult = DialogResult.OK Then

            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = f.PageName
            m_branch.LinkTo = f.PageName
            ManageControlStates()
        End If

    End Sub
    ''' <summary>
    ''' Fills the gadget chooser from the kernel's parallel ID and name arrays, which share their
    ''' indexes.
    ''' </summary>
    Private Sub butGadget_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butGadget.Click, lblGadget.Click
        Dim f As New FormGadget(m_kernel)
        Dim i, x As Integer
        Dim GadgetName() As String
        Dim GadgetID() As Integer

        m_kernel.GetListGadget(GadgetID, GadgetName)

        ' The first entries come from fixed positions of the kernel's list, added in this exact
        ' display order.
        f.lbGadgets.Items.Add(GadgetName(0))
        f.lbGadgets.Items.Add(GadgetName(1))
        f.lbGadgets.Items.Add(GadgetName(5))
        f.lbGadgets.Items.Add(GadgetName(7))
        f.lbGadgets.Items.Add(GadgetName(8))
        f.lbGadgets.Items.Add(GadgetName(6))
        f.lbGadgets.Items.Add(GadgetName(2))
        f.lbGadgets.Items.Add(GadgetName(4))

        ' From index 12 onward, every gadget whose ID is not 4 is appended after the fixed
        ' entries.
        For x = 12 To UBound(GadgetID) Step 1
            If GadgetID(x) <> 4 Then f.lbGadgets.Items.Add(GadgetName(x))
        Next x

        ' Preselects the branch's current gadget only when the link already is a gadget link.
        If txtLink.Text.ToUpper.StartsWith("GADGET") Then
            For i = 0 To UBound(GadgetID)
                If GadgetID(i) = m_branch.GadgetID Then f.lbGadgets.SelectedItem = GadgetName(i)
            Next i
        End If

        f.ShowDialog(Application.OpenForms.Item(0))

        If f.blnOkPressed Then

            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()

            ' Maps the chosen name back to its ID through the parallel arrays. If the same name
            ' appears more than once, the last matching ID wins.
            For i = 0 To UBound(GadgetName)
                If GadgetName(i) = f.lbGadgets.SelectedItem Then
                    m_branch.GadgetID = GadgetID(i)
                End If
            Next i

            ' The text box shows the gadget's name, while LinkTo stores its numeric ID.
            ' FillControls converts the ID back to the name when it loads the branch.
            txtLink.Text = "GADGET : " + f.lbGadgets.SelectedItem

            m_branch.LinkTo = "GADGET : " & m_branch.GadgetID
            ManageControlStates()
        End If

    End Sub
    ''' <summary>
    ''' The chooser returns a combined "page#ANCHOR_name" or "#ANCHOR_name" string, which is split
    ''' into LinkTo and Parameter below. The dialog is disposed whatever the result.
    ''' </summary>
    Private Sub butAnchor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butAnchor.Click, lblAnchor.Click
        Dim AnchorForm As New FormAnchorPageChooser
        Dim StrPage As String
        Dim StrAnchor As String

        AnchorForm.AnchorName = txtLink.Text
        AnchorForm.ShowDialog(Application.OpenForms.Item(0))

        If AnchorForm.DialogResult = DialogResult.OK Then

            m_kernel.PushUndoLink(m_branch, False)

            ResetBranch()

            txtLink.Text = AnchorForm.AnchorName

            'Split in page + anchor
            SplitPageAnchor(txtLink.Text, StrPage, StrAnchor)

            ' An anchor on the current page goes into LinkTo itself. An anchor on another page
            ' keeps the page in LinkTo and the anchor in Parameter. If the returned text has no
            ' "#ANCHOR_" marker, both parts come back empty and LinkTo stays empty.
            If StrPage = "" Then
                m_branch.LinkTo = StrAnchor
            Else
                m_branch.LinkTo = StrPage
                m_branch.Parameter = StrAnchor
            End If

            ManageControlStates()
        End If

        AnchorForm.Dispose()

    End Sub
    ''' <summary>
    ''' Used in Anchor_Click
    ''' </summary>
    ''' <param name="link">The link</param>
    ''' <param name="page">Will hold the page</param>
    ''' <param name="anchor">Will hold the anchor</param>
    Public Sub SplitPageAnchor(ByVal link As String, ByRef page As String, ByRef anchor As String)
        ' Both outputs are reset first, so any input that is not recognized yields two empty
        ' strings.
        page = ""
        anchor = ""

        ' The marker search is case-sensitive and applies only to links of at least 4 characters.
        If link.Length >= 4 Then

            ' For example, "home.pag#ANCHOR_top" splits into page "home.pag" and anchor
            ' "#ANCHOR_top", while "#ANCHOR_top" at position 0 becomes the anchor alone with an
            ' empty page.
            Dim position As Long = link.IndexOf("#ANCHOR_")
            If Not (position = -1) Then
                If position = 0 Then

                    anchor = link

                Else

                    page = link.Substring(0, CInt(position))
                    anchor = link.Substring(CInt(position))
                End If
            End If
        End If
    End Sub
    Private Sub butFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butFile.Click, lblFile.Click
        Dim s As String = txtLink.Text

        ' ClassOpenFile needs the current kernel, which can differ from one fill to the next, so
        ' it is assigned on every click.
        OpenFile.m_kernel = m_kernel

        s = OpenFile.GetLinkFile(Me, s, True)

        ' Only a non-empty result that differs from the current link is applied. Picking the same
        ' file again records no undo step.
        If s <> "" And s <> txtLink.Text Then

            ' Page files are refused here with a message. Pages are linked through butPage_Click
            ' instead.
            If s.ToUpper.EndsWith(".PAG") Then
                MsgBox(ResMan.GetString("RES_DONT_LINK_TO_PAGE"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Else
                m_kernel.PushUndoLink(m_branch, False)
                ResetBranch()
                txtLink.Text = s
                m_branch.LinkTo = s
                ManageControlStates()
            End If
        End If

    End Sub
#End Region

#Region "Sub FillControlsWithDefaultValues"

    ''' <summary>
    ''' Defaults shown when the target does not open a new window. They fill the controls only and
    ''' are not written to m_branch.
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

#End Region

#Region "jQuery page effects"

    ''' <summary>
    ''' Refills the effect list each time and selects the item whose stored value equals itemsel
    ''' exactly, including case. When nothing matches, the combo is left without a selection.
    ''' </summary>
    Private Sub FillComboPageEffect(ByVal itemsel As String)

        cboPageEffect.Items.Clear()
        cboPageEffect.Items.Add(New cItem("None", "none"))
        cboPageEffect.Items.Add(New cItem("Fade", "fade"))
        cboPageEffect.Items.Add(New cItem("Pop", "pop"))
        cboPageEffect.Items.Add(New cItem("Flip", "flip"))
        cboPageEffect.Items.Add(New cItem("Turn", "turn"))
        cboPageEffect.Items.Add(New cItem("Flow", "flow"))
        cboPageEffect.Items.Add(New cItem("Slide", "slide"))
        cboPageEffect.Items.Add(New cItem("Slide Up", "Slideup"))
        cboPageEffect.Items.Add(New cItem("Slide Down", "Slidedown"))

        ' The loop stops at the first match, so only one item can be selected.
        For Each item As cItem In cboPageEffect.Items
            If item.value = itemsel Then
                cboPageEffect.SelectedItem = item
                Exit Sub
            End If
        Next

    End Sub

#End Region

#Region "Tab Settings"

    ''' <summary>
    ''' Each of these checkbox handlers is gated by m_blnInitDone and records undo before copying
    ''' its checked state into the matching branch property.
    ''' </summary>
    Private Sub chkDimension_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDimension.CheckedChanged
        If m_blnInitDone Then
            If Not (m_kernel Is Nothing) Then

                m_kernel.PushUndoLink(m_branch, False)
                ' Refreshes the control states so the width and height boxes follow the new
                ' checked state. ManageControlStates reads the checkbox itself, so it may run
                ' before m_branch is updated.
                ManageControlStates()

                If Not (m_branch Is Nothing) Then
                    m_branch.BrowserSetDefaultWH = chkDimension.Checked
                End If

            End If
        End If
    End Sub
    Private Sub chkMenuBar_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkMenuBar.CheckedChanged
        If m_blnInitDone Then
            If Not (m_kernel Is Nothing) Then

                m_kernel.PushUndoLink(m_branch, False)

                If Not (m_branch Is Nothing) Then
                    m_branch.BrowserMenuBar = chkMenuBar.Checked
                End If

            End If
        End If
    End Sub
    Private Sub chkResizable_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkResizable.CheckedChanged
        If m_blnInitDone Then
            If Not (m_kernel Is Nothing) Then

                m_kernel.PushUndoLink(m_branch, False)

                If Not (m_branch Is Nothing) Then
                    m_branch.BrowserResizeEnable = chkResizable.Checked
                End If

            End If
        End If
    End Sub
    Private Sub chkScrollbars_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkScrollbars.CheckedChanged
        If m_blnInitDone Then
            If Not (m_kernel Is Nothing) Then

                m_kernel.PushUndoLink(m_branch, False)

                If Not (m_branch Is Nothing) Then
                    m_branch.BrowserScrollBar = chkScrollbars.Checked
                End If

            End If
        End If
    End Sub
    Private Sub chkToolBar_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkToolBar.CheckedChanged
        If m_blnInitDone Then
            If Not (m_kernel Is Nothing) Then

                m_kernel.PushUndoLink(m_branch, False)

                If Not (m_branch Is Nothing) Then
                    m_branch.BrowserToolBar = chkToolBar.Checked
                End If

            End If
        End If
    End Sub
    Private Sub chkStatusBar_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkStatusBar.CheckedChanged
        If m_blnInitDone Then
            If Not (m_kernel Is Nothing) Then

                m_kernel.PushUndoLink(m_branch, False)

                If Not (m_branch Is Nothing) Then
                    m_branch.BrowserStatus = chkStatusBar.Checked
                End If

            End If
        End If
    End Sub
#End Region

#Region "Link"
    ''' <summary>
    ''' Once loaded, any change to the link text updates whether the delete-link button is enabled.
    ''' </summary>
    Private Sub txtLink_TextChanged() Handles txtLink.TextChanged
        If m_blnInitDone Then
            ManageControlStates()
        End If
    End Sub
#End Region

#Region "Delay"
    ''' <summary>
    ''' Enter commits through the LostFocus handler, which ignores its arguments. Escape restores
    ''' the stored delay and puts the caret at the end.
    ''' </summary>
    Private Sub txtDelay_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDelay.KeyUp
        If e.KeyCode = Keys.Enter Then txtDelay_LostFocus(Nothing, Nothing)

        If e.KeyCode = Keys.Escape Then
            txtDelay.Text = CStr(m_branch.delay)
            txtDelay.SelectionStart = txtDelay.Text.Length
        End If
    End Sub
    ''' <summary>
    ''' Parses the delay as a Single. Text that cannot be converted is replaced by the stored value
    ''' instead of being saved.
    ''' </summary>
    Private Sub txtDelay_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtDelay.LostFocus
        Try

            Dim r As Single
            r = CSng(txtDelay.Text)

            ' Negative delays are clamped, so "-2" is stored as 0.
            If r < 0 Then r = 0

            ' An undo entry is recorded only when the value really changes, so tabbing out of an
            ' unchanged box adds nothing.
            If m_branch.delay <> r Then
                m_kernel.PushUndoLink(m_branch, False)
                m_branch.delay = r
            End If

        Catch ex As Exception
            txtDelay.Text = CStr(m_branch.delay)
            txtDelay.SelectionStart = txtDelay.Text.Length
        End Try
    End Sub
#End Region

#Region "Width"
    ''' <summary>
    ''' Same Enter and Escape handling as the delay box, applied to the width.
    ''' </summary>
    Private Sub txtWidth_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWidth.KeyUp
        If e.KeyCode = Keys.Enter Then txtWidth_LostFocus(Nothing, Nothing)

        If e.KeyCode = Keys.Escape Then
            txtWidth.Text = CStr(m_branch.BrowserW)
            txtWidth.SelectionStart = txtWidth.Text.Length
        End If

    End Sub
    ''' <summary>
    ''' CInt rounds fractional input, so "640.6" gives 641. Text that cannot be converted restores
    ''' the stored width.
    ''' </summary>
    Private Sub txtWidth_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtWidth.LostFocus
        If Not (m_branch Is Nothing) Then
            Try

                Dim v As Integer

                v = CInt(txtWidth.Text)

                ' Clamped to 0 through 5000, so "7000" is saved as 5000.
                If v < 0 Then v = 0
                If v > 5000 Then v = 5000

                If m_branch.BrowserW <> v Then
                    m_kernel.PushUndoLink(m_branch, False)
                    m_branch.BrowserW = v
                End If

            Catch ex As Exception
                txtWidth.Text = CStr(m_branch.BrowserW)
                txtWidth.SelectionStart = txtWidth.Text.Length
            End Try
        End If
    End Sub
#End Region

#Region "Height"
    Private Sub txtHeight_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtHeight.KeyUp
        If e.KeyCode = Keys.Enter Then txtHeight_LostFocus(Nothing, Nothing)

        If e.KeyCode = Keys.Escape Then
            txtHeight.Text = CStr(m_branch.BrowserH)
            txtHeight.SelectionStart = txtHeight.Text.Length
        End If

    End Sub
    ''' <summary>
    ''' Same parsing, clamping to 0 through 5000 and undo rule as the width, applied to BrowserH.
    ''' </summary>
    Private Sub txtHeight_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtHeight.LostFocus
        If Not (m_branch Is Nothing) Then
            Try
                Dim v As Integer

                v = CInt(txtHeight.Text)

                If v < 0 Then v = 0
                If v > 5000 Then v = 5000

                If m_branch.BrowserH <> v Then
                    m_kernel.PushUndoLink(m_branch, False)
                    m_branch.BrowserH = v
                End If
            Catch ex As Exception
                txtHeight.Text = CStr(m_branch.BrowserH)
                txtHeight.SelectionStart = txtHeight.Text.Length
            End Try
        End If
    End Sub
#End Region

#Region "Title"
    ''' <summary>
    ''' Enter commits the title. Escape restores the stored title.
    ''' </summary>
    Private Sub txtTitle_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTitle.KeyUp
        If e.KeyCode = Keys.Enter Then txtTitle_LostFocus(Nothing, Nothing)

        If e.KeyCode = Keys.Escape Then
            txtTitle.Text = m_branch.Title
            txtTitle.SelectionStart = txtTitle.Text.Length
        End If

    End Sub
    ''' <summary>
    ''' The title is stored as typed, with no validation. Undo is recorded only when the text
    ''' differs.
    ''' </summary>
    Private Sub txtTitle_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtTitle.LostFocus
        If Not (m_branch Is Nothing) Then
            Try

                If m_branch.Title <> txtTitle.Text Then
                    m_kernel.PushUndoLink(m_branch, False)
                    m_branch.Title = txtTitle.Text
                End If
            Catch ex As Exception
                txtTitle.Text = m_branch.Title
                txtTitle.SelectionStart = txtTitle.Text.Length
            End Try
        End If
    End Sub
#End Region

#Region "WindowName"
    Private Sub txtWindowName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtWindowName.KeyUp
        If e.KeyCode = Keys.Enter Then txtWindowName_LostFocus(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Validates and stores a custom window name. Enter reaches this handler directly through
    ''' txtWindowName_KeyUp.
    ''' </summary>
    Private Sub txtWindowName_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtWindowName.LostFocus
        If Not (m_branch Is Nothing) Then
            Try

                Dim Helper As New VBHelpers

                ' A non-empty name must pass the kernel's object-name check. When it fails, a
                ' message is shown and the invalid text remains in the box without being saved.
                If txtWindowName.Text <> "" Then
                    If Not (Helper.IsObjectNameValid(m_kernel, txtWindowName.Text)) Then
                        MsgBox(ResMan.GetString("RES_GENERAL_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                        Exit Sub
                    End If
                End If

                If m_branch.BrowserWindowName <> txtWindowName.Text Then

                    m_kernel.PushUndoLink(m_branch, False)

                    ' Clearing the box stores "_blank", so an empty name still opens a new window.
                    If txtWindowName.Text = "" Then
                        m_branch.BrowserWindowName = "_blank"
                    Else
                        m_branch.BrowserWindowName = txtWindowName.Text
                    End If

                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
#End Region

#Region "Link Target"
    ''' <summary>
    ''' Translates the chosen target into the stored window name, keeping txtWindowName in step with
    ''' it.
    ''' </summary>
    Private Sub cboTarget_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTarget.SelectedIndexChanged
        If m_blnInitDone Then
            m_kernel.PushUndoLink(m_branch, False)

            ' The cast relies on the TARGETS members keeping the same positions that FillControls
            ' and ManageControlStates use as raw numbers 0 to 5.
            Select Case CType(cboTarget.SelectedIndex, TARGETS)
                Case TARGETS.[SELF]
                    txtWindowName.Text = "_self"
                    m_branch.BrowserWindowName = "_self"
                Case TARGETS.[PARENT]
                    txtWindowName.Text = "_parent"
                    m_branch.BrowserWindowName = "_parent"
                Case TARGETS.[TOP]
                    txtWindowName.Text = "_top"
                    m_branch.BrowserWindowName = "_top"
                Case TARGETS.BLANK
                    txtWindowName.Text = "_blank"
                    m_branch.BrowserWindowName = "_blank"
                ' A named target needs a real name. An empty name, or one starting with "_" such
                ' as "_top", clears the box and falls back to "_blank".
                Case TARGETS.NAMED
                    If txtWindowName.Text = "" Then
                        txtWindowName.Text = ""
                        m_branch.BrowserWindowName = "_blank"
                    ElseIf txtWindowName.Text.StartsWith("_") Then
                        txtWindowName.Text = ""
                        m_branch.BrowserWindowName = "_blank"
                    Else
                        m_branch.BrowserWindowName = txtWindowName.Text
                    End If
                ' Choosing an iframe stores the iframe's name followed by "Inner" and clears the
                ' named-window text.
                Case TARGETS.IFRAME

                    ' When no iframe is selected yet, the first one is chosen. The handler then
                    ' tries to keep the iframe the branch already pointed to by stripping "Inner"
                    ' from the stored name.
                    If cboIFrameName.SelectedIndex = -1 And cboIFrameName.Items.Count > 0 Then

                        cboIFrameName.SelectedIndex = 0

                        Dim w As String

                        w = m_branch.BrowserWindowName
                        If w.EndsWith("Inner") Then
                            w = w.Substring(0, w.Length - "Inner".Length)
                        End If

                        If cboIFrameName.Items.Contains(w) Then
                            cboIFrameName.Text = w
                        End If
                    End If

                    txtWindowName.Text = ""
                    ' For example, selecting "Frame1" stores "Frame1Inner", the form FillControls
                    ' expects.
                    m_branch.BrowserWindowName = cboIFrameName.Text & "Inner"

            End Select

            ManageControlStates()

        End If
    End Sub
    ''' <summary>
    ''' Derives enabled and visible states from the target position, the iframe list, the link text
    ''' and the dimension checkbox. It only changes controls and never touches m_branch.
    ''' </summary>
    Private Sub ManageControlStates()
        PanWindow.Enabled = True

        ' The name row is usable only for the named (4) and iframe (5) targets.
        If cboTarget.SelectedIndex = 4 Or cboTarget.SelectedIndex = 5 Then
            Label8.Enabled = True
            txtWindowName.Enabled = True
            cboIFrameName.Enabled = True
        Else
            Label8.Enabled = False
            txtWindowName.Enabled = False
            cboIFrameName.Enabled = False
        End If

        ' Size and chrome settings apply only to targets that open a new window: blank (3) and
        ' named (4).
        GroupBoxSettings.Enabled = cboTarget.SelectedIndex = 3 Or cboTarget.SelectedIndex = 4

        If cboTarget.SelectedIndex = 5 Then
            'Iframe
            cboIFrameName.Visible = True
            txtWindowName.Visible = False
        Else
            cboIFrameName.Visible = False
            txtWindowName.Visible = True
        End If

        ' Replaces the enabled state set above: the iframe combo is enabled whenever it has
        ' entries, although outside target 5 it stays hidden.
        cboIFrameName.Enabled = cboIFrameName.Items.Count > 0

        ' There is nothing to delete when the link text is empty.
        If txtLink.Text = "" Then
            butDelLink.Enabled = False
        Else
            butDelLink.Enabled = True
        End If

        ' The width and height boxes are editable only when custom dimensions are checked.
        txtWidth.Enabled = chkDimension.Checked
        txtHeight.Enabled = chkDimension.Checked
    End Sub
    ''' <summary>
    ''' Unlike the other handlers, this one is not gated by m_blnInitDone and records no undo entry.
    ''' Any real selection, including one made while loading, rewrites the window name as the iframe
    ''' name followed by "Inner".
    ''' </summary>
    Private Sub cboIFrameName_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboIFrameName.SelectedIndexChanged
        If cboIFrameName.SelectedIndex <> -1 Then
            m_branch.BrowserWindowName = cboIFrameName.Text & "Inner"
        End If
    End Sub

#End Region

#Region "Phone"

    ''' <summary>
    ''' Works like the email button, but with a "tel:" prefix. Mid(…, 5) skips its four characters,
    ''' so "tel:123" is proposed as "123".
    ''' </summary>
    Private Sub butPhone_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butPhone.Click, Label5.Click
        Dim s As String = ""
        Dim a As Object
        Dim b As Object

        If txtLink.Text.ToUpper().StartsWith("TEL:") Then
            s = Mid(txtLink.Text, 5)
        End If

        'propose previous link
        a = ResMan.GetString("RES_PhoneTitle")
        b = ResMan.GetString("RES_PhoneText")
        s = InputBox(b, a, s)

        If (s <> "") Then
            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = "tel:" & s
            m_branch.LinkTo = txtLink.Text
            ManageControlStates()
        End If

    End Sub

#End Region

#Region "PageEffect"

    ''' <summary>
    ''' Stores the selected item's value, not its label; for example, "Slide Up" is stored as
    ''' "Slideup". While loading, the init flag keeps this handler from running.
    ''' </summary>
    Private Sub cboPageEffect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPageEffect.SelectedIndexChanged
        If m_blnInitDone Then
            m_kernel.PushUndoLink(m_branch, False)
            Dim itm As cItem
            itm = DirectCast(cboPageEffect.SelectedItem, cItem)
            m_branch.jQEffect = itm.value
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Asks for a URL through the same prompt as butURL_Click, then stores it with a flag that
    ''' bypasses mobile detection.
    ''' </summary>
    Private Sub butDesktopVersion_Click(sender As Object, e As EventArgs) Handles butDesktopVersion.Click, Label11.Click
        Dim s As String = ""

        s = getURLStrResp()

        If s <> "" Then
            ' The query text is appended as it stands; for example, an entered URL ending in
            ' "/index.html" is stored ending in "/index.html?skipmobiledetection=true".
            s = s & "?skipmobiledetection=true"

            m_kernel.PushUndoLink(m_branch, False)
            ResetBranch()
            txtLink.Text = s
            m_branch.LinkTo = s

            ManageControlStates()
        End If
    End Sub

End Class
