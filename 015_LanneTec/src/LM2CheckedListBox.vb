' Implements an owner-drawn list box whose rows show an item's bitmap, name and optional info
' line, with plus/minus expanders on group rows and two toggle icons on kernel item rows. Add and
' Insert append each item's data to parallel 1-based collections and 0-based check arrays. Only
' the integer slot of that data goes into the list, so every lookup maps a visible row through
' Items.Item(row) to its slot. DrawItem paints rows and records the icon positions in shared
' fields. MouseDown hit-tests clicks against those fields, so clicks are read correctly only after
' rows have been drawn.
#Region "Imports"

Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports LMUtilRes11
Imports LMHypKernelWrp11

#End Region

Partial Public Class LM2CheckedListBox

#Region "Simple types"
    ''' <summary>
    ''' Must be assigned before any row is drawn, since every drawn row asks it for the edit font.
    ''' Add and Insert also call it to look up the group of an item that has a group name.
    ''' </summary>
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Parallel collections indexed by slot + 1, because Collection is 1-based: slot n's name,
    ''' info, source object and image all sit at position n + 1.
    ''' </summary>
    Private m_names = New Collection
    Private m_infos = New Collection
    Private m_netcomclass = New Collection
    ''' <summary>
    ''' May hold Nothing for items without a bitmap; DrawItem then skips the image.
    ''' </summary>
    Private m_images = New Collection
    ''' <summary>
    ''' Check states per slot, 0-based, grown by one on each Add or Insert. Only a value of exactly
    ''' 1 counts as checked in the count and lookup functions, while drawing treats any nonzero
    ''' value as checked.
    ''' </summary>
    Private m_checks1() As Integer
    Private m_checks2() As Integer
    ''' <summary>
    ''' Hit-test geometry shared between DrawItem, which writes the x and y positions, and
    ''' MouseDown, which reads them; the constructor sets the two sizes. Until a row has been drawn,
    ''' the positions are 0.
    ''' </summary>
    Private checkplusmoinx, checkplusmoiny, checkplusmoinwh, checklockunlockx, checklockunlocky, check1x, check2x, checkwh As Integer
#End Region

#Region "Composed objects"
    ''' <summary>
    ''' In the plus/minus list, image 0 is drawn for an open group and image 1 for a closed one. In
    ''' the two toggle lists, image 1 is drawn for a nonzero state and image 0 for zero.
    ''' </summary>
    Private ImageListPlusMinus As New System.Windows.Forms.ImageList()
    Private ImageListVisible As New System.Windows.Forms.ImageList()
    Private ImageListLockUnlock As New System.Windows.Forms.ImageList()
#End Region

#Region "Events"
    ''' <summary>
    ''' The check events are raised by SetItemChecked1/2 and by toggle clicks. NoElemClicked fires
    ''' when a press hits no row, and NeedRefresh fires after a group's open state is flipped.
    ''' </summary>
    Public Event CheckedItems1Changed(ByVal index As Integer, ByVal newval As Integer)
    Public Event CheckedItems2Changed(ByVal index As Integer, ByVal newval As Integer)
    Public Event NeedRefresh()
    Public Event NoElemClicked()
#End Region


#Region "Constructor"

    ''' <summary>
    ''' Loads the three icon lists from the control's own resource entries, then takes the hit-box
    ''' sizes from the image heights.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Resources for the control itself.
        Dim resources As New System.Resources.ResourceManager(GetType(LM2CheckedListBox))

        'Plus Moin
        ImageListPlusMinus.ImageSize = CType(resources.GetObject("ImageListPlusMinus.ImageSize"), System.Drawing.Size)
        ImageListPlusMinus.ImageStream = CType(resources.GetObject("ImageListPlusMinus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ImageListPlusMinus.TransparentColor = System.Drawing.Color.Transparent

        'lock unlock
        ImageListLockUnlock.ImageSize = CType(resources.GetObject("ImageListLockUnlock.ImageSize"), System.Drawing.Size)
        ImageListLockUnlock.ImageStream = CType(resources.GetObject("ImageListLockUnlock.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ImageListLockUnlock.TransparentColor = System.Drawing.Color.Transparent

        'visible non visible
        ImageListVisible.ImageSize = CType(resources.GetObject("ImageListVisible.ImageSize"), System.Drawing.Size)
        ImageListVisible.ImageStream = CType(resources.GetObject("ImageListVisible.ImageStream"), System.Windows.Forms.ImageListStreamer)
        ImageListVisible.TransparentColor = System.Drawing.Color.Transparent

        ' MouseDown uses this one height as both width and height of both toggle hit boxes, the
        ' lock icon's included.
        checkwh = Me.ImageListVisible.ImageSize.Height

        ' The expander hit box is a square of this height.
        checkplusmoinwh = Me.ImageListPlusMinus.ImageSize.Height

    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Empties the rows and all slot data so the next Add starts again at slot 0, which keeps each
    ''' new slot number equal to Items.Count. Removing position 1 repeatedly drains each 1-based
    ''' Collection.
    ''' </summary>
    Public Sub ItemsClear()
        Me.Items.Clear()
        While (m_names.Count)
            m_names.Remove(1)
        End While
        While (m_infos.Count)
            m_infos.Remove(1)
        End While
        While (m_netcomclass.Count)
            m_netcomclass.Remove(1)
        End While
        While (m_images.Count)
            m_images.Remove(1)
        End While
        m_checks1 = Nothing
        m_checks2 = Nothing
    End Sub

    ''' <summary>
    ''' Appends one item at the end of both the slot data and the visible rows. An item whose group
    ''' cannot be found or is closed is dropped without notice, which is how collapsed groups hide
    ''' their members. netcomclass is read late-bound through m_object, so an object lacking that
    ''' member throws.
    ''' </summary>
    Public Sub Add(ByVal name As String, _
                  ByVal info As String, _
                  ByVal netcomclass As Object, _
                  ByVal check1 As Integer, _
                  ByVal check2 As Integer, _
                  ByVal lbitmap As Integer, _
                  ByVal bmp As Bitmap)
        Dim kobj As LMHypKernelWrp11.CLMObject
        Dim xval
        Dim n As Integer

        xval = netcomclass.m_object
        If TypeOf (xval) Is LMHypKernelWrp11.CLMObject Then
            If xval.GroupName <> "" Then
                m_kernel.GetObjectFromName(xval.GroupName, kobj)
                If (kobj Is Nothing) Then
                    Exit Sub
                End If
                If Not (kobj.IsGroupOpen) Then
                    Exit Sub
                End If
            End If
        End If
        m_names.Add((name))
        m_infos.Add((info))
        m_netcomclass.Add((netcomclass))
        ' An explicit Bitmap wins; otherwise a zero handle stores Nothing; otherwise the GDI
        ' bitmap handle is wrapped. The clone is kept, the wrapper is disposed and magenta is made
        ' transparent.
        If (Not (bmp Is Nothing)) Then
            m_images.Add((bmp))
        ElseIf (lbitmap = 0) Then
            m_images.Add((Nothing))
        Else
            Dim src As Bitmap = Bitmap.FromHbitmap(New IntPtr(lbitmap))
            Dim img As Bitmap = CType(src.Clone, Bitmap)
            src.Dispose()
            img.MakeTransparent(Color.Magenta)
            m_images.Add((img))
        End If
        ' Growing each array by one keeps its upper bound equal to the new slot number; for
        ' example, with slots 0 to 2 present, n becomes 3.
        If m_checks1 Is Nothing Then
            n = 0
        Else
            n = UBound(m_checks1) + 1
        End If
        ReDim Preserve m_checks1(n)
        m_checks1(n) = check1
        If m_checks2 Is Nothing Then
            n = 0
        Else
            n = UBound(m_checks2) + 1
        End If
        ReDim Preserve m_checks2(n)
        m_checks2(n) = check2
        ' The row's value is its slot, because Items.Count before this add equals the number of
        ' slots already in use, as Add and Insert each add one row and one slot.
        Me.Items.Add((Me.Items.Count))
    End Sub

    ''' <summary>
    ''' Stores data as Add does, but places the row at Index while its data still goes to the end of
    ''' the slot arrays, so row order and slot order diverge. Example: after three Adds the rows
    ''' hold 0, 1, 2. Insert(0, ...) stores the data in slot 3, and the rows become 3, 0, 1, 2. Row
    ''' 0 then reads its name from m_names.Item(4).
    ''' </summary>
    Public Sub Insert(ByVal Index As Integer, _
                      ByVal name As String, _
                      ByVal info As String, _
                      ByVal netcomclass As Object, _
                      ByVal check1 As Integer, _
                      ByVal check2 As Integer, _
                      ByVal lbitmap As Integer, _
                      ByVal bmp As Bitmap)
        Dim kobj As LMHypKernelWrp11.CLMObject
        Dim xval
        Dim n As Integer

        xval = netcomclass.m_object
        If TypeOf (xval) Is LMHypKernelWrp11.CLMObject Then
            If xval.GroupName <> "" Then
                m_kernel.GetObjectFromName(xval.GroupName, kobj)
                If kobj Is Nothing OrElse Not kobj.IsGroupOpen Then
                    Exit Sub
                End If
            End If
        End If
        m_names.Add((name))
        m_infos.Add((info))
        m_netcomclass.Add((netcomclass))
        If (Not (bmp Is Nothing)) Then
            m_images.Add((bmp))
        ElseIf (lbitmap = 0) Then
            m_images.Add((Nothing))
        Else
            Dim src As Bitmap = Bitmap.FromHbitmap(New IntPtr(lbitmap))
            Dim img As Bitmap = CType(src.Clone, Bitmap)
            src.Dispose()
            img.MakeTransparent(Color.Magenta)
            m_images.Add((img))
        End If
        If m_checks1 Is Nothing Then
            n = 0
        Else
            n = UBound(m_checks1) + 1
        End If
        ReDim Preserve m_checks1(n)
        m_checks1(n) = check1
        If m_checks2 Is Nothing Then
            n = 0
        Else
            n = UBound(m_checks2) + 1
        End If
        ReDim Preserve m_checks2(n)
        m_checks2(n) = check2
        ' Items.Count is read before the insertion, so it is the new slot number.
        Me.Items.Insert(Index, Me.Items.Count)
    End Sub

    ''' <summary>
    ''' Counts slots whose state is exactly 1; other nonzero values are drawn as checked but not
    ''' counted here.
    ''' </summary>
    Public Function GetCheckedItems1Count() As Integer
        Dim z
        ' After ItemsClear, or before any Add, the array is Nothing and the count is 0.
        If m_checks1 Is Nothing Then Exit Function
        For z = 0 To UBound(m_checks1)
            If m_checks1(z) = 1 Then
                GetCheckedItems1Count = GetCheckedItems1Count + 1
            End If
        Next z
    End Function

    ''' <summary>
    ''' Same count as GetCheckedItems1Count, over the second states.
    ''' </summary>
    Public Function GetCheckedItems2Count() As Integer
        Dim z
        If m_checks2 Is Nothing Then Exit Function
        For z = 0 To UBound(m_checks2)
            If m_checks2(z) = 1 Then
                GetCheckedItems2Count = GetCheckedItems2Count + 1
            End If
        Next z
    End Function

    ''' <summary>
    ''' Returns the name of the count-th checked slot, counting from 0 in slot order, not row order,
    ''' so after Insert the order can differ from what is shown. Example: states 1, 0, 1 with count
    ''' 1 give slot 2, which is m_names.Item(3). An out-of-range count or an empty array leaves the
    ''' result Nothing.
    ''' </summary>
    Public Function GetCheckedItem1(ByVal count As Integer) As String
        Dim i As Integer
        Dim compte = 0
        If m_checks1 Is Nothing Then Exit Function
        For i = 0 To UBound(m_checks1)
            If m_checks1(i) = 1 Then
                If compte = count Then
                    GetCheckedItem1 = m_names.Item(i + 1)
                    Exit For
                End If
                compte = compte + 1
            End If
        Next i
    End Function
    ''' <summary>
    ''' Mirror of GetCheckedItem1 over the second states.
    ''' </summary>
    Public Function GetCheckedItem2(ByVal count As Integer) As String
        Dim i As Integer
        Dim compte = 0
        If m_checks2 Is Nothing Then Exit Function
        For i = 0 To UBound(m_checks2)
            If m_checks2(i) = 1 Then
                If compte = count Then
                    GetCheckedItem2 = m_names.Item(i + 1)
                    Exit For
                End If
                compte = compte + 1
            End If
        Next i
    End Function

    ''' <summary>
    ''' index is a visible row and is mapped to its slot before writing. The event and the repaint
    ''' fire even when the state did not change.
    ''' </summary>
    Public Sub SetItemChecked1(ByVal index As Integer, ByVal check As Boolean)
        If index < 0 Or index >= Items.Count Then
            Exit Sub
        End If
        If Not check Then
            m_checks1(Items.Item(index)) = 0
        Else
            m_checks1(Items.Item(index)) = 1
        End If
        ' The stored state, 0 or 1, is passed, as InvertCheckState1 does. The index in both events
        ' is the visible row, not the slot.
        RaiseEvent CheckedItems1Changed(index, m_checks1(Items.Item(index)))
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Mirror of SetItemChecked1 for the second state.
    ''' </summary>
    Public Sub SetItemChecked2(ByVal index As Integer, ByVal check As Boolean)
        If index < 0 Or index >= Items.Count Then
            Exit Sub
        End If
        If Not check Then
            m_checks2(Items.Item(index)) = 0
        Else
            m_checks2(Items.Item(index)) = 1
        End If
        RaiseEvent CheckedItems2Changed(index, m_checks2(Items.Item(index)))
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Maps row index to the slot value stored in Items, then to the 1-based collection position.
    ''' There is no range check, so an invalid row throws from the list's item access.
    ''' </summary>
    Public Function GetNameItem(ByVal index As Integer) As String
        GetNameItem = m_names.Item(Items.Item(index) + 1)
    End Function
    ''' <summary>
    ''' Returns, late-bound as Object, the object passed as netcomclass for that row.
    ''' </summary>
    Public Function GetNetClassItem(ByVal index As Integer)
        GetNetClassItem = m_netcomclass.Item(Items.Item(index) + 1)
    End Function

#Region " Handles drawing of the item "

    ''' <summary>
    ''' Gives group header rows 18 pixels and every other row 36, out-of-range indexes included. 36
    ''' leaves room for the 32-pixel bitmap drawn at +1 and the separator on the last pixel.
    ''' </summary>
    Private Function LM2CheckedListBox_MeasureItem(ByVal index As Integer) As Integer
        Dim xval
        Dim minheight As Integer = 36

        If Me.Items.Count <= 0 Then Return minheight
        If index < 0 Then Return minheight
        If index >= Items.Count Then Return minheight

        xval = m_netcomclass.Item(Items.Item(index) + 1).m_object
        If (TypeOf (xval) Is LMHypKernelWrp11.CLMObject) Then
            If xval.IsGroup Then
                Return 18
            Else
                Return minheight
            End If

        Else
            Return minheight
        End If
    End Function

    ''' <summary>
    ''' Forwards the row index to the height helper; the framework raises this event only in
    ''' OwnerDrawVariable mode.
    ''' </summary>
    Private Sub LM2CheckedListBox_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles MyBase.MeasureItem
        e.ItemHeight = LM2CheckedListBox_MeasureItem(e.Index)
    End Sub


    ''' <summary>
    ''' Paints one row in one of three layouts. Group headers get an expander and a bold name on
    ''' grey. Kernel items get a bitmap, name, optional italic info and two toggle icons on the
    ''' right, indented 20 pixels inside a group. Other objects get bitmap and text only. Fonts are
    ''' rebuilt from the kernel's edit font on every paint and disposed at the end.
    ''' </summary>
    Private Sub LMCheckedListBox_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles MyBase.DrawItem
        Dim dstate, wintabstate1 As System.Windows.Forms.DrawItemState
        Dim mycolor As Color
        Dim brush As SolidBrush
        Dim img As Bitmap
        Dim nominalimagesquarewidth As Integer = 32
        Dim i, j As Integer
        Dim decx As Integer
        Dim xval
        Dim shortname As String
        Dim font As Font
        Dim fontitalic As Font
        Dim shortinfo As String
        Dim pen

        ' dstate is nonzero only when the Selected bit is set, and it is tested as a Boolean
        ' below.
        dstate = e.State And System.Windows.Forms.DrawItemState.Selected

        ' Pour éviter que le programme ne plante lorsque l'on efface un calque du menu WT alors qu'il est
        ' positionné sur l'un des éléments de la liste.
        If Me.Items.Count <= 0 Then Exit Sub
        If e.Index < 0 Then Exit Sub
        ' An index past the last row gets only a background; a negative index or an empty list
        ' draws nothing.
        If e.Index >= Items.Count Then
            e.DrawBackground()
            Exit Sub
        End If

        ' The late-bound m_object of the row's slot decides which layout is used.
        xval = m_netcomclass.Item(Items.Item(e.Index) + 1).m_object
        If TypeOf (xval) Is LMHypKernelWrp11.CLMObject Then
            If xval.IsGroup Then
                If dstate Then
                    brush = New Drawing.SolidBrush(SystemColors.Highlight)
                    e.Graphics.FillRectangle(brush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    mycolor = System.Drawing.SystemColors.HighlightText
                Else
                    brush = New Drawing.SolidBrush(Drawing.Color.FromArgb(224, 224, 224))
                    e.Graphics.FillRectangle(brush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    mycolor = System.Drawing.SystemColors.WindowText
                End If
                ' Items not initially visible get grey text whatever the selection.
                If xval.IsInitialyVisible = False Then
                    mycolor = Drawing.Color.FromArgb(150, 150, 150)
                End If

                ' Plus / moin
                i = e.Bounds.X + 6
                ' The expander sits 6 pixels right of and 4 pixels below the row corner. MouseDown
                ' compares these same offsets with the click position relative to the row
                ' rectangle.
                j = e.Bounds.Y + 4
                checkplusmoinx = 6
                checkplusmoiny = 4
                If xval.IsGroupOpen Then
                    e.Graphics.DrawImage(ImageListPlusMinus.Images.Item(0), New Point(i, j))
                Else
                    e.Graphics.DrawImage(ImageListPlusMinus.Images.Item(1), New Point(i, j))
                End If

                'check the value
                i = i + ImageListPlusMinus.ImageSize.Width + 4
                j = e.Bounds.Y + 1
                font = New Font(m_kernel.GetEditFont(), 9, FontStyle.Bold)
                brush.Dispose()
                brush = New Drawing.SolidBrush(mycolor)
                shortname = m_names.Item(Items.Item(e.Index) + 1)
                e.Graphics.DrawString(shortname, font, brush, i, j)
            Else
                ' Grouped items are indented 20 pixels and get a light grey background; ungrouped
                ' items use the standard background.
                If xval.GroupName <> "" Then
                    decx = 20
                    If dstate Then
                        brush = New Drawing.SolidBrush(SystemColors.Highlight)
                        e.Graphics.FillRectangle(brush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                        mycolor = System.Drawing.SystemColors.HighlightText
                    Else
                        brush = New Drawing.SolidBrush(Drawing.Color.FromArgb(240, 240, 240))
                        e.Graphics.FillRectangle(brush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                        mycolor = System.Drawing.SystemColors.WindowText
                    End If
                Else
                    decx = 0
                    If dstate Then
                        brush = New Drawing.SolidBrush(SystemColors.Highlight)
                        e.Graphics.FillRectangle(brush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                        mycolor = System.Drawing.SystemColors.HighlightText
                    Else
                        e.DrawBackground()
                        mycolor = System.Drawing.SystemColors.WindowText
                    End If
                End If
                If xval.IsInitialyVisible = False Then
                    mycolor = Drawing.Color.FromArgb(150, 150, 150)
                End If

                'bitmap
                i = e.Bounds.X + decx + 5
                j = e.Bounds.Y + 1
                img = m_images.Item(Items.Item(e.Index) + 1)
                If Not (img Is Nothing) Then
                    e.Graphics.DrawImage(img, New Rectangle(i, j, nominalimagesquarewidth, nominalimagesquarewidth), _
                                             0, 0, img.Width, img.Height, GraphicsUnit.Pixel)
                End If

                'name
                i = i + nominalimagesquarewidth + 4
                j = e.Bounds.Y + 1
                font = New Font(m_kernel.GetEditFont(), 9)
                fontitalic = New Font(m_kernel.GetEditFont(), 8, FontStyle.Italic)
                ' brush is Nothing when the standard background was drawn without one.
                If Not (brush Is Nothing) Then brush.Dispose()
                brush = New Drawing.SolidBrush(mycolor)
                If m_infos.Item(Items.Item(e.Index) + 1) <> "" Then
                    j = e.Bounds.Y + 2
                    shortname = m_names.Item(Items.Item(e.Index) + 1)
                    e.Graphics.DrawString(shortname, font, brush, i, j)
                    j = e.Bounds.Y + 18
                    shortinfo = m_infos.Item(Items.Item(e.Index) + 1)
                    e.Graphics.DrawString(shortinfo, fontitalic, brush, i, j)
                Else
                    j = e.Bounds.Y + 10
                    shortname = m_names.Item(Items.Item(e.Index) + 1)
                    e.Graphics.DrawString(shortname, font, brush, i, j)
                End If
            End If

            brush.Dispose()
            ' Draws a separator along the row's bottom pixel, from x 0 across the row width.
            pen = New Pen(Color.FromArgb(193, 193, 193), 1)
            e.Graphics.DrawLine(pen, 0, e.Bounds.Y + e.Bounds.Height - 1, e.Bounds.Width, e.Bounds.Y + e.Bounds.Height - 1)
            pen.Dispose()
            ' For non-group rows, a right-hand strip starting 38 pixels (1 + 32 + 5) from the
            ' row's right edge is refilled with the row colour. This covers any text that ran that
            ' far. Its height stops one pixel short so the separator survives.
            If xval.IsGroup = False Then
                If xval.GroupName <> "" Then
                    If dstate Then
                        brush = New Drawing.SolidBrush(SystemColors.Highlight)
                        e.Graphics.FillRectangle(brush, e.Bounds.X + e.Bounds.Width - 1 - nominalimagesquarewidth - 5, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height - 1)
                    Else
                        brush = New Drawing.SolidBrush(Drawing.Color.FromArgb(238, 238, 238))
                        e.Graphics.FillRectangle(brush, e.Bounds.X + e.Bounds.Width - 1 - nominalimagesquarewidth - 5, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height - 1)
                    End If
                Else
                    If dstate Then
                        brush = New Drawing.SolidBrush(SystemColors.Highlight)
                        e.Graphics.FillRectangle(brush, e.Bounds.X + e.Bounds.Width - 1 - nominalimagesquarewidth - 5, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height - 1)
                    Else
                        brush = New Drawing.SolidBrush(System.Drawing.SystemColors.Window)
                        e.Graphics.FillRectangle(brush, e.Bounds.X + e.Bounds.Width - 1 - nominalimagesquarewidth - 5, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height - 1)
                    End If
                End If
            End If

            ' The last two rows get no toggles; their hit-test positions are still stored, and
            ' MouseDown ignores toggle clicks on those rows.
            If e.Index < (Items.Count - 2) Then
                ' Toggle positions come from the control's width, not the row's: the first icon
                ' sits 55 and the second 38 pixels left of the right edge. Each is centred
                ' vertically and nudged up 1 pixel. Example: with the row at x 0 in a
                ' 200-pixel-wide control, check1x = 145 and check2x = 162.
                i = e.Bounds.X + Me.Width - 55
                j = e.Bounds.Y + (e.Bounds.Height - ImageListVisible.ImageSize.Height) / 2 - 1
                check1x = i
                If m_checks1(Items.Item(e.Index)) <> 0 Then
                    e.Graphics.DrawImage(ImageListVisible.Images.Item(1), New Point(i, j))
                Else
                    e.Graphics.DrawImage(ImageListVisible.Images.Item(0), New Point(i, j))
                End If
            Else
                check1x = e.Bounds.X + Me.Width - 55
            End If

            If e.Index < (Items.Count - 2) Then
                i = e.Bounds.X + Me.Width - 38
                j = e.Bounds.Y + (e.Bounds.Height - ImageListLockUnlock.ImageSize.Height) / 2 - 1
                check2x = i
                If m_checks2(Items.Item(e.Index)) <> 0 Then
                    e.Graphics.DrawImage(ImageListLockUnlock.Images.Item(1), New Point(i, j))
                Else
                    e.Graphics.DrawImage(ImageListLockUnlock.Images.Item(0), New Point(i, j))
                End If
            Else
                check2x = e.Bounds.X + Me.Width - 38
            End If
        Else
            ' Objects that are not kernel objects get the plain layout: no indent, since decx
            ' stays 0, no grey text, no separator and no toggles.
            If dstate Then
                brush = New Drawing.SolidBrush(SystemColors.Highlight)
                e.Graphics.FillRectangle(brush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                mycolor = System.Drawing.SystemColors.HighlightText
            Else
                e.DrawBackground()
                mycolor = System.Drawing.SystemColors.WindowText
            End If

            'bitmap
            i = e.Bounds.X + decx + 5
            j = e.Bounds.Y + 1
            img = m_images.Item(Items.Item(e.Index) + 1)
            If Not (img Is Nothing) Then
                e.Graphics.DrawImage(img, New Rectangle(i, j, nominalimagesquarewidth, nominalimagesquarewidth), _
                                         0, 0, img.Width, img.Height, GraphicsUnit.Pixel)
            End If

            'name
            i = i + nominalimagesquarewidth + 4
            j = e.Bounds.Y + 1
            font = New Font(m_kernel.GetEditFont(), 9)
            fontitalic = New Font(m_kernel.GetEditFont(), 8, FontStyle.Italic)
            If Not (brush Is Nothing) Then brush.Dispose()
            brush = New Drawing.SolidBrush(mycolor)
            If m_infos.Item(Items.Item(e.Index) + 1) <> "" Then
                j = e.Bounds.Y + 2
                shortname = m_names.Item(Items.Item(e.Index) + 1)
                e.Graphics.DrawString(shortname, font, brush, i, j)
                j = e.Bounds.Y + 18
                shortinfo = m_infos.Item(Items.Item(e.Index) + 1)
                e.Graphics.DrawString(shortinfo, fontitalic, brush, i, j)
            Else
                j = e.Bounds.Y + 10
                shortname = m_names.Item(Items.Item(e.Index) + 1)
                e.Graphics.DrawString(shortname, font, brush, i, j)
            End If
        End If

        ' fontitalic is still Nothing after a group header, and brush can be Nothing, hence the
        ' checks.
        If Not (brush Is Nothing) Then brush.Dispose()
        If Not (font Is Nothing) Then font.Dispose()
        If Not (fontitalic Is Nothing) Then fontitalic.Dispose()

        ' The focus rectangle is drawn only when the Focus bit is set.
        wintabstate1 = e.State And System.Windows.Forms.DrawItemState.Focus
        If wintabstate1 Then
            e.DrawFocusRectangle()
        End If

    End Sub
#End Region

#Region " Handles mouse"

    ''' <summary>
    ''' Flips the slot's first state: 1 becomes 0 and any other value becomes 1. Only MouseDown
    ''' calls it, after a hit on the first icon.
    ''' </summary>
    Private Sub InvertCheckState1(ByVal Index As Integer)
        If m_checks1(Items.Item(Index)) = 1 Then
            m_checks1(Items.Item(Index)) = 0
        Else
            m_checks1(Items.Item(Index)) = 1
        End If
        RaiseEvent CheckedItems1Changed(Index, m_checks1(Items.Item(Index)))
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Same flip for the second state, after a hit on the second icon.
    ''' </summary>
    Private Sub InvertCheckState2(ByVal Index As Integer)
        If m_checks2(Items.Item(Index)) = 1 Then
            m_checks2(Items.Item(Index)) = 0
        Else
            m_checks2(Items.Item(Index)) = 1
        End If
        RaiseEvent CheckedItems2Changed(Index, m_checks2(Items.Item(Index)))
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Reads a press in row coordinates: r1 and r2 are the point's offsets inside the row
    ''' rectangle, and d is the top of the vertically centred toggle icon. Kernel objects react only
    ''' if they are groups or their IsGroupLock is False. A right-click then makes the row the sole
    ''' selection if it was not already selected.
    ''' </summary>
    Private Sub LMCheckedListBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim index As Integer = -1
        Dim p As Point
        Dim xval
        Dim r As Rectangle
        Dim d, r1, r2 As Integer

        p = New Point(e.X, e.Y)
        index = Me.IndexFromPoint(p)
        If index < 0 Or index >= Items.Count Then
            RaiseEvent NoElemClicked()
            Exit Sub
        End If
        r = MyBase.GetItemRectangle(index)
        ' Example: a 36-pixel row and 16-pixel icons give d = 10, so the toggle band is r2 from 10
        ' to 25; an odd difference is rounded by the Integer conversion.
        d = (r.Height - checkwh) / 2
        r2 = p.Y - r.Y
        r1 = p.X - r.X

        xval = m_netcomclass.Item(Items.Item(index) + 1).m_object
        If TypeOf (xval) Is LMHypKernelWrp11.CLMObject Then
            If xval.IsGroup Or xval.IsGroupLock = False Then

                ' The expander box is inclusive at both ends. Flipping IsGroupOpen changes no rows
                ' here: Add and Insert drop members of closed groups, so the row set changes only
                ' when items are added again. Returning early also skips the right-click selection
                ' below.
                If xval.IsGroup And r1 >= checkplusmoinx And r1 <= (checkplusmoinx + checkplusmoinwh) And r2 >= checkplusmoiny And r2 <= (checkplusmoiny + checkplusmoinwh) Then
                    xval.IsGroupOpen = Not (xval.IsGroupOpen)
                    RaiseEvent NeedRefresh()
                    Exit Sub
                End If
                ' Toggle boxes are half-open and use the x positions stored by the last paint. If
                ' the boxes overlap, the first icon wins.
                If index < (Items.Count - 2) And r1 >= check1x And r1 < (check1x + checkwh) And r2 >= d And r2 < (d + checkwh) Then
                    InvertCheckState1(index)
                ElseIf index < (Items.Count - 2) And r1 >= check2x And r1 < (check2x + checkwh) And r2 >= d And r2 < (d + checkwh) Then
                    InvertCheckState2(index)
                End If
            End If
        End If



        ' Runs for every row type, non-kernel objects included, so a right-click always acts on
        ' the row under the mouse.
        If e.Button = MouseButtons.Right And Not (MyBase.GetSelected(index)) Then
            MyBase.ClearSelected()
            MyBase.SetSelected(index, True)
        End If
    End Sub
#End Region

#End Region

End Class
