' A user control for editing the mask-color palette held by a kernel object. Init stores the
' kernel and reads a style library file. It then fills the owner-drawn style combo and binds a
' property grid to a CPalette wrapper built over that kernel. Picking a style copies its ten
' colors into the kernel's slots 0 to 9. Grid edits raise ColorChanged, which matches the kernel
' against the loaded styles again and selects either the matching style or an extra custom entry.
' Undo is recorded through PushUndoPalette before each palette change, and m_skipRegen stops
' selections made by the code itself from re-applying a style.
Option Strict Off
Option Explicit On

Imports LMWebCreatorCommon
Imports System.Collections.Generic
Imports System.Windows.Forms.PropertyGrid
Imports System.IO

Partial Public Class UCPalette
    Inherits System.Windows.Forms.UserControl

    Private fitmp As New IO.FileInfo(Application.ExecutablePath)
    ''' <summary>
    ''' Supplies the localized labels for the custom style entry and for new custom color names.
    ''' </summary>
    Public m_ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType.Assembly)


    ''' <summary>
    ''' Declared WithEvents so the selection handler stays attached each time InitPropGridPalette
    ''' replaces the grid with a new instance.
    ''' </summary>
    Public WithEvents m_progridpalette As System.Windows.Forms.PropertyGrid
    ''' <summary>
    ''' Replaced on every RefreshColors; WithEvents keeps ColorChanged wired to whichever wrapper is
    ''' current.
    ''' </summary>
    Private WithEvents m_netcomclass As CPalette
    Private m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Set to True only around SelectedIndex assignments made by RefreshStyleSelection, so
    ''' cboStyles_SelectedIndexChanged does not write a style's colors back into the kernel.
    ''' </summary>
    Private m_skipRegen As Boolean = False

    ''' <summary>
    ''' Kernel index of the color selected in the grid, or -1 when none is selected; deleting is
    ''' allowed only for 10 and above.
    ''' </summary>
    Private m_selectedColor As Integer = -1
    Private apppath As String

    ''' <summary>
    ''' A 1-based VB Collection: style i appears at combo index i - 1, and any combo item past Count
    ''' is the custom entry.
    ''' </summary>
    Private paletteStyles As Collection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region "Palette Styles"

    ''' <summary>
    ''' One library style: exactly ten named colors (indices 0 to 9), plus tnIdx, a thumbnail index
    ''' into ImageListStyleThumbs, or -1 when it has none.
    ''' </summary>
    Private Class PaletteStyle
        Public styleName As String
        Public tnIdx As Integer
        Public colorName(9) As String
        Public r(9), g(9), b(9) As Byte
        Public t(9) As Integer
        ''' <summary>
        ''' Reads kernel colors 0 to 9 and returns False at the first mismatch in any channel,
        ''' transparency or name; the name comparison is case-sensitive.
        ''' </summary>
        Public Function IsSameAsKernel(ByRef kern As LMHypKernelWrp11.CLMKernel) As Boolean
            Dim i As Integer
            Dim cName As String
            Dim rt, gt, bt As Byte
            Dim tt As Integer
            For i = 0 To 9
                kern.GetMaskColorAt(i, rt, gt, bt, tt, cName)
                If rt <> r(i) Then Return False
                If gt <> g(i) Then Return False
                If bt <> b(i) Then Return False
                If tt <> t(i) Then Return False
                If cName <> colorName(i) Then Return False
            Next i
            Return True
        End Function
    End Class

#End Region


    ''' <summary>
    ''' Assumes the grid exists, that is, Init has run; afterwards m_kernel is Nothing, so the
    ''' kernel-guarded handlers do nothing.
    ''' </summary>
    Public Sub Clean()
        m_progridpalette.SuspendLayout()
        m_progridpalette.Visible = False
        Me.PanelPropGridPalette.Controls.Remove(m_progridpalette)
        m_progridpalette.Dispose()
        m_progridpalette = Nothing
        m_netcomclass = Nothing
        m_kernel = Nothing
    End Sub

    ''' <summary>
    ''' Disposes any previous grid before docking a new one; RefreshColors calls this each time, so
    ''' every refresh starts from a fresh grid.
    ''' </summary>
    Public Function InitPropGridPalette()
        If Not m_progridpalette Is Nothing Then
            m_progridpalette.SuspendLayout()
            m_progridpalette.Visible = False
            Me.PanelPropGridPalette.Controls.Remove(m_progridpalette)
            m_progridpalette.Dispose()
            m_progridpalette = Nothing
        End If

        m_progridpalette = New System.Windows.Forms.PropertyGrid()
        m_progridpalette.HelpVisible = False
        m_progridpalette.PropertySort = System.Windows.Forms.PropertySort.NoSort
        m_progridpalette.ToolbarVisible = False
        PanelPropGridPalette.Controls.Add(m_progridpalette)
        m_progridpalette.Dock = DockStyle.Fill
        m_progridpalette.Enabled = True

    End Function

    ''' <summary>
    ''' Order matters: apppath must be set before LoadStyles resolves thumbnail paths, and styles
    ''' must be loaded before RefreshColors tries to match the kernel against them.
    ''' </summary>
    Sub Init(ByRef kern As LMHypKernelWrp11.CLMKernel)
        Dim fi As New FileInfo(Application.ExecutablePath)
        apppath = fi.Directory.FullName & "\"
        m_kernel = kern
        LoadStyles(apppath & "Lib\Palettes.lml")

        RefreshStyles()
        InitPropGridPalette()
        RefreshColors()
        LMInitControls(Me.Controls)
    End Sub

    ''' <summary>
    ''' Adds the full path of each *.pag file in one directory; if listing fails, the list is left
    ''' unchanged.
    ''' </summary>
    Sub ProcessFiles(ByRef path As String, ByRef ListBoxPages As ListBox)
        Dim pagelist() As String
        Try
            pagelist = Directory.GetFiles(path, "*.pag")
        Catch e As Exception
            Exit Sub
        End Try
        ListBoxPages.BeginUpdate()
        Dim filedesc As String
        For Each filedesc In pagelist
            ListBoxPages.Items.Add(filedesc)
        Next
        ListBoxPages.EndUpdate()
    End Sub

    ''' <summary>
    ''' Depth-first: files of a directory are added before recursing into its subdirectories.
    ''' GetDirectories is not wrapped in a Try, so an exception from it reaches the caller.
    ''' </summary>
    Sub ProcessDirectory(ByVal targetDirectory As String, ByRef ListBoxPages As ListBox)
        ' Process the list of files found in the directory.
        ProcessFiles(targetDirectory, ListBoxPages)
        ' Recurse into subdirectories of this directory.
        Dim subdirectoryEntry As String
        Dim subdirectoryEntries() As String = Directory.GetDirectories(targetDirectory)
        For Each subdirectoryEntry In subdirectoryEntries
            ProcessDirectory(subdirectoryEntry, ListBoxPages)
        Next
    End Sub

#Region "Designer"


    Private Sub ContextMenu1_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If m_kernel Is Nothing Then
        End If

    End Sub

    ''' <summary>
    ''' Does nothing with no kernel or an empty palette; otherwise rebuilds the grid and wrapper,
    ''' then updates the buttons and the style selection.
    ''' </summary>
    Public Sub RefreshColors()
        If (Not m_kernel Is Nothing) Then
            If Not m_kernel Is Nothing Then

                If m_kernel.GetNMaskColor() = 0 Then
                    Exit Sub
                End If

                txtPaletteName.Text = m_kernel.PaletteFilename

                InitPropGridPalette()
                m_netcomclass = New CPalette(m_kernel, Me.m_progridpalette)
                m_progridpalette.SelectedObject = m_netcomclass
                m_progridpalette.Refresh()

                CheckControlContext()
                RefreshStyleSelection()

            End If

        End If
    End Sub

    Sub CheckControlContext()
        If Not m_kernel Is Nothing Then
            butPalette.Enabled = True
            cboStyles.Enabled = True
            butAddColor.Enabled = True
            ' Slots 0 to 9 are the ones styles overwrite, so only colors added beyond them can be
            ' deleted.
            butDelColor.Enabled = (m_selectedColor >= 10)
            Exit Sub
        End If
        butAddColor.Enabled = False
        butDelColor.Enabled = False
        butPalette.Enabled = False
        cboStyles.Enabled = False
    End Sub

    ''' <summary>
    ''' Example: if the third collection style matches the kernel, combo index 2 is selected and any
    ''' trailing custom entry is removed. If nothing matches, the custom entry is appended once
    ''' (only while the combo count equals the style count) and then selected.
    ''' </summary>
    Sub RefreshStyleSelection()
        If Not m_kernel Is Nothing Then
            If m_kernel.GetNMaskColor() = 0 Then
                Exit Sub
            End If
            If Not paletteStyles Is Nothing Then
                Dim found As Boolean = False
                Dim i As Integer
                For i = 1 To paletteStyles.Count
                    If DirectCast(paletteStyles(i), PaletteStyle).IsSameAsKernel(m_kernel) Then
                        m_skipRegen = True
                        cboStyles.SelectedIndex = i - 1
                        found = True
                        m_skipRegen = False
                        Exit For
                    End If
                Next i
                If Not found Then
                    If cboStyles.Items.Count = paletteStyles.Count Then
                        cboStyles.Items.Add(m_ResMan.GetString("RES_CUSTOM_STYLE"))
                    End If
                    m_skipRegen = True
                    cboStyles.SelectedIndex = cboStyles.Items.Count - 1
                    m_skipRegen = False
                    cboStyles.Refresh()
                Else
                    If cboStyles.Items.Count <> paletteStyles.Count Then
                        cboStyles.Items.RemoveAt(cboStyles.Items.Count - 1)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the lowest unused number for the new name, compared case-insensitively against colors
    ''' 10 and up. For example, if "&lt;label&gt; 1" and "&lt;label&gt; 2" exist, j tries 1 and 2
    ''' and stops after 3, so "&lt;label&gt; 3" is added as black with transparency 0.
    ''' </summary>
    Private Sub butAddColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butAddColor.Click
        If Not m_kernel Is Nothing Then
            Dim j As Integer
            Dim colorName As String
            Dim found As Boolean
            Dim i As Integer
            Dim r As Byte
            Dim g As Byte
            Dim b As Byte
            Dim t As Integer
            Dim s As String
            j = 1
            Do
                found = False
                colorName = m_ResMan.GetString("RES_CUSTOM_COLOR") & " " & CStr(j)
                For i = 10 To m_kernel.GetNMaskColor() - 1
                    m_kernel.GetMaskColorAt(i, r, g, b, t, s)
                    If s.ToUpper = colorName.ToUpper Then
                        found = True
                    End If
                Next i
                ' j is incremented after the name is built, so colorName keeps the last tested,
                ' unused name when the loop ends.
                j = j + 1
            Loop While found
            ' The undo snapshot is taken before the kernel is changed, so undo restores the
            ' palette as it was before the addition.
            m_kernel.PushUndoPalette(False)
            m_kernel.AddMaskColor(0, 0, 0, 0, colorName)
            RefreshColors()
        End If
    End Sub

    Private Sub butDelColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butDelColor.Click
        If m_selectedColor >= 10 Then
            If Not m_kernel Is Nothing Then
                m_kernel.PushUndoPalette(False)
                m_kernel.RemoveMaskColor(m_selectedColor)
                m_kernel.RegenerateObjects()
                RefreshColors()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The color index is taken only when the selected grid row's value is a CPaletteColor; group
    ''' rows and an empty selection reset it to -1.
    ''' </summary>
    Private Sub m_progridpalette_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs) Handles m_progridpalette.SelectedGridItemChanged
        If e.NewSelection Is Nothing Then
            m_selectedColor = -1
            Exit Sub
        End If

        If TypeOf (e.NewSelection.Value) Is CPaletteColor Then
            Dim tmppc As CPaletteColor = e.NewSelection.Value
            m_selectedColor = tmppc.ColorIndex
            CheckControlContext()
            Exit Sub
        End If
        m_selectedColor = -1
        CheckControlContext()
    End Sub


    ''' <summary>
    ''' Draws the thumbnail when the style has one, or else four swatches from its first four
    ''' colors: 32x48 for color 0, 15x32 for color 1 and two 15x7 for colors 2 and 3. The label is
    ''' drawn at x+55.
    ''' </summary>
    Private Sub cboStyles_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboStyles.DrawItem
        If m_kernel Is Nothing Then
            Exit Sub
        End If
        Dim g As Graphics = e.Graphics
        e.DrawBackground()
        If e.Index = -1 Then
            Exit Sub
        End If

        Dim sb As SolidBrush
        Try
            Dim ps As PaletteStyle = Nothing
            ' With 5 styles, combo index 5 gives 6 > 5, so this is the custom entry and its
            ' swatches come from the kernel's current colors.
            If e.Index + 1 > paletteStyles.Count Then
                ps = New PaletteStyle
                ps.styleName = ""
                ps.tnIdx = -1
                Dim i As Integer
                For i = 0 To 3
                    m_kernel.GetMaskColorAt(i, ps.r(i), ps.g(i), ps.b(i), ps.t(i), ps.colorName(i))
                Next i
            Else
                ps = paletteStyles(e.Index + 1)
            End If
            If ps.tnIdx <> -1 Then
                g.DrawImage(Me.ImageListStyleThumbs.Images(ps.tnIdx), e.Bounds.X + 1, e.Bounds.Y + 1)
            Else
                sb = New SolidBrush(Color.FromArgb(ps.r(0), ps.g(0), ps.b(0)))
                g.FillRectangle(sb, e.Bounds.X + 1, e.Bounds.Y + 1, 32, 48)
                sb.Dispose()
                sb = New SolidBrush(Color.FromArgb(ps.r(1), ps.g(1), ps.b(1)))
                g.FillRectangle(sb, e.Bounds.X + 1 + 33, e.Bounds.Y + 1, 15, 32)
                sb.Dispose()
                sb = New SolidBrush(Color.FromArgb(ps.r(2), ps.g(2), ps.b(2)))
                g.FillRectangle(sb, e.Bounds.X + 1 + 33, e.Bounds.Y + 1 + 33, 15, 7)
                sb.Dispose()
                sb = New SolidBrush(Color.FromArgb(ps.r(3), ps.g(3), ps.b(3)))
                g.FillRectangle(sb, e.Bounds.X + 1 + 33, e.Bounds.Y + 1 + 41, 15, 7)
                sb.Dispose()
            End If
        Catch
        End Try

        ' System brushes are shared objects and are not disposed; only the gray brush created for
        ' the disabled state is disposed afterwards.
        If e.State And DrawItemState.Selected Then
            sb = SystemBrushes.HighlightText
        Else
            sb = SystemBrushes.WindowText
        End If
        If Not Me.Enabled Then
            sb = New SolidBrush(Color.FromArgb(255, 192, 192, 192))
        End If
        g.DrawString(cboStyles.Items(e.Index), cboStyles.Font, sb, e.Bounds.X + 55, e.Bounds.Y + 18)
        If Not Me.Enabled Then sb.Dispose()
    End Sub

#End Region


    ''' <summary>
    ''' The dialog is shown modally, owned by the first open form; the kernel is changed only when
    ''' it returns OK.
    ''' </summary>
    Private Sub butPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPalette.Click
        If Not m_kernel Is Nothing Then
            Dim frmP As New FormSelectPalette()
            Dim f As System.Windows.Forms.Form = Application.OpenForms.Item(0)
            frmP.ShowDialog(f)
            If frmP.DialogResult = DialogResult.OK Then
                m_kernel.PushUndoPalette(False)
                txtPaletteName.Text = frmP.ListBoxPalettes.SelectedItem
                m_kernel.PaletteFilename = frmP.ListBoxPalettes.SelectedItem
                RefreshColors()
                m_kernel.RegenerateObjects()
            End If
            frmP.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Expected layout: a "Description {" line, a skipped line, a line containing "Palettes" and a
    ''' flags line, then everything up to "Palettes {". Each entry follows as a name, a thumbnail
    ''' path, "MASKCOLOR {", ten lines of "name transparency r g b" and "}". A "}" where a name or
    ''' path is expected ends the block.
    ''' </summary>
    Private Sub LoadStyles(ByVal filename As String)
        ' The reader is created outside the Try, so a missing or unreadable file throws out to
        ' Init; a bad header only leaves paletteStyles as Nothing.
        Dim sr As New StreamReader(filename, System.Text.Encoding.UTF8)
        Dim line As String


        Try
            line = sr.ReadLine().Trim()
            If line <> "Description {" Then
                sr.Close()
                Exit Sub
            End If
            line = sr.ReadLine.Trim()
            line = sr.ReadLine.Trim()
            If InStr(line, "Palettes") <= 0 Then
                sr.Close()
                Exit Sub
            End If
            Dim canwrite As Boolean = True
            Dim isremovable As Boolean = False

            line = sr.ReadLine.Trim()
            If InStr(line, "Read_Write") <> 0 Then
                canwrite = False
            End If
            If InStr(line, "Removable") <> 0 Then
                isremovable = True
            End If

            While Not sr.EndOfStream
                If sr.ReadLine.Trim = "Palettes {" Then
                    Exit While
                End If
            End While
            If sr.EndOfStream Then
                sr.Close()
                Exit Sub
            End If

            ' Created only once the header checks pass, so an invalid file leaves the combo empty
            ' in RefreshStyles.
            paletteStyles = New Collection

            LoadProjectPaletteStyle()

            While Not sr.EndOfStream
                Dim ps As New PaletteStyle
                line = sr.ReadLine.Trim()
                If line = "}" Then
                    Exit While
                End If
                ps.styleName = line
                If ps.styleName = "NULL" Then
                    ps.styleName = ""
                End If

                line = sr.ReadLine.Trim()
                If line = "}" Then
                    Exit While
                End If
                If line = "NULL" Then
                    line = ""
                End If
                ' "NULL" maps to an empty path, and the path is resolved against the application
                ' folder; a missing file gives tnIdx -1, so drawing falls back to swatches.
                line = PathUtilities.FileToAbsolutePath(apppath, line)
                Try
                    If IO.File.Exists(line) Then
                        Using bm As Bitmap = Bitmap.FromFile(line)
                            ' A copy of the bitmap is stored, so the file is released when the
                            ' Using block disposes the original.
                            Me.ImageListStyleThumbs.Images.Add(New Bitmap(bm))
                        End Using
                        ps.tnIdx = Me.ImageListStyleThumbs.Images.Count - 1
                    Else
                        line = ""
                        ps.tnIdx = -1
                    End If
                Catch ex As Exception
                    ps.tnIdx = -1
                End Try

                line = sr.ReadLine.Trim()
                If line <> "MASKCOLOR {" Then
                    Exit While
                End If
                Dim i As Integer
                For i = 0 To 9
                    line = sr.ReadLine.Trim()
                    Dim ss() As String = line.Split(" "c)
                    If ss.Length <> 5 Then
                        Exit While
                    End If
                    ps.colorName(i) = ss(0)
                    ' Transparency is stored inverted: a file value of 30 becomes t = 70. A CByte
                    ' value over 255 throws to the outer Catch, which ends loading and keeps the
                    ' styles already added.
                    ps.t(i) = 100 - CInt(ss(1))
                    ps.r(i) = CByte(ss(2))
                    ps.g(i) = CByte(ss(3))
                    ps.b(i) = CByte(ss(4))
                Next i
                line = sr.ReadLine().Trim()
                If line <> "}" Then
                    Exit While
                End If
                ' A style is added only if the line after its color block can be read and is not
                ' "}".
                Try
                    line = sr.ReadLine().Trim()
                    If line = "}" Then
                        Exit While
                    End If
                Catch ex As Exception
                    Exit While
                End Try
                paletteStyles.Add(ps)
            End While
        Catch ex As Exception
        End Try
        sr.Close()
    End Sub

    Private Sub LoadProjectPaletteStyle()
        'Not supported yet

    End Sub

    ''' <summary>
    ''' Items are added in collection order, which is what the index - 1 mapping used elsewhere
    ''' depends on.
    ''' </summary>
    Private Sub RefreshStyles()
        Me.cboStyles.Items.Clear()
        If paletteStyles Is Nothing Then
            Exit Sub
        End If
        Dim ps As PaletteStyle
        For Each ps In paletteStyles
            cboStyles.Items.Add(ps.styleName)
        Next
    End Sub

    Private Sub cboStyles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStyles.SelectedIndexChanged
        If Not m_skipRegen Then
            ' The custom entry and an empty selection fall outside this range, so choosing them
            ' changes nothing.
            If cboStyles.SelectedIndex < paletteStyles.Count AndAlso cboStyles.SelectedIndex <> -1 Then
                Dim ps As PaletteStyle = paletteStyles(cboStyles.SelectedIndex + 1)
                If Not m_kernel Is Nothing Then
                    m_kernel.PushUndoPalette(False)
                    Dim i As Integer
                    For i = 0 To 9
                        m_kernel.SetMaskColorAt(i, ps.r(i), ps.g(i), ps.b(i), ps.t(i), ps.colorName(i))
                    Next i

                    ' RefreshColors goes through RefreshStyleSelection, which may already drop the
                    ' custom entry. The count check below then keeps a real style entry from being
                    ' removed.
                    RefreshColors()
                    m_kernel.RegenerateObjects()
                    If cboStyles.Items.Count > paletteStyles.Count Then
                        cboStyles.Items.RemoveAt(cboStyles.Items.Count - 1)
                    End If
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Grid edits can make the palette match a style, or stop matching one, so the combo selection
    ''' is recomputed.
    ''' </summary>
    Private Sub m_netcomclass_ColorChanged() Handles m_netcomclass.ColorChanged
        RefreshStyleSelection()
    End Sub

    ''' <summary>
    ''' Masks the upper 16 bits and divides by 256 twice. For example, 196612 (&amp;H00030004) masks
    ''' to 196608, then 768, then 3.
    ''' </summary>
    Public Function GetHiWord(ByVal l As Int32) As Short
        Dim ret As Short
        ret = ((l And &HFFFF0000) / 256) / 256
        Return ret
    End Function

    ''' <summary>
    ''' Runs the dialog's import handler without showing the dialog. No result is checked, so the
    ''' palette name becomes whatever the list has selected after the import call.
    ''' </summary>
    Private Sub butImportPalette_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butImportPalette.Click
        If Not m_kernel Is Nothing Then
            Dim frmP As New FormSelectPalette()
            frmP.butImport_Click(sender, e)
            m_kernel.PushUndoPalette(False)
            txtPaletteName.Text = frmP.ListBoxPalettes.SelectedItem
            m_kernel.PaletteFilename = frmP.ListBoxPalettes.SelectedItem
            RefreshColors()
            m_kernel.RegenerateObjects()
        End If
    End Sub

End Class
