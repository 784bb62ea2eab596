' A dialog for picking a palette color together with its transparency and, when allowed, a
' luminosity override, all looked up through the kernel. The constructor fills the palette control
' from the kernel and sets the transparency and luminosity controls from the starting color.
' Selection, trackbar and text events keep the preview panel and trackbar in sync through
' UpdateTrackBar and TrackBar1_ValueChanged, both of which ask the kernel about GetColor(False).
' After the dialog closes, callers read the result with GetColor. The timer is created only when
' the form is first shown, so ShowColorPicker needs the form to have been shown before it runs.
Imports LMWebCreatorCommon
Imports LMWebCreatorCommon.Util
Imports LMHypKernelWrp11
Imports LanneTec.UCChooseColorInPalette

Public Class FormLibComboParams

    Private m_kernel As CLMKernel
    ''' <summary>
    ''' Starting color string; the constructor passes it to the palette control and to the kernel
    ''' lookup.
    ''' </summary>
    Private m_color As String
    Private m_disableTrans As Boolean
    ''' <summary>
    ''' When True, transparency is all-or-nothing through chkTrans instead of a typed percentage.
    ''' </summary>
    Private m_booleanTrans As Boolean
    ''' <summary>
    ''' Set while ShowColorPicker rewrites item 0, so that colorlib_SelectedIndexChanged ignores the
    ''' change it causes.
    ''' </summary>
    Private m_colorChange As Boolean = False
    Private m_allowLuminosity As Boolean = False
    Private WithEvents m_timer As Timer
    Dim m_handle As Integer = 0
    Private Const GWL_STYLE As Integer = -16
    Private Const WS_HSCROLL As Integer = &H100000
    Private Const WS_VSCROLL As Integer = &H200000
    Private WithEvents colorlib As ListBox


    Private Declare Function ClientToScreen Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpPoint As POINTAPI) As Integer
    Private Declare Function GetSystemMetrics Lib "user32.dll" (ByVal metric As Integer) As Integer
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Long) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer

    'Lib utils
    Dim KernelUtil As New Util

    Private Enum SystemMetric
        SM_CXHSCROLL = 21
        SM_CXDLGFRAME = 7
        SM_CXFIXEDFRAME = 7
    End Enum

    Private Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure


    ''' <summary>
    ''' The kernel returns opacity as a fraction, which becomes a transparency percentage: 0.25
    ''' gives 100 - 25 = 75. Luminosity comes back as an integer that drives both TrackBar1 and
    ''' txtLum.
    ''' </summary>
    Public Sub New(ByVal k As CLMKernel, ByVal color As String, ByVal disableTrans As Boolean, ByVal booleanTrans As Boolean, ByVal allowLuminosity As Boolean)

        Dim transValue As Integer

        Me.InitializeComponent()

        Me.m_kernel = k
        Me.m_color = color
        Me.m_disableTrans = disableTrans
        Me.m_booleanTrans = booleanTrans

        'colors listbox init

        colorlib = Me.UCCPal.ListBoxPalette

        'colors palette init
        Me.UCCPal.Init(Me.m_kernel, Me.m_color)

        'transparency value init


        Me.txtTransp.Text = "0"

        Dim S1, S2, S3 As Integer
        Dim S5 As Double
        Dim S6 As Integer
        Me.m_kernel.FindColorInPalette(Me.m_color, S5, S1, S2, S3, S6, 0)
        transValue = 100 - CInt(S5 * 100)
        Me.txtTransp.Text = CStr(transValue)

        Me.TrackBar1.Value = S6
        Me.txtLum.Text = CStr(S6)


        If Me.txtTransp.Text = "100" Then
            Me.chkTrans.Checked = True
        Else
            Me.chkTrans.Checked = False
        End If
        ' Only one transparency panel is shown: the numeric one when not boolean, the checkbox
        ' when boolean, and neither when transparency is disabled.
        Me.panTransValue.Visible = Not (Me.m_booleanTrans) And Not (Me.m_disableTrans)
        Me.panTransCheck.Visible = Me.m_booleanTrans And Not (Me.m_disableTrans)

        'Hide luminosity in case of sub properties
        m_allowLuminosity = allowLuminosity

        If disableTrans Then
            Me.panTrans.Visible = False

        End If

        ' Hiding the luminosity panel also shrinks its parent and the form by its height, so no
        ' empty gap is left.
        If Not m_allowLuminosity Then
            Me.panFill.Visible = False
            Me.panLuminosity.Visible = False

            With Me.panLuminosity.Parent
                .Height -= Me.panLuminosity.Height
            End With
            Me.Height -= Me.panLuminosity.Height
        End If


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only custom "ARGB:" entries react. A click inside a 17-pixel strip at the right edge of the
    ''' list opens the color picker. Every such click then reloads the trackbar and preview from the
    ''' color without its luminosity suffix.
    ''' </summary>
    Private Sub colorlib_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles colorlib.Click
        Dim checkBoxClientLocation As POINTAPI
        Dim S1, S2, S3 As Integer
        Dim S5 As Double
        Dim S6 As Integer

        If Me.colorlib.SelectedItem IsNot Nothing AndAlso Me.colorlib.SelectedItem.ToString.StartsWith("ARGB:") Then
            ' The strip's left edge is the list width, minus the scrollbar arrow width when the
            ' items overflow, minus the frame border, minus the strip width of 17.
            checkBoxClientLocation.X = Me.colorlib.Width
            If Me.colorlib.PreferredHeight > Me.colorlib.Height Then
                checkBoxClientLocation.X -= SystemInformation.HorizontalScrollBarArrowWidth
            End If
            checkBoxClientLocation.X -= SystemInformation.FixedFrameBorderSize.Width
            checkBoxClientLocation.X -= 17
            checkBoxClientLocation.Y = SystemInformation.FixedFrameBorderSize.Width
            'checkBoxClientLocation is the origin of the checkbox relative to
            'the window that contains checkbox.  We need to convert this to be
            'relative to the screen.
            Dim screenLocation As Point = Me.colorlib.PointToScreen(New Point(checkBoxClientLocation.X, checkBoxClientLocation.Y))
            checkBoxClientLocation.X = screenLocation.X
            checkBoxClientLocation.Y = screenLocation.Y
            ' The hit test uses screen coordinates because Control.MousePosition is in screen
            ' space; the strip runs from the top border to the list's height less that border.
            If Control.MousePosition.X >= checkBoxClientLocation.X And Control.MousePosition.X <= checkBoxClientLocation.X + 17 And Control.MousePosition.Y >= checkBoxClientLocation.Y And Control.MousePosition.Y <= checkBoxClientLocation.Y + Me.colorlib.Height - SystemInformation.FixedFrameBorderSize.Width Then
                Me.ShowColorPicker()
            End If

            Me.m_kernel.FindColorInPalette(Me.GetColor(False), S5, S1, S2, S3, S6, 0)
            Me.TrackBar1.Value = S6
            Me.txtLum.Text = CStr(S6)
            Me.Panel2.BackColor = Color.FromArgb(S1, S2, S3)

        End If
    End Sub

    Private Sub colorlib_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles colorlib.DoubleClick
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    ''' <summary>
    ''' Opens the color chooser seeded with the selected entry's RGB and writes the result back into
    ''' item 0 as "ARGB:" plus alpha and RGB hex. The alpha keeps the entry's original opacity: 0.5
    ''' gives CInt(127.5) = 128, written as "80".
    ''' </summary>
    Private Sub ShowColorPicker()
        Dim S1 As String
        Dim S2 As Double
        Dim lColor As Integer
        Dim S3, S4, S5 As Integer
        Dim S6 As Integer
        If Not (Me.m_kernel Is Nothing) Then
            S1 = CStr(Me.UCCPal.ListBoxPalette.SelectedItem)

            Me.m_kernel.FindColorInPalette(S1, S2, S3, S4, S5, S6, 0)
            lColor = 100 - CInt(S2 * 100)

            Dim b As New SolidBrush(Color.FromArgb(S3, S4, S5))
            b.Dispose()
            Dim c As Color

            c = New Color
            c = Color.FromArgb(S3, S4, S5)

            ' The flag is raised and the timer stopped before the modal chooser opens; on cancel
            ' both are restored and item 0 is left as it was.
            Me.m_colorChange = True
            Me.m_timer.Stop()

            Application.DoEvents()

            If Not (Me.KernelUtil.ChooseColor(Me.m_kernel, Me.ParentForm, c, c)) Then
                Me.m_colorChange = False
                Me.m_timer.Start()
                Exit Sub
            End If

            S3 = c.R
            S4 = c.G
            S5 = c.B

            S1 = "ARGB:" + MakeHex(CInt(255 * (S2))) + MakeHex(S3) + MakeHex(S4) + MakeHex(S5)
            Me.UCCPal.ListBoxPalette.Items(0) = S1
            Me.UCCPal.ListBoxPalette.Invalidate()
            Me.m_colorChange = False

            Me.m_timer.Interval = 500
            Me.m_timer.Start()

        End If

    End Sub

    ''' <summary>
    ''' Gives at least two uppercase hex digits, so 5 gives "05" and 171 gives "AB". Values above
    ''' 255 give more than two digits.
    ''' </summary>
    Private Function MakeHex(ByVal value As Integer) As String
        Dim S1 As String
        S1 = Format(value, "X")
        If Len(S1) = 1 Then
            S1 = "0" + S1
        End If
        Return S1
    End Function

    ''' <summary>
    ''' Reloads the transparency box from the palette control and sets the checkbox only at exactly
    ''' "100", then refreshes the luminosity controls.
    ''' </summary>
    Private Sub colorlib_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles colorlib.SelectedIndexChanged
        If Not (Me.m_colorChange) Then

            Me.txtTransp.Text = CStr(Me.UCCPal._T())
            If Me.txtTransp.Text = "100" Then
                Me.chkTrans.Checked = True
            Else
                Me.chkTrans.Checked = False
            End If
            Me.UpdateTrackBar()
        End If

    End Sub

    ''' <summary>
    ''' Returns a transparency percentage from 0 to 100. It is 0 when transparency is disabled. In
    ''' boolean mode it is 100 if checked and 0 otherwise. In numeric mode unparsable text gives 0
    ''' and out-of-range values are clamped, so "150" gives 100.
    ''' </summary>
    Private Function GetTransValue() As Integer
        Dim lTrans As Integer = 0
        If Not Me.m_disableTrans Then
            If Not (Me.m_booleanTrans) Then
                Try
                    lTrans = CInt(Me.txtTransp.Text)
                Catch ex As Exception
                    lTrans = 0
                End Try
            End If
            If Me.m_booleanTrans Then
                If Me.chkTrans.Checked Then
                    lTrans = 100
                End If
            End If
            If lTrans < 0 Then
                lTrans = 0
            End If
            If lTrans > 100 Then
                lTrans = 100
            End If
        End If
        Return lTrans
    End Function

    ''' <summary>
    ''' Removes a luminosity suffix: everything from the last ";" on, or, for an "ARGB" string of 14
    ''' characters, the last character.
    ''' </summary>
    Private Function StripLuminosity(ByVal colorname As String) As String
        If colorname.Contains(";") Then
            colorname = colorname.Remove(colorname.LastIndexOf(";"))
        ElseIf colorname.StartsWith("ARGB") And colorname.Length = 14 Then
            colorname = colorname.Remove(13)
        End If
        Return colorname
    End Function

    ''' <summary>
    ''' Luminosity the kernel reports for the color with its suffix removed; GetColor compares
    ''' against it so that a suffix is added only when the trackbar differs from it.
    ''' </summary>
    Private Function GetBaseLuminosity(ByVal colorname As String) As Integer
        Dim Trans As Double
        Dim red, green, blue, lum As Integer
        colorname = Me.StripLuminosity(colorname)
        Me.m_kernel.FindColorInPalette(colorname, Trans, red, green, blue, lum, 0)
        Return lum
    End Function

    ''' <summary>
    ''' Builds the result string, or returns Nothing when there is no kernel or no selection. Item 0
    ''' is the custom ARGB entry. Every other index i maps to kernel mask color i - 1.
    ''' </summary>
    Public Function GetColor(ByVal includeLum As Boolean) As String
        Dim S2 As String
        Dim S3 As Double
        Dim S4, S5, S6 As Integer
        Dim S7 As String

        If Not (Me.m_kernel Is Nothing) Then
            If Me.UCCPal.ListBoxPalette.SelectedIndex <> -1 Then
                If Me.UCCPal.ListBoxPalette.SelectedIndex = 0 Then
                    S2 = CStr(Me.UCCPal.ListBoxPalette.Items(0))

                    ' Mid is 1-based, so in "ARGB:AARRGGBB" positions 8, 10 and 12 are the red,
                    ' green and blue pairs; the old alpha pair at position 6 is replaced.
                    S4 = CInt("&H" + Mid(S2, 8, 2))
                    S5 = CInt("&H" + Mid(S2, 10, 2))
                    S6 = CInt("&H" + Mid(S2, 12, 2))

                    ' Alpha is rebuilt from the transparency percentage: 25% gives 255 - 63.75 =
                    ' 191.25, which CInt makes 191, written as "BF".
                    S2 = "ARGB:" + MakeHex(CInt(255 - (255 * Me.GetTransValue / 100))) + MakeHex(S4) + MakeHex(S5) + MakeHex(S6)
                    If m_allowLuminosity And includeLum And (Me.GetBaseLuminosity(S2) <> Me.TrackBar1.Value) Then
                        S2 = S2 + MakeHex(Me.TrackBar1.Value)
                    End If
                    Return S2
                Else
                    Me.m_kernel.GetMaskColorAt(Me.UCCPal.ListBoxPalette.SelectedIndex - 1, S4, S5, S6, S3, S7)
                    If Not (Me.m_disableTrans) Then
                        ' A ":" alpha suffix is added only when the chosen transparency differs
                        ' from the value the kernel returned for that mask color.
                        If S3 <> Me.GetTransValue Then
                            S7 = S7 + ":" + MakeHex(CInt(255 - (255 * Me.GetTransValue / 100)))
                        End If
                    End If
                    ' Named colors take luminosity as a ";" plus hex suffix, while the ARGB form
                    ' above appends the two hex digits directly.
                    If m_allowLuminosity And includeLum And (Me.GetBaseLuminosity(S7) <> Me.TrackBar1.Value) Then
                        S7 = S7 + ";" + MakeHex(Me.TrackBar1.Value)
                    End If
                    Return S7
                End If
            End If
        End If
    End Function

    Private Sub ButOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns the trackbar to the color's base luminosity, discarding any override.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Me.UpdateTrackBar()
    End Sub

    ''' <summary>
    ''' Sets the trackbar, text and preview from the kernel's data for the color without luminosity.
    ''' Changing TrackBar1.Value also raises TrackBar1_ValueChanged.
    ''' </summary>
    Private Sub UpdateTrackBar()
        Dim S1, S2, S3 As Integer
        Dim S4 As Double
        Dim S5 As Integer
        If Not (Me.m_kernel Is Nothing) Then
            If Me.UCCPal.ListBoxPalette.SelectedIndex <> -1 Then
                Me.m_kernel.FindColorInPalette(Me.GetColor(False), S4, S1, S2, S3, S5, 0)
                Me.TrackBar1.Value = S5
                Me.txtLum.Text = CStr(S5)
                Me.Panel2.BackColor = Color.FromArgb(S1, S2, S3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Previews the override by keeping the base color's hue and saturation and taking lightness
    ''' from the trackbar. GetHue is in degrees, so it is divided by 360; a value of 50 gives a
    ''' lightness of 0.5.
    ''' </summary>
    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        Dim S1, S2, S3 As Integer
        Dim S4 As Double
        Dim S5 As Integer
        Dim BaseColor As Color
        Dim FinalColor As Color
        Dim Saturation As Single

        If Not (Me.m_kernel Is Nothing) Then
            If Me.UCCPal.ListBoxPalette.SelectedIndex <> -1 Then
                Me.m_kernel.FindColorInPalette(Me.GetColor(False), S4, S1, S2, S3, S5, 0)
                BaseColor = Color.FromArgb(S1, S2, S3)
                Dim temphue As Single
                temphue = BaseColor.GetHue / 360
                Saturation = BaseColor.GetSaturation

                FinalColor = HSL.ToRGB(temphue, Saturation, TrackBar1.Value / 100)

                Panel2.BackColor = FinalColor
                Me.txtLum.Text = CStr(TrackBar1.Value)

            End If
        End If
    End Sub

    Private Sub ResetLum()
        Me.txtLum.Text = Me.TrackBar1.Value.ToString
        Exit Sub
    End Sub

    ''' <summary>
    ''' Escape restores the text from the trackbar. Enter runs the same validation as losing focus,
    ''' passing Nothing for both arguments since that handler reads neither.
    ''' </summary>
    Private Sub txtLum_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLum.KeyUp

        'check enter and escape keys
        'on escape, reset to the trackbar value
        'on enter, call txtLum_LostFocus
        If e.KeyCode = Keys.Escape Then
            Me.ResetLum()
            Exit Sub
        End If

        If e.KeyCode = Keys.Enter Then
            Me.txtLum_LostFocus(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Text that parses to an integer from 0 to 100 moves the trackbar, which updates the preview.
    ''' Anything else, such as "120" or "abc", is replaced by the trackbar's current value.
    ''' </summary>
    Private Sub txtLum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLum.LostFocus
        Dim lum As Integer

        If Integer.TryParse(Me.txtLum.Text, lum) Then
            'could parse: range check
            If lum < 0 Or lum > 100 Then
                Me.ResetLum()
                Exit Sub
            End If
            Me.TrackBar1.Value = lum
        Else
            Me.ResetLum()
        End If

    End Sub

    Private Sub m_timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_timer.Tick

    End Sub

    Private Sub FormLibComboParams_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        m_handle = 0
    End Sub

    ''' <summary>
    ''' The timer is created only once, on first show, with a 25 ms interval; ShowColorPicker later
    ''' switches it to 500 ms.
    ''' </summary>
    Private Sub FormLibComboParams_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        If m_timer Is Nothing Then
            m_handle = CInt(Me.Handle)
            m_timer = New Timer()
            m_timer.Interval = 25
            m_timer.Start()
        End If
    End Sub

End Class
