Imports LMHYPMENUWRP11

''' <summary>
''' The items of a menu: the list (each item's name and caption), buttons to add, remove and
''' move items, and the property grid of the selected items (NETComClassMenuItem).
''' </summary>
Public Class UCItems
    Inherits UserControl

    ''' <summary>
    ''' Set by Init and needed by every button and list handler, which all read it.
    ''' </summary>
    Private m_menu As CLMMenu
    ''' <summary>
    ''' Owner-drawn and multi-select; each list entry is the menu item object itself, not a string.
    ''' </summary>
    Friend WithEvents lstItems As New ListBox With {.Dock = DockStyle.Left, .Width = 170, .DrawMode = DrawMode.OwnerDrawFixed, .ItemHeight = 18, .SelectionMode = SelectionMode.MultiExtended, .IntegralHeight = False}
    Friend WithEvents gridItem As New PropertyGrid With {.Dock = DockStyle.Fill, .ToolbarVisible = False, .HelpVisible = False}
    Friend WithEvents butAdd As New Button With {.Text = "Add", .Width = 80}
    Friend WithEvents butDelete As New Button With {.Text = "Delete", .Width = 80}
    Friend WithEvents butUp As New Button With {.Text = "Up", .Width = 60}
    Friend WithEvents butDown As New Button With {.Text = "Down", .Width = 60}

    Public Sub New()
        Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
        bar.Controls.AddRange(New Control() {butAdd, butDelete, butUp, butDown})
        ' The fill grid is added first and the bar last, so docking gives the bar the bottom, the
        ' list the left edge, the splitter its edge and the grid the rest.
        Controls.Add(gridItem)
        Controls.Add(New Splitter With {.Dock = DockStyle.Left})
        Controls.Add(lstItems)
        Controls.Add(bar)
        Size = New Size(520, 260)
    End Sub

    Public Sub Init(ByVal menu As CLMMenu)
        m_menu = menu
        FillList(0)
    End Sub

    ''' <summary>
    ''' False while the grid is being edited, so Enter and Escape reach the value typed there.
    ''' </summary>
    Public ReadOnly Property CanClose() As Boolean
        Get
            Return Not gridItem.ContainsFocus
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the list from the menu and selects the requested index clamped to the list: with 3
    ''' items, 5 selects 2 and -1 selects 0. An empty menu clears the grid instead.
    ''' </summary>
    Private Sub FillList(ByVal selected As Integer)
        Dim n As Integer
        m_menu.GetMenuItemsCount(n)
        lstItems.BeginUpdate()
        lstItems.Items.Clear()
        For i As Integer = 0 To n - 1
            Dim item As CLMMenuItem
            ' The item is filled through the ByRef argument.
            m_menu.GetMenuItem(i, item)
            lstItems.Items.Add(item)
        Next
        lstItems.EndUpdate()
        If n > 0 Then
            ' Setting the selection raises SelectedIndexChanged, which rebuilds the grid's
            ' objects.
            lstItems.SelectedIndex = Math.Max(0, Math.Min(selected, n - 1))
        Else
            gridItem.SelectedObject = Nothing
        End If
        ' Delete is disabled when there is nothing to remove.
        butDelete.Enabled = n > 0
    End Sub

    Private Sub lstItems_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles lstItems.DrawItem
        e.DrawBackground()
        If e.Index >= 0 Then
            Dim item As CLMMenuItem = lstItems.Items(e.Index)
            ' Each row is drawn as the logical name, a colon, then the normal caption.
            TextRenderer.DrawText(e.Graphics, item.LogicalName & ": " & item.CaptionNormal, e.Font, e.Bounds, e.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter)
        End If
        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' The grid shows the selected items: one item, or several edited together.
    ''' </summary>
    Private Sub lstItems_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstItems.SelectedIndexChanged
        ' The kernel comes from the shared AppCtx context, not from Init.
        Dim kernel As LMHypKernelWrp11.CLMKernel = LMWebCreatorCommon.Context.AppCtx.Kernel
        Dim wrappers As New List(Of Object)
        ' One wrapper per selected item; SelectedObjects makes the grid show the rows the items
        ' share and apply an edit to all of them.
        For Each item As CLMMenuItem In lstItems.SelectedItems
            Dim w As New NETComClassMenuItem()
            w.Init(kernel, gridItem, m_menu, item, lstItems)
            wrappers.Add(w)
        Next
        gridItem.SelectedObjects = wrappers.ToArray()
    End Sub

    Private Sub butAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butAdd.Click
        Dim n As Integer
        m_menu.GetMenuItemsCount(n)
        ' The new item is named from the count, so with 3 items it is "Item 4", and FillList(n)
        ' selects it at the new last index.
        m_menu.AddMenuItem("Item " & (n + 1))
        FillList(n)
    End Sub

    Private Sub butDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butDelete.Click
        Dim i As Integer = lstItems.SelectedIndex
        If i < 0 Then Return
        ' SelectedIndex is the first selected item, so only that one is removed. FillList(i) then
        ' selects the item that took its place, or the new last one: removing index 2 of 3 selects
        ' index 1.
        m_menu.RemoveMenuItem(i)
        FillList(i)
    End Sub

    Private Sub butUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butUp.Click
        Dim i As Integer = lstItems.SelectedIndex
        ' A value below 1 covers both no selection (-1) and the first item.
        If i < 1 Then Return
        m_menu.MoveMenuItem(i, i - 1)
        FillList(i - 1)
    End Sub

    Private Sub butDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles butDown.Click
        Dim i As Integer = lstItems.SelectedIndex
        ' Does nothing when no item is selected or when the last item is selected.
        If i < 0 Or i >= lstItems.Items.Count - 1 Then Return
        m_menu.MoveMenuItem(i, i + 1)
        FillList(i + 1)
    End Sub
End Class
