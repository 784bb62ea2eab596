' Implements an owner-drawn checked list whose visible Items hold only integers, each one a slot
' number into four parallel stores: names in a hidden ListBox, info strings and bitmaps in 1-based
' Collections, and check flags in a 0-based Boolean array. Add and Insert append to every store
' and put the new slot number into Items, so after an Insert the display position and the storage
' slot differ, and every lookup maps through Items(index). DrawItem paints each row from the
' stores and records the check box geometry, which WndProc reuses to decide whether a left click
' toggles a flag. Every toggle raises CheckedItemsChanged and repaints. m_kernel must be set
' before rows are painted, because the fonts come from it.
Imports System.ComponentModel
Imports LMHypKernelWrp11

Public Class LMCheckedListBox
    Private m_names As ListBox = New ListBox
    ''' <summary>
    ''' Info strings by slot; the Collection is 1-based, so slot s is read at s + 1.
    ''' </summary>
    Private m_infos = New Collection
    Private m_images = New Collection
    ''' <summary>
    ''' Check flags by slot; Nothing until the first Add or Insert and again after ItemsClear.
    ''' </summary>
    Private m_checks() As Boolean
    ''' <summary>
    ''' Supplies the font family used by DrawItem; while it is Nothing no row is painted.
    ''' </summary>
    Public m_kernel As CLMKernel
    ''' <summary>
    ''' Left edge, top and size of the check box in the most recently drawn row; all are zero until
    ''' a row is drawn.
    ''' </summary>
    Private cx, cy, cwh As Integer
    Private propCheckOnClick As Boolean

    ''' <summary>
    ''' index is a display position, and newval is CInt of the flag, so -1 for checked and 0 for
    ''' unchecked.
    ''' </summary>
    Public Event CheckedItemsChanged(index As Integer, newval As Integer)

    Public Property CheckOnClick() As Boolean
        Get
            CheckOnClick = propCheckOnClick
        End Get
        Set(Value As Boolean)
            propCheckOnClick = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        '
        'Required by the Windows Form Designer
        '
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Empties every store so that slot numbering restarts at 0; leaving any store non-empty would
    ''' misalign it with the new Items values.
    ''' </summary>
    Public Sub ItemsClear()
        Items.Clear()
        While m_names.Items.Count
            m_names.Items.RemoveAt(0)
        End While
        While m_infos.Count
            ' Collections are 1-based, so removing item 1 repeatedly drains them.
            m_infos.Remove(1)
        End While
        While m_images.Count
            m_images.Remove(1)
        End While
        Erase m_checks
    End Sub

    ''' <summary>
    ''' Finds the slot by exact name in the name store, so with duplicate names only the first match
    ''' is renamed.
    ''' </summary>
    Public Sub Rename(oldname As String, newname As String)
        Dim index As Object
        index = m_names.FindStringExact(oldname)
        If index >= 0 Then _
            m_names.Items(index) = newname
    End Sub

    ''' <summary>
    ''' lbitmap is a GDI bitmap handle; the copy is made transparent wherever it is magenta, and 0
    ''' stores no image.
    ''' </summary>
    Public Sub Add(name As String, info As String, Optional check As Boolean = False, Optional lbitmap As Integer = 0)
        m_names.Items.Add(name)
        m_infos.Add(info)
        If lbitmap = 0 Then
            m_images.Add(Nothing)
        Else
            Dim tmp_image As Bitmap
            Dim src_image As Bitmap = Image.FromHbitmap(New IntPtr(lbitmap))
            tmp_image = src_image.Clone
            src_image.Dispose()
            tmp_image.MakeTransparent(Color.Magenta)
            m_images.Add(tmp_image)
        End If

        Dim count As Integer
        If m_checks Is Nothing Then
            count = 0
        Else
            count = UBound(m_checks) + 1
        End If
        ReDim Preserve m_checks(count)
        m_checks(count) = check
        ' Items.Count equals the number of slots before this row, so the value added is the new
        ' slot, e.g. 0, 1, 2 for three Adds.
        Items.Add(Items.Count)

    End Sub

    ''' <summary>
    ''' Stores the row data like Add, but shows it at display position Index.
    ''' </summary>
    Public Sub Insert(Index As Integer, name As String, info As String, check As Boolean, lbitmap As Integer)
        m_names.Items.Add(name)
        m_infos.Add(info)
        If lbitmap = 0 Then
            m_images.Add(Nothing)
        Else
            Dim tmp_image As Bitmap
            Dim src_image As Bitmap = Image.FromHbitmap(New IntPtr(lbitmap))
            tmp_image = src_image.Clone
            src_image.Dispose()
            tmp_image.MakeTransparent(Color.Magenta)
            m_images.Add(tmp_image)
        End If
        Dim [next] As Integer
        If m_checks Is Nothing Then
            [next] = 0
        Else
            [next] = UBound(m_checks) + 1
        End If
        ReDim Preserve m_checks([next])
        m_checks([next]) = check
        ' With slots 0..2 shown in order, Insert(0, ...) places value 3 first, so Items reads 3,
        ' 0, 1, 2.
        Items.Insert(Index, Items.Count)
    End Sub

    ''' <summary>
    ''' Counts set flags across all slots, regardless of display order.
    ''' </summary>
    Public Function CheckedItemsCount() As Integer
        If (Not m_checks Is Nothing) Then
            Dim i As Object, count As Integer = 0
            With Me
                For i = 0 To UBound(.m_checks)
                    If .m_checks(i) Then count = count + 1
                Next i
                CheckedItemsCount = count
            End With
        Else
            CheckedItemsCount = 0
        End If
    End Function

    ''' <summary>
    ''' Returns the name of the zero-based count-th checked row in slot order, or Nothing when there
    ''' are fewer checked rows or no rows at all.
    ''' </summary>
    Public Function GetCheckedItem(count As Integer) As String
        Dim i As Integer, j As Object = 0

        With Me
            If .m_checks Is Nothing Then Exit Function
            For i = 0 To UBound(.m_checks)
                If .m_checks(i) Then
                    If j = count Then
                        GetCheckedItem = CStr(.m_names.Items(i))
                        Exit For
                    End If
                    j = j + 1
                End If
            Next i
        End With
    End Function

    Public Sub SetItemChecked(index As Integer, check As Boolean)
        ' index is a display position; out-of-range values are ignored without raising the event.
        If index < 0 Or index >= Items.Count Then Exit Sub
        If check = False Then
            m_checks(Items(index)) = False
        Else
            m_checks(Items(index)) = True
        End If
        RaiseEvent CheckedItemsChanged(index, CInt(check))
        Refresh()
    End Sub

    ''' <summary>
    ''' Maps a display position to its slot before reading the name.
    ''' </summary>
    Public Function GetNameItem(index As Integer) As String
        Dim str As String
        str = m_names.Items(Items(index))
        GetNameItem = str
    End Function

    Private Sub LMCheckedListBox_DrawItem(sender As Object, _
                                        e As System.Windows.Forms.DrawItemEventArgs) _
                                        Handles MyBase.DrawItem
        If m_kernel Is Nothing Then Exit Sub
        If Items.Count <= 0 Then Exit Sub 'solo quando devo inserire il primo elemento e count = 0
        If e.Index < 0 Then Exit Sub 'alla uscita con esc il valore è -1, out of bound
        If e.Index >= Items.Count Then
            e.DrawBackground()
            Exit Sub
        End If
        Dim fcolor As System.Drawing.Color
        Dim bkbrush As SolidBrush
        ' Selected rows are filled with the highlight colour and draw their text in the highlight
        ' text colour.
        If e.State And DrawItemState.Selected Then
            bkbrush = New SolidBrush(SystemColors.Highlight)
            e.Graphics.FillRectangle(bkbrush, _
                        e.Bounds.X, e.Bounds.Y, _
                        e.Bounds.Width, e.Bounds.Height)
            bkbrush.Dispose()
            fcolor = System.Drawing.SystemColors.HighlightText
        Else
            e.DrawBackground()
            fcolor = System.Drawing.SystemColors.WindowText
        End If
        Dim cy, cx, ch As Integer, cw As Object
        ch = e.Bounds.Height - 2
        cw = 40
        Dim cwh As Object = 10
        ' The box sits centred in a 40-pixel column: cx = X + 15 and, for a 34-pixel row, cy = Y +
        ' 12.
        cx = e.Bounds.X + (cw - cwh) / 2
        cy = e.Bounds.Y + (e.Bounds.Height - cwh) / 2
        ' Kept for the click hit test in WndProc, which takes the column and box size from
        ' them; these fields hold the box of the most recently drawn row.
        Me.cx = cx
        Me.cy = cy
        Me.cwh = cwh

        Dim b_checked As Boolean = m_checks(Items(e.Index))

        ' Clears a slightly larger square first, so the box border and tick are always drawn on
        ' the window colour.
        bkbrush = New SolidBrush(SystemColors.Window)
        e.Graphics.FillRectangle(bkbrush, cx - 1, cy - 1, cwh + 3, cwh + 3)
        bkbrush.Dispose()

        Dim grayPen As New Pen(Color.DarkGray)
        e.Graphics.DrawRectangle(grayPen, cx, cy, cwh, cwh)
        grayPen.Dispose()
        ' The tick is drawn as three stacked two-segment lines, from (2,5..7) down to (4,7..9) and
        ' up to (8,3..5) relative to the box, giving a line three pixels thick.
        If b_checked Then
            Dim blackPen As Object = New Pen(Color.Black, 1)
            e.Graphics.DrawLine(blackPen, cx + 2, cy + 5, cx + 4, cy + 7)
            e.Graphics.DrawLine(blackPen, cx + 4, cy + 7, cx + 8, cy + 3)
            e.Graphics.DrawLine(blackPen, cx + 2, cy + 6, cx + 4, cy + 8)
            e.Graphics.DrawLine(blackPen, cx + 4, cy + 8, cx + 8, cy + 4)
            e.Graphics.DrawLine(blackPen, cx + 2, cy + 7, cx + 4, cy + 9)
            e.Graphics.DrawLine(blackPen, cx + 4, cy + 9, cx + 8, cy + 5)
            blackPen.Dispose()

        End If

        Dim tw As Integer = e.Bounds.X + cw
        Dim ty As Integer
        ty = e.Bounds.Y + 1

        Dim tname As String = ""
        Dim tinfo As String = ""

        ' Converts the slot to a 1-based Collection key.
        Dim myimages As Bitmap = m_images(Items(e.Index) + 1)

        If myimages IsNot Nothing Then _
          e.Graphics.DrawImage(myimages, New Rectangle(tw, ty, ch, ch), 0, 0, myimages.Width, myimages.Height, GraphicsUnit.Pixel)

        Dim fnames As Font = New System.Drawing.Font(m_kernel.GetEditFont, 9)
        Dim finfo As Font = New System.Drawing.Font(m_kernel.GetEditFont, 8, System.Drawing.FontStyle.Italic)
        tw = tw + ch + 5
        Dim brush As New SolidBrush(fcolor)

        ' With info text, the name is drawn at 9 pt near the top and the info in italic 8 pt 18
        ' pixels lower; without it, the name alone is centred using the control's own Font height.
        If m_infos(Items(e.Index) + 1) <> "" Then
            ty = e.Bounds.Y + 2
            tname = m_names.Items(Items(e.Index))
            e.Graphics.DrawString(tname, fnames, brush, tw, ty)
            ty = e.Bounds.Y + 18
            tinfo = m_infos(Items(e.Index) + 1)
            e.Graphics.DrawString(tinfo, finfo, brush, tw, ty)
        Else
            ty = e.Bounds.Y + (e.Bounds.Height - Font.Height) / 2
            tname = m_names.Items(Items(e.Index))
            e.Graphics.DrawString(tname, fnames, brush, tw, ty)
        End If

        fnames.Dispose()
        finfo.Dispose()
        brush.Dispose()

        If (e.State And DrawItemState.Focus) Then
            e.DrawFocusRectangle()
        End If
    End Sub

    ''' <summary>
    ''' Index is a display position; the flag is flipped at its slot.
    ''' </summary>
    Private Sub InverteCheckState(Index As Integer)
        If m_checks(Items(Index)) Then
            m_checks(Items(Index)) = False
        Else
            m_checks(Items(Index)) = True
        End If
        RaiseEvent CheckedItemsChanged(Index, CInt(m_checks(Items(Index))))
        Refresh()
    End Sub

    Private Function LOWORD(ByVal word As Integer) _
        As Short
        ' Keeps only the low 15 bits of the LParam word as the x coordinate.
        Return CShort(word And &H7FFF)
    End Function

    Private Function HIWORD(ByVal word As Integer) _
        As Short
        ' The arithmetic shift moves the y coordinate, the high 16 bits, down.
        Return CShort(word >> 16)
    End Function

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' &H201 is the Win32 left-button-down message.
        If m.Msg = CInt(&H201) Then
            Dim vp As System.Drawing.Point
            Dim index As Integer
            Dim index_item As Integer 'item_selected 
            vp = New Point(LOWORD(m.LParam), HIWORD(m.LParam))
            ' The row under the pointer comes from y divided by ItemHeight, and adding TopIndex
            ' turns it into a display position.
            index = Math.Floor(vp.Y / ItemHeight)
            index_item = index + TopIndex
            If index_item < 0 Or index_item >= Items.Count Then
                MyBase.WndProc(m)
                Exit Sub
            End If
            If propCheckOnClick Then
                InverteCheckState(index_item)
            Else
                ' The box top for the clicked row is recomputed the same way DrawItem does: with
                ' ItemHeight 34 and row 2 it is 68 + 12 = 80, so y must lie in 80..89 and x in
                ' cx..cx+9.
                Dim rowcy As Integer = index * ItemHeight + (ItemHeight - cwh) / 2
                If vp.X >= cx And vp.X < cx + cwh And vp.Y >= rowcy And vp.Y < rowcy + cwh Then
                    InverteCheckState(index_item)
                End If
            End If
        End If
        ' The message always reaches the base class as well, so the click also selects the row.
        MyBase.WndProc(m)
    End Sub

End Class
