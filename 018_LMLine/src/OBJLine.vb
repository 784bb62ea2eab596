' Implements a horizontal line page object that renders itself as a cached bitmap with a soft drop
' shadow, and exports itself as PNG images plus CSS and HTML. Calcul is the core: it sizes a
' drawing strip with GetRequiredExtent, draws an offset shadow, erases the part under the line,
' softens it with Blur, then draws the line with a pen built from GetDashStyle, GetDashCap,
' GetLineCap and GetBrush. In normal mode the result goes to m_bmpline, which Draw and
' DrawThumbnail paint; ReGenerate and OnActivated rebuild it. For export, Calcul runs with
' createParts so the full image (and on mobile the left, middle and right slices plus m_frx/m_frw)
' feed ExportCSSObject, whose CSS ids match the divs written by ExportHTMLLayoutObjectPre. Init
' must run first because it sets the wrapper and kernel every other member uses.
Imports KernelManageObject
Imports LanneTec
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon
Imports KernFileIO
Imports System.IO
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing.Drawing2D
Public Class OBJLine
    Inherits CLMManageObject
    ''' <summary>
    ''' Fetched from the wrapper in Init; used for palette color lookup, the current HTML file name,
    ''' screen size and image file comparison.
    ''' </summary>
    Private m_kernel As CLMKernel
    Private m_vbh As VBHelpers
    ''' <summary>
    ''' Created in Init with this object and its wrapper, and handed out by GetPropertyClass.
    ''' </summary>
    Public m_netcomclass As LinePropertyClass
    ''' <summary>
    ''' Light angle is in degrees and elevation and blur in pixels; these defaults seed the working
    ''' fields below.
    ''' </summary>
    Public m_defaultLightAngle As Int32 = 135
    Public m_defaultElevation As Int32 = 6
    Public m_defaultShadowBlur As Int32 = 5
    'Line properties
    Public m_Thickness As Int32 = 2
    Public m_ShadowColor As String = "ARGB:80000000" 'black alpha 0.5
    ''' <summary>
    ''' Both gradient strings are resolved through FindColorInPalette in Calcul; when the two
    ''' strings are equal Calcul uses a solid brush, otherwise a horizontal gradient from color 1 to
    ''' color 2.
    ''' </summary>
    Public m_GradientColor1 As String = "GlobalColor2"
    Public m_GradientColor2 As String = "GlobalColor2" 'used when gradient is disabled
    ''' <summary>
    ''' Angle and elevation give the shadow offset in Calcul: the defaults 135 and 6 yield shadeX =
    ''' Int(6*0.707) = 4 and shadeY = 4, i.e. shadow 4 px right and 4 px down.
    ''' </summary>
    Public m_LightAngle As Int32 = m_defaultLightAngle
    Public m_Elevation As Int32 = m_defaultElevation
    Public m_ShadowBlur As Int32 = m_defaultShadowBlur
    'PathStyle 0=Solid, 1=Dash, 2=Dot, 3=DashDot, 4=DashDotDot
    Public m_DashStyle As Int32 = 0
    'PathDashStyle 0=Flat, 1=Round, 2=Triangle
    Public m_DashCap As Int32 = 2
    'PathCapStyle 0=Flat, 1=Square, 2=Round, 3=Triangle, 4=NoAnchor, 5=SquareAnchor, 6=RoundAnchor, 7=DiamondAnchor, 8=ArrowAnchor
    Public m_StartCap As Int32 = 2
    Public m_EndCap As Int32 = 0
    ''' <summary>
    ''' Width of the left slice and of the middle slice, written by Calcul only on mobile with
    ''' createParts, and read by ExportCSSObject to position the three background divs.
    ''' </summary>
    Public m_frx As Int32 = 0
    Public m_frw As Int32 = 0

    ''' <summary>
    ''' Editor image produced by Calcul in normal mode; it is Nothing after Load until ReGenerate
    ''' runs.
    ''' </summary>
    Public m_bmpline As Bitmap = Nothing
    ''' <summary>
    ''' Export images produced by Calcul with createParts: the full strip and, on mobile, its left,
    ''' middle and right slices.
    ''' </summary>
    Public m_bmplineFull As Bitmap = Nothing
    Public m_bmplineMiddle As Bitmap = Nothing
    Public m_bmplineLeft As Bitmap = Nothing
    Public m_bmplineRight As Bitmap = Nothing

    Private Const WM_SIZE As Int32 = 5

    Public Sub New()
        m_vbh = New VBHelpers()
    End Sub

    Public Overrides Sub Init(ByVal objet As Object)
        ' The wrapper must be stored before GetKernel, since m_objectwrp is just a typed view of
        ' m_privateobjectwrp.
        m_privateobjectwrp = objet
        m_objectwrp.GetKernel(m_kernel)
        m_netcomclass = New LinePropertyClass(Me.m_objectwrp, Me)
        SupportsApparition = True

        ' On mobile the line is laid out full width with no side margins and 3 px above and below,
        ' and cannot contain child objects.
        If (Context.CoreCtx.IsMobile) Then
            m_objectwrp.IsCanBeParent = False
            'stretch line to screen width with this

            m_objectwrp.floating = 1
            m_objectwrp.margin_top = 3
            m_objectwrp.margin_bottom = 3
            m_objectwrp.margin_left = 0
            m_objectwrp.margin_right = 0
            m_objectwrp.IsFullWidth = -1
        End If
    End Sub

    Public Overrides ReadOnly Property ObjectName() As String
        Get
            ' Returns an empty name while Init has not yet supplied a wrapper.
            If m_objectwrp Is Nothing Then
                Return ""
            End If
            Return m_objectwrp.objectname
        End Get
    End Property
    Public ReadOnly Property m_objectwrp() As CLMObject
        Get
            Return CType(Me.m_privateobjectwrp, CLMObject)
        End Get
    End Property

    Public Overrides Function OnActivated() As Boolean
        'Now in mobile mode when selecting line, then changing to Desktop causes line to rescale to 0x0 pixel and therefore bmpline=nothing
        If m_bmpline Is Nothing Then
            Me.ReGenerate()
        End If
        Return False 'CImage cannot be used as a brush and we need a pen to draw a line with shadow 
    End Function

    ''' <summary>
    ''' Reads six strings in the order Save writes them; any failure, such as a non-numeric token
    ''' converting to Int32, returns False with earlier fields already overwritten.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Try
            'Load line properties
            Dim properties As String
            fio.LoadStringW(properties)
            Dim props() As String = properties.Split(New Char() {" "c})
            ' Only the first token is read; Save pads this string with three zeros.
            m_Thickness = props(0)

            fio.LoadStringW(m_ShadowColor)
            fio.LoadStringW(m_GradientColor1)
            fio.LoadStringW(m_GradientColor2)
            fio.LoadStringW(properties)
            props = properties.Split(New Char() {" "c})
            m_LightAngle = props(0)
            m_Elevation = props(1)
            m_ShadowBlur = props(2)
            fio.LoadStringW(properties)
            props = properties.Split(New Char() {" "c})
            m_DashStyle = props(0)
            m_DashCap = props(1)
            m_StartCap = props(2)
            m_EndCap = props(3)

            ' Dropping the cached image makes the next OnActivated rebuild it from the loaded
            ' settings.
            m_bmpline = Nothing
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Overrides Function SetPageMarkerTag() As String
        Return "LINE {"
    End Function

    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        ' The three numeric strings are space-separated and must keep this token order for Load to
        ' parse them.
        fio.WriteString(m_Thickness & " 0 0 0")
        fio.WriteString(m_ShadowColor)
        fio.WriteString(m_GradientColor1)
        fio.WriteString(m_GradientColor2)
        fio.WriteString(m_LightAngle & " " & m_Elevation & " " & m_ShadowBlur & " 0")
        fio.WriteString(m_DashStyle & " " & m_DashCap & " " & m_StartCap & " " & m_EndCap)
        Return True
    End Function

    Public Overloads Sub Draw(ByVal graf As Graphics, ByVal xi As Int32, ByVal yi As Int32, ByVal wi As Int32, ByVal hi As Int32, ByRef bmp As Bitmap)
        ' Centers bmp in the box with rounding: a 300x15 image in a 300x18 box gives xs = 0 and ys
        ' = Int(1.5 + 0.5) = 2.
        Dim xs As Int32 = Int((wi - bmp.Width) / 2.0 + 0.5)
        Dim ys As Int32 = Int((hi - bmp.Height) / 2.0 + 0.5)
        graf.DrawImage(bmp, xi + xs, yi + ys)
    End Sub

    Public Overrides Sub Draw(ByVal graf As Graphics, ByVal xi As Int32, ByVal yi As Int32, ByVal wi As Int32, ByVal hi As Int32)
        Draw(graf, xi, yi, wi, hi, m_bmpline)
    End Sub

    Public Overrides Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Int32, ByVal hi As Int32)
        ' Centers the line vertically, shifts it 2 px down and stretches it to the thumbnail
        ' width.
        Dim ys As Int32 = Int((hi - m_bmpline.Height) / 2.0 + 0.5)
        graf.DrawImage(m_bmpline, 0, ys + 2, wi, m_bmpline.Height)
    End Sub


    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Int32, ByVal visible As Boolean, ByVal x As Int32, ByVal y As Int32, ByVal w As Int32, ByVal h As Int32) As Boolean
        ' Object size is captured but the image is built from the w and h arguments.
        Dim w0 As Int32 = m_objectwrp.w
        Dim h0 As Int32 = m_objectwrp.h
        Dim strObjectFN As String
        Dim strObjectTmpFN As String
        m_kernel.GetCurrentHTMLName(strObjectFN)
        Dim strObjectFI As New FileInfo(strObjectFN)
        Directory.CreateDirectory(strObjectFI.DirectoryName & "\images")
        ' Final image is "<html base name>_<object name>.png" in an images folder beside the
        ' current HTML file; the tmp name is the freshly rendered candidate.
        strObjectFN = strObjectFI.DirectoryName & "\images\" & strObjectFI.Name.Substring(0, strObjectFI.Name.Length - strObjectFI.Extension.Length) & "_" & Me.m_objectwrp.objectname & ".png"
        strObjectTmpFN = strObjectFI.DirectoryName & "\images\" & strObjectFI.Name.Substring(0, strObjectFI.Name.Length - strObjectFI.Extension.Length) & "_" & Me.m_objectwrp.objectname & "tmp.png"

        If (Context.CoreCtx.IsMobile) Then
            ' Mobile exports always use a 640 px wide strip, so slices and CSS widths derive from
            ' 640.
            w = 640
        End If

        Dim bmp As Bitmap
        ' createParts keeps m_bmpline intact and fills m_bmplineFull and, on mobile, the three
        ' slices used below.
        Calcul(0, 0, w, h, True)
        Try
            'Bitmap generation
            bmp = New Bitmap(w, h, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim gr As Graphics = Graphics.FromImage(bmp)
            Me.Draw(gr, 0, 0, w, h, m_bmplineFull)
            ' Separators are converted so the paths work on the running platform.
            bmp.Save(strObjectTmpFN.Replace("\", IO.Path.DirectorySeparatorChar))

            ' On mobile each slice bitmap is saved directly under the "left", "middle" and "right"
            ' suffixes that the CSS rules reference.
            If (Context.CoreCtx.IsMobile) Then
                Dim szLeftFN As String = strObjectFI.DirectoryName & "\images\" & strObjectFI.Name.Substring(0, strObjectFI.Name.Length - strObjectFI.Extension.Length) & "_" & Me.m_objectwrp.objectname
                bmp = New Bitmap(w, h, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                gr = Graphics.FromImage(bmp)
                Me.Draw(gr, 0, 0, w, h, m_bmplineMiddle)
                m_bmplineMiddle.Save((szLeftFN & "middle.png").Replace("\", IO.Path.DirectorySeparatorChar))

                bmp = New Bitmap(w, h, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                gr = Graphics.FromImage(bmp)
                Me.Draw(gr, 0, 0, w, h, m_bmplineLeft)
                m_bmplineLeft.Save((szLeftFN & "left.png").Replace("\", IO.Path.DirectorySeparatorChar))

                bmp = New Bitmap(w, h, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                gr = Graphics.FromImage(bmp)
                Me.Draw(gr, 0, 0, w, h, m_bmplineRight)
                m_bmplineRight.Save((szLeftFN & "right.png").Replace("\", IO.Path.DirectorySeparatorChar))
            End If
        Catch ex As Exception
        End Try

        ' The returned string is used as the background URL in the CSS below, for both mobile
        ' frame and desktop cases.
        Dim webstringDone As String = m_vbh.OptimiseFileCompare(m_kernel, strObjectFN, strObjectTmpFN)

        If (Context.CoreCtx.IsMobile) Then
            ' With no frame on mobile, three rules are spliced in by replacing closing braces:
            ' Left gets width m_frx, Middle spans from m_frx to w3 from the right, Right gets
            ' width w3; each background repeats horizontally so the middle slice can stretch.
            If Not (strCSSFrame.Count > 0) Then
                Dim szFName As String = strObjectFI.Name.Substring(0, strObjectFI.Name.Length - strObjectFI.Extension.Length) & "_" & Me.m_objectwrp.objectname
                Dim h1 As Integer = h
                Dim frx As Integer = m_frx
                Dim leftFN As String = "./images/" & szFName & "left.png"
                Dim middleFN As String = "./images/" & szFName & "middle.png"
                ' Right slice width; with 640 px, thickness 2, blur 5 and default shadow, frx = 2
                ' and frw = 629, so w3 = 640 - 631 = 9.
                Dim w3 As Int32 = w - (m_frx + m_frw)
                Dim rightFN As String = "./images/" & szFName & "right.png"

                strCSSObj = strCSSObj.Replace("}", "} #" & userid & "Left" & " {width: " & frx & "px; height: " & h1 & "px; background: url('" & leftFN & "') repeat-x;position: absolute;left: 0px;}")
                strCSSObj = strCSSObj.Replace("}", "} #" & userid & "Middle" & " {height: " & h1 & "px; background: url('" & middleFN & "') repeat-x;position: absolute;left: " & frx & "px;right:" & w3 & "px;}")
                strCSSObj = strCSSObj.Replace("}", "} #" & userid & "Right" & " {width: " & w3 & "px; height: " & h1 & "px; background: url('" & rightFN & "') repeat-x;position: absolute;right: 0px;}")

                MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
            Else
                MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
                ' With a frame, the image goes on the Inner div written inside the frame markup,
                ' sized to the export box.
                fio.WriteString("#" & userid & "Inner" & " {width:" & w & "px;height:" & h & "px;background:url('" & webstringDone & "');background-repeat:no-repeat;}")
            End If
        Else
            If Not (strCSSFrame.Count > 0) Then
                ' Without a frame the image becomes the background of the object's own rule,
                ' inserted before its closing brace.
                strCSSObj = strCSSObj.Replace("}", "background:url('" & webstringDone & "');background-repeat:no-repeat;}")
                MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
            Else
                MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
                fio.WriteString("#" & userid & "Inner" & " {width:" & w & "px;height:" & h & "px;background:url('" & webstringDone & "');background-repeat:no-repeat;}")
            End If
        End If
        Return True
    End Function

    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Int32) As Boolean
        If (Context.CoreCtx.IsMobile) Then
            Dim link As String = ""
            Dim linkEnd As String = ""
            If (Context.CoreCtx.IsMobile) Then
                Dim b1 As CLMBranch = Nothing
                ' Branch 0 decides whether the whole line is wrapped in a jQuery Mobile link with
                ' its transition effect.
                m_objectwrp.GetBranch(0, b1)
                If (b1.IsBranchingSomewhere()) Then
                    Dim putlink As String = b1.GetLinkToForjQuery()
                    link = "<a href=" & Chr(34) & putlink & Chr(34) & " data-transition=" & Chr(34) & b1.jQEffect & Chr(34) & " >"
                    linkEnd = "</a>"
                End If
            End If


            ' The Left, Middle and Right ids match the CSS rules ExportCSSObject adds on mobile.
            fio.WriteString(link & "<div id='" & userid & "'>")
            fio.WriteString("   <div id='" & userid & "Left" & "'></div>")
            fio.WriteString("   <div id='" & userid & "Middle" & "'></div>")
            fio.WriteString("   <div id='" & userid & "Right" & "'></div>")
            fio.WriteString("</div>" & linkEnd)
        Else
            ' With a frame the Inner div sits between the frame start and end markup, matching the
            ' Inner CSS rule.
            If strFrameStart.Count > 0 Then
                fio.WriteString("<div id='" & userid & "'>")
                fio.WriteString("    " & strFrameStart)
                fio.WriteString("    <div id='" & userid & "Inner" & "'></div>")
                fio.WriteString("  " & strFrameEnd)
                fio.WriteString("</div>")
            Else
                fio.WriteString("<div id='" & userid & "'></div>")
            End If
        End If
        Return True
    End Function

    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        If (Context.CoreCtx.IsMobile) Then
            ' Mobile writes the base parameters as is; desktop wraps them in an LMDiv registration
            ' in the LMObjects array.
            fio.WriteString(strBaseParam)
        Else
            fio.WriteString("LMObjects[objindex++] = LMDiv(" & strBaseParam & ");")
        End If

        Return True
    End Function


    'Thumbnails and copy/paste methods
    Public Overrides Function GetPresetName() As String
        Return "Line"
    End Function

    Public Overrides Sub ReGenerate()
        ' Rebuilds m_bmpline at the object's current size in normal mode.
        Calcul(0, 0, m_objectwrp.w, m_objectwrp.h)
    End Sub

    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    Public Overrides Sub CopyFrom(ByVal obj As CLMManageObject)
        ' CType throws if the source is not an OBJLine; m_bmpline is copied as a reference, so
        ' both objects then share one bitmap.
        Dim objsrc As OBJLine = CType(obj, OBJLine)
        'Copy line parameters from source line
        m_Thickness = objsrc.m_Thickness
        m_ShadowColor = objsrc.m_ShadowColor
        m_GradientColor1 = objsrc.m_GradientColor1
        m_GradientColor2 = objsrc.m_GradientColor2
        m_LightAngle = objsrc.m_LightAngle
        m_Elevation = objsrc.m_Elevation
        m_ShadowBlur = objsrc.m_ShadowBlur
        m_DashStyle = objsrc.m_DashStyle
        m_DashCap = objsrc.m_DashCap
        m_StartCap = objsrc.m_StartCap
        m_EndCap = objsrc.m_EndCap
        m_bmpline = objsrc.m_bmpline
    End Sub

    Public Overrides Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        ' Movable, free to resize non-proportionally, and anchored on all four sides.
        bMove = True 'True -> if provide Get/SetAnchorPos
        bForceProportional = False
        bLeft = True : bTop = True : bRight = True : bBottom = True
    End Sub

    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        Dim tp As TabLine
        ' One TabLine is cached per dll name in the shared dictionary; the first call creates and
        ' initializes it, later calls rebind it to this object with Reset.
        If Not (CType(CLMManageObject.m_tabelems, Dictionary(Of String, Object)).ContainsKey(m_objectwrp.dllname)) Then
            tp = New TabLine(Me, m_objectwrp)
            tp.BackColor = Color.FromKnownColor(KnownColor.Control)
            tp.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            tp.Init()
            CType(CLMManageObject.m_tabelems, Dictionary(Of String, Object)).Add(m_objectwrp.dllname, tp)
        Else
            tp = CType(CType(CLMManageObject.m_tabelems, Dictionary(Of String, Object))(m_objectwrp.dllname), TabLine)
            tp.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(tp)
    End Sub
    Public Overrides Sub SetTabOptions(ByVal tab As Object)
        tab.Init(m_objectwrp, "Line")
        tab.Visible = True
    End Sub
    Public Overrides Sub SetTabActions(ByVal tab As Object)
        Dim dllevtlink() As String, dllevttext() As String
        m_objectwrp.GetEventsName(dllevtlink)
        m_objectwrp.GetEventsDescription(dllevttext)
        tab.Init(m_objectwrp, "", True, True, dllevtlink, dllevttext)
        tab.Visible = True
    End Sub
    Public Overrides Sub SetTabRollOver(ByVal tab As Object)
        tab.Init(m_objectwrp, "")
        tab.Visible = True
    End Sub
    Public Overrides Function GetTabLink(ByVal tab As Object) As Object ' a retourner TabElement
        Return tab
    End Function
    Public Overrides Sub GetDefaultWH(ByRef w As Int32, ByRef h As Int32)
        ' Desktop default is 300x18; mobile uses the kernel's full width with a 20 px height.
        If Not (Context.CoreCtx.IsMobile) Then
            w = 300
            h = 18
        Else
            Dim kw As Int32, kh As Int32
            m_kernel.GetWH(kw, kh)
            w = kw
            h = 20
        End If
    End Sub

    'Takes the shadow bitmap with its transparent channel correctly calculated (outside the shadow area = 0)
    Private Sub Blur(ByVal bitmapShadow As System.Drawing.Bitmap,
                 ByVal valblur As Int32, ByVal Ashadow As Byte,
                 ByVal Rshadow As Byte, ByVal Gshadow As Byte, ByVal Bshadow As Byte)

        ' The names are swapped relative to their use: h holds the bitmap width and w its height,
        ' so u walks rows and v walks columns.
        Dim i, j, value, u, v, w, h, N, espmax, esp, decal As Int32
        Dim p0, p1 As IntPtr

        Const MAXI As Int32 = 21 'Max value of valblur
        Dim transpar(MAXI, MAXI) As Byte

        Dim esph As Double

        h = bitmapShadow.Width
        w = bitmapShadow.Height

        Dim bds As System.Drawing.Rectangle = New Rectangle(0, 0, h, w)
        ' Direct pixel access; each pixel is 4 bytes and each row is Stride bytes apart.
        Dim bmData As System.Drawing.Imaging.BitmapData = bitmapShadow.LockBits(bds, System.Drawing.Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
        Dim ptrBmp As System.IntPtr = bmData.Scan0
        decal = bmData.Stride

        ' Forces an odd size within 2..21: 4 becomes 5, 0 becomes 1 then 2, 30 becomes 21; a size
        ' of 2 gives espmax 0, so no neighbors are touched.
        If (valblur Mod 2) = 0 Then valblur = valblur + 1
        If valblur < 2 Then valblur = 2
        If valblur > MAXI Then valblur = MAXI

        ' Builds a cone-shaped alpha table: with valblur 5, espmax = 2 and esph = 3, a neighbor 1
        ' px away gets Ashadow*2/3 and a corner at distance 2.83 gets about Ashadow*0.06.
        espmax = Int((valblur - 1) / 2)
        esph = espmax + 1
        For j = 0 To valblur - 1
            For i = 0 To valblur - 1
                Dim dd As Double = Math.Sqrt((j - espmax) * (j - espmax) + (i - espmax) * (i - espmax))
                Dim val2 As Int32
                If dd > esph Then
                    val2 = 0
                Else
                    val2 = Int(Ashadow * (1 - dd / esph) + 0.5)
                End If
                If val2 > 255 Then val2 = 255
                transpar(j, i) = val2
            Next
        Next
        ' The center keeps the full shadow alpha.
        transpar(espmax, espmax) = Ashadow

        ' N is the byte size of one 32bpp pixel.
        N = 4
        For u = 0 To w - 1
            Dim ptrtempcol As IntPtr = ptrBmp.ToInt64 + u * decal
            For v = 0 To h - 1
                p0 = ptrtempcol.ToInt64 + v * N
                value = Marshal.ReadByte(p0, 3)
                ' Only pixels whose alpha equals Ashadow, such as those covered by the shadow pen,
                ' act as sources; pixels at other alpha values never spread.
                If value = Ashadow Then
                    For i = -espmax To espmax
                        Dim vi As Int32 = u + i
                        If vi < 0 Then Continue For
                        If vi >= w Then Continue For
                        Dim ptrtempcol2 As IntPtr = ptrBmp.ToInt64 + vi * decal
                        For j = -espmax To espmax
                            If i = 0 And j = 0 Then Continue For
                            Dim uj As Int32 = v + j
                            If uj < 0 Then Continue For
                            If uj >= h Then Continue For
                            Try
                                p1 = ptrtempcol2.ToInt64 + uj * N
                                value = Marshal.ReadByte(p1, 3)
                                ' Neighbors already at full alpha or already at least as opaque as
                                ' the table value are left alone, so overlapping spreads keep the
                                ' maximum rather than accumulating.
                                If value = Ashadow Then Continue For
                                Dim val2 As Byte = transpar(i + espmax, j + espmax)
                                If value >= val2 Then Continue For

                                ' Format32bppArgb stores bytes as blue, green, red, alpha in
                                ' memory.
                                Marshal.WriteByte(p1, 0, Bshadow)
                                Marshal.WriteByte(p1, 1, Gshadow)
                                Marshal.WriteByte(p1, 2, Rshadow)
                                Marshal.WriteByte(p1, 3, val2)

                            Catch ex As Exception
                            End Try
                        Next
                    Next
                End If
            Next
        Next

        ' Must be called before the bitmap is drawn with GDI+ again.
        bitmapShadow.UnlockBits(bmData)

    End Sub


    ''' <summary>
    ''' Calcul only asks for style 0 or 1; the horizontal gradient runs from frx to frx + frw.
    ''' </summary>
    Private Function GetBrush(ByVal GradientStyle As Int32, ByVal col1 As Color, ByVal col2 As Color, ByVal frx As Int32, ByVal fry As Int32, ByVal frw As Int32, ByVal frh As Int32) As Brush
        GetBrush = Nothing
        Select Case GradientStyle
            Case 0 'SolidBrush
                GetBrush = New SolidBrush(col1)
            Case 1 'Horizontal
                Dim vgrad As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx + frw, fry), col1, col2)
                vgrad.GammaCorrection = True
                GetBrush = vgrad
            Case 2 'Vertical
                Dim vgrad As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx, fry + frh), col1, col2)
                vgrad.GammaCorrection = True
                GetBrush = vgrad
            Case 3 'ForwardDiagonal
                Dim vgrad As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(frx, fry), New Point(frx + frw, fry + frh), col1, col2)
                vgrad.GammaCorrection = True
                GetBrush = vgrad
            Case 4 'BackwardDiagonal
                Dim vgrad As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(New Point(frx, fry + frh), New Point(frx + frw, fry), col1, col2)
                vgrad.GammaCorrection = True
                GetBrush = vgrad
            Case 5 'Radial
                Dim gradb As PathGradientBrush
                Dim gpath As GraphicsPath = New GraphicsPath()
                ' Radius is half the box diagonal, so the ellipse bounding square covers the box.
                Dim r As Double = Math.Sqrt(((frw * frw) / 4.0) + ((frh * frh) / 4.0))
                gpath.AddEllipse(New Rectangle(frx, fry, Int(2 * r), Int(2 * r)))
                gradb = New PathGradientBrush(gpath)
                gradb.CenterColor = col1
                gradb.SurroundColors = New Color() {col2}
                Dim xf As PointF = gradb.CenterPoint
                xf.X = frx + r
                xf.Y = fry + r
                gradb.CenterPoint = xf
                xf.X = Int(frw / 2.0 - r)
                xf.Y = Int(frh / 2.0 - r)
                gradb.TranslateTransform(xf.X, xf.Y)
                GetBrush = gradb
        End Select
    End Function

    Private Function GetDashStyle(ByVal idx As Int32) As Drawing2D.DashStyle
        Select Case idx
            Case 0
                GetDashStyle = Drawing2D.DashStyle.Solid
            Case 1
                GetDashStyle = Drawing2D.DashStyle.Dash
            Case 2
                GetDashStyle = Drawing2D.DashStyle.Dot
            Case 3
                GetDashStyle = Drawing2D.DashStyle.DashDot
            Case 4
                GetDashStyle = Drawing2D.DashStyle.DashDotDot
            Case Else
                GetDashStyle = Drawing2D.DashStyle.Solid
        End Select
    End Function

    Private Function GetDashCap(ByVal idx As Int32) As Drawing2D.DashCap
        ' Values 3 and above return the enum's zero value, Flat.
        Select Case idx
            Case 0
                GetDashCap = Drawing2D.DashCap.Flat
            Case 1
                GetDashCap = Drawing2D.DashCap.Round
            Case 2
                GetDashCap = Drawing2D.DashCap.Triangle
            Case 3
                GetDashCap = Nothing
        End Select
    End Function

    Private Function GetLineCap(ByVal idx As Int32) As Drawing2D.LineCap
        Select Case idx
            Case 0
                GetLineCap = Drawing2D.LineCap.Flat
            Case 1
                GetLineCap = Drawing2D.LineCap.Square
            Case 2
                GetLineCap = Drawing2D.LineCap.Round
            Case 3
                GetLineCap = Drawing2D.LineCap.Triangle
            Case 4
                GetLineCap = Drawing2D.LineCap.NoAnchor
            Case 5
                GetLineCap = Drawing2D.LineCap.SquareAnchor
            Case 6
                GetLineCap = Drawing2D.LineCap.RoundAnchor
            Case 7
                GetLineCap = Drawing2D.LineCap.DiamondAnchor
            Case 8
                GetLineCap = Drawing2D.LineCap.ArrowAnchor
            Case Else
                GetLineCap = Drawing2D.LineCap.Flat
        End Select
    End Function

    Private Function GetRequiredExtent(ByVal xi As Int32, ByVal yi As Int32, ByVal wi As Int32, ByVal hi As Int32) As Drawing.Rectangle
        ' Same offset formula as Calcul; Int floors, so with defaults shadeX = shadeY = 4.
        Dim shadeX As Int32 = Int(-m_Elevation * Cos(m_LightAngle * 2 * 3.14159 / 360))
        Dim shadeY As Int32 = Int(m_Elevation * Sin(m_LightAngle * 2 * 3.14159 / 360))

        Dim hi0, xi0, yi0, wi0 As Int32

        If shadeX >= 0 Then
            ' The strip loses the shadow offset on the side the shadow falls toward, keeping the
            ' shadow inside the bitmap width.
            wi0 = wi - shadeX
            xi0 = xi
        Else
            wi0 = wi + shadeX
            xi0 = xi - shadeX
        End If

        If shadeY >= 0 Then
            ' Height covers two thicknesses, the vertical offset, the blur and 2 px slack:
            ' defaults give 2*2 + 4 + 5 + 2 = 15.
            hi0 = 2 * m_Thickness + shadeY + m_ShadowBlur + 2
            yi0 = yi
        Else
            hi0 = 2 * m_Thickness - shadeY + m_ShadowBlur + 2
            ' With an upward shadow the line origin moves down so the shadow stays in the bitmap.
            yi0 = yi - shadeY + m_ShadowBlur + 2
        End If
        'Plan de dessin
        xi0 = xi0 + m_Thickness
        ' Insets leave room for the caps; for a 300 px box with defaults the result is (2, 1, 289,
        ' 15).
        yi0 = yi0 + Int(m_Thickness / 2.0)
        wi0 = Int(wi0 - 2 * m_Thickness - (m_ShadowBlur / 2.0 + 0.5))
        GetRequiredExtent = New Rectangle(xi0, yi0, wi0, hi0)
    End Function

    Public Overloads Sub Calcul(ByVal xi As Int32, ByVal yi As Int32, ByVal wi As Int32, ByVal hi As Int32, Optional ByVal createParts As Boolean = False)
        ' Normal mode always discards the old image before rebuilding; createParts leaves it for
        ' the editor.
        If (Not (m_bmpline Is Nothing) And Not createParts) Then m_bmpline = Nothing

        'Lighting effect
        Dim shadeX As Int32 = Int(-m_Elevation * Cos(m_LightAngle * 2 * 3.14159 / 360))
        ' Angle converted to radians; x is negated so 135 degrees places the shadow right and
        ' down.
        Dim shadeY As Int32 = Int(m_Elevation * Sin(m_LightAngle * 2 * 3.14159 / 360))

        Dim reqExtent As Rectangle = GetRequiredExtent(xi, yi, wi, hi)
        Dim frx As Int32 = reqExtent.X, fry As Int32 = reqExtent.Y, frw As Int32 = reqExtent.Width, frh As Int32 = reqExtent.Height

        ' Bitmap is wi wide but only frh high; hi does not affect its height, and Draw centers it
        ' vertically.
        Dim bitmapLine As Bitmap = New Bitmap(wi, frh, Imaging.PixelFormat.Format32bppArgb)
        Dim graphics2 As Graphics = Graphics.FromImage(bitmapLine)

        Dim alpha0 As Double, alpha0i As Int32, r0 As Int32, g0 As Int32, b0 As Int32
        m_kernel.FindColorInPalette(m_ShadowColor, alpha0, r0, g0, b0, alpha0i, -1)

        ' Palette alpha is scaled by 255, so it is treated as a 0-1 fraction.
        Dim alpha As Int32 = CInt(alpha0 * 255)
        Dim fillcolorshadow As Color = Color.FromArgb(alpha, r0, g0, b0)
        Dim fillbrushshadow As New SolidBrush(fillcolorshadow)

        'Shadow
        Dim bitmapShadow As Bitmap = New Bitmap(wi, frh, Imaging.PixelFormat.Format32bppArgb)
        Dim graphics3 As Graphics = Graphics.FromImage(bitmapShadow)

        Dim penShadow As Pen = New Pen(fillcolorshadow, m_Thickness)
        penShadow.DashStyle = GetDashStyle(m_DashStyle)
        penShadow.DashCap = GetDashCap(m_DashCap)
        penShadow.StartCap = GetLineCap(m_StartCap)
        penShadow.EndCap = GetLineCap(m_EndCap)

        ' Shadow line is drawn at the line position plus the offset: with defaults from (6, 6) to
        ' (295, 6).
        graphics3.DrawLine(penShadow, Int(frx + shadeX), CInt(Int(fry + m_Thickness / 2.0 + shadeY)),
                           Int(frx + frw + shadeX), CInt(Int(fry + m_Thickness / 2.0 + shadeY)))

        ' Redrawing the line path with a transparent pen in SourceCopy mode clears the shadow
        ' under the line, so a translucent line does not show shadow through it.
        penShadow.Color = Color.FromArgb(0, 0, 0, 0)
        graphics3.CompositingMode = Drawing2D.CompositingMode.SourceCopy
        graphics3.DrawLine(penShadow, Int(frx), CInt(Int(fry + m_Thickness / 2.0)),
                           Int(frx + frw), CInt(Int(fry + m_Thickness / 2.0)))
        graphics3.CompositingMode = Drawing2D.CompositingMode.SourceOver

        ' Blur runs after the erase so the erased pixels become non-source neighbors that may be
        ' partly refilled by the falloff.
        Blur(bitmapShadow, m_ShadowBlur, fillcolorshadow.A, fillcolorshadow.R, fillcolorshadow.G, fillcolorshadow.B)

        graphics2.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The blurred shadow is the bottom layer; the line is drawn over it.
        graphics2.DrawImage(bitmapShadow, 0, 0)


        'Creates the line itself
        Dim lgradreq As Int32

        Dim alpha1 As Double, alpha1i As Int32, r1 As Int32, g1 As Int32, b1 As Int32

        m_kernel.FindColorInPalette(m_GradientColor1, alpha1, r1, g1, b1, alpha1i, -1)

        Dim alpha1Col As Int32 = CInt(alpha1 * 255)

        Dim colGrad1 As Color = Color.FromArgb(alpha1Col, r1, g1, b1)

        Dim alpha2 As Double, alpha2i As Int32, r2 As Int32, g2 As Int32, b2 As Int32
        m_kernel.FindColorInPalette(m_GradientColor2, alpha2, r2, g2, b2, alpha2i, -1)
        Dim alpha2Col As Int32 = CInt(alpha2 * 255)

        Dim colGrad2 As Color = Color.FromArgb(alpha2Col, r2, g2, b2)

        ' The string names are compared, not the resolved colors.
        If (m_GradientColor1 = m_GradientColor2) Then
            lgradreq = 0
        Else
            lgradreq = 1
        End If

        Dim brushgrad As Brush
        ' The brush area extends one thickness beyond each end so round or anchor caps still fall
        ' inside the gradient.
        brushgrad = GetBrush(lgradreq, colGrad1, colGrad2, CInt(frx - m_Thickness), CInt(fry + m_Thickness / 2.0), CInt(frw + 2 * m_Thickness), frh)

        ' The color given here is replaced when the brush is assigned below; the pen keeps its
        ' width, dashes and caps.
        Dim penline As Pen = New Pen(colGrad1, m_Thickness)
        penline.DashStyle = GetDashStyle(m_DashStyle)
        penline.DashCap = GetDashCap(m_DashCap)
        penline.StartCap = GetLineCap(m_StartCap)
        penline.EndCap = GetLineCap(m_EndCap)
        penline.Brush = brushgrad
        ' Line is centered half a thickness below fry, at y = 2 with defaults.
        graphics2.DrawLine(penline, Int(frx), CInt(Int(fry + m_Thickness / 2.0)), Int(frx + frw), CInt(Int(fry + m_Thickness / 2.0)))

        If createParts Then
            m_bmplineFull = bitmapLine

            If (Context.CoreCtx.IsMobile) Then
                m_frx = frx
                m_frw = frw
                ' Middle slice covers the stretchable span of the line itself, from frx for frw
                ' pixels, at full strip height.
                Dim reqbounds = New Rectangle(m_frx, 0, m_frw, frh)
                Dim targetBmp As Bitmap = New Bitmap(reqbounds.Width, reqbounds.Height)
                Using targetGraphics As Graphics = Graphics.FromImage(targetBmp)
                    targetGraphics.DrawImage(bitmapLine, New Rectangle(0, 0, reqbounds.Width, reqbounds.Height),
                                             reqbounds,
                                             GraphicsUnit.Pixel)
                    m_bmplineMiddle = targetBmp

                End Using

                ' Left slice is everything before frx, holding the start cap and any leftward
                ' shadow.
                reqbounds = New Rectangle(0, 0, m_frx, frh)
                targetBmp = New Bitmap(reqbounds.Width, reqbounds.Height)
                Using targetGraphics As Graphics = Graphics.FromImage(targetBmp)
                    targetGraphics.DrawImage(bitmapLine, New Rectangle(0, 0, reqbounds.Width, reqbounds.Height),
                                             reqbounds,
                                             GraphicsUnit.Pixel)
                    m_bmplineLeft = targetBmp

                End Using

                ' Right slice is the remainder after frx + frw: 9 px in the 640 px example,
                ' holding the end cap and shadow tail.
                reqbounds = New Rectangle(m_frx + m_frw, 0, wi - (m_frx + m_frw), frh)
                targetBmp = New Bitmap(reqbounds.Width, reqbounds.Height)
                Using targetGraphics As Graphics = Graphics.FromImage(targetBmp)
                    targetGraphics.DrawImage(bitmapLine, New Rectangle(0, 0, reqbounds.Width, reqbounds.Height),
                                             reqbounds,
                                             GraphicsUnit.Pixel)
                    m_bmplineRight = targetBmp

                End Using
            End If
        Else
            ' Only the normal mode updates the image painted by Draw.
            m_bmpline = bitmapLine
        End If
    End Sub


    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True, False, True, True)
        tab.Visible = True
    End Sub
End Class
