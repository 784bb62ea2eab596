Imports System.ComponentModel
Imports LMHypKernelWrp11

Public Class TabsTests
    Inherits PageFixture

    <Fact>
    Public Sub GeneralTabRenamesTheObjectWithUndo()
        Dim tab As New LMTabGeneral()
        tab.SetKernel(m_kernel)
        m_line1.ManageObject.SetTabOptions(tab)
        Find(Of TextBox)(tab, "txtName").Text = "TopRule"
        Raise(tab, "txtName_Validating", New CancelEventArgs())
        Assert.Equal("TopRule", m_line1.objectname)
        Assert.Equal(-1, m_kernel.IsObjectNameExist("TopRule"))
        m_kernel.Undo()
        Assert.Equal("LMLINE1", m_line1.objectname)
    End Sub

    <Fact>
    Public Sub PositionTabWidthReachesTheObjectWithUndo()
        Dim tab As New LMTabPosition()
        tab.SetKernel(m_kernel)
        m_line1.ManageObject.SetTabPosition(tab)
        Find(Of TextBox)(tab, "txtPosWidth").Text = "120"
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
        Dim ea As UCEventAction2 = Find(Of UCEventAction2)(tab, "UcEventAction21")
        Dim elements = Find(Of LMCheckedListBox)(ea, "lbElements")
        For i = 0 To elements.Items.Count - 1
            If elements.GetNameItem(i) = "LMLINE2" Then elements.SetItemChecked(i, True)
        Next
        Find(Of ComboBox)(ea, "cbEAEvents").SelectedIndex = 0
        Find(Of ListBox)(ea, "lbEAActions").SelectedIndex = 1
        Raise(ea, "ButAddAction_Click", EventArgs.Empty)
        tab.OK()
        Assert.Contains("function LMLINE1_OnClick()" & vbLf & "{" & vbLf & "  LMLINE2.Hide();" & vbLf & "}", m_kernel.LMScript)

        Dim again As New LMTabActionOnly()
        again.SetKernel(m_kernel)
        m_line1.ManageObject.SetTabActions(again)
        Assert.Contains("OnClick : LMLINE2.Hide();", Find(Of ListBox)(again, "lbEventAction").Items.Cast(Of Object).Select(Function(o) o.ToString()))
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
        tab.OK()
        Assert.Contains("function LMLINE1_OnMouseEnter()" & vbLf & "{" & vbLf & "  LMRollOver('LMLINE2', -1);", m_kernel.LMScript)
        Assert.Contains("function LMLINE1_OnMouseLeave()" & vbLf & "{" & vbLf & "  LMRollOver('LMLINE2', 0);", m_kernel.LMScript)
        Assert.False(m_line2.IsInitialyVisible)
    End Sub

End Class
