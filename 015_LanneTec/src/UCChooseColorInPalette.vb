' Shows the kernel's mask-color palette in an owner-drawn list box and reports the alpha, red,
' green, blue and transparency of the chosen entry. Init stores the kernel and fills the list
' through LoadMaskColors, which may put a free ARGB entry at item 0 ahead of one item per kernel
' color. The accessors read the current selection, either parsing the ARGB text or asking the
' kernel, and DrawItem paints each entry from the same data. Init must run before the accessors
' are used on a palette entry, because they call m_kernel without checking it.
Imports System.Drawing
Imports LMHypKernelWrp11

Public Class UCChooseColorInPalette
    ''' <summary>
    ''' Kernel that supplies the mask colors; set by Init, and DrawItem paints blank swatches while
    ''' it is Nothing.
    ''' </summary>
    Public m_kernel As CLMKernel

    ''' <summary>
    ''' False while LoadMaskColors fills the list and True once Init returns.
    ''' </summary>
    Private m_initDone As Boolean = False

    Public Event BDoubleClick()

    ''' <summary>
    ''' Starts True; when True, item 0 holds an ARGB entry and kernel color i sits at list index i +
    ''' 1, so every lookup by SelectedIndex subtracts one.
    ''' </summary>
    Private m_argbColor As Boolean = True

    ''' <summary>
    ''' Returns alpha 0..255, or 0 with no selection; for an ARGB entry the stored byte comes back
    ''' unchanged.
    ''' </summary>
    Public Function _A() As Integer

        If Me.ListBoxPalette.SelectedIndex = -1 Then
            Return 0
        End If

        Dim lPercentTransparency As Integer
        Dim lR As Integer
        Dim lG As Integer
        Dim lB As Integer
        Dim lCol As String
        lCol = Me.ListBoxPalette.SelectedItem
        ' Item text is "ARGB:" plus eight hex digits, so 1-based Mid$ positions 6, 8, 10 and 12
        ' hold alpha, red, green and blue; "ARGB:FF000000" gives 255, 0, 0, 0.
        If lCol.StartsWith("ARGB:") Then
            Dim lTrans As Integer
            lTrans = CInt("&H" & Mid$(lCol, 6, 2))
            lPercentTransparency = 100 - ((lTrans / 255) * 100)
            lR = CInt("&H" & Mid$(lCol, 8, 2))
            lG = CInt("&H" & Mid$(lCol, 10, 2))
            lB = CInt("&H" & Mid$(lCol, 12, 2))
            Return lTrans
        End If

        Dim lName As String
        ' Undo the one-item shift made by the ARGB entry at index 0.
        If (m_argbColor) Then
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex - 1, lR, lG, lB, lPercentTransparency, lName)
        Else
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex, lR, lG, lB, lPercentTransparency, lName)
        End If

        Dim lTransp As Integer
        ' Turns kernel percent transparency into alpha; 50 percent gives 255 - 127.5, which rounds
        ' to even as 128, and 0 percent gives 255.
        lTransp = 255 - ((lPercentTransparency * 255) / 100)
        Return lTransp
    End Function

    ''' <summary>
    ''' Red channel of the selection, from the ARGB text or from the kernel color at the shifted
    ''' index; 0 with no selection.
    ''' </summary>
    Public Function _R() As Integer
        Dim lPercentTransparency As Integer
        Dim lR As Integer
        Dim lG As Integer
        Dim lB As Integer
        If Me.ListBoxPalette.SelectedIndex = -1 Then
            Return 0
        End If
        Dim lCol As String
        lCol = Me.ListBoxPalette.SelectedItem

        If lCol.StartsWith("ARGB:") Then
            Dim lTrans As Integer
            lTrans = CInt("&H" & Mid$(lCol, 6, 2))
            Dim lPercentTransparency2 As Integer
            lPercentTransparency2 = 100 - ((lTrans / 255) * 100)
            lR = CInt("&H" & Mid$(lCol, 8, 2))
            lG = CInt("&H" & Mid$(lCol, 10, 2))
            lB = CInt("&H" & Mid$(lCol, 12, 2))
            Return lR
        End If

        Dim lName As String
        If (m_argbColor) Then
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex - 1, lR, lG, lB, lPercentTransparency, lName)
        Else
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex, lR, lG, lB, lPercentTransparency, lName)
        End If
        Return lR
    End Function

    ''' <summary>
    ''' Green channel, found the same way as in _R.
    ''' </summary>
    Public Function _G() As Integer
        Dim lPercentTransparency As Integer
        Dim lR As Integer
        Dim lG As Integer
        Dim lB As Integer

        If Me.ListBoxPalette.SelectedIndex = -1 Then
            Return 0
        End If
        Dim lCol As String
        lCol = Me.ListBoxPalette.SelectedItem

        If lCol.StartsWith("ARGB:") Then
            Dim lTrans As Integer
            lTrans = CInt("&H" & Mid$(lCol, 6, 2))
            Dim lPercentTransparency2 As Integer
            lPercentTransparency2 = 100 - ((lTrans / 255) * 100)
            lR = CInt("&H" & Mid$(lCol, 8, 2))
            lG = CInt("&H" & Mid$(lCol, 10, 2))
            lB = CInt("&H" & Mid$(lCol, 12, 2))
            Return lG
        End If

        Dim lName As String
        If (m_argbColor) Then
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex - 1, lR, lG, lB, lPercentTransparency, lName)
        Else
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex, lR, lG, lB, lPercentTransparency, lName)
        End If

        Return lG
    End Function

    ''' <summary>
    ''' Blue channel, found the same way as in _R.
    ''' </summary>
    Public Function _B() As Integer
        Dim lPercentTransparency As Integer
        Dim lR As Integer
        Dim lG As Integer
        Dim lB As Integer
        If Me.ListBoxPalette.SelectedIndex = -1 Then
            Return 0
        End If
        Dim lCol As String
        lCol = Me.ListBoxPalette.SelectedItem

        If lCol.StartsWith("ARGB:") Then
            Dim lTrans As Integer
            lTrans = CInt("&H" & Mid$(lCol, 6, 2))
            Dim lPercentTransparency2 As Integer
            lPercentTransparency2 = 100 - ((lTrans / 255) * 100)
            lR = CInt("&H" & Mid$(lCol, 8, 2))
            lG = CInt("&H" & Mid$(lCol, 10, 2))
            lB = CInt("&H" & Mid$(lCol, 12, 2))
            Return lB
        End If


        Dim lName As String
        If (m_argbColor) Then
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex - 1, lR, lG, lB, lPercentTransparency, lName)
        Else
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex, lR, lG, lB, lPercentTransparency, lName)
        End If

        Return lB
    End Function

    ''' <summary>
    ''' Percent transparency of the selection, where 0 means opaque, so it runs opposite to alpha.
    ''' </summary>
    Public Function _T() As Integer
        If Me.ListBoxPalette.SelectedIndex = -1 Then
            Return 0
        End If

        Dim lPercentTransparency As Integer
        Dim lR As Integer
        Dim lG As Integer
        Dim lB As Integer
        Dim lCol As String
        lCol = Me.ListBoxPalette.SelectedItem

        If lCol.StartsWith("ARGB:") Then
            Dim lTrans As Integer
            lTrans = CInt("&H" & Mid$(lCol, 6, 2))
            Dim lPercentTransparency2 As Integer
            ' Alpha 0x80 = 128 gives 100 - 50.2, stored as 50; alpha 0xFF gives 0.
            lPercentTransparency2 = 100 - ((lTrans / 255) * 100)
            lR = CInt("&H" & Mid$(lCol, 8, 2))
            lG = CInt("&H" & Mid$(lCol, 10, 2))
            lB = CInt("&H" & Mid$(lCol, 12, 2))
            Return lPercentTransparency2
        End If

        Dim lName As String
        If (m_argbColor) Then
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex - 1, lR, lG, lB, lPercentTransparency, lName)
        Else
            Call m_kernel.GetMaskColorAt(Me.ListBoxPalette.SelectedIndex, lR, lG, lB, lPercentTransparency, lName)
        End If
        ' Palette entries return the kernel's percent as is, with no conversion.
        Return lPercentTransparency
    End Function


    ''' <summary>
    ''' Fills the list and selects the entry matching selectedColor, falling back to item 0 when
    ''' nothing matches.
    ''' </summary>
    Private Sub LoadMaskColors(ByVal selectedColor As String)
        Dim n As Integer
        n = m_kernel.GetNMaskColor()

        Dim lSelectedIndex As Integer = -1

        Dim k As Integer = InStr(selectedColor, ":")
        Dim lCol As String = selectedColor
        ' Non-ARGB values are cut at the first ":" so only the name part is compared; ARGB strings
        ' keep their colon.
        If (Not selectedColor.StartsWith("ARGB:") And k > 0) Then
            lCol = Mid$(selectedColor, 1, k - 1)
        End If


        ' A ";" suffix is dropped too, so "Red;x" and "Red:y" both compare as "Red".
        k = InStr(lCol, ";")
        If (k > 0) Then
            lCol = Mid$(lCol, 1, k - 1)
        End If

        If (m_argbColor) Then

            ' A passed-in ARGB value becomes item 0 and is preselected; otherwise item 0 defaults
            ' to opaque black.
            If selectedColor.StartsWith("ARGB:") Then
                Me.ListBoxPalette.Items.Add(selectedColor)
                lSelectedIndex = 0
            Else
                Me.ListBoxPalette.Items.Add("ARGB:FF000000")
            End If
        End If

        For lMaskColorIndex = 0 To n - 1
            Dim lPr As Byte
            Dim lPg As Byte
            Dim lPb As Byte
            Dim lpercentTransp As Integer
            Dim lName As String
            Call m_kernel.GetMaskColorAt(lMaskColorIndex, lPr, lPg, lPb, lpercentTransp, lName)
            ' The item text is the raw kernel index, not the list index, so DrawItem can pass it
            ' straight back to GetMaskColorAt without the ARGB shift.
            Me.ListBoxPalette.Items.Add(CStr(lMaskColorIndex))
            ' Name matches are compared exactly; if several colors share the name, the last one
            ' wins.
            If (lName = lCol) Then
                If (m_argbColor) Then
                    ' Account for the ARGB entry sitting in front of the palette.
                    lSelectedIndex = lMaskColorIndex + 1
                Else
                    lSelectedIndex = lMaskColorIndex
                End If
            End If
        Next

        If (lSelectedIndex <> -1) Then
            Me.ListBoxPalette.SelectedIndex = lSelectedIndex
        End If

        ' Covers the no-match case, and an empty kernel palette still leaves the ARGB entry to
        ' select.
        If (Me.ListBoxPalette.SelectedItem Is Nothing) Then
            Me.ListBoxPalette.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Resets the flag around loading; items from an earlier Init are not cleared here, so new ones
    ''' are appended after them.
    ''' </summary>
    Public Sub Init(ByVal kern As CLMKernel, ByVal colorstr As String)
        m_initDone = False
        m_kernel = kern
        Call LoadMaskColors(colorstr)
        m_initDone = True
    End Sub

    Private Sub ListBoxPalette_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ListBoxPalette.DrawItem
        ' Any failure while painting, such as a malformed hex string, is skipped and drawing goes
        ' on with whatever values were already set.
        On Error Resume Next

        If e.Index = -1 Then Exit Sub

        Dim g As Graphics
        g = e.Graphics

        e.DrawBackground()
        Dim lR As Byte
        Dim lG As Byte
        Dim lB As Byte
        Dim lpercentTransp As Byte
        Dim lName As String

        If (Not m_kernel Is Nothing) Then

            Dim lCol As String
            lCol = Me.ListBoxPalette.Items(e.Index)

            Dim k As Integer = InStr(lCol, ":")

            If lCol.StartsWith("ARGB:") Then

                ' The Byte first holds the alpha, then is replaced by percent transparency, which
                ' stays within 0..100.
                lpercentTransp = CInt("&H" & Mid$(lCol, 6, 2))
                lpercentTransp = 100 - ((lpercentTransp / 255) * 100)

                lR = CInt("&H" & Mid$(lCol, 8, 2))
                lG = CInt("&H" & Mid$(lCol, 10, 2))
                lB = CInt("&H" & Mid$(lCol, 12, 2))
                ' ARGB entries show their full text as the label.
                lName = lCol
            Else
                Dim lDist As Double
                Dim lIdx As Integer
                ' Text with a colon is resolved by the kernel palette search, and its label is the
                ' part before the colon; plain numbers are kernel indices.
                If (k > 0) Then
                    Call m_kernel.FindColorInPalette(lCol, lDist, lR, lG, lB, lIdx, -1)
                    lName = Mid$(lCol, 1, k - 1)
                Else
                    Call m_kernel.GetMaskColorAt(CInt(Me.ListBoxPalette.Items(e.Index)), lR, lG, lB, lpercentTransp, lName)
                End If
            End If
        End If
        Dim b As Brush

        ' Disabled items get a grey swatch instead of their color.
        If (Me.Enabled) Then
            b = New SolidBrush(Color.FromArgb(lR, lG, lB))
        Else
            b = New SolidBrush(Color.FromArgb(255, 192, 192, 192))
        End If

        ' The swatch is a 22 by 12 black outline with a 21 by 11 fill inside it, and the label
        ' starts at x + 24 to clear it.
        g.DrawRectangle(Pens.Black, e.Bounds.X + 1, e.Bounds.Y + 1, 22, 12)

        g.FillRectangle(b, e.Bounds.X + 2, e.Bounds.Y + 2, 21, 11)
        b.Dispose()

        ' Partly transparent colors get their percent written in the inverted color, centered in
        ' the swatch; item 0 never gets this label.
        If lpercentTransp <> 0 And Me.Enabled And e.Index > 0 Then
            Dim lTransparencyInPercent As String = lpercentTransp
            lR = 255 - lR
            lG = 255 - lG
            lB = 255 - lB
            b = New SolidBrush(Color.FromArgb(lR, lG, lB))

            Dim font As System.Drawing.Font = New System.Drawing.Font(System.Windows.Forms.Control.DefaultFont.FontFamily, 7, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)

            Dim textSize As System.Drawing.SizeF = e.Graphics.MeasureString(lTransparencyInPercent, font, New System.Drawing.SizeF(22, 12), System.Drawing.StringFormat.GenericDefault, Len(lTransparencyInPercent), 1)

            ' Centering adds half of the free width and height to the swatch origin; a 10 by 8
            ' text gives offsets of 6 plus 1 and 2.
            e.Graphics.DrawString(lTransparencyInPercent, font, b, e.Bounds.X + 1 + (22 - textSize.Width) / 2 + 1, e.Bounds.Y + 1 + (12 - textSize.Height) / 2)
            b.Dispose()
            font.Dispose()

        End If

        ' The label follows the system selection colors so it stays readable on the highlighted
        ' background.
        If ((e.State And DrawItemState.Selected) <> 0) Then
            b = SystemBrushes.HighlightText
        Else
            b = SystemBrushes.WindowText
        End If

        If Not (Me.Enabled) Then
            b = New SolidBrush(Color.FromArgb(255, 192, 192, 192))
        End If

        g.DrawString(VBHelpers.ConvertColorName(lName), Me.ListBoxPalette.Font, b, e.Bounds.X + 24, e.Bounds.Y + 1)
        ' Only the grey brush created here is disposed; system brushes are shared and must not be.
        If Not (Me.Enabled) Then b.Dispose()


        ' ARGB entries get a small raised button at the right edge, 17 pixels wide and one item
        ' high, with light top and left edges and dark bottom and right edges.
        If (Me.ListBoxPalette.Items(e.Index).ToString.StartsWith("ARGB:")) Then
            Dim lHeight As Integer
            Dim lWidth As Integer
            lHeight = Me.ListBoxPalette.ItemHeight - 1
            lWidth = 17

            g.DrawLine(SystemPens.ControlLight, _
                e.Bounds.Right - lWidth, e.Bounds.Top + 0, _
                e.Bounds.Right - 2, e.Bounds.Top + 0)
            g.DrawLine(SystemPens.ControlLight, _
                e.Bounds.Right - lWidth, e.Bounds.Top + 1, _
                e.Bounds.Right - lWidth, e.Bounds.Top + lHeight - 1)
            g.DrawLine(SystemPens.ControlDarkDark, _
                e.Bounds.Right - 1, e.Bounds.Top + 0, _
                e.Bounds.Right - 1, e.Bounds.Top + lHeight)
            g.DrawLine(SystemPens.ControlDarkDark, _
                e.Bounds.Right - lWidth, e.Bounds.Top + lHeight, _
                e.Bounds.Right - 1, e.Bounds.Top + lHeight)
            g.DrawLine(SystemPens.ControlDark, _
                e.Bounds.Right - 2, e.Bounds.Top + 1, _
                e.Bounds.Right - 2, e.Bounds.Top + lHeight - 2)
            g.DrawLine(SystemPens.ControlDark, _
                e.Bounds.Right - lWidth + 1, e.Bounds.Top + lHeight - 1, _
                e.Bounds.Right - 2, e.Bounds.Top + lHeight - 1)

            ' The button face is filled inside the bevel before the stripes are drawn over it.
            g.FillRectangle(SystemBrushes.Control, _
                e.Bounds.Right - lWidth + 1, e.Bounds.Top + 1, _
                e.Bounds.Left + lWidth - 3, e.Bounds.Top + lHeight - 2)


            ' Five colored bands, two rows each, fill rows 2 through 11 of the button face.
            g.DrawLine(Pens.Red, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 2, _
            e.Bounds.Right - 4, e.Bounds.Top + 2)

            g.DrawLine(Pens.Red, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 3, _
            e.Bounds.Right - 4, e.Bounds.Top + 3)

            g.DrawLine(Pens.Orange, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 4, _
            e.Bounds.Right - 4, e.Bounds.Top + 4)

            g.DrawLine(Pens.Orange, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 5, _
            e.Bounds.Right - 4, e.Bounds.Top + 5)

            g.DrawLine(Pens.Yellow, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 6, _
            e.Bounds.Right - 4, e.Bounds.Top + 6)

            g.DrawLine(Pens.Yellow, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 7, _
            e.Bounds.Right - 4, e.Bounds.Top + 7)

            g.DrawLine(Pens.Green, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 8, _
            e.Bounds.Right - 4, e.Bounds.Top + 8)

            g.DrawLine(Pens.Green, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 9, _
            e.Bounds.Right - 4, e.Bounds.Top + 9)

            g.DrawLine(Pens.Blue, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 10, _
            e.Bounds.Right - 4, e.Bounds.Top + 10)

            g.DrawLine(Pens.Blue, _
            e.Bounds.Right - lWidth + 2, e.Bounds.Top + 11, _
            e.Bounds.Right - 4, e.Bounds.Top + 11)

        End If

    End Sub

    Private Sub ListBoxPalette_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBoxPalette.DoubleClick
        ' Forwards a double click so the host can treat it as accepting the current selection.
        RaiseEvent BDoubleClick()
    End Sub
End Class
