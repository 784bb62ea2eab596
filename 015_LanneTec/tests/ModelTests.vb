Imports LMHypKernelWrp11

Public Class ModelTests
    Inherits PageFixture

    <Fact>
    Public Sub LinkEditorWritesTheWindowOptionsIntoTheBranchWithUndo()
        ' The branch is edited in place, so the asserts after the form is disposed read what the
        ' form wrote into this same instance.
        Dim branch As CLMBranch = Nothing
        m_line1.GetBranch(0, branch)
        branch.LinkTo = "https://shop.example/"
        Using form As New FormBranch("en", m_kernel)
            form.SetKernelBranch(m_kernel, branch)
            Dim tab = Find(Of TextBox)(form, "txtTitle").Parent
            Find(Of TextBox)(form, "txtTitle").Text = "Shop"
            ' The LostFocus handlers are private methods of the LmTabBranch1 control, not of the
            ' form, so Raise is aimed at that control, found from the form that owns txtTitle.
            Raise(form.Controls.Find("txtTitle", True)(0).FindForm().Controls.Find("LmTabBranch1", True)(0), "txtTitle_LostFocus", EventArgs.Empty)
            Find(Of TextBox)(form, "txtDelay").Text = "3"
            Raise(form.Controls.Find("LmTabBranch1", True)(0), "txtDelay_LostFocus", EventArgs.Empty)
        End Using
        Assert.Equal("Shop", branch.Title)
        Assert.Equal(3.0F, branch.delay)
        ' One Undo is expected to take back the form's edits, while LinkTo, set directly before
        ' the form opened, stays as it was.
        m_kernel.Undo()
        Assert.Equal(0.0F, branch.delay)
        Assert.Equal("https://shop.example/", branch.LinkTo)
    End Sub

    <Fact>
    Public Sub PropertyGridModelMovesAndClearsTheObjectWithUndo()
        Dim props = CType(m_line1.ManageObject.GetPropertyClass(), ClassBasePropertiesObject)
        props.Init(m_kernel, New PropertyGrid())
        ' Worked example: with margin_left at 5, setting X to "40" puts the line at x = 45, yet X
        ' reads back "40", so the property shows the position without the margin.
        m_line1.margin_left = 5
        props.X = "40"
        Assert.Equal(45, m_line1.x)
        Assert.Equal("40", props.X)
        props.Clear = props.m_ResClear(3)
        Assert.Equal(3, m_line1.clear)
        ' Undo runs newest first: this one reverts Clear, and the next one reverts the X edit,
        ' bringing x back to 10.
        m_kernel.Undo()
        Assert.Equal(0, m_line1.clear)
        m_kernel.Undo()
        Assert.Equal(10, m_line1.x)
        m_line1.y = 70
        ' Turning full width on and then off is expected to leave x at 0 and w at 300, keeping the
        ' y of 70 set just before.
        props.IsFullWidth = True
        props.IsFullWidth = False
        Assert.Equal({0, 70, 300}, {m_line1.x, m_line1.y, m_line1.w})
    End Sub

    <Fact>
    Public Sub PaletteColourEditChangesTheKernelPaletteWithUndo()
        Dim grid As New PropertyGrid()
        Dim palette As New CPalette(m_kernel, grid)
        Dim colour As CPaletteColor = palette(0)
        colour.ColorStr = "12, 34, 56"
        Dim r, g, b, t As Integer, name As String = Nothing
        ' The colour is read back from the kernel, not from the CPaletteColor, so the assert shows
        ' the edit reached the kernel's palette.
        m_kernel.GetMaskColorAt(0, r, g, b, t, name)
        Assert.Equal({12, 34, 56}, {r, g, b})
        Assert.Equal("GlobalColor1", name)
        m_kernel.Undo()
        m_kernel.GetMaskColorAt(0, r, g, b, t, name)
        Assert.Equal({51, 102, 153}, {r, g, b})
    End Sub

    <Fact>
    Public Sub ObjectNamesMustBeScriptIdentifiers()
        Dim helpers As New VBHelpers()
        ' The cases expect letters, digits and underscores after a leading letter to pass, and a
        ' leading digit, a space or the word function to be refused.
        Assert.True(helpers.IsObjectNameValid(m_kernel, "Top_Rule2"))
        Assert.False(helpers.IsObjectNameValid(m_kernel, "2Rule"))
        Assert.False(helpers.IsObjectNameValid(m_kernel, "Top Rule"))
        Assert.False(helpers.IsObjectNameValid(m_kernel, "function"))
    End Sub

End Class
