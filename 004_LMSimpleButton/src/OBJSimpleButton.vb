' Implements a page-editor button element that renders as an HTML button holding a text block and
' either a font icon or an image, with colours given as palette names. Init sets the wrapper
' defaults and fills the size lookup tables that GetDefaultWH, setButtonSize and BuildCSSString
' later index, so it must run before them. Load and Save round-trip the settings through the JSON
' object kept in m_content, and ApplyPropertyBagToObject overlays values from a property bag. At
' export, BuildHTMLString writes the markup and BuildCSSString joins font rules with background
' gradient, icon colour, border and focus rules, each resolving palette names through the kernel.
Imports KernFileIO
Imports KernelManageObject
Imports LMWebCreatorCommon
Imports LanneTec

Public Class OBJSimpleButton
    Inherits LanneTec.CLMManageObjectSnap

#Region "PRIVATE_MEMBERS"
    ''' <summary>
    ''' Resource set that supplies the editor thumbnail and the short name shown by GetPresetName
    ''' and SetTabOptions.
    ''' </summary>
    Private m_ResMan As New Resources.ResourceManager("LMSimpleButton.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' Property object built in Init around the wrapper and this instance; GetPropertyClass hands
    ''' it out.
    ''' </summary>
    Public m_netcomclass As SimpleButtonPropertyClass
    Dim m_vbh As New LanneTec.VBHelpers()

    ''' <summary>
    ''' Pixel widths per preset size; filled only in Init, so any lookup before Init finds no key.
    ''' </summary>
    Dim buttonWidths As Dictionary(Of ButtonSize, Integer) = New Dictionary(Of ButtonSize, Integer)
    ''' <summary>
    ''' Pixel heights per preset size, paired with buttonWidths; for example NORMAL gives 150 by 86.
    ''' </summary>
    Dim buttonHeights As Dictionary(Of ButtonSize, Integer) = New Dictionary(Of ButtonSize, Integer)
    ''' <summary>
    ''' Maximum image edge per icon size, used as both max-width and max-height in the image CSS
    ''' rule.
    ''' </summary>
    Dim iconImgWidths As Dictionary(Of IconSize, Integer) = New Dictionary(Of IconSize, Integer)
#End Region

#Region "PROPERTY_MEMBERS"
    Enum TextPosition
        TOP
        BOTTOM
        NONE
    End Enum

    Enum IconType
        ICON
        IMAGE
        NONE
    End Enum

    ''' <summary>
    ''' IconSize and ButtonSize share the numbers 1 to 5 for the same names, which lets
    ''' setButtonSize turn a button size into an icon size by a plain cast.
    ''' </summary>
    Enum IconSize
        VERY_SMALL = 1
        SMALL
        NORMAL
        BIG
        VERY_BIG
    End Enum

    Enum ButtonSize
        ''' <summary>
        ''' CUSTOM (0) means the size is set by hand: setButtonSize leaves the box alone,
        ''' GetDefaultWH falls back to NORMAL and the anchor options are switched on.
        ''' </summary>
        CUSTOM = 0
        VERY_SMALL = 1
        SMALL
        NORMAL
        BIG
        VERY_BIG
    End Enum

    ''' <summary>
    ''' Colour fields hold palette entry names, not colour values; each is resolved through
    ''' FindColorInPalette when CSS is built.
    ''' </summary>
    Public m_Color As String = "GlobalColor2"
    Public m_BorderColor As String = "GlobalRollover"
    ''' <summary>
    ''' Kept as text and written straight before "px" in the border rule.
    ''' </summary>
    Public m_BorderThickness As String = "1"
    Public m_textFont As LMUtilRes11.CLogFont = New LMUtilRes11.CLogFont("Arial", -11, 400)
    Public m_iconColor As String = "GlobalRollover"
    Public m_iconClassName As String = "fa-user"
    Public m_textPos As TextPosition = TextPosition.BOTTOM
    Public m_iconType As IconType = IconType.ICON
    Public m_iconImgSrc As String = ""
    ''' <summary>
    ''' Stored as a number so it can go straight into the icon class; NORMAL (3) gives "fa-3x" in
    ''' the HTML and a 48px limit for images.
    ''' </summary>
    Public m_iconSize As Integer = IconSize.NORMAL
    Public m_buttonSize As Integer = ButtonSize.NORMAL
    Public m_text As String = ""
    Public m_borderRadius As Integer = 0
    ''' <summary>
    ''' JSON object that Save fills and serialises and Load replaces with the parsed file content.
    ''' </summary>
    Dim m_content As LitJson.JsonData
#End Region

    Public Overrides Sub Init(ByVal objet As Object)
        MyBase.Init(objet)

        ' The property object needs m_objectwrp, which MyBase.Init has just set, so this line must
        ' follow the base call.
        m_netcomclass = New SimpleButtonPropertyClass(m_objectwrp, Me)

        m_objectwrp.floating = 0
        m_objectwrp.display = 1
        m_objectwrp.autoheight = False
        m_objectwrp.min_height = 480
        m_objectwrp.IsDockInParentAllowed = 0
        m_objectwrp.HasAutoHeight = 0
        ' The thumbnail resource uses magenta as its background, which MakeTransparent removes.
        m_bitmapThumbnail = m_ResMan.GetObject("ImageThumbnail")
        m_bitmapThumbnail.MakeTransparent(Color.Magenta)

        Me.SupportsApparition = True

        m_content = New LitJson.JsonData()

        '' Initialize amount of pixels for each icon and button size
        buttonWidths.Add(ButtonSize.VERY_SMALL, 77)
        ' Button and icon tables use the same five steps, so a preset button size always has a
        ' matching icon size.
        buttonWidths.Add(ButtonSize.SMALL, 105)
        buttonWidths.Add(ButtonSize.NORMAL, 150)
        buttonWidths.Add(ButtonSize.BIG, 245)
        buttonWidths.Add(ButtonSize.VERY_BIG, 385)

        buttonHeights.Add(ButtonSize.VERY_SMALL, 44)
        buttonHeights.Add(ButtonSize.SMALL, 60)
        buttonHeights.Add(ButtonSize.NORMAL, 86)
        buttonHeights.Add(ButtonSize.BIG, 140)
        buttonHeights.Add(ButtonSize.VERY_BIG, 220)

        iconImgWidths.Add(IconSize.VERY_SMALL, 16)
        iconImgWidths.Add(IconSize.SMALL, 32)
        iconImgWidths.Add(IconSize.NORMAL, 48)
        iconImgWidths.Add(IconSize.BIG, 64)
        iconImgWidths.Add(IconSize.VERY_BIG, 80)

        Try
            Dim initial_opach As Double
            Dim initial_r As Integer
            Dim initial_g As Integer
            Dim initial_b As Integer
            Dim initial_lum As Integer
            ' Looks up the background colour so the default text colour can be chosen for
            ' contrast.
            m_kernel.FindColorInPalette(Me.m_Color, initial_opach, initial_r, initial_g, initial_b, initial_lum, -1)

            ' Black text when at least two channels are above 127, otherwise white; for example
            ' r=200, g=200, b=50 gives black, while r=200, g=40, b=40 gives white.
            If (initial_r > 127 And initial_g > 127) Or (initial_g > 127 And initial_b > 127) Or (initial_b > 127 And initial_r > 127) Then
                Me.m_textFont.col = Color.FromArgb(255, 0, 0, 0)
            Else
                Me.m_textFont.col = Color.FromArgb(255, 255, 255, 255)
            End If

            ' Any failure in these palette lookups is swallowed, leaving the font colour from its
            ' constructor.
            m_kernel.FindColorInPalette(Me.m_BorderColor, initial_opach, initial_r, initial_g, initial_b, initial_lum, -1)
        Catch ex As Exception

        End Try

    End Sub

    Protected Overrides Function BuildHTMLString(Optional ByVal rgbString As String = "") As String
        Dim buttonClass As String = "btn btn-default"
        Dim textDiv As String = "<div>" & m_text & "</div>"
        Dim iconDiv As String = "<div>"
        ' An IMAGE type with no source, or type NONE, leaves the icon div empty.
        If (m_iconType = IconType.IMAGE AndAlso Not m_iconImgSrc = "") Then
            ' Passing rgbString = "" as the isWeb flag means only the empty case copies or maps
            ' the image into the site; backslashes become slashes for use in a URL.
            Dim strImgBaliseSource As String = GetImageFilenameForHTML(rgbString = "").Replace("\", "/")
            If rgbString = " " Then
                strImgBaliseSource = "file:///" & strImgBaliseSource
            End If

            ' The img class carries the icon size number, e.g. size 2 gives "img-size-fa-2x".
            iconDiv &= "<img class='img-size-fa-" & m_iconSize & "x' src='" & strImgBaliseSource & "'>"

        ElseIf (m_iconType = IconType.ICON) Then
            iconDiv &= "<i class='fa " & m_iconClassName & " fa-" & m_iconSize & "x'></i>"
        End If

        iconDiv &= "</div>"

        ' The button id is the object name, which every CSS selector built below targets.
        Dim shtml As String = "<button id='" & Me.ObjectName & "' type='button' class='" & buttonClass & "'>"
        ' A border with zero or negative opacity is made transparent in the conditional style
        ' block below.
        Dim strbordertransparentie As String = If(isBorderTransparent(), "border-color:transparent;", "")

        ' The conditional comment adds a style block only for browsers below IE 9, clearing the
        ' background there.
        shtml &= "<!--[if lt IE 9]><style type='text/css'>#" & Me.ObjectName & " { background:transparent;" + strbordertransparentie + "}</style><![endif]-->"

        ' Text goes above the icon for TOP, below it for BOTTOM, and is left out for NONE.
        If m_textPos = TextPosition.TOP Then
            shtml &= textDiv
        End If

        shtml &= iconDiv

        If m_textPos = TextPosition.BOTTOM Then
            shtml &= textDiv
        End If

        shtml &= "</button>"

        If rgbString <> "" Then
            ' When a style string is given, an opening div carrying it is placed before the button
            ' markup.
            shtml = "<div style='" & rgbString & ";'>" & shtml
        End If

        Return shtml
    End Function

    ''' <summary>
    ''' Reads one JSON string and restores each field from it; any exception, such as a missing
    ''' required key or an unknown enum name, returns False with the fields set so far already
    ''' changed.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Try
            Dim content As String = ""
            fio.LoadStringW(content)
            m_content = LitJson.JsonMapper.ToObject(content)

            m_text = m_content.Item("m_text")

            m_textFont.fontcolorStr = m_content.Item("m_textFont.fontcolorStr")

            m_Color = m_content.Item("m_Color")
            ' Enum fields are saved by name, so Enum.Parse turns "NORMAL" back into
            ' ButtonSize.NORMAL (3).
            m_buttonSize = [Enum].Parse(GetType(ButtonSize), m_content.Item("m_buttonSize"))
            m_iconColor = m_content.Item("m_iconColor")
            m_iconClassName = m_content.Item("m_iconClassName")
            m_textPos = [Enum].Parse(GetType(TextPosition), m_content.Item("m_textPos"))
            m_iconType = [Enum].Parse(GetType(IconType), m_content.Item("m_iconType"))
            m_iconImgSrc = m_content.Item("m_iconImgSrc")
            ' Save writes "NULL" for an empty image path; this maps it back to "" and otherwise
            ' makes the stored relative path absolute before checking the file.
            If (m_iconImgSrc = "NULL") Then
                m_iconImgSrc = ""
            Else
                m_iconImgSrc = m_kernel.FileToAbsolutePath(m_iconImgSrc)
                m_kernel.CheckFile(m_iconImgSrc, -1, 0, m_kernel.GetCurrentPageFilename, Me.ObjectName, "IMAGE:Load - filename not found")
            End If
            ' Saved as text; the assignment converts it back to an integer.
            m_iconSize = m_content.Item("m_iconSize").ToString()

            ' These three keys are optional: content without them keeps the field defaults instead
            ' of failing the load.
            If m_content.ContainsKey("m_BorderColor") Then
                m_BorderColor = m_content.Item("m_BorderColor")
            End If
            If m_content.ContainsKey("m_BorderThickness") Then
                m_BorderThickness = m_content.Item("m_BorderThickness")
            End If
            If m_content.ContainsKey("m_borderRadius") Then
                m_borderRadius = m_content.Item("m_borderRadius")
            End If
        Catch
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Writes into the same m_content object, so keys it does not set, such as ones read by Load,
    ''' stay in the saved JSON.
    ''' </summary>
    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        m_content.Item("m_text") = m_text

        m_content.Item("m_textFont.fontcolorStr") = m_textFont.fontcolorStr

        ' A Nothing colour name is written as the string "NULL" so every key is always present.
        If m_Color Is Nothing Then
            m_content.Item("m_Color") = "NULL"
        Else
            m_content.Item("m_Color") = m_Color
        End If
        ' m_buttonSize is an Integer, so this stores the number, e.g. "3"; Enum.Parse in Load
        ' accepts numeric text as well as names.
        m_content.Item("m_buttonSize") = m_buttonSize.ToString()

        If Me.m_iconColor Is Nothing Then
            m_content.Item("m_iconColor") = "NULL"
        Else
            m_content.Item("m_iconColor") = m_iconColor
        End If

        If Me.m_BorderColor Is Nothing Then
            m_content.Item("m_BorderColor") = "NULL"
        Else
            m_content.Item("m_BorderColor") = m_BorderColor
        End If
        m_content.Item("m_BorderThickness") = m_BorderThickness

        m_content.Item("m_iconClassName") = m_iconClassName
        m_content.Item("m_textPos") = m_textPos.ToString()
        m_content.Item("m_iconType") = m_iconType.ToString()
        m_content.Item("m_iconImgSrc") = Me.m_iconImgSrc
        ' The image path is saved relative to the project, or "NULL" when empty, which Load
        ' reverses.
        If m_iconImgSrc = "" Then
            m_content.Item("m_iconImgSrc") = "NULL"
        Else
            m_content.Item("m_iconImgSrc") = m_kernel.FileToRelatifPath(m_iconImgSrc)
        End If
        m_content.Item("m_iconSize") = m_iconSize.ToString()
        m_content.Item("m_borderRadius") = m_borderRadius

        Dim content As String = LitJson.JsonMapper.ToJson(m_content)
        fio.WriteString(content)
        Return True
    End Function

#Region "EXPORT_LAYOUT_CSS"

    ''' <summary>
    ''' Builds two CSS rules, the normal state and the :hover state, each with a top-to-bottom
    ''' gradient plus older-browser filter fallbacks.
    ''' </summary>
    Private Function getCSSBgColor() As String
        Dim result As String = ""

        '''''''''''' Define the gradient colors

        Dim bgOpacity As Double
        Dim bgRed As Integer
        Dim bgGreen As Integer
        Dim bgBlue As Integer
        Dim bglum As Integer

        m_kernel.FindColorInPalette(Me.m_Color, bgOpacity, bgRed, bgGreen, bgBlue, bglum, -1)
        Dim bgDefaultColor As System.Drawing.Color = System.Drawing.Color.FromArgb(bgRed, bgGreen, bgBlue)
        ' Luminance is shifted 10 points each way and clamped to 0..100; for example lum 95 gives
        ' 100 for the lighter stop and 85 for the darker one.
        Dim bgDefaultLumUp As Integer = Math.Min(bglum + 10, 100)
        Dim bgDefaultLumDown As Integer = Math.Max(bglum - 10, 0)
        ' Hue is scaled from degrees to 0..1 and the luminance to 0..1 before calling HSL.ToRGB,
        ' keeping the original saturation.
        Dim bgDefaultColorLighter As Drawing.Color = HSL.ToRGB(bgDefaultColor.GetHue / 360, bgDefaultColor.GetSaturation, bgDefaultLumUp / 100)
        Dim bgDefaultColorDarker As Drawing.Color = HSL.ToRGB(bgDefaultColor.GetHue / 360, bgDefaultColor.GetSaturation, bgDefaultLumDown / 100)
        ' Alpha is opacity times 255 rounded by Convert.ToInt32, so opacity 0.5 gives 128 (hex 80)
        ' in the filter colour.
        Dim bgDefaultColorLighterOpacity As Drawing.Color = Drawing.Color.FromArgb(Convert.ToInt32(bgOpacity * 255), bgDefaultColorLighter.R, bgDefaultColorLighter.G, bgDefaultColorLighter.B)
        Dim bgDefaultColorDarkerOpacity As Drawing.Color = Drawing.Color.FromArgb(Convert.ToInt32(bgOpacity * 255), bgDefaultColorDarker.R, bgDefaultColorDarker.G, bgDefaultColorDarker.B)
        ' The filter syntax wants #AARRGGBB, alpha first, which is why the format puts A before R,
        ' G and B.
        Dim bgDefaultRgba As String = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", bgDefaultColorLighterOpacity.A, bgDefaultColorLighterOpacity.R, bgDefaultColorLighterOpacity.G, bgDefaultColorLighterOpacity.B)
        Dim bgDefaultRgba2 As String = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", bgDefaultColorDarkerOpacity.A, bgDefaultColorDarkerOpacity.R, bgDefaultColorDarkerOpacity.G, bgDefaultColorDarkerOpacity.B)
        ' N3 with the invariant culture always prints a dot and three decimals, e.g. 0.5 becomes
        ' "0.500", whatever the machine locale.
        Dim bgDefaultCssColor As String = "rgba(" & bgRed & ", " & bgGreen & ", " & bgBlue & ", " & bgOpacity.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        Dim bgDefaultCssColorLighter As String = "rgba(" & bgDefaultColorLighter.R & ", " & bgDefaultColorLighter.G & ", " & bgDefaultColorLighter.B & ", " & bgOpacity.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        Dim bgDefaultCssColorDarker As String = "rgba(" & bgDefaultColorDarker.R & ", " & bgDefaultColorDarker.G & ", " & bgDefaultColorDarker.B & ", " & bgOpacity.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        result &= "background-color: " & bgDefaultCssColor & "; background-image: none; " &
                "filter:progid:DXImageTransform.Microsoft.gradient(startColorstr='" & bgDefaultRgba & "',endColorstr='" & bgDefaultRgba2 & "', GradientType=0); -ms-filter:progid:DXImageTransform.Microsoft.gradient(startColorstr='" & bgDefaultRgba & "',endColorstr='" & bgDefaultRgba2 & "', GradientType=0);"
        Dim bgGradient As String = "background-image: -ms-linear-gradient(top, " & bgDefaultCssColorLighter & " 0%, " & bgDefaultCssColorDarker & " 100%);" & "background-image: -moz-linear-gradient(top, " & bgDefaultCssColorLighter & " 0%, " & bgDefaultCssColorDarker & " 100%);" & "background-image: -o-linear-gradient(top, " & bgDefaultCssColorLighter & " 0%, " & bgDefaultCssColorDarker & " 100%);" & "background-image: -webkit-gradient(linear, left top, left bottom, color-stop(0, " & bgDefaultCssColorLighter & "), color-stop(1, " & bgDefaultCssColorDarker & "));" & "background-image: -webkit-linear-gradient(top, " & bgDefaultCssColorLighter & " 0%, " & bgDefaultCssColorDarker & " 100%);" & "background-image: linear-gradient(to bottom, " & bgDefaultCssColorLighter & " 0%, " & bgDefaultCssColorDarker & " 100%);"
        result &= bgGradient

        Dim hoverColorName As String = "GlobalRollover"
        Dim hoverOpacity As Double
        Dim hoverR As Integer
        Dim hoverG As Integer
        Dim hoverB As Integer
        Dim hoverLum As Integer

        ' The rollover palette colour supplies only hoverR/G/B for the flat hover background; its
        ' opacity and luminance are replaced by the background's on the next lines.
        m_kernel.FindColorInPalette(hoverColorName, hoverOpacity, hoverR, hoverG, hoverB, hoverLum, -1)

        hoverOpacity = bgOpacity
        hoverLum = bglum

        ' The hover gradient starts from the background colour at 75% per channel; for example red
        ' 200 becomes 150.
        Dim hoverColor As System.Drawing.Color = Drawing.Color.FromArgb(Convert.ToInt32(bgRed * 0.75), Convert.ToInt32(bgGreen * 0.75), Convert.ToInt32(bgBlue * 0.75))
        Dim hoverLumUp As Integer = Math.Min(hoverLum + 10, 100)
        Dim hoverLumDown As Integer = Math.Max(hoverLum - 10, 0)
        Dim hoverColorLighter As Drawing.Color = HSL.ToRGB(hoverColor.GetHue / 360, hoverColor.GetSaturation, hoverLumUp / 100)
        Dim hoverColorDarker As Drawing.Color = HSL.ToRGB(hoverColor.GetHue / 360, hoverColor.GetSaturation, hoverLumDown / 100)
        ' The hover filter strings are rebuilt from the background's lighter and darker colours,
        ' with the background opacity.
        bgDefaultColorLighterOpacity = Drawing.Color.FromArgb(Convert.ToInt32(hoverOpacity * 255), bgDefaultColorLighter.R, bgDefaultColorLighter.G, bgDefaultColorLighter.B)
        bgDefaultColorDarkerOpacity = Drawing.Color.FromArgb(Convert.ToInt32(hoverOpacity * 255), bgDefaultColorDarker.R, bgDefaultColorDarker.G, bgDefaultColorDarker.B)
        bgDefaultRgba = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", bgDefaultColorLighterOpacity.A, bgDefaultColorLighterOpacity.R, bgDefaultColorLighterOpacity.G, bgDefaultColorLighterOpacity.B)
        bgDefaultRgba2 = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", bgDefaultColorDarkerOpacity.A, bgDefaultColorDarkerOpacity.R, bgDefaultColorDarkerOpacity.G, bgDefaultColorDarkerOpacity.B)
        Dim hoverCssColor As String = "rgba(" & hoverR & ", " & hoverG & ", " & hoverB & ", " & hoverOpacity.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"

        Dim hoverCssColorLighter As String = "rgba(" & hoverColorLighter.R & ", " & hoverColorLighter.G & ", " & hoverColorLighter.B & ", " & hoverOpacity.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        Dim hoverCssColorDarker As String = "rgba(" & hoverColorDarker.R & ", " & hoverColorDarker.G & ", " & hoverColorDarker.B & ", " & hoverOpacity.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"

        Dim hoverCss As String = "background-color: " & hoverCssColor & ";background-image: -ms-linear-gradient(top, " & hoverCssColorLighter & " 0%, " & hoverCssColorDarker & " 100%);" & "background-image: -moz-linear-gradient(top, " & hoverCssColorLighter & " 0%, " & hoverCssColorDarker & " 100%);" & "background-image: -o-linear-gradient(top, " & hoverCssColorLighter & " 0%, " & hoverCssColorDarker & " 100%);" & "background-image: -webkit-gradient(linear, left top, left bottom, color-stop(0, " & hoverCssColorLighter & "), color-stop(1, " & hoverCssColorDarker & "));" & "background-image: -webkit-linear-gradient(top, " & hoverCssColorLighter & " 0%, " & hoverCssColorDarker & " 100%);" & "background-image: linear-gradient(to bottom, " & hoverCssColorLighter & " 0%, " & hoverCssColorDarker & " 100%);background-image: none; " &
                            "filter:progid:DXImageTransform.Microsoft.gradient(startColorstr=" & bgDefaultRgba & ",endColorstr=" & bgDefaultRgba2 & ", GradientType=0); -ms-filter:progid:DXImageTransform.Microsoft.gradient(startColorstr=" & bgDefaultRgba & ",endColorstr=" & bgDefaultRgba2 & ", GradientType=0);"
        ' Both rules use the object name as id selector and end with CRLF so they can be appended
        ' to the stylesheet text.
        Return "#" & Me.ObjectName & "{" & result & "}" & vbCrLf & "#" & Me.ObjectName & ":hover{" & hoverCss & "}" & vbCrLf
    End Function

    ''' <summary>
    ''' Colours the font icon inside the button and sets its opacity both as a CSS value and as an
    ''' alpha filter percentage.
    ''' </summary>
    Private Function getCSSIconBgColor() As String
        Dim result As String = ""

        Dim r1 As Integer
        Dim g1 As Integer
        Dim b1 As Integer
        Dim opacity1 As Double
        Dim lum1 As Integer
        m_kernel.FindColorInPalette(Me.m_iconColor, opacity1, r1, g1, b1, lum1, -1)
        Dim rgba1 As System.Drawing.Color = System.Drawing.Color.FromArgb(r1, g1, b1)

        Dim couleur1 As String = rgba1.R & ", " & rgba1.G & ", " & rgba1.B
        ' CStr follows the current culture, so the comma is swapped for a dot; 0.75 may come out
        ' as "0,75" and becomes "0.75", with "75" for the filter.
        Dim opacity2 As String = CStr(opacity1).Replace(",", ".")
        Dim opacity3 As String = CStr(opacity1 * 100).Replace(",", ".")

        result = "#" & Me.ObjectName & " i.fa{color: rgb(" & couleur1 & "); opacity: " & opacity2 & "; filter: alpha(opacity=" & opacity3 & ")}"

        Return result
    End Function

    ''' <summary>
    ''' Builds the border rule: solid style in the palette border colour with its opacity, the set
    ''' thickness and corner radius, and the background clipped to the padding box.
    ''' </summary>
    Private Function getCSSBorder() As String
        Dim result As String = ""

        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        Dim opacity As Double
        Dim lum As Integer    'non utilise
        m_kernel.FindColorInPalette(Me.m_BorderColor, opacity, r, g, b, lum, -1)
        Dim rgba1 As System.Drawing.Color = System.Drawing.Color.FromArgb(r, g, b)

        result &= "#" & Me.ObjectName & " { border-style: solid; "
        result &= "border-color: rgba(" & rgba1.R & ", " & rgba1.G & ", " & rgba1.B & ", " & CStr(opacity).Replace(",", ".") & ");"
        result &= " -webkit-background-clip: padding; background-clip: padding-box;"

        result &= " border-width: " & Me.m_BorderThickness & "px;"
        result &= "border-radius: " & m_borderRadius & "px;"

        result &= "} "
        Return result
    End Function

    ''' <summary>
    ''' True when the border colour's palette opacity is zero or below; BuildHTMLString uses it to
    ''' pick a transparent border for old browsers.
    ''' </summary>
    Private Function isBorderTransparent() As Boolean
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        Dim opacity As Double
        Dim lum As Integer    'non utilise
        m_kernel.FindColorInPalette(Me.m_BorderColor, opacity, r, g, b, lum, -1)
        Dim rgba1 As System.Drawing.Color = System.Drawing.Color.FromArgb(r, g, b)
        Return opacity <= 0
    End Function

    ''' <summary>
    ''' Writes the whole rule set at once; the position, size, visibility and z-index arguments are
    ''' not used here.
    ''' </summary>
    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
        fio.WriteString(BuildCSSString(strCSSObj))
        Return True
    End Function

    ''' <summary>
    ''' With no selector text given, starts from an empty rule for the object id, which
    ''' updateStrCSSObj then receives with the font style map.
    ''' </summary>
    Protected Overrides Function BuildCSSString(Optional strCSSObj As String = "") As String
        If strCSSObj = "" Then strCSSObj = "#" & Me.ObjectName & "{ }" & vbCrLf

        Dim style As New Dictionary(Of String, String)

        If m_textFont.lfItalic = 1 Then
            style.Add("font-style", "italic")
        End If
        If m_textFont.lfUnderline = 1 Then
            style.Add("text-decoration", "underline")
        End If

        style.Add("font-weight", m_textFont.lfWeight)
        style.Add("font-family", String.Concat("""", m_textFont.lfFaceName.Replace("~", " "), """"))
        ' The font size comes from the created Font object, which is disposed right after reading
        ' its Size.
        Using fnt As System.Drawing.Font = m_textFont.CreateFont()
            style.Add("font-size", fnt.Size & "px !important")
        End Using
        ' The text-shadow declaration rides inside the colour value, so it lands in the same rule
        ' right after the colour.
        style.Add("color", "rgb(" + m_textFont.col.R.ToString() + ", " + m_textFont.col.G.ToString() + ", " + m_textFont.col.B.ToString() + "); text-shadow: 0 0px")

        strCSSObj = updateStrCSSObj(strCSSObj, style, Nothing) & vbCrLf

        strCSSObj &= getCSSBgColor() & vbCrLf
        ' Icon CSS depends on the type: font icons get a colour rule, images get a size limit, and
        ' NONE adds nothing.
        If m_iconType = IconType.ICON Then
            strCSSObj &= getCSSIconBgColor() & vbCrLf
        ElseIf m_iconType = IconType.IMAGE Then
            ' m_iconSize indexes a table keyed 1 to 5; a value outside that range throws
            ' KeyNotFoundException here.
            strCSSObj &= "#" & Me.ObjectName & " > div > img {max-width: " & iconImgWidths(m_iconSize) & "px; max-height: " & iconImgWidths(m_iconSize) & "px;}"
        End If
        strCSSObj &= Me.getCSSBorder() & vbCrLf

        ' Removes the browser focus outline from the button.
        strCSSObj &= "#" & Me.ObjectName & ":focus {outline:0}" & vbCrLf

        Return strCSSObj
    End Function
#End Region

    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
        fio.WriteString(BuildHTMLString())
        Return True
    End Function

    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        ' Registers the element with the page script through LMDiv, passing the prepared base
        ' parameters unchanged.
        fio.WriteString("LMObjects[objindex++] = LMDiv(" & strBaseParam & ");")
        Return True
    End Function

    Public Overrides Function GetPresetName() As String
        Return m_ResMan.GetString("RES_ABRVNAME")
    End Function

    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    ''' <summary>
    ''' The element may always move; its edge anchors are enabled only for CUSTOM size, since preset
    ''' sizes fix width and height.
    ''' </summary>
    Public Overrides Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        bMove = True
        bForceProportional = False
        Dim bAnchor As Boolean = (m_buttonSize = 0)
        bLeft = bAnchor
        bTop = bAnchor
        bRight = bAnchor
        bBottom = bAnchor
    End Sub

    Public Overrides Sub Destroy()
        MyBase.Destroy()
    End Sub

    ''' <summary>
    ''' One tab control per element DLL is cached in the shared m_tabelems table: the first call
    ''' builds and initializes it, later calls reset it to point at this object.
    ''' </summary>
    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        Dim thistab As TabSimpleButton
        If Not CLMManageObject.m_tabelems.ContainsKey(m_objectwrp.dllname) Then
            thistab = New TabSimpleButton(Me, m_objectwrp)
            thistab.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
            thistab.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
            thistab.Init()
            CLMManageObject.m_tabelems.Add(m_objectwrp.dllname, thistab)
        Else
            thistab = CLMManageObject.m_tabelems(m_objectwrp.dllname)
            thistab.Reset(Me, m_objectwrp)
        End If

        tab.Controls.Add(thistab)
    End Sub

    Public Overrides Sub SetTabOptions(ByVal tab As Object)

        tab.Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"))
        tab.Visible = True
    End Sub

    Public Overrides Sub SetTabActions(ByVal tab As Object)
        Dim Eventsname() As String
        Dim EventDescs() As String
        ' Event names and descriptions come from the wrapper and are passed in matching order to
        ' the actions tab.
        m_objectwrp.GetEventsName(Eventsname)
        m_objectwrp.GetEventsDescription(EventDescs)
        tab.Init(m_objectwrp, "", True, True, Eventsname, EventDescs)
        tab.Visible = True
    End Sub

    ''' <summary>
    ''' The argument must be an OBJSimpleButton; the assignment from the base type fails at run time
    ''' otherwise.
    ''' </summary>
    Public Overrides Sub CopyFrom(ByVal obj As KernelManageObject.CLMManageObject)
        Dim lm_obj As OBJSimpleButton = obj
        m_content = lm_obj.m_content

        m_Color = lm_obj.m_Color
        m_BorderColor = lm_obj.m_BorderColor
        m_BorderThickness = lm_obj.m_BorderThickness
        m_borderRadius = lm_obj.m_borderRadius
        m_textFont = lm_obj.m_textFont
        m_iconColor = lm_obj.m_iconColor
        m_iconClassName = lm_obj.m_iconClassName
        m_textPos = lm_obj.m_textPos
        m_iconType = lm_obj.m_iconType
        m_iconImgSrc = lm_obj.m_iconImgSrc
        m_iconSize = lm_obj.m_iconSize
        m_buttonSize = lm_obj.m_buttonSize
        m_text = lm_obj.m_text
    End Sub

    ''' <summary>
    ''' Preset sizes give the table values, e.g. SMALL gives 105 by 60; CUSTOM (0) gives the NORMAL
    ''' size, 150 by 86.
    ''' </summary>
    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        Dim pagew, pageh As Integer
        m_kernel.GetWH(pagew, pageh)
        Dim defaultWith As Integer = buttonWidths(ButtonSize.NORMAL)
        Dim defaultHeight As Integer = buttonHeights(ButtonSize.NORMAL)
        If m_buttonSize <> 0 Then
            defaultWith = buttonWidths(m_buttonSize)
            defaultHeight = buttonHeights(m_buttonSize)
        End If

        w = defaultWith
        h = defaultHeight
    End Sub

    Public Overrides Function WantLink() As Integer
        Return 1
    End Function

    Public Overrides Function WantDefaultMouseEvents() As Boolean
        Return True
    End Function

    Public Overrides Function WantDefaultVisualActions() As Boolean
        Return True
    End Function

    Public Overrides Function WantDefaultControlBarActions() As Boolean
        Return False
    End Function

    Public Overrides Function GetTabLink(ByVal tab As Object) As Object

        Return tab
    End Function

    ''' <summary>
    ''' Passes the same CUSTOM-only anchor flag as GetAnchorFlags for the last two options.
    ''' </summary>
    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        Dim bAnchor As Boolean = (m_buttonSize = 0)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True, bAnchor, bAnchor)
        tab.Visible = True
    End Sub

    Public Overrides Sub PreSave()
        ' Copies the icon image into the project's IMAGES area before Save stores its path
        ' relative to the project.
        m_kernel.ImportFileToProject(m_iconImgSrc, "IMAGES")
    End Sub

    ''' <summary>
    ''' Returns the image path to use in HTML: the raw path when not for the web, a web-relative
    ''' site copy for common image types, or otherwise a generated PNG next to the current page.
    ''' </summary>
    Public Function GetImageFilenameForHTML(Optional ByVal isWeb As Boolean = True) As String
        Dim res As String = ""

        'Si c'est une image importee par l'utilisateur via XTUI
        If m_iconImgSrc <> "" Then
            Dim fct_path As Integer = PathUtilities.GetFileLocation(m_iconImgSrc)

            ' Only location codes 1 and 4 from GetFileLocation take the web copy branch; other
            ' locations, and every non-web call, get the path unchanged.
            If (fct_path <> 1 And fct_path <> 4) Or Not isWeb Then
                Return m_iconImgSrc
            End If
            Dim infotemp As New IO.FileInfo(m_iconImgSrc)
            Dim nomext As String
            nomext = infotemp.Extension.ToLower()
            ' Only GIF, JPEG and PNG sources are copied into the site; other extensions fall
            ' through to the generated PNG below.
            If nomext = ".gif" Or nomext = ".jpg" Or nomext = ".jpeg" Or nomext = ".png" Then
                'on commence par verifier que l'image source n'est pas deja dans le site ou non
                If m_iconImgSrc.IndexOf(m_kernel.WebPath) >= 0 Then
                    'C'est deja copie dans le site: On ne fait rien
                    res = m_iconImgSrc
                    'on gere si c'est un fichier dans folder import
                Else
                    ' GetExportName gives the target path in res; a copy is made only when its
                    ' code is neither 0 nor 1, after creating the target folder.
                    Dim fct As Integer = m_kernel.GetExportName(m_iconImgSrc, res)
                    If fct <> 0 And Not fct = 1 Then
                        res = res
                        infotemp = New IO.FileInfo(res)
                        IO.Directory.CreateDirectory(infotemp.DirectoryName)
                        m_kernel.FCopyCheckDate(m_iconImgSrc, res)
                    End If
                End If
                Return m_kernel.FileToRelatifPathWeb(res)
            End If
        End If

        'si non on prend le fichier du DHTML
        Dim strhtmlName As String
        ' Derives an images subfolder beside the current HTML page, creating it if needed.
        m_kernel.GetCurrentHTMLName(strhtmlName)
        Dim infotmp As New IO.FileInfo(strhtmlName)
        IO.Directory.CreateDirectory(infotmp.DirectoryName & "\images")
        ' The file name joins the page name without extension and the object name, e.g. page
        ' index.html and object Button1 give images\index_Button1.png, plus a matching tmp.png
        ' working name.
        strhtmlName = infotmp.DirectoryName & "\images\" & infotmp.Name.Substring(0, infotmp.Name.Length - infotmp.Extension.Length) & "_" & m_objectwrp.objectname & ".png"
        Dim strdhtmlnametmp As String = infotmp.DirectoryName & "\images\" & infotmp.Name.Substring(0, infotmp.Name.Length - infotmp.Extension.Length) & "_" & m_objectwrp.objectname & "tmp.png"
        res = m_kernel.FileToRelatifPathWeb(strhtmlName)
        Return m_vbh.OptimiseFileCompare(m_kernel, strhtmlName, strdhtmlnametmp)
    End Function

    ''' <summary>
    ''' Preset sizes set the wrapper's width and height from the tables and the icon size to the
    ''' same step; CUSTOM only records the value.
    ''' </summary>
    Public Sub setButtonSize(ByVal buttonSize As ButtonSize)
        Me.m_buttonSize = buttonSize
        If buttonSize <> 0 Then
            Me.m_objectwrp.w = buttonWidths(buttonSize)
            Me.m_objectwrp.h = buttonHeights(buttonSize)
            setIconSize(CType(buttonSize, IconSize))
        End If
    End Sub

    Public Sub setIconSize(ByVal iconSize As IconSize)
        Me.m_iconSize = iconSize
    End Sub

    ''' <summary>
    ''' Overlays settings from a property bag after the base class has read its own keys; each key
    ''' is applied only when present and not "NULL".
    ''' </summary>
    Protected Overrides Sub ApplyPropertyBagToObject(ByRef jsonDataContent As LitJson.JsonData)
        MyBase.ApplyPropertyBagToObject(jsonDataContent)
        Try
            ' Any exception, such as non-numeric text in a numeric key, stops the remaining keys
            ' while those already applied stay set.
            If jsonDataContent.ContainsKey("Color1") AndAlso CStr(jsonDataContent.Item("Color1")) <> "NULL" Then
                Me.m_Color = CStr(jsonDataContent.Item("Color1"))
            End If
            If jsonDataContent.ContainsKey("BorderColor1") AndAlso CStr(jsonDataContent.Item("BorderColor1")) <> "NULL" Then
                Me.m_BorderColor = CStr(jsonDataContent.Item("BorderColor1"))
            End If
            If jsonDataContent.ContainsKey("IconColor1") AndAlso CStr(jsonDataContent.Item("IconColor1")) <> "NULL" Then
                Me.m_iconColor = CStr(jsonDataContent.Item("IconColor1"))
            End If
            If jsonDataContent.ContainsKey("TextText") AndAlso CStr(jsonDataContent.Item("TextText")) <> "NULL" Then
                Me.m_text = CStr(jsonDataContent.Item("TextText"))
            End If
            If jsonDataContent.ContainsKey("TextPosition") AndAlso CStr(jsonDataContent.Item("TextPosition")) <> "NULL" Then
                ' TextPosition and IconType arrive as integers: 0 is TOP or ICON, 1 is BOTTOM
                ' or IMAGE, and 2 is NONE.
                Me.m_textPos = CType(CInt(CStr(jsonDataContent.Item("TextPosition"))), TextPosition)
            End If
            If jsonDataContent.ContainsKey("TextSize") AndAlso CStr(jsonDataContent.Item("TextSize")) <> "NULL" Then
                Me.m_textFont.lfHeight = CInt(CStr(jsonDataContent.Item("TextSize")))
            End If
            ' The TextColor value is compared with lowercase "null", unlike the other keys;
            ' otherwise its palette colour becomes the font colour with alpha from opacity, e.g.
            ' opacity 1 gives 255.
            If jsonDataContent.ContainsKey("TextColor") AndAlso CStr(jsonDataContent.Item("TextColor")) <> "null" Then
                Dim r As Integer
                Dim g As Integer
                Dim b As Integer
                Dim opacity As Double
                Dim lum As Integer  'non utilise
                m_kernel.FindColorInPalette(CStr(jsonDataContent.Item("TextColor")), opacity, r, g, b, lum, -1)
                Me.m_textFont.col = Color.FromArgb(CInt(opacity * 255), CInt(r), CInt(g), CInt(b))
            End If
            If jsonDataContent.ContainsKey("IconType") AndAlso CStr(jsonDataContent.Item("IconType")) <> "NULL" Then
                Me.m_iconType = CType(CInt(CStr(jsonDataContent.Item("IconType"))), IconType)
            End If
            If jsonDataContent.ContainsKey("IconImage") AndAlso CStr(jsonDataContent.Item("IconImage")) <> "NULL" Then
                ' The bag holds a project path, made absolute here like the one read in Load.
                Me.m_iconImgSrc = m_kernel.FileToAbsolutePath(CStr(jsonDataContent.Item("IconImage")))
            End If
            If jsonDataContent.ContainsKey("IconCharacter") AndAlso CStr(jsonDataContent.Item("IconCharacter")) <> "NULL" Then
                Me.m_iconClassName = CStr(jsonDataContent.Item("IconCharacter"))
            End If
            If jsonDataContent.ContainsKey("IconSize") AndAlso CStr(jsonDataContent.Item("IconSize")) <> "NULL" Then
                ' The number is taken as given; only 1 to 5 match the image size table used by
                ' BuildCSSString.
                Me.m_iconSize = CInt(CStr(jsonDataContent.Item("IconSize")))
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
