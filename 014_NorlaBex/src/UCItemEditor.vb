' Shows the items of a navbar object as a stack of owner-drawn panels, one per item, where the
' user can select, reorder by drag and drop, delete, and add items. Init copies each navbar item
' into an MIstruct node under a Shared root and ends the list with a placeholder "add item" row.
' The panels work on those copies; every structural change pushes an undo step and then calls
' RaiseNeedsRefreshEvent, which clears the navbar and writes the tree back in depth-first order.
' The hovered node (mis_over) and the selected node (mis_edit) decide highlighting and which
' branches stay expanded.
Imports System.Resources

Public Class UCItemEditor

    ''' <summary>
    ''' Supplies the base text for generated item IDs and the caption of the placeholder row.
    ''' </summary>
    Public ResMan As New ResourceManager("NorlaBex.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' Two 32-bit integers, matching the layout of a Win32 POINT so it can be passed ByRef to
    ''' ClientToScreen.
    ''' </summary>
    Private Structure POINTAPI
        Public X As Integer
        Public Y As Integer
    End Structure

    Private Declare Function ClientToScreen Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpPoint As POINTAPI) As Integer

    ''' <summary>
    ''' Receives the edited copy's jQNavItem, not the navbar's own item, or Nothing when the
    ''' selection is cleared.
    ''' </summary>
    Friend Event SelectionChanged(ByRef newsel As jQNavItem)
    ''' <summary>
    ''' Raised after the navbar has been rewritten from the tree, so handlers see the committed item
    ''' list.
    ''' </summary>
    Friend Event NeedsRefresh()

    ''' <summary>
    ''' Source and target of commits; also supplies the kernel each node needs and the undo calls
    ''' use.
    ''' </summary>
    Public m_jQNavbar As OBJjQNavbar = Nothing
    Public mis_edit As MIstruct = Nothing ' item being edited
    Public mis_over As MIstruct = Nothing ' item that mouse is over
    ''' <summary>
    ''' Scrolling panel that hosts this control; ReajustScrollbars does nothing while it is Nothing.
    ''' </summary>
    Public m_container As System.Windows.Forms.Panel = Nothing

    ''' <summary>
    ''' Must run before any other member, since nodes, commits and layout all read m_jQNavbar and
    ''' MIstruct.root.
    ''' </summary>
    Public Sub Init(ByVal menu As OBJjQNavbar, ByVal container As System.Windows.Forms.Panel)
        m_jQNavbar = menu
        m_container = container
        Dim i As Integer
        Dim j As Integer = 0
        Dim ni As Integer

        ni = m_jQNavbar.GetNavItemCount()

        ' root is still Nothing while this node is built, so the root gets no panel and is never
        ' drawn.
        MIstruct.root = New MIstruct(Me, panDraw, Nothing, Nothing)
        For Each jqni As jQNavItem In m_jQNavbar.m_items
            MIstruct.root.children.Add(New MIstruct(Me, panDraw, MIstruct.root, jqni))
        Next
        ' The Nothing item makes the trailing placeholder row, which stays last at root level.
        MIstruct.root.children.Add(New MIstruct(Me, panDraw, MIstruct.root, Nothing))
        ' Sizes the control to the new rows.
        ReajustScrollbars()
    End Sub

    ''' <summary>
    ''' Repositions and repaints every node depth-first, starting from the node passed in.
    ''' </summary>
    Public Sub RefreshTree(ByVal root As MIstruct) 'recurse and refresh
        Me.SuspendLayout()
        root.Invalidate()
        For Each child As MIstruct In root.children
            RefreshTree(child)
        Next
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Precondition: mis_edit and its item are set. Only root-level items are cleared; deeper items
    ''' keep their flag.
    ''' </summary>
    Public Sub activeSelectedItem()
        Me.SuspendLayout()
        Dim it As MIstruct

        MIstruct.root.Invalidate()

        For Each it In MIstruct.root.children

            ' IDs are unique among real items, so comparing IDs picks out the selected node; the
            ' placeholder's ID never matches a real item.
            If (it.m_itemID <> Me.mis_edit.m_itemID) Then
                it.m_jQNavItem.m_active = False
            End If

        Next

        Me.mis_edit.m_jQNavItem.m_active = True

        Me.ResumeLayout()

    End Sub


    ''' <summary>
    ''' Rebuilds the navbar from the tree: all existing items are removed, then the tree is appended
    ''' in order.
    ''' </summary>
    Public Sub CommitItemsToListLisview() ' commit changes to the menu

        Dim i As Integer
        Dim ni As Integer

        ni = m_jQNavbar.GetNavItemCount()

        ' Removing index 0 once per original item empties the list whatever its count; with zero
        ' items the loop does not run.
        For i = 1 To ni Step 1
            m_jQNavbar.RemoveNavItem(0)
        Next
        ' -1 marks the root so it is skipped and its children get indentation 0.
        CommitBranch(UCItemEditor.MIstruct.root, -1)
    End Sub


    ''' <summary>
    ''' Pre-order walk: a node is appended before its children, so the navbar order matches the
    ''' on-screen order, for example A, A's child, then B.
    ''' </summary>
    Public Sub CommitBranch(ByVal mi As MIstruct, ByVal indent As Integer)

        ' Skips the root (indent -1) and the placeholder, but still walks their children.
        If indent <> -1 And mi.bidon = False Then
            Dim jqni As jQNavItem
            m_jQNavbar.AppendNavItem(jqni)
            ' The depth is stored on the tree node; the copy below carries the item's own fields.
            mi.m_Indentation = indent
            ' CopyFrom is called on jqni after AppendNavItem is given it, so the navbar item is
            ' filled from the editor's copy only after it has been appended.
            jqni.CopyFrom(mi.m_jQNavItem)
        End If

        ' Children get indent + 1, so root children get 0 and their children get 1.
        For Each child As MIstruct In mi.children

            CommitBranch(child, indent + 1)
        Next
    End Sub

    Public Sub RaiseSelectionChanged(ByRef oldsel As MIstruct, ByRef newsel As MIstruct)
        Dim x As jQNavItem = Nothing
        ' Listeners get the node's copy; changes they make reach the navbar only at the next
        ' commit.
        If Not newsel Is Nothing Then x = newsel.m_jQNavItem
        RaiseEvent SelectionChanged(x)
    End Sub

#Region "MIstruct definition and functions"
    ''' <summary>
    ''' One node of the editing tree: it holds a copy of a navbar item, its own docked panel, its
    ''' parent and ordered children, and handles that panel's mouse, drag and paint events.
    ''' </summary>
    Public Class MIstruct
        ''' <summary>
        ''' Shared, so all editors in the process use one tree and each Init replaces it.
        ''' </summary>
        Public Shared root As MIstruct
        Dim m_editor As UCItemEditor
        Public m_mainpanel As System.Windows.Forms.Panel
        Public WithEvents m_panel As System.Windows.Forms.Panel
        Public m_itemID As String
        Public m_Indentation As Integer
        ''' <summary>
        ''' True for the placeholder "add item" row, which has an empty ID, is not committed and
        ''' cannot be dragged or deleted.
        ''' </summary>
        Public bidon As Boolean
        ''' <summary>
        ''' The node's own copy of the item; edits stay here until CommitBranch copies them into the
        ''' navbar.
        ''' </summary>
        Public m_jQNavItem As jQNavItem
        ''' <summary>
        ''' Only -1 and 0 are used; BidonMouseMove repaints the hovered row only on the first move
        ''' after the value changes.
        ''' </summary>
        Dim lastMousePos As Integer = -1

        ''' <summary>
        ''' When mi is given its fields are copied; otherwise a fresh item is initialised and the
        ''' node becomes a placeholder.
        ''' </summary>
        Sub New(ByRef editor As UCItemEditor, _
                   ByVal pan As System.Windows.Forms.Panel, ByVal par As MIstruct, ByRef mi As jQNavItem)
            m_mainpanel = pan
            parent = par
            m_editor = editor
            ' Each node builds its own jQNavItem from the navbar's kernel, so the node never
            ' shares the navbar's item object.
            Dim kernel As LMHypKernelWrp11.CLMKernel
            editor.m_jQNavbar.m_objectwrp.GetKernel(kernel)
            m_jQNavItem = New jQNavItem(kernel)
            ' Placeholders get no generated ID, so they do not use up a number.
            If mi Is Nothing Then
                m_itemID = ""
                bidon = True
                m_jQNavItem.Init()
            Else
                m_jQNavItem.CopyFrom(mi)
                m_itemID = GenerateID()
                bidon = False
            End If
            ' Only real rows get a panel; the root is skipped because root is still Nothing while
            ' it is being built.
            If Not Me Is root And root IsNot Nothing Then
                m_panel = New System.Windows.Forms.Panel
                m_panel.AllowDrop = True
                If Me.parent Is root Then
                    m_panel.Visible = True
                Else
                    m_panel.Visible = False
                End If
                m_mainpanel.Controls.Add(m_panel)
                ' Under Dock Top the panel brought to the front last docks lowest, so calling
                ' BringToFront in list order keeps the rows in children order.
                m_panel.BringToFront()
                m_panel.Dock = DockStyle.Top
                Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Nothing only for the root; Indentation, ComputeLeft and ComputeTop stop there.
        ''' </summary>
        Public parent As MIstruct
        Public children As New Collection

        ''' <summary>
        ''' Depth-first search from rendu; the matching node is detached from its parent and
        ''' returned, or Nothing if the ID is not in the subtree. Indexes are 1-based, as Collection
        ''' requires.
        ''' </summary>
        Private Function CutItem(ByRef rendu As MIstruct, ByVal idToCut As String) As MIstruct

            For i As Integer = 1 To rendu.children.Count
                Dim ch As MIstruct = rendu.children.Item(i)
                If ch.m_itemID = idToCut Then
                    ' Returning right after Remove keeps the loop from reading the shortened
                    ' collection.
                    rendu.children.Remove(i)
                    Return ch
                End If
                ' Searching inside each child before the next sibling means the first match in
                ' pre-order wins.
                Dim result As MIstruct = CutItem(ch, idToCut)
                If Not result Is Nothing Then Return result
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Called on the hovered node on every mouse move; the first call repaints it, later calls
        ''' leave it alone while lastMousePos stays 0.
        ''' </summary>
        Function BidonMouseMove()
            If lastMousePos <> 0 Then m_editor.mis_over.Invalidate()
            lastMousePos = 0
        End Function
        ''' <summary>
        ''' Tries the resource base text with suffix 1, 2, 3 and so on, and returns the first one
        ''' not found anywhere in the tree; if suffixes 1 and 2 are taken, suffix 3 is used.
        ''' </summary>
        Function GenerateID() As String
            Dim id As String
            Dim x As Integer = 1
            Dim idbase As String = m_editor.ResMan.GetString("RES_ITEMNAME")
            Do
                id = idbase & x
                x = x + 1
            Loop While ItemExists(root, id)
            Return id
        End Function

        ''' <summary>
        ''' Checks r itself, then its subtree depth-first.
        ''' </summary>
        Function ItemExists(ByVal r As MIstruct, ByVal id As String) As Boolean
            If r.m_itemID = id Then Return True
            For Each ch As MIstruct In r.children
                If ItemExists(ch, id) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Counts the ancestors between this node and the root: root children give 0, their
        ''' children give 1, the root itself gives -1.
        ''' </summary>
        Public Function Indentation() As Integer
            If parent Is Nothing Then Return -1
            Dim i As Integer = 0
            Dim p As MIstruct = parent
            ' Assumes the parent chain reaches root.
            Do Until p Is root
                i = i + 1
                p = p.parent
            Loop
            Return i
        End Function

        ''' <summary>
        ''' Depths 0 and 1 start at their parent's left edge; deeper rows sit to the right of the
        ''' parent column. With width 200, depth 2 starts at 0 + 200 = 200.
        ''' </summary>
        Public Function ComputeLeft() As Integer
            If parent Is Nothing Then Return 0
            Dim ui As Integer = 0
            Dim i As Integer = Indentation()
            ' A depth-1 child shares its parent's left edge, because its first row is placed under
            ' the parent.
            If i = 1 Then
                ui = parent.ComputeLeft()
            ElseIf i > 1 Then
                ui = parent.ComputeLeft + parent.ComputeWidth
            End If
            Return ui
        End Function

        ''' <summary>
        ''' A node's first child sits one row below it when the parent is a root child, or level
        ''' with it when deeper; later children sit one row below the previous sibling. Root
        ''' children therefore get tops 0, 30, 60.
        ''' </summary>
        Public Function ComputeTop() As Integer
            If parent Is Nothing Then Return 0
            If parent.children.Count = 0 Then Return 0
            ' The root's own parent is Nothing, so root children take the Else branch and their
            ' first child returns the root's top, 0.
            If parent.parent Is root Then
                If parent.children.Item(1) Is Me Then
                    Return parent.ComputeTop + parent.ItemHeight
                End If
            Else
                ' The first child sits beside its parent in the next column.
                If parent.children.Item(1) Is Me Then
                    Return parent.ComputeTop
                End If
            End If
            Dim i As Integer
            ' Index 1 has already returned above, so the i - 1 lookup starts at index 1.
            For i = 1 To parent.children.Count Step 1
                Dim ichild As MIstruct = parent.children.Item(i)
                If ichild Is Me Then
                    ichild = parent.children.Item(i - 1)
                    Return ichild.ComputeTop + ichild.ItemHeight
                End If
            Next
        End Function

        ''' <summary>
        ''' Every row uses the full width of the hosting panel's client area, less two 3D borders
        ''' and, when shown, the vertical scrollbar.
        ''' </summary>
        Public Function ComputeWidth() As Integer
            If m_editor.Parent Is Nothing Then Return m_editor.Width
            Dim i As Integer = (m_editor.Parent.Width - SystemInformation.Border3DSize.Width * 2)
            Dim scro As System.Windows.Forms.Panel = m_editor.Parent
            ' Without this the rows would run under the scrollbar.
            If scro.VerticalScroll.Visible Then i = i - SystemInformation.VerticalScrollBarWidth
            Return i
        End Function

        ''' <summary>
        ''' Fixed at 30 pixels; layout, scrolling and the 8-pixel text offsets in painting all
        ''' depend on it.
        ''' </summary>
        Public Function ItemHeight() As Integer
            Return 30 'use function in case we want X-ceptions
        End Function

        ''' <summary>
        ''' Recomputes the panel's bounds from the tree position and repaints it; the root has no
        ''' panel and is skipped.
        ''' </summary>
        Public Sub Invalidate()
            If m_panel Is Nothing Then Exit Sub
            m_panel.Left = ComputeLeft()
            m_panel.Top = ComputeTop()
            m_panel.Width = ComputeWidth()
            m_panel.Height = ItemHeight()
            m_panel.Invalidate()
        End Sub

        ''' <summary>
        ''' mouseDown marks a press that may start a drag or show the pressed delete button;
        ''' dragOver marks this row as the current drop target.
        ''' </summary>
        Dim mouseDown As Boolean = False
        Dim dragOver As Boolean = False

#Region "DragDrop functions"
        ''' <summary>
        ''' Dropping item X on row Y moves X, with its subtree, into Y's parent just before Y.
        ''' </summary>
        Private Sub m_panel_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles m_panel.DragDrop
            If e.AllowedEffect <> DragDropEffects.Move Then Exit Sub
            If Not (e.Data.GetDataPresent(DataFormats.Text, False)) Then Exit Sub
            ' Detaches the dragged node from wherever it is; DragEnter has already refused drops
            ' onto the dragged node or its own descendants.
            Dim it As MIstruct = CutItem(root, e.Data.GetData(DataFormats.Text))
            If (it Is Nothing) Then
                MsgBox("TODO: Item is nothing???")
                dragOver = False
                m_panel.Invalidate()
                Exit Sub
            ElseIf (it.m_itemID <> e.Data.GetData(DataFormats.Text)) Then
                MsgBox("TODO: Item does not match??? expected: " & m_itemID & " but got: " & e.Data.GetData(DataFormats.Text))
            End If
            ' Taken before RaiseNeedsRefreshEvent rewrites the navbar items at the end.
            Dim kernel As LMHypKernelWrp11.CLMKernel
            m_editor.m_jQNavbar.m_objectwrp.GetKernel(kernel)
            kernel.PushUndoModifyObject(m_editor.m_jQNavbar.m_objectwrp)

            ' Rebuilds the sibling list with the dragged node inserted just before this row:
            ' dropping X on B in A, B, C gives A, X, B, C.
            Dim col As New Collection
            For Each c As MIstruct In Me.parent.children
                If c.m_itemID = Me.m_itemID Then
                    col.Add(it)
                    it.parent = parent
                End If
                col.Add(c)
            Next
            ' Replaces the collection, so loops that run later see the new order.
            Me.parent.children = col
            m_editor.RefreshTree(root)
            dragOver = False
            ' Bringing each sibling to the front in order restores the docked stacking order and
            ' shows all siblings.
            For Each ch As MIstruct In Me.parent.children
                ch.Invalidate()
                ch.m_panel.Visible = True
                ch.m_panel.BringToFront()
            Next
            ' Commits the new order and notifies listeners.
            m_editor.RaiseNeedsRefreshEvent()
        End Sub

        ''' <summary>
        ''' The effect starts as None, so every early exit refuses the drop.
        ''' </summary>
        Private Sub m_panel_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles m_panel.DragEnter
            e.Effect = DragDropEffects.None
            ' Gives the row the same hover highlight and branch expansion as a plain mouse entry.
            m_panel_MouseEnter(sender, Nothing)
            If e.AllowedEffect <> DragDropEffects.Move Then Exit Sub
            If Not (e.Data.GetDataPresent(DataFormats.Text, False)) Then Exit Sub

            'check for circular referencing
            Dim ch As MIstruct = Me
            ' Walks from this row up to the root; dropping onto the dragged node or any of its
            ' descendants is refused, since cutting it would also detach the target.
            Do
                If (ch.m_itemID = e.Data.GetData(DataFormats.Text, False)) Then Exit Sub
                ch = ch.parent
            Loop Until (ch Is root)

            ' Only this path accepts the drop and shows the drop marker.
            e.Effect = DragDropEffects.Move
            dragOver = True
            m_panel.Invalidate()
        End Sub

        ''' <summary>
        ''' Clears the hover state and the drop marker set by DragEnter.
        ''' </summary>
        Private Sub m_panel_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_panel.DragLeave
            m_panel_MouseLeave(sender, Nothing)
            dragOver = False
            m_panel.Invalidate()
        End Sub
#End Region

        ''' <summary>
        ''' Only records the press; dragging starts in MouseMove and clicking is handled in MouseUp.
        ''' </summary>
        Private Sub m_panel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_panel.MouseDown
            m_panel.Focus()
            mouseDown = True
            m_panel.Invalidate()
        End Sub

        ''' <summary>
        ''' Sets the hover node, collapses every branch that holds neither the hovered nor the
        ''' selected node, then shows this node's children.
        ''' </summary>
        Private Sub m_panel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_panel.MouseEnter
            m_editor.mis_over = Me
            m_panel.Invalidate()
            ' Collapsing has to run first so the children shown below are not hidden again.
            CollapseBranch(root, False)
            ' Shown in order and brought to the front so they dock in children order.
            For Each ch As MIstruct In children
                ch.m_panel.Visible = True
                ch.m_panel.BringToFront()
                ch.Invalidate()
            Next
        End Sub

        ''' <summary>
        ''' Clearing mouseDown cancels a press that left the row, so no drag starts and the delete
        ''' button is not drawn pressed.
        ''' </summary>
        Private Sub m_panel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_panel.MouseLeave
            m_editor.mis_over = Nothing
            m_panel.Invalidate()
            mouseDown = False
        End Sub

        ''' <summary>
        ''' Returns True when the node or a descendant is hovered or selected, and hides the
        ''' children of each node for which it is False. force = True treats nothing as hovered or
        ''' selected, so only root-level rows stay visible.
        ''' </summary>
        Shared Function CollapseBranch(ByVal item As MIstruct, ByVal force As Boolean) As Boolean 'return true if active
            ' The whole expression is evaluated, as Or and And do not short-circuit; with force
            ' set it is always False.
            Dim active As Boolean = (item.m_editor.mis_over Is item Or item.m_editor.mis_edit Is item) And force = False
            For Each ch As MIstruct In item.children
                If CollapseBranch(ch, force) Then active = True
            Next
            If Not active Then
                For Each ch As MIstruct In item.children
                    ch.m_panel.Visible = False
                Next
            End If
            ' Root children always report active after their own children have been decided, so
            ' the root never hides its own rows.
            If item.parent Is root Then active = True
            Return active
        End Function

        ''' <summary>
        ''' MousePosition is in screen coordinates, so the strip's client origin is converted first.
        ''' The hit area is the whole 18-pixel strip at the right edge over the full row height,
        ''' wider than the 16x16 square painted.
        ''' </summary>
        Private Function InsideDeleteButton() As Boolean
            Dim r As Point = m_panel.PointToScreen(New Point(m_panel.Width - 18, 0))
            ' Both bounds are inclusive.
            If MousePosition.X >= r.X And MousePosition.X <= r.X + 18 And MousePosition.Y >= r.Y And MousePosition.Y <= r.Y + m_panel.Height Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Hides every descendant panel; the nodes stay in the tree, so their panels remain in the
        ''' drawing panel.
        ''' </summary>
        Public Sub FlushChildren()
            For Each ch As MIstruct In children
                ch.m_panel.Visible = False
                ch.FlushChildren()
            Next
        End Sub

        ''' <summary>
        ''' A press on a real item turns the next move into a move-drag carrying the item's ID as
        ''' text; DragEnter and DragDrop read it back.
        ''' </summary>
        Private Sub m_panel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_panel.MouseMove
            ' Runs before the early exits so hover repaints happen even without a press.
            If Not m_editor.mis_over Is Nothing Then m_editor.mis_over.BidonMouseMove()
            If mouseDown = False Then Exit Sub
            If bidon Then Exit Sub
            Dim data As DataObject = New DataObject()
            data.SetData(DataFormats.Text, False, m_itemID)
            ' DoDragDrop does not return until the drag ends.
            m_panel.DoDragDrop(data, DragDropEffects.Move)
        End Sub

        ''' <summary>
        ''' Handles three cases: a click on the delete strip removes the item, a click on the
        ''' placeholder turns it into a new item, and any other click selects the row and scrolls so
        ''' it stays in view.
        ''' </summary>
        Private Sub m_panel_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_panel.MouseUp
            Dim oldsel As MIstruct = m_editor.mis_edit
            mouseDown = False
            ' The placeholder has no delete button, so only real items are checked for the delete
            ' strip.
            If Not bidon Then
                ''delete me
                If InsideDeleteButton() Then
                    ' The undo step is taken before the item leaves the tree and before the navbar
                    ' is rewritten.
                    Dim kernel As LMHypKernelWrp11.CLMKernel
                    m_editor.m_jQNavbar.m_objectwrp.GetKernel(kernel)
                    kernel.PushUndoModifyObject(m_editor.m_jQNavbar.m_objectwrp)

                    Dim i As Integer
                    Dim ch As MIstruct
                    ' Finds the node by reference, removes it, and stops so the loop does not read
                    ' the shortened collection.
                    For i = 1 To parent.children.Count Step 1
                        ch = parent.children.Item(i)
                        If ch Is Me Then
                            parent.children.Remove(i)
                            Exit For
                        End If
                    Next
                    ' Hides the removed subtree; its nodes are no longer reachable from root, so
                    ' the commit drops them too.
                    FlushChildren()
                    m_panel.Visible = False
                    ' Clears the selection, because the removed node may have been selected.
                    m_editor.mis_edit = Nothing
                    m_editor.RaiseSelectionChanged(oldsel, Nothing)
                    m_editor.RefreshTree(root)
                    m_editor.ReajustScrollbars()
                    m_editor.RaiseNeedsRefreshEvent()
                    Exit Sub
                End If
            Else
                ''This is the "Add Item" button
                bidon = False
                ' The placeholder gets a fresh ID before the new placeholder below is created.
                m_itemID = GenerateID()
                Invalidate()
                Dim kernel As LMHypKernelWrp11.CLMKernel
                m_editor.m_jQNavbar.m_objectwrp.GetKernel(kernel)
                kernel.PushUndoModifyObject(m_editor.m_jQNavbar.m_objectwrp)
                ' The replacement placeholder is created here but joins the list only after the
                ' reorder, so it stays last.
                Dim newitem As New MIstruct(m_editor, m_editor.panDraw, parent, Nothing)
                ' With a selection the new item moves to just after it: with A, B, C, new and A
                ' selected the list becomes A, new, B, C.
                If Not oldsel Is Nothing Then
                    Dim col As New Collection
                    For Each ch As MIstruct In parent.children
                        If ch.m_itemID <> m_itemID Then col.Add(ch)
                        If ch.m_itemID = oldsel.m_itemID Then col.Add(Me)
                    Next
                    parent.children = col
                End If
                ' Appending the new placeholder last keeps the "add item" row at the end.
                parent.children.Add(newitem)
                newitem.Invalidate()
                newitem.m_panel.Visible = True
                newitem.m_panel.BringToFront()
                Dim i As Integer
                ' Re-showing every sibling in order restores the docked stacking after the
                ' reorder.
                For i = 1 To parent.children.Count Step 1
                    newitem = parent.children.Item(i)
                    newitem.Invalidate()
                    newitem.m_panel.Visible = True
                    newitem.m_panel.BringToFront()
                Next
                m_editor.RaiseNeedsRefreshEvent()
            End If

            ' Reached both after an add and after a plain click on a real item; the clicked row
            ' becomes the selection.
            m_editor.mis_edit = Me
            m_panel.Invalidate()
            If Not oldsel Is Nothing Then
                oldsel.Invalidate()
                ' Collapses the old selection's branch now that it is no longer selected, then the
                ' whole tree.
                CollapseBranch(oldsel, False)
            End If
            CollapseBranch(root, False)
            m_editor.RefreshTree(root)
            m_editor.RaiseSelectionChanged(oldsel, m_editor.mis_edit)
            ' Size and scroll position are taken before the resize so any growth can be measured.
            Dim uisize As System.Drawing.Size = m_editor.Size
            ' AutoScrollPosition reads back negative offsets but is set with positive ones, so the
            ' old values are negated when kept below.
            Dim uipt As System.Drawing.Point = m_editor.m_container.AutoScrollPosition
            m_editor.ReajustScrollbars()
            Dim dw As Integer = m_editor.Width - uisize.Width
            Dim dh As Integer = m_editor.Height - uisize.Height
            If dw < 0 Then dw = 0
            If dh < 0 Then dh = 0
            ' If the control got wider, scroll fully right and keep the vertical offset; if it
            ' only got taller, scroll to the bottom and keep the horizontal offset.
            If dw > 0 Then
                m_editor.m_container.AutoScrollPosition = New Point(m_editor.Width, -uipt.Y)
            ElseIf dh > 0 Then
                m_editor.m_container.AutoScrollPosition = New Point(-uipt.X, m_editor.Height)
            End If
        End Sub


        ''' <summary>
        ''' Paints the row: a white-to-grey gradient, a fill for the hovered or selected row, the
        ''' caption or placeholder text, the drop marker, and the delete button on a hovered real
        ''' item.
        ''' </summary>
        Private Sub m_panel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles m_panel.Paint
            Dim g As System.Drawing.Graphics = e.Graphics
            Dim b As System.Drawing.Drawing2D.LinearGradientBrush
            ' Vertical gradient over the panel height, from white at the top to light grey at the
            ' bottom.
            b = New System.Drawing.Drawing2D.LinearGradientBrush( _
                New System.Drawing.Point(0, 0), _
                New System.Drawing.Point(0, m_panel.Height), _
                System.Drawing.Color.FromArgb(255, 255, 255), _
                System.Drawing.Color.FromArgb(220, 220, 220))
            g.FillRectangle(b, 0, 0, m_panel.Width, m_panel.Height)
            b.Dispose()

            Dim bActiveBack As System.Drawing.Brush = System.Drawing.SystemBrushes.Highlight
            Dim bFront As System.Drawing.Brush = System.Drawing.Brushes.Black
            Dim rBack As System.Drawing.Rectangle = New Rectangle(1, 1, m_panel.Width - 2, m_panel.Height - 2)
            ' The selected row is filled red; a row that is only hovered uses the system highlight
            ' colour.
            If m_editor.mis_edit Is Me Then bActiveBack = System.Drawing.Brushes.Red
            If (m_editor.mis_edit Is Me Or m_editor.mis_over Is Me) And dragOver = False Then bFront = System.Drawing.Brushes.White

            ' The placeholder's fill is inset by 5 pixels so it looks like a button inside the
            ' row.
            If bidon Then
                rBack = New Rectangle(5, 5, m_panel.Width - 10, m_panel.Height - 10)
            End If
            If (m_editor.mis_edit Is Me Or m_editor.mis_over Is Me) And dragOver = False Then
                If bidon Then
                    g.FillRectangle(bActiveBack, New Rectangle(rBack.X, rBack.Y, rBack.Width - 2, rBack.Height))
                Else
                    g.FillRectangle(bActiveBack, rBack)
                End If
            End If
            ' The placeholder shows a dotted focus frame and the localized "add item" text instead
            ' of a caption.
            If bidon Then
                Dim bidonFront As Brush = System.Drawing.Brushes.Black
                If m_editor.mis_over Is Me Then bidonFront = System.Drawing.Brushes.White
                System.Windows.Forms.ControlPaint.DrawFocusRectangle(g, New Rectangle(3, 3, m_panel.Width - 6, m_panel.Height - 6))
                Using f As New System.Drawing.Font(m_panel.Font, System.Drawing.FontStyle.Regular)
                    g.DrawString(m_editor.ResMan.GetString("RES_ADDITEM"), f, bidonFront, 10, 8)
                End Using
            Else
                Dim caption As String
                ' Items without a caption show their generated ID so the row is never blank.
                If m_jQNavItem.m_caption = "" Then
                    caption = m_itemID
                Else
                    caption = m_jQNavItem.m_caption
                End If
                Using f As New System.Drawing.Font(m_panel.Font, System.Drawing.FontStyle.Regular)
                    g.DrawString(caption, f, bFront, 3, 8)
                End Using
            End If

            ' A bar at the top with small arrowheads at both ends, marking that the drop goes just
            ' above this row.
            If dragOver Then
                'draw something at top
                Dim pen As System.Drawing.Pen = System.Drawing.Pens.Black
                g.DrawLine(pen, 1, 0, 1, 5)
                g.DrawLine(pen, 2, 1, 2, 4)
                g.DrawLine(pen, 3, 2, 3, 3)
                g.DrawLine(pen, m_panel.Width - 4, 2, m_panel.Width - 4, 3)
                g.DrawLine(pen, m_panel.Width - 3, 1, m_panel.Width - 3, 4)
                g.DrawLine(pen, m_panel.Width - 2, 0, m_panel.Width - 2, 5)
                g.DrawLine(pen, 1, 2, m_panel.Width - 2, 2)
                g.DrawLine(pen, 1, 3, m_panel.Width - 2, 3)
            End If

            ' The delete button sits at the right of a hovered real item, inside the strip
            ' InsideDeleteButton tests.
            If bidon = False Then
                If (m_editor.mis_over Is Me) And dragOver = False Then
                    Dim rDeleteButton As System.Drawing.Rectangle = New Rectangle(m_panel.Width - 18, 8, 16, 16)
                    g.FillRectangle(System.Drawing.SystemBrushes.Control, rDeleteButton)
                    ' While pressed over the strip the border is inset and the X moves one pixel
                    ' down and right.
                    If InsideDeleteButton() And mouseDown Then
                        System.Windows.Forms.ControlPaint.DrawBorder(g, rDeleteButton, System.Drawing.SystemColors.ControlLightLight, System.Windows.Forms.ButtonBorderStyle.Inset)
                        Using f As New System.Drawing.Font("MS Sans Serif", 8, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
                            g.DrawString("X", f, System.Drawing.Brushes.Red, m_panel.Width - 16, 10)
                        End Using
                    Else
                        System.Windows.Forms.ControlPaint.DrawBorder(g, rDeleteButton, System.Drawing.SystemColors.ControlLightLight, System.Windows.Forms.ButtonBorderStyle.Outset)
                        Using f As New System.Drawing.Font("MS Sans Serif", 8, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point)
                            g.DrawString("X", f, System.Drawing.Brushes.Red, m_panel.Width - 17, 9)
                        End Using
                    End If
                End If
            End If
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Makes the control as wide as the container's client area and tall enough for the lowest row,
    ''' so the container's scrollbars match the tree.
    ''' </summary>
    Public Sub ReajustScrollbars() 'fix-up scrollbars
        If m_container Is Nothing Then Exit Sub

        ' Counts every node, hidden or not: three root rows at tops 0, 30 and 60 give a bottom of
        ' 90.
        Dim pos As System.Drawing.Point = RecurseFindBottomRight(MIstruct.root, 0, 0)
        Dim uiwidth As Integer = m_container.Size.Width
        uiwidth = uiwidth - SystemInformation.Border3DSize.Width * 2
        ' Leaves room for the container's own scrollbar when it is shown.
        If m_container.VerticalScroll.Visible Then uiwidth = uiwidth - SystemInformation.VerticalScrollBarWidth
        ' The border height is added as a margin below the last row.
        Me.Size = New System.Drawing.Size(uiwidth, _
                                          pos.Y + SystemInformation.Border3DSize.Height)
        ' Only root-level rows are re-laid out here; deeper rows wait for RefreshTree.
        For Each mi As MIstruct In MIstruct.root.children
            mi.Invalidate()
            mi.m_panel.Invalidate()
        Next
    End Sub

    ''' <summary>
    ''' Returns the largest right edge and bottom edge over the node and its subtree, starting from
    ''' the curX and curY passed in.
    ''' </summary>
    Public Function RecurseFindBottomRight(ByVal root As MIstruct, ByVal curX As Integer, ByVal curY As Integer) As System.Drawing.Point
        If root.ComputeLeft() + root.ComputeWidth > curX Then curX = root.ComputeLeft() + root.ComputeWidth
        If root.ComputeTop() + root.ItemHeight > curY Then curY = root.ComputeTop() + root.ItemHeight
        ' Each child starts from the running maximum, so the result never shrinks.
        For Each child As MIstruct In root.children
            Dim pt As System.Drawing.Point = RecurseFindBottomRight(child, curX, curY)
            If pt.X > curX Then
                curX = pt.X
            End If
            If pt.Y > curY Then
                curY = pt.Y
            End If

        Next
        Return New System.Drawing.Point(curX, curY)
    End Function

    Private Sub panDraw_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles panDraw.MouseEnter

    End Sub

    ''' <summary>
    ''' Every structural edit ends here: the tree is committed to the navbar first, so NeedsRefresh
    ''' handlers see the new items.
    ''' </summary>
    Public Sub RaiseNeedsRefreshEvent()
        CommitItemsToListLisview()
        RaiseEvent NeedsRefresh()
    End Sub
End Class
