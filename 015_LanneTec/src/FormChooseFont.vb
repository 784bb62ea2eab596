' A font and text-colour picker dialog that edits a font description string through the CLogFont
' wrapper. The constructor fills the face list from a shared cache of installed font families,
' then builds sixteen preset colours and a custom colour entry. ChooseFontStr and
' ChooseFontNoColorStr parse the incoming string and load the controls from it. They then show the
' form modally and, on OK, write face, size, weight, style and colour back into the same ByRef
' string. While the controls are being loaded, m_blnInitDone is kept false so the colour combo's
' handlers ignore the events that loading raises.
Imports System.Drawing
Imports System.Globalization
Imports System.Resources

Public Class FormChooseFont

    ''' <summary>
    ''' Combo item holding a colour's RGB bytes and its localized name, which ToString returns. The
    ''' fields stay writable so the custom entry can be recoloured in place.
    ''' </summary>
    Public Class TextColor
        Public r As Byte
        Public g As Byte
        Public b As Byte
        Public colorName As String

        Public Sub New(ByVal pr As Byte, ByVal pg As Byte, ByVal pb As Byte, ByVal pname As String)
            r = pr
            g = pg
            b = pb
            colorName = pname
        End Sub

        Public Overrides Function ToString() As String
            Return colorName
        End Function
    End Class

    ''' <summary>
    ''' Kernel handle passed on to Util.ChooseColor when the custom colour is picked.
    ''' </summary>
    Private m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Looks up the localized colour names under the COL* keys.
    ''' </summary>
    Private m_ResMan As ResourceManager = New ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    ''' <summary>
    ''' False while a ChooseFont* method loads the controls. DrawItem and SelectedIndexChanged
    ''' return at once in that state, so setting SelectedIndex to 16 during loading does not open
    ''' the colour chooser.
    ''' </summary>
    Private m_blnInitDone As Boolean = False

    Public Sub New(ByVal kern As LMHypKernelWrp11.CLMKernel)
        ' Cet appel est requis par le Concepteur Windows Form.
        m_kernel = kern
        InitializeComponent()

        'parcours des polices
        If (s_fonts.Count = 0) Then
            ' Installed families are enumerated only when the shared cache is empty, so only the
            ' first dialog built pays that cost and later ones reuse the names.
            Dim iFC = New Drawing.Text.InstalledFontCollection
            Dim fam As Drawing.FontFamily
            For Each fam In iFC.Families
                s_fonts.Add(fam.Name)
            Next
        End If
        ' Layout is suspended so the combo does not redo its layout once for each of the many
        ' faces added.
        cboFontFace.SuspendLayout()
        For Each fontface As String In s_fonts
            cboFontFace.Items.Add(fontface)
        Next
        cboFontFace.ResumeLayout()

        ComboTextColor.Items.Add(New TextColor(CByte(0), CByte(0), CByte(0), m_ResMan.GetString("COLBLACK")))
        ComboTextColor.Items.Add(New TextColor(CByte(255), CByte(255), CByte(255), m_ResMan.GetString("COLWHITE")))
        ComboTextColor.Items.Add(New TextColor(CByte(255), CByte(0), CByte(0), m_ResMan.GetString("COLRED")))
        ComboTextColor.Items.Add(New TextColor(CByte(0), CByte(255), CByte(0), m_ResMan.GetString("COLGREEN")))
        ComboTextColor.Items.Add(New TextColor(CByte(0), CByte(0), CByte(255), m_ResMan.GetString("COLBLUE")))
        ComboTextColor.Items.Add(New TextColor(CByte(255), CByte(255), CByte(0), m_ResMan.GetString("COLYELLOW")))
        ComboTextColor.Items.Add(New TextColor(CByte(255), CByte(0), CByte(255), m_ResMan.GetString("COLMAGENTA")))
        ComboTextColor.Items.Add(New TextColor(CByte(0), CByte(255), CByte(255), m_ResMan.GetString("COLCYAN")))

        ComboTextColor.Items.Add(New TextColor(CByte(128), CByte(0), CByte(0), m_ResMan.GetString("COLDARKRED")))
        ComboTextColor.Items.Add(New TextColor(CByte(0), CByte(128), CByte(0), m_ResMan.GetString("COLDARKGREEN")))
        ComboTextColor.Items.Add(New TextColor(CByte(0), CByte(0), CByte(128), m_ResMan.GetString("COLDARKBLUE")))
        ComboTextColor.Items.Add(New TextColor(CByte(128), CByte(128), CByte(0), m_ResMan.GetString("COLKAKI")))
        ComboTextColor.Items.Add(New TextColor(CByte(128), CByte(0), CByte(128), m_ResMan.GetString("COLPURPLE")))
        ComboTextColor.Items.Add(New TextColor(CByte(0), CByte(128), CByte(128), m_ResMan.GetString("COLDARKCYAN")))
        ComboTextColor.Items.Add(New TextColor(CByte(192), CByte(192), CByte(192), m_ResMan.GetString("COLGREY")))
        ComboTextColor.Items.Add(New TextColor(CByte(128), CByte(128), CByte(128), m_ResMan.GetString("COLDARKGREY")))

        ' This entry must stay last, at index 16, because the selection handlers test for 16 and
        ' the preset search covers only 0 to 15. ChooseFontStr loads the stored colour into it.
        ComboTextColor.Items.Add(New TextColor(CByte(255), CByte(255), CByte(255), m_ResMan.GetString("COLCUSTOM")))

    End Sub

    ''' <summary>
    ''' Owner-draws each colour entry: a black 22x13 frame, a 20x11 swatch inset by one pixel, and
    ''' the name 25 pixels to the right. Selected rows use the highlight text brush, and rows on a
    ''' disabled form use grey text.
    ''' </summary>
    Private Sub ComboTextColor_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles ComboTextColor.DrawItem

        'dessin du combo de choix
        If (m_blnInitDone = False) Then
            Return
        End If
        Dim g As Graphics = e.Graphics
        e.DrawBackground()
        ' An index of -1 means there is no item to draw, so only the background is painted.
        If (e.Index <> -1) Then
            Dim col As TextColor = DirectCast(ComboTextColor.Items(e.Index), TextColor)
            Dim b As SolidBrush = New SolidBrush(Color.FromArgb(col.r, col.g, col.b))
            g.FillRectangle(Brushes.Black, New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 1, 22, 13))
            g.FillRectangle(b, New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, 20, 11))
            If ((e.State And DrawItemState.Selected) <> 0) Then
                b = CType(SystemBrushes.HighlightText, SolidBrush)
            Else
                b = CType(SystemBrushes.WindowText, SolidBrush)
            End If
            If (Me.Enabled = False) Then
                b = New SolidBrush(Color.FromArgb(255, 192, 192, 192))
            End If
            g.DrawString(col.colorName, ComboTextColor.Font, b, e.Bounds.X + 25, e.Bounds.Y + 1)

        End If

    End Sub

    ''' <summary>
    ''' Choosing the custom entry opens the colour chooser, seeded with that entry's current RGB. If
    ''' the user confirms, the result is written into the entry itself; if they cancel, the entry
    ''' keeps its previous colour.
    ''' </summary>
    Private Sub ComboTextColor_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboTextColor.SelectedIndexChanged
        Dim col As TextColor
        If (m_blnInitDone = False) OrElse (ComboTextColor.SelectedIndex = -1) Then
            Return
        End If
        col = DirectCast(ComboTextColor.Items(ComboTextColor.SelectedIndex), TextColor)
        If (ComboTextColor.SelectedIndex = 16) Then
            Dim oldcolor As Color = Color.FromArgb(col.r, col.g, col.b)
            Dim newcolor As Color
            Dim u As Util = New Util
            If (u.ChooseColor(m_kernel, Me, oldcolor, newcolor)) Then
                col.r = newcolor.R
                col.g = newcolor.G
                col.b = newcolor.B
            End If
        End If

    End Sub

    'avec couleur
    Public Function ChooseFontStr(ByRef logfontstr As String) As Boolean

        ' Returns False on Cancel and leaves logfontstr untouched. On OK it returns True and
        ' replaces logfontstr with the string rebuilt from the edited values, colour included.
        Dim col As TextColor
        Dim logfont = New LMUtilRes11.CLogFont("", 0, 0)
        logfont.fontcolorStr = logfontstr
        Dim SlashAsIParsedIt As Boolean = False

        m_blnInitDone = False

        '-- load current property values -------
        Dim strFontFace As String = logfont.lfFaceName.Replace("~", " ")
        ' Stored faces use "~" for spaces. A face containing a quote is taken to be wrapped in
        ' quotes: the first and last characters are dropped, and the flag makes OK wrap the result
        ' again. For example, "Times~New~Roman" in quotes is shown as Times New Roman.
        If (strFontFace.IndexOf("""") >= 0) Then
            SlashAsIParsedIt = True
            strFontFace = strFontFace.Substring(1, strFontFace.Length - 2)
        End If
        ' A face not installed here is listed too, so the list shows it and OK keeps it.
        If strFontFace <> "" AndAlso cboFontFace.FindStringExact(strFontFace) < 0 Then cboFontFace.Items.Add(strFontFace)
        cboFontFace.Text = strFontFace

        Dim PixelsPerInch As Integer
        ' The screen's vertical pixels per inch are used by both size conversions, and the graphics
        ' is released right away.
        Using oDC As Graphics = Me.CreateGraphics()
            PixelsPerInch = CInt(oDC.DpiY)
        End Using
        ' lfHeight is a negative pixel height, so the point size is -72*lfHeight/dpi. At 96 dpi,
        ' an lfHeight of -16 gives 12. The Double is converted to text, so fractional sizes such
        ' as 10.5 can appear.
        cboFontSize.Text = (-1 * (72 * logfont.lfHeight) / PixelsPerInch)

        ' Only a weight of exactly 700 checks Bold. Any other weight, such as 600, shows unchecked
        ' and becomes 400 on OK.
        chkBold.Checked = (logfont.lfWeight = FW_BOLD)
        chkItalic.Checked = (logfont.lfItalic <> 0)
        chkUnderline.Checked = (logfont.lfUnderline <> 0)

        ' The selection starts on the custom entry, holding the stored colour, and moves to the
        ' first preset whose RGB equals the stored colour; alpha is ignored.
        col = DirectCast(ComboTextColor.Items(16), TextColor)
        col.r = logfont.col.R : col.g = logfont.col.G : col.b = logfont.col.B
        ComboTextColor.SelectedIndex = 16
        Dim i As Integer
        For i = 0 To 15
            col = DirectCast(ComboTextColor.Items(i), TextColor)
            Dim ccc = Color.FromArgb(255, col.r, col.g, col.b)
            If (col.r = logfont.col.R And col.g = logfont.col.G And col.b = logfont.col.B) Then
                ComboTextColor.SelectedIndex = i
                Exit For
            End If
        Next
        m_blnInitDone = True
        LabelColor.Visible = True
        ComboTextColor.Visible = True

        ' The dialog's owner is the first form the application opened.
        Dim frm As Form = System.Windows.Forms.Application.OpenForms(0)
        If (ShowDialog(frm) = DialogResult.Cancel) Then
            Return False
        End If

        '-- apply values ---
        If (SlashAsIParsedIt = False) Then
            ' Spaces are turned back into "~", and the quotes are restored only when the input
            ' face had them.
            strFontFace = cboFontFace.Text.Replace(" ", "~")
        Else
            strFontFace = """" & cboFontFace.Text.Replace(" ", "~") & """"
        End If
        logfont.lfFaceName = strFontFace

        Dim iPointSize As Double = 0
        ' The size is parsed in the current culture first and then in the invariant culture, so
        ' "10,5" and "10.5" can both be read. Text that fails both parses falls back to 12 points.
        If (Double.TryParse(cboFontSize.Text, NumberStyles.Any, CultureInfo.CurrentCulture, iPointSize) = False) AndAlso (Double.TryParse(cboFontSize.Text, NumberStyles.Any, CultureInfo.InvariantCulture, iPointSize) = False) Then
            iPointSize = 12
        End If
        ' The inverse of the load conversion: 12 points at 96 dpi gives -16.
        logfont.lfHeight = -1 * iPointSize * PixelsPerInch / 72

        If (chkBold.Checked = True) Then
            logfont.lfWeight = FW_BOLD
        Else
            logfont.lfWeight = 400
        End If
        ' A checked box is True, which VB stores as -1, so negating it gives 1 and unchecked gives
        ' 0.
        logfont.lfItalic = CByte(-chkItalic.Checked)
        logfont.lfUnderline = CByte(-chkUnderline.Checked)

        ' Takes the colour from whatever entry is selected. For the custom entry, this is the
        ' loaded colour or the one picked in the chooser. Alpha is always written as 255.
        col = DirectCast(ComboTextColor.Items(ComboTextColor.SelectedIndex), TextColor)
        logfont.col = Color.FromArgb(255, col.r, col.g, col.b)


        logfontstr = logfont.fontcolorStr

        Return True
    End Function


    ''' <summary>
    ''' Same flow as ChooseFontStr, but it reads and writes fontStr and hides the colour controls.
    ''' Unlike ChooseFontStr, it does not load the stored colour into the custom entry. The preset
    ''' search and the write to logfont.col still run, but the result leaves through fontStr.
    ''' </summary>
    Public Function ChooseFontNoColorStr(ByRef logfontstr As String) As Boolean
        Dim col As TextColor
        Dim logfont = New LMUtilRes11.CLogFont("", 0, 0)
        logfont.fontStr = logfontstr

        Dim SlashAsIParsedIt As Boolean = False
        m_blnInitDone = False

        '-- load current property values -------
        Dim strFontFace As String = logfont.lfFaceName.Replace("~", " ")
        If (strFontFace.IndexOf("""") >= 0) Then
            SlashAsIParsedIt = True
            strFontFace = strFontFace.Substring(1, strFontFace.Length - 2)
        End If
        ' A face not installed here is listed too, so the list shows it and OK keeps it.
        If strFontFace <> "" AndAlso cboFontFace.FindStringExact(strFontFace) < 0 Then cboFontFace.Items.Add(strFontFace)
        cboFontFace.Text = strFontFace

        Dim PixelsPerInch As Integer
        Using oDC As Graphics = Me.CreateGraphics()
            PixelsPerInch = CInt(oDC.DpiY)
        End Using

        cboFontSize.Text = (-1 * (72 * logfont.lfHeight) / PixelsPerInch)
        chkBold.Checked = (logfont.lfWeight = FW_BOLD)
        chkItalic.Checked = (logfont.lfItalic <> 0)
        chkUnderline.Checked = (logfont.lfUnderline <> 0)

        ComboTextColor.SelectedIndex = 16
        Dim i As Integer
        For i = 0 To 15
            col = DirectCast(ComboTextColor.Items(i), TextColor)
            Dim ccc = Color.FromArgb(255, col.r, col.g, col.b)
            If (col.r = logfont.col.R And col.g = logfont.col.G And col.b = logfont.col.B) Then
                ComboTextColor.SelectedIndex = i
                Exit For
            End If
        Next
        m_blnInitDone = True
        LabelColor.Visible = False
        ComboTextColor.Visible = False

        Dim frm As Form = System.Windows.Forms.Application.OpenForms(0)
        If (ShowDialog(frm) = DialogResult.Cancel) Then
            Return False
        End If


        '-- apply values ---
        If (SlashAsIParsedIt = False) Then
            strFontFace = cboFontFace.Text.Replace(" ", "~")
        Else
            strFontFace = """" & cboFontFace.Text.Replace(" ", "~") & """"
        End If

        logfont.lfFaceName = strFontFace

        Dim iPointSize As Double = 0
        If (Double.TryParse(cboFontSize.Text, NumberStyles.Any, CultureInfo.CurrentCulture, iPointSize) = False) AndAlso (Double.TryParse(cboFontSize.Text, NumberStyles.Any, CultureInfo.InvariantCulture, iPointSize) = False) Then
            iPointSize = 12
        End If
        logfont.lfHeight = -1 * iPointSize * PixelsPerInch / 72

        If (chkBold.Checked = True) Then
            logfont.lfWeight = FW_BOLD
        Else
            logfont.lfWeight = 400
        End If
        logfont.lfItalic = CByte(-chkItalic.Checked)
        logfont.lfUnderline = CByte(-chkUnderline.Checked)

        col = DirectCast(ComboTextColor.Items(ComboTextColor.SelectedIndex), TextColor)
        logfont.col = Color.FromArgb(255, col.r, col.g, col.b)

        logfontstr = logfont.fontStr

        Return True
    End Function

    Public Declare Function GetDeviceCaps Lib "gdi32.dll" (ByVal hDC As IntPtr, ByVal nIndex As Integer) As Integer
    Private Const LOGPIXELSY As Integer = 90
    ''' <summary>
    ''' 700 is the GDI bold weight; the apply code uses 400 as the normal weight.
    ''' </summary>
    Private Const FW_BOLD As Integer = 700
    Declare Auto Function GetDC Lib "User32.dll" (ByVal hwnd As IntPtr) As Integer
    Declare Auto Function ReleaseDC Lib "User32.dll" (ByVal hwnd As IntPtr, ByVal hDC As IntPtr) As Integer

    ''' <summary>
    ''' Shared by every instance of the dialog and filled once, by the first constructor that finds
    ''' it empty.
    ''' </summary>
    Private Shared s_fonts As New Collection   '++ static avoids reloading
End Class
