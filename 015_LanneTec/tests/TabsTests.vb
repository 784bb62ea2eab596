Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports LMHypKernelWrp11

Public Class TabsTests
    Inherits PageFixture

    <Fact>
    Public Sub GeneralTabRenamesTheObjectWithUndo()
        ' Every tab in this class gets the kernel before the object fills it through its SetTab
        ' call.
        Dim tab As New LMTabGeneral()
        tab.SetKernel(m_kernel)
        m_line1.ManageObject.SetTabOptions(tab)
        Find(Of TextBox)(tab, "txtName").Text = "TopRule"
        ' Validating is raised directly with a fresh CancelEventArgs, as the TextBox would raise
        ' it when it loses focus.
        Raise(tab, "txtName_Validating", New CancelEventArgs())
        Assert.Equal("TopRule", m_line1.objectname)
        Assert.Equal(-1, m_kernel.IsObjectNameExist("TopRule"))
        ' A single Undo is expected to restore the name that the fixture's insert gave the line.
        m_kernel.Undo()
        Assert.Equal("LMLINE1", m_line1.objectname)
    End Sub

    <Fact>
    Public Sub PositionTabWidthReachesTheObjectWithUndo()
        Dim tab As New LMTabPosition()
        tab.SetKernel(m_kernel)
        m_line1.ManageObject.SetTabPosition(tab)
        Find(Of TextBox)(tab, "txtPosWidth").Text = "120"
        ' The 120 typed in the box reaches w only once LostFocus runs; Undo then restores the
        ' width of 300 the line started with.
        Raise(tab, "txtPosWidth_LostFocus", EventArgs.Empty)
        Assert.Equal(120, m_line1.w)
        m_kernel.Undo()
        Assert.Equal(300, m_line1.w)
    End Sub

    <Fact>
    Public Sub ActionsTabWritesTheEventHandlerIntoThePageScript()
        Dim tab As New LMTabActionOnly()
        tab.SetKernel(m_kernel)
        m_line1.ManageObject.SetTabActions(tab)
        ' lbElements lists the page's objects; they are matched by GetNameItem, not by position.
        Dim ea As UCEventAction2 = Find(Of UCEventAction2)(tab, "UcEventAction21")
        Dim elements = Find(Of LMCheckedListBox)(ea, "lbElements")
        For i = 0 To elements.Items.Count - 1
            If elements.GetNameItem(i) = "LMLINE2" Then elements.SetItemChecked(i, True)
        Next
        ' Event index 0 is OnClick, and action index 1 is Hide for LMLINE2, as the script assert
        ' below shows.
        Find(Of ComboBox)(ea, "cbEAEvents").SelectedIndex = 0
        Find(Of ListBox)(ea, "lbEAActions").SelectedIndex = 1
        Raise(ea, "ButAddAction_Click", EventArgs.Empty)
        ' OK writes the pending entry into the kernel's LMScript; the expected text uses vbLf line
        ' ends and a two-space indent.
        tab.OK()
        Assert.Contains("function LMLINE1_OnClick()" & vbLf & "{" & vbLf & "  LMLINE2.Hide();" & vbLf & "}", m_kernel.LMScript)

        ' A second tab on the same object rebuilds its list from the script, showing the handler
        ' as "event : object.action".
        Dim again As New LMTabActionOnly()
        again.SetKernel(m_kernel)
        m_line1.ManageObject.SetTabActions(again)
        Assert.Contains("OnClick : LMLINE2.Hide();", Find(Of ListBox)(again, "lbEventAction").Items.Cast(Of Object).Select(Function(o) o.ToString()))

        ' With two objects checked, only their shared actions are listed, and each object gets the chosen one.
        m_line2.SetActionsNameDescription({"Play();", "Show();", "Hide();"}, {"Play", "Show", "Hide"})
        ' ea and elements now point at the second tab's controls, and the renamed-object steps
        ' below keep using them.
        ea = Find(Of UCEventAction2)(again, "UcEventAction21")
        elements = Find(Of LMCheckedListBox)(ea, "lbElements")
        For i = 0 To elements.Items.Count - 1
            elements.SetItemChecked(i, True)
        Next
        ' Here event index 1 is OnMouseOver.
        Find(Of ComboBox)(ea, "cbEAEvents").SelectedIndex = 1
        Find(Of ListBox)(ea, "lbEAActions").SelectedIndex = 1
        Raise(ea, "ButAddAction_Click", EventArgs.Empty)
        Assert.Contains("OnMouseOver : LMLINE2.Hide();", Find(Of ListBox)(again, "lbEventAction").Items.Cast(Of Object).Select(Function(o) o.ToString()))

        ' Renamed and shown again, the tab writes a changed action under the new name before OK.
        m_line1.objectname = "Rule"
        ' ActivateForm refreshes the tab after the rename, and the ticks are then reset so that
        ' only LMLINE2 stays checked.
        again.ActivateForm()
        For i = 0 To elements.Items.Count - 1
            elements.SetItemChecked(i, elements.GetNameItem(i) = "LMLINE2")
        Next
        Find(Of ComboBox)(ea, "cbEAEvents").SelectedIndex = 1
        Find(Of ListBox)(ea, "lbEAActions").SelectedIndex = 0
        Raise(ea, "ButAddAction_Click", EventArgs.Empty)
        Assert.Contains("function Rule_OnMouseOver()", m_kernel.LMScript)
    End Sub

    <Fact>
    Public Sub RollOverTabShowsAndHidesTheCheckedObjects()
        Dim tab As New LMTabRollOver()
        tab.SetKernel(m_kernel)
        m_line1.ManageObject.SetTabRollOver(tab)
        Dim list = Find(Of LMCheckedListBox)(tab, "lbRollOver")
        For i = 0 To list.Items.Count - 1
            If list.GetNameItem(i) = "LMLINE2" Then list.SetItemChecked(i, True)
        Next
        ' After OK, the checked object gets a pair of handlers on the source line: OnMouseEnter
        ' calls LMRollOver with -1, and OnMouseLeave calls it with 0.
        tab.OK()
        Assert.Contains("function LMLINE1_OnMouseEnter()" & vbLf & "{" & vbLf & "  LMRollOver('LMLINE2', -1);", m_kernel.LMScript)
        Assert.Contains("function LMLINE1_OnMouseLeave()" & vbLf & "{" & vbLf & "  LMRollOver('LMLINE2', 0);", m_kernel.LMScript)
        ' Being a roll-over target is also expected to mark LMLINE2 as hidden at start.
        Assert.False(m_line2.IsInitialyVisible)
    End Sub

    ''' <summary>The host's editor, shown with LMLINE1 selected (its object tab built anew: the cache holds the last editor's).</summary>
    Private Function OpenEditor(ByRef tabs As TabControl) As Host.EditorForm
        KernelManageObject.CLMManageObject.m_tabelems.Clear()
        Dim editor As New Host.EditorForm(m_kernel)
        ' The editor is shown so that its tabs and controls exist before they are looked up.
        editor.Show()
        ' The TabControl sits in a private field read by reflection; tabs is ByRef because the
        ' function already returns the editor.
        tabs = CType(GetType(Host.EditorForm).GetField("m_tabs", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(editor), TabControl)
        SelectObject(editor, m_line1)
        Return editor
    End Function

    Private Shared Sub SelectObject(ByVal editor As Host.EditorForm, ByVal obj As CLMObject)
        ' The parameter type array picks the private Select overload that takes a CLMObject.
        GetType(Host.EditorForm).GetMethod("Select", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(CLMObject)}, Nothing).Invoke(editor, {obj})
    End Sub

    Private Shared Function Show(ByVal tabs As TabControl, ByVal text As String) As TabPage
        ' Pages are matched by their exact caption; if no caption matches, First throws
        ' InvalidOperationException.
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).First(Function(p) p.Text = text)
        Return tabs.SelectedTab
    End Function

    ''' <summary>Adds "event : LMLINE2.action" in a shared tab as a user would.</summary>
    Private Shared Sub AddAction(ByVal tab As Control, ByVal eventIndex As Integer, ByVal actionIndex As Integer)
        Dim ea As UCEventAction2 = Find(Of UCEventAction2)(tab, "UcEventAction21")
        Dim elements = Find(Of LMCheckedListBox)(ea, "lbElements")
        For i = 0 To elements.Items.Count - 1
            If elements.GetNameItem(i) = "LMLINE2" Then elements.SetItemChecked(i, True)
        Next
        ' The indexes are positions in the event combo and the action list, and their meaning
        ' differs per tab, as the callers' asserts show.
        Find(Of ComboBox)(ea, "cbEAEvents").SelectedIndex = eventIndex
        Find(Of ListBox)(ea, "lbEAActions").SelectedIndex = actionIndex
        Raise(ea, "ButAddAction_Click", EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub EditorKeepsTheHandlersOfTheEventsAndActionsTabsOnSave()
        Dim tabs As TabControl = Nothing
        Using editor = OpenEditor(tabs)
            Dim events = Show(tabs, "Events")
            Assert.Equal("Title roll o ver: LMLINE1", Find(Of Label)(events, "lblTitreRollOVer").Text)
            ' On Events, event 0 with action 0 gives OnClick calling Show; on Actions, event 2
            ' with action 1 gives OnMouseOut calling Hide.
            AddAction(events, 0, 0)
            AddAction(Show(tabs, "Actions"), 2, 1)
            Show(tabs, "Events")
            ' First menu, second item: the save this test is named for, done with the Events tab
            ' on show after the Actions tab was left.
            CType(editor.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems(1).PerformClick()
        End Using
        ' VB does not treat "\n" as an escape, so the page file is expected to hold the script
        ' with literal backslash-n pairs.
        Dim page = File.ReadAllText(m_kernel.PageFilename)
        Assert.Contains("function LMLINE1_OnClick()\n{\n  LMLINE2.Show();\n}", page)
        Assert.Contains("function LMLINE1_OnMouseOut()\n{\n  LMLINE2.Hide();\n}", page)
    End Sub

    <Fact>
    Public Sub EventsTabTicksTheRollOverObjectOfThatName()
        Dim tabs As TabControl = Nothing
        Using editor = OpenEditor(tabs)
            SelectObject(editor, m_line2)
            ' With LMLINE2 selected, item 0 of its roll-over list is LMLINE1.
            Dim list = Find(Of LMCheckedListBox)(Show(tabs, "Roll-over"), "lbRollOver")
            list.SetItemChecked(0, True)
            Assert.Equal("LMLINE1", list.GetCheckedItem(0))
            ' The Events tab has its own lbRollOver, which must reflect the tick made on the
            ' Roll-over tab.
            Dim events = Find(Of LMCheckedListBox)(Show(tabs, "Events"), "lbRollOver")
            Assert.Equal(1, events.CheckedItemsCount())
            Assert.Equal("LMLINE1", events.GetCheckedItem(0))
        End Using
    End Sub

    <Fact>
    Public Sub EditorUndoesARollOverCheckedBeforeTheEventsTabIsShown()
        Dim tabs As TabControl = Nothing
        Using editor = OpenEditor(tabs)
            Dim list = Find(Of LMCheckedListBox)(Show(tabs, "Roll-over"), "lbRollOver")
            For i = 0 To list.Items.Count - 1
                If list.GetNameItem(i) = "LMLINE2" Then list.SetItemChecked(i, True)
            Next
            Show(tabs, "Events")
            ' Second menu, first item: the undo this test is named for, run after the Events tab
            ' was shown; the roll-over handler must then be gone from the script.
            CType(editor.MainMenuStrip.Items(1), ToolStripMenuItem).DropDownItems(0).PerformClick()
        End Using
        Assert.DoesNotContain("LMRollOver('LMLINE2'", m_kernel.LMScript)
    End Sub

End Class
