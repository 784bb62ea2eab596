Imports System.ComponentModel
Imports System.Reflection
Imports LMHYPMENUWRP11
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon.Context

''' <summary>The menu editor and the menu's property grids, as the host opens them on its menu.</summary>
Public Class MenuTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh kernel per test; the constructor makes it the shared AppCtx kernel and adds the menu
    ''' that every test edits.
    ''' </summary>
    Private ReadOnly m_kernel As New CLMKernel()
    Private ReadOnly m_menu As CLMMenu
    Private ReadOnly m_holder As New Form()
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, including inside a modal dialog's message
    ''' loop, so it can act on a dialog that a handler opens and waits on.
    ''' </summary>
    Private WithEvents m_timer As New Timer With {.Interval = 50}
    ''' <summary>What the timer does to the dialog or message box that opens next.</summary>
    Private m_onDialog As Action(Of Form)
    ''' <summary>
    ''' Holds the type names of the forms the timer closed or passed to m_onDialog, one per tick
    ''' that found a dialog.
    ''' </summary>
    Private m_dismissed As New List(Of String)

    Public Sub New()
        AppCtx.Kernel = m_kernel
        AppCtx.BidonKernel = New CLMKernel()
        ' The new menu has three items, as the item tests below count.
        m_menu = m_kernel.AddMenu(Nothing)
        ' Shown for the test's lifetime; the tick never treats it as a dialog.
        m_holder.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Dispose()
        m_holder.Close()
    End Sub

    Private Sub m_timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        ' ToList copies the open forms first, since closing one changes Application.OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f Is m_holder OrElse Not f.Modal Then Continue For
            ' The timer stops at the first modal form it finds, so each Start handles exactly one
            ' dialog.
            m_timer.Stop()
            m_dismissed.Add(f.GetType().Name)
            ' Only a FormMenu is passed to m_onDialog; any other modal form is simply closed.
            If m_onDialog IsNot Nothing AndAlso TypeOf f Is FormMenu Then
                m_onDialog(f)
            Else
                f.Close()
            End If
            Return
        Next
    End Sub

    Private Shared Function Ctl(Of T)(ByVal form As Object, ByVal name As String) As T
        ' Tries a non-public property first, then a non-public field, so WithEvents controls and
        ' plain Friend fields such as UcItems1 are both found.
        Dim p = form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If p IsNot Nothing Then Return CType(p.GetValue(form), T)
        Return CType(form.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    Private Shared Sub Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args As Object())
        ' Accepts public and non-public instance methods alike, searched on the target's own type.
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Sub

    ''' <summary>The dialog's first activation, which loads the menu into its controls.</summary>
    Private Shared Sub Activate(ByVal form As Form)
        Invoke(form, "OnActivated", EventArgs.Empty)
    End Sub

    Private Function OpenFormMenu(ByVal lang As String) As FormMenu
        ' Show and then Activate, so the menu is loaded into the controls before the test reads
        ' them.
        Dim form As New FormMenu(m_menu, lang)
        form.Show()
        Activate(form)
        Return form
    End Function

    <Fact>
    Public Sub TheMenuDialogWritesItsSettingsIntoTheMenu()
        Dim form = OpenFormMenu("en-US")
        ' Sets vertical, 3D, a fixed 90 by 30 root and a template file; OK then writes orientation
        ' 1, frame style and width 2, and the fixed sizing.
        Ctl(Of RadioButton)(form, "radVert").Checked = True
        Ctl(Of RadioButton)(form, "rad3D").Checked = True
        Ctl(Of RadioButton)(form, "radRootFixed").Checked = True
        Ctl(Of TextBox)(form, "txtRootWidth").Text = "90"
        Ctl(Of TextBox)(form, "txtRootHeight").Text = "30"
        Ctl(Of LMUtilRes11.LMPathBox)(form, "txtFilename").Text = "main.MNU"
        Invoke(form, "ButOk_Click", Nothing, EventArgs.Empty)
        Assert.Equal(DialogResult.OK, form.DialogResult)
        Assert.Equal(1, m_menu.Orientation)
        Assert.Equal(2, m_menu.frameStyle)
        Assert.Equal(2, m_menu.frameWidth)
        Assert.Equal(CLMMenu.gc_FIXED_SIZE, m_menu.sizingRoot)
        Assert.Equal(90, m_menu.widthRoot)
        Assert.Equal("main.MNU", m_menu.MenuFilename)
        m_menu.RecalcWH()
        ' Three items of height 30 stacked vertically plus 4 gives 94.
        Assert.Equal(3 * 30 + 4, m_menu.h)
    End Sub

    <Fact>
    Public Sub OkIsRefusedWithoutATemplateOrWithAZeroFixedSize()
        Dim form = OpenFormMenu("en-US")
        ' Started before each click because the refusal opens a modal message that the timer
        ' dismisses; the count shows one dismissal per refusal.
        m_timer.Start()
        Invoke(form, "ButOk_Click", Nothing, EventArgs.Empty)
        Assert.NotEqual(DialogResult.OK, form.DialogResult)
        Assert.Equal(1, m_dismissed.Count)

        Ctl(Of LMUtilRes11.LMPathBox)(form, "txtFilename").Text = "main.MNU"
        Ctl(Of RadioButton)(form, "radSubFixed").Checked = True
        ' The box normalises "00" to "0", and OK refuses it as a zero fixed size.
        Ctl(Of TextBox)(form, "txtSubWidth").Text = "00"
        m_timer.Start()
        Invoke(form, "ButOk_Click", Nothing, EventArgs.Empty)
        Assert.NotEqual(DialogResult.OK, form.DialogResult)
        Assert.Equal(2, m_dismissed.Count)
        Assert.Equal("0", Ctl(Of TextBox)(form, "txtSubWidth").Text)
    End Sub

    <Fact>
    Public Sub AnImageMenuNeedsTheImagesOfItsItems()
        Dim form = OpenFormMenu("en-US")
        Ctl(Of LMUtilRes11.LMPathBox)(form, "txtFilename").Text = "main.MNU"
        Ctl(Of RadioButton)(form, "radImage").Checked = True
        Dim props As CLMMenuProps = Nothing
        m_menu.GetPropsNormal(props)
        ' Only the normal background image is set, so OK is refused for the missing item images,
        ' yet the menu's style is already 1.
        props.BmpFilename = "back.png"
        m_timer.Start()
        Invoke(form, "ButOk_Click", Nothing, EventArgs.Empty)
        Assert.NotEqual(DialogResult.OK, form.DialogResult)
        Assert.Equal(1, m_menu.Style)
    End Sub

    <Fact>
    Public Sub ALanguageWithoutRegionOpensTheDialog()
        ' A language with no region part leaves slang empty.
        Dim form = OpenFormMenu("en")
        Assert.Equal("en", form.lang)
        Assert.Equal("", form.slang)
    End Sub

    <Fact>
    Public Sub ThePropertiesButtonUndoesOnCancelAndResizesOnOk()
        Dim page As New TabPage()
        ' The tab's properties button opens FormMenu modally, and m_onDialog drives that dialog
        ' from the timer.
        Dim tab As New TabMenu(m_menu)
        page.Controls.Add(tab)
        ' Cancel: the edits made in the dialog are undone.
        m_onDialog = Sub(f)
                         Activate(f)
                         Ctl(Of RadioButton)(f, "radVert").Checked = True
                         f.DialogResult = DialogResult.Cancel
                     End Sub
        m_timer.Start()
        Invoke(tab, "butProperties_Click", Nothing, EventArgs.Empty)
        ' Orientation is back at 0, so Cancel undid the dialog's edits.
        Assert.Equal(0, m_menu.Orientation)
        Dim w = m_menu.w

        ' OK: the menu keeps them and takes its new size.
        m_onDialog = Sub(f)
                         Activate(f)
                         Ctl(Of RadioButton)(f, "radVert").Checked = True
                         Ctl(Of LMUtilRes11.LMPathBox)(f, "txtFilename").Text = "main.MNU"
                         Invoke(f, "ButOk_Click", Nothing, EventArgs.Empty)
                     End Sub
        m_timer.Start()
        Invoke(tab, "butProperties_Click", Nothing, EventArgs.Empty)
        Assert.Equal(1, m_menu.Orientation)
        ' Going vertical shrinks the width, and OK leaves exactly one undo step.
        Assert.True(m_menu.w < w)
        Assert.Equal(1, m_kernel.UndoCount)
    End Sub

    <Fact>
    Public Sub TheMenuGridLocksTheFrameColourWithoutAFrame()
        Dim grid As New PropertyGrid()
        Dim nc As New NETComClass()
        Assert.True(nc.SetObject(m_menu))
        nc.Init(m_kernel, grid)
        Dim props As New NETComClass.CMenuProps(nc, m_menu, m_kernel)
        ' With no frame the frame colour row is read-only; it unlocks for frame style 1.
        m_menu.frameStyle = CLMMenuFrame.gc_FRAME_NONE
        Assert.True(TypeDescriptor.GetProperties(props)("FrameColor").IsReadOnly)
        m_menu.frameStyle = 1
        Assert.False(TypeDescriptor.GetProperties(props)("FrameColor").IsReadOnly)
    End Sub

    <Fact>
    Public Sub TheItemGridEditsTheItemAndShowsTheRowsOfTheMenuStyle()
        Dim grid As New PropertyGrid()
        Dim list As New ListBox()
        Dim item As CLMMenuItem = Nothing
        m_menu.GetMenuItem(1, item)
        list.Items.AddRange(New Object() {"a", "b", "c"})
        list.SelectedIndex = 1
        Dim w As New NETComClassMenuItem()
        w.Init(m_kernel, grid, m_menu, item, list)
        w.TextNormal = "Contact"
        w.ToolTip = "Write to us"
        ' A negative thickness is stored as a frame width of 0.
        w.PropsOver.FrameThickness = "-3"
        Assert.Equal("Contact", item.CaptionNormal)
        Dim tip As CLMToolTip = Nothing
        item.GetToolTip(tip)
        Assert.Equal("Write to us", tip.Message)
        Assert.Equal(0, item.PropsOver.FrameWidth)
        ' The grid name joins the menu's object name and the item's logical name with an
        ' underscore.
        Assert.Equal(m_menu.objectname & "_" & item.LogicalName, w.Name)

        Assert.NotNull(TypeDescriptor.GetProperties(w.PropsOver)("BGColor"))
        Assert.Null(TypeDescriptor.GetProperties(w.PropsOver)("ImageFilename"))
        ' A fresh CPropsOver is built after switching to the image style, and it shows
        ' ImageFilename instead of BGColor.
        m_menu.Style = 1
        Dim overImage As New NETComClassMenuItem.CPropsOver(w, m_menu, item, m_kernel)
        Assert.Null(TypeDescriptor.GetProperties(overImage)("BGColor"))
        Assert.NotNull(TypeDescriptor.GetProperties(overImage)("ImageFilename"))
    End Sub

    <Fact>
    Public Sub TheItemsDialogEditsADuplicateUntilCopiedBack()
        Dim dup = CType(m_menu.Duplicate(), CLMMenu)
        Dim form As New FormItems(dup)
        Dim items = Ctl(Of UCItems)(form, "UcItems1")
        ' Add appends a fourth item and selects it, and Up moves it to index 2. The original keeps
        ' three items until CopyTo, after which its third item is "Item4".
        Invoke(items, "butAdd_Click", Nothing, EventArgs.Empty)
        Invoke(items, "butUp_Click", Nothing, EventArgs.Empty)
        Dim n As Integer
        dup.GetMenuItemsCount(n)
        Assert.Equal(4, n)
        m_menu.GetMenuItemsCount(n)
        Assert.Equal(3, n)
        dup.CopyTo(m_menu)
        Dim third As CLMMenuItem = Nothing
        m_menu.GetMenuItem(2, third)
        Assert.Equal("Item4", third.LogicalName)
    End Sub

    <Fact>
    Public Sub ANewTemplateNameMustBeValidAndNew()
        Dim combo As New ComboBox()
        combo.Items.Add("Main")
        Dim form As New FormTemplate(combo, "en", "US", m_kernel)
        ' "MAIN" clashes with "Main" regardless of case, so OK shows a message and adds nothing.
        Ctl(Of TextBox)(form, "txtTemplateName").Text = "MAIN"
        m_timer.Start()
        Invoke(form, "ButOk_Click", Nothing, EventArgs.Empty)
        Assert.Equal(1, m_dismissed.Count)
        Assert.Equal(1, combo.Items.Count)

        Ctl(Of TextBox)(form, "txtTemplateName").Text = "Footer"
        ' A valid new name closes the dialog with OK and is added and selected in the combo; no
        ' message opens, so the timer is not started.
        Invoke(form, "ButOk_Click", Nothing, EventArgs.Empty)
        Assert.Equal(DialogResult.OK, form.DialogResult)
        Assert.Equal("Footer", combo.SelectedItem)
    End Sub
End Class
