' A user control that shows one color, named by a color string, as a swatch panel with a tooltip,
' and lets the user change it through a parameters dialog or a color picker. Channel values are
' not stored: R, G, B and T each look the string up in the kernel's palette when read. Init must
' therefore supply a kernel before anything is drawn or reported. Whenever the string changes
' through Couleur, the dialog or the picker, ShowColorAndName repaints the swatch and rebuilds the
' tooltip. Only the dialog and the picker then raise SettingChanged.
Imports System.ComponentModel

Public Class UCLibColorCombo

    Private lblOffsetX As Integer = 0
    Private cboOffsetX As Integer = 70
    ''' <summary>
    ''' Holds either a palette color name or an "ARGB:" string followed by hex digits, as
    ''' ShowColorPicker builds it. T also parses other strings that contain a colon.
    ''' </summary>
    Private m_colorstr As String = "GlobalColor1"

    ''' <summary>
    ''' Stays Nothing until Init is called. Until then every color read returns 0, and the swatch is
    ''' neither painted nor given a tooltip.
    ''' </summary>
    Private m_kernel As LMHypKernelWrp11.CLMKernel

    Private KernelUtil As Util = New Util
    Private ResMan As System.Resources.ResourceManager
    Private m_hideTrans As Boolean = False
    Private m_checkTrans As Boolean = False

    Public Event SettingChanged()
    Public Event BeginPaletteChanged()
    Public Event EndPaletteChanged()



    Private Declare Function ClientToScreen Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpPoint As POINTAPI) As Integer
    Private Structure POINTAPI
        Dim X As Integer
        Dim Y As Integer
    End Structure

    Private m_noPalette As Boolean = False

    Private m_pickerleft As Integer
    Public Sub New()
        MyBase.New()

        ' Strings are looked up under the base name LanneTec.strings in this control's own
        ' assembly.
        ResMan = New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

        Me.InitializeComponent()

    End Sub

    Public Sub ShowColorAndName()


        If Not m_kernel Is Nothing Then

            ' Refresh makes panColor_Paint redraw the swatch at once from the current string.
            Me.panColor.Refresh()

            Dim colname As String
            colname = VBHelpers.ConvertColorName(m_colorstr)

            colname = colname & ControlChars.NewLine
            ' T is a fraction from 0 to 1, so it is scaled to 0..255. Passing that Double to
            ' MakeHex's Integer parameter rounds it: T = 0.5 shows as "127.5 (80)", because 127.5
            ' rounds to 128.
            colname = colname & "A= " & CStr(Me.T * 255) & " (" & Me.MakeHex(Me.T * 255) & ")" & ControlChars.NewLine
            colname = colname & "R= " & CStr(Me.R) & " (" & Me.MakeHex(Me.R) & ")" & ControlChars.NewLine
            colname = colname & "G= " & CStr(Me.G) & " (" & Me.MakeHex(Me.G) & ")" & ControlChars.NewLine
            colname = colname & "B= " & CStr(Me.B) & " (" & Me.MakeHex(Me.B) & ")"

            Me.ToolTip1.SetToolTip(Me.panColor, colname)

        End If

    End Sub

    Public Property NoPalette() As Boolean
        Get
            Return m_noPalette
        End Get
        Set(ByVal Value As Boolean)

            If m_noPalette <> Value Then
                If Value Then

                    m_noPalette = True

                    Return

                End If
                m_noPalette = False

            End If
        End Set
    End Property

    Public Property HideTrans() As Boolean
        Get
            Return Me.m_hideTrans
        End Get
        Set(ByVal Value As Boolean)
            Me.m_hideTrans = value
        End Set
    End Property

    Public Property CheckBoxTrans() As Boolean
        Get
            Return Me.m_checkTrans
        End Get
        Set(ByVal Value As Boolean)
            Me.m_checkTrans = value
        End Set
    End Property

    Public Property Couleur() As String
        Get
            Return Me.m_colorstr
        End Get
        Set(ByVal value As String)
            ' Setting the string from code refreshes the swatch and tooltip but raises no
            ' SettingChanged; only user edits do.
            Me.m_colorstr = value
            ShowColorAndName()
        End Set
    End Property

    Public ReadOnly Property R() As Integer
        Get
            ' R, G and B each do their own palette lookup and keep one channel, so reading all
            ' three costs three calls.
            If Me.m_kernel Is Nothing Then Return 0

            Dim alpha As Double
            Dim cr, cg, cb, ct As Integer
            LMHypKernelWrp11.CLMKernel_Wrp.FindColorInPalette(m_kernel.LMKernel, m_colorstr, alpha, cr, cg, cb, ct, 0)
            Return cr
        End Get
    End Property

    Public ReadOnly Property G() As Integer
        Get
            If Me.m_kernel Is Nothing Then Return 0

            Dim alpha As Double
            Dim cr, cg, cb, ct As Integer
            LMHypKernelWrp11.CLMKernel_Wrp.FindColorInPalette(m_kernel.LMKernel, m_colorstr, alpha, cr, cg, cb, ct, 0)
            Return cg
        End Get
    End Property

    Public ReadOnly Property B() As Integer
        Get
            If Me.m_kernel Is Nothing Then Return 0

            Dim alpha As Double
            Dim cr, cg, cb, ct As Integer
            LMHypKernelWrp11.CLMKernel_Wrp.FindColorInPalette(m_kernel.LMKernel, m_colorstr, alpha, cr, cg, cb, ct, 0)
            Return cb
        End Get
    End Property

    Public ReadOnly Property T() As Double
        Get
            If Me.m_kernel Is Nothing Then Return 0

            Dim alpha As Double
            Dim cr, cg, cb, ct As Integer
            ' ARGB strings and colon-free names go through the palette. Any other string with a
            ' colon takes its alpha from the hex text after the first colon.
            If m_colorstr.StartsWith("ARGB:") Then
                LMHypKernelWrp11.CLMKernel_Wrp.FindColorInPalette(m_kernel.LMKernel, m_colorstr, alpha, cr, cg, cb, ct, 0)
            Else
                Dim intpos As Integer = InStr(m_colorstr, ":")
                If intpos > 0 Then
                    Dim valstr As String = Mid(m_colorstr, intpos + 1)
                    ' For example, a suffix of "80" gives Val("&H80") = 128, and 128 / 255 is
                    ' about 0.502.
                    alpha = Val("&H" & valstr) / 255
                Else
                    LMHypKernelWrp11.CLMKernel_Wrp.FindColorInPalette(m_kernel.LMKernel, m_colorstr, alpha, cr, cg, cb, ct, 0)

                End If
            End If

            Return alpha

        End Get

    End Property

    Public ReadOnly Property TexteCouleur() As String
        Get
            Return VBHelpers.ConvertColorName(m_colorstr)
        End Get
    End Property
    ''' <summary>
    ''' Storing the kernel here is what enables color lookups, painting and the color picker.
    ''' </summary>
    Public Sub Init(ByVal kernel As LMHypKernelWrp11.CLMKernel)
        m_kernel = kernel
        RefreshColors()

    End Sub


    Public Sub RefreshColors()

    End Sub


    <Localizable(True)> _
    Public Property LabelText() As String
        Get
            Return lblLabel.Text
        End Get
        Set(ByVal Value As String)
            lblLabel.Text = value
        End Set
    End Property

    Public Property LabelOffsetX() As Integer
        Get
            Return Me.lblOffsetX
        End Get
        Set(ByVal Value As Integer)
            Me.lblOffsetX = Value
            Me.RecalcLayout()
        End Set
    End Property

    Public Property ComboOffsetX() As Integer
        Get
            Return Me.cboOffsetX
        End Get
        Set(ByVal Value As Integer)
            Me.cboOffsetX = Value
            Me.RecalcLayout()
        End Set
    End Property

    Private Sub RecalcLayout()

    End Sub

    Private Sub UCLibColorCombo_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        RecalcLayout()
    End Sub

    ''' <summary>
    ''' Returns uppercase hex padded to at least two digits, so 10 gives "A" and then "0A". Values
    ''' above 255 give more than two digits.
    ''' </summary>
    Private Function MakeHex(ByVal value As Integer) As String
        Dim s As String = Format(value, "X")
        If Len(s) = 1 Then
            s = "0" & s
        End If
        Return s


    End Function

    Private Sub panColor_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panColor.Paint
        If Not m_kernel Is Nothing Then


            ' A disabled control shows a flat system color instead of the palette color.
            If Not Me.Enabled Then
                'colors may be invisible
                e.Graphics.FillRectangle(New SolidBrush(SystemColors.InactiveBorder), e.ClipRectangle)
                Return
            End If

            Dim alpha As Double
            Dim cr, cg, cb, ct As Integer
            LMHypKernelWrp11.CLMKernel_Wrp.FindColorInPalette(m_kernel.LMKernel, m_colorstr, alpha, cr, cg, cb, ct, -1)

            Dim Transparence As Integer
            ' Alpha is turned into a transparency percentage. Alpha 0.75 gives 25, and the Integer
            ' assignment rounds any fraction.
            Transparence = 100 - (alpha * 100)

            Dim br As Brush
            br = New SolidBrush(Color.FromArgb(cr, cg, cb))
            e.Graphics.FillRectangle(br, e.ClipRectangle)

            ' The percentage is drawn only when the color is not fully opaque.
            If Transparence <> 0 Then
                Dim transstr As String = Transparence & "%"
                ' The text color contrasts with the swatch: a channel sum above 384 (out of 765)
                ' gets black text, and darker colors get white.
                If cr + cg + cb > 384 Then
                    br = New SolidBrush(Color.FromArgb(0, 0, 0))

                Else
                    br = New SolidBrush(Color.FromArgb(255, 255, 255))

                End If
                Dim ft As Font = New System.Drawing.Font(Control.DefaultFont.FontFamily, 8, FontStyle.Regular, GraphicsUnit.Point)

                e.Graphics.DrawString(transstr, ft, br, 0, 2)
            End If

        End If

    End Sub


    Public Sub ShowColorPicker()


        If Not Me.m_kernel Is Nothing Then

            ' The current alpha is kept, because the picker only returns RGB.
            Dim valD As Double = Me.T

            'Pour mettre à jour le champ palette sur color picker
            Dim valR As Integer = Me.R
            Dim valG As Integer = Me.G
            Dim valB As Integer = Me.B

            Dim col As Color
            col = Color.FromArgb(valR, valG, valB)

            ' col is passed both as the starting color and as the result. The string changes only
            ' when ChooseColor returns True.
            If KernelUtil.ChooseColor(m_kernel, Me.ParentForm, col, col) Then

                valR = col.R
                valG = col.G
                valB = col.B

                ' For example, alpha 1 and the color (255, 128, 0) give "ARGB:FFFF8000".
                m_colorstr = "ARGB:" & MakeHex(255 * valD) & MakeHex(valR) & MakeHex(valG) & MakeHex(valB)

                Me.ShowColorAndName()

                RaiseEvent SettingChanged()

            End If

        End If
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The last argument is True unless transparency is hidden and the checkbox option is off.
        Dim dlg As New FormLibComboParams(m_kernel, m_colorstr, m_hideTrans, m_checkTrans, (Not m_hideTrans) Or m_checkTrans)

        Dim pos As POINTAPI
        pos.X = Me.panColor.Left - 2
        pos.Y = Me.panColor.Top - 2


        Dim screenPos As Point = Me.panColor.PointToScreen(New Point(pos.X, pos.Y))
        pos.X = screenPos.X
        pos.Y = screenPos.Y

        Dim area As Rectangle

        ' This searches for the screen whose working area contains the dialog's intended corner.
        ' If no screen matches, area keeps the last screen's working area.
        For i As Object = 0 To Screen.AllScreens.Length - 1
            area = Screen.AllScreens(CInt(i)).WorkingArea

            If pos.X >= area.X And pos.X <= area.Right And pos.Y >= area.Y And pos.Y <= area.Bottom Then
                Exit For
            End If

        Next

        ' The position is clamped so the whole dialog fits in that area. With a right edge of 1920
        ' and a 300-wide dialog, an X of 1800 becomes 1620.
        If pos.X < area.X Then
            pos.X = area.X
        ElseIf pos.X + dlg.Size.Width > area.Right Then
            pos.X = area.Right - dlg.Size.Width
        End If

        If pos.Y < area.Y Then
            pos.Y = area.Y
        ElseIf pos.Y + dlg.Size.Height > area.Bottom Then
            pos.Y = area.Bottom - dlg.Size.Height
        End If

        dlg.Top = pos.Y
        dlg.Left = pos.X

        dlg.ShowDialog()

        ' A result of 1 is DialogResult.OK; any other result leaves the color unchanged.
        If dlg.DialogResult = 1 Then

            m_colorstr = dlg.GetColor(True)

            Me.ShowColorAndName()

            RaiseEvent SettingChanged()
        End If

        dlg.Close()

        dlg = Nothing

    End Sub

    Private Sub panColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles panColor.Click
        ' Clicking the swatch opens the same dialog as the button.
        Button1_Click(Nothing, Nothing)
    End Sub
End Class
