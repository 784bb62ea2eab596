' Represents a jQuery Mobile navbar as a page object: it keeps an ordered list of jQNavItem
' entries plus palette color names and fonts for the normal and active states. Save and Load
' persist this state through KernFileIO as a fixed sequence of strings, with the item lines ended
' by a "[~]" marker, so the two must stay in the same order. At export, BuildHTMLString writes the
' navbar markup with ObjectName as both id and data-theme. BuildCSSString writes matching
' per-theme button rules for both states. The property tab and the item accessors at the end edit
' the same m_items list that export reads.
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms
Imports KernFileIO
Imports KernelManageObject
Imports LMHypKernelWrp11
Imports LMUtilRes11
Imports LanneTec
Imports System.Runtime.InteropServices

Public Class OBJjQNavbar
	Inherits CLMManageObjectSnap

	''' <summary>
	''' Calls the base Init first so the wrapper exists, then sets layout defaults and seeds two
	''' items named from the RES_ITEMNAME resource plus "1" and "2". The normal text color is then
	''' chosen for contrast: black when at least two of R, G, B of the normal palette color exceed
	''' 127, otherwise white. For example, 200,200,50 gives black and 200,50,50 gives white. A
	''' palette lookup exception is swallowed, so the font keeps its constructed color.
	''' </summary>
	Public Overrides Sub Init(objet As Object)
		MyBase.Init(objet)
		m_netcomclass = New jQNavbarPropertyClass(m_objectwrp, Me)
		SupportsApparition = True
		SupportsFrame = True
		m_objectwrp.IsCanBeParent = False
		m_objectwrp.floating = 1
		m_objectwrp.margin_top = 3
		m_objectwrp.margin_bottom = 3
		m_objectwrp.margin_left = 0
		m_objectwrp.margin_right = 0

		Dim rname = m_ResMan.GetString("RES_ITEMNAME")
		m_items.Add(New jQNavItem(m_kernel, rname & "1"))
		m_items.Add(New jQNavItem(m_kernel, rname & "2"))

		m_objectwrp.IsFullWidth = -1

		Try
			Dim dR As Double
			Dim iR As Integer
			Dim iG As Integer
			Dim iB As Integer
			Dim iA As Integer
			m_kernel.FindColorInPalette(m_ColorNormal, dR, iR, iG, iB, iA, -1)

			If ((iR > 127) And (iG > 127)) Or
			   ((iG > 127) And (iB > 127)) Or
			   ((iB > 127) And (iR > 127)) Then
				m_textFontNormal.col = Color.FromArgb(255, 0, 0, 0)
			Else
				m_textFontNormal.col = Color.FromArgb(255, 255, 255, 255)
			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Returns "" without a wrapper; the value serves as the HTML id, the data-theme name and the
	''' CSS class suffix, so all three stay in step.
	''' </summary>
	Public Overrides ReadOnly Property ObjectName As String
		Get
			If (m_objectwrp Is Nothing) Then Return ""
			Return m_objectwrp.objectname
		End Get
	End Property

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'' BASICS

	Public ReadOnly Property m_objectwrp As CLMObject
		Get
			Return m_privateobjectwrp
		End Get
	End Property

	''' <summary>
	''' "notext" suppresses both the data-iconpos attribute and the captions in BuildHTMLString; any
	''' other value is written as data-iconpos.
	''' </summary>
	Public m_iconpos As String = "top"
	Public m_fixed As Boolean = False
	Dim m_bitmap As Bitmap = Nothing
	''' <summary>
	''' Holds jQNavItem entries; list order is both display order and save order.
	''' </summary>
	Public m_items As ArrayList = New ArrayList
	''' <summary>
	''' Palette color names, not color values; they are resolved through FindColorInPalette each
	''' time CSS is built.
	''' </summary>
	Public m_ColorNormal As String = "GlobalRollover"
	Public m_ColorActive As String = "GlobalSelect"
	Public m_textFontNormal As LMUtilRes11.CLogFont = New LMUtilRes11.CLogFont("Arial", -14, 700)
	Public m_textFontActive As LMUtilRes11.CLogFont = New LMUtilRes11.CLogFont("Arial", -14, 700)
	ReadOnly m_ResMan As System.Resources.ResourceManager = New System.Resources.ResourceManager("NorlaBex.strings", MyBase.GetType().Assembly)

	''' <summary>
	''' Parses one line written by Save, such as "[item Home NULL home 1 page.html NULL ]", split on
	''' single spaces. Token 0 ("[item") and the trailing "]" are ignored, and tokens 1 to 6 map to
	''' the fields in SaveItemToString order. The icon is taken raw, as Save writes it unencoded.
	''' Active arrives as "1" or "0" for CBool, and the stored relative link is turned back into an
	''' absolute path.
	''' </summary>
	Sub LoadItemFromString(ByRef item As jQNavItem, buffer As String)
		Dim tokens() As String = buffer.Split(" ")
		item.m_caption = GetStringFromLoad(tokens(1))
		item.m_data_theme = GetStringFromLoad(tokens(2))
		item.m_data_icon = tokens(3)
		item.m_active = CBool(tokens(4))
		item.m_branch.LinkTo = m_kernel.FileToAbsolutePath(GetStringFromLoad(tokens(5)))
		item.m_branch.jQEffect = GetStringFromLoad(tokens(6))
	End Sub

	''' <summary>
	''' Reads the values in exactly the order Save writes them. Item lines are read until the "[~]"
	''' marker, after clearing the list. Any exception returns False, leaving whatever was read
	''' before it in place.
	''' </summary>
	Overrides Function Load(fio As KernFileIO.KernFileIO) As Boolean
		Dim buffer As String = ""
		Try
			fio.LoadStringW(m_iconpos)
			fio.LoadStringW(buffer) : m_fixed = CBool(buffer)

			m_items.Clear()
			While True
				Dim item As jQNavItem
				fio.LoadStringW(buffer) : If (buffer = "[~]") Then Exit While
				item = New jQNavItem(m_kernel)
				LoadItemFromString(item, buffer)
				m_items.Add(item)
			End While

			fio.LoadStringW(m_ColorNormal)
			fio.LoadStringW(m_ColorActive)
			fio.LoadStringW(m_textFontNormal.fontcolorStr)
			fio.LoadStringW(m_textFontActive.fontcolorStr)
		Catch ex As Exception
			Load = False
			Exit Function
		End Try
		Return True
	End Function

	Overrides Function SetPageMarkerTag() As String
		Return "jQNavbar {"
	End Function

	''' <summary>
	''' Encodes a value as one space-free token: Nothing or "" becomes "NULL", and spaces become
	''' "~_~", so "My Page" is saved as "My~_~Page".
	''' </summary>
	Private Function GetStringToSave(strin As String) As String
		If strin Is Nothing Then
			Return "NULL"
		ElseIf (strin = "") Then
			Return "NULL"
		Else
			Return strin.Replace(" ", "~_~")
		End If
	End Function

	''' <summary>
	''' Reverses GetStringToSave, so an empty value and a literal "NULL" both load as "".
	''' </summary>
	Private Function GetStringFromLoad(strin As String) As String
		If (strin = "NULL") Then
			Return ""
		Else
			Return strin.Replace("~_~", " ")
		End If
	End Function

	''' <summary>
	''' Field order here must match token indices 1 to 6 in LoadItemFromString. The active flag is
	''' written as -CInt, so True (-1) becomes "1" and False becomes "0". The link is stored
	''' relative to the project via FileToRelatifPath.
	''' </summary>
	Private Sub SaveItemToString(item As jQNavItem, ByRef str As String)
		str &= GetStringToSave(item.m_caption) & " "
		str &= GetStringToSave(item.m_data_theme) & " "
		str &= item.m_data_icon & " "
		str &= (-CInt(item.m_active)) & " "
		str &= GetStringToSave(m_kernel.FileToRelatifPath(item.m_branch.LinkTo)) & " "
		str &= GetStringToSave(item.m_branch.jQEffect)
	End Sub

	''' <summary>
	''' Writes icon position, fixed flag ("1"/"0"), one "[item ... ]" line per item, the "[~]"
	''' terminator, both color names and both font color strings; Load depends on this order.
	''' </summary>
	Overrides Function Save(fio As KernFileIO.KernFileIO) As Boolean
		fio.WriteString(m_iconpos)
		fio.WriteString(CStr(-CInt(m_fixed)))
		For Each item As jQNavItem In m_items
			Dim str As String = "[item "
			SaveItemToString(item, str)
			str &= " ]"
			fio.WriteString(str)
		Next
		fio.WriteString("[~]")
		fio.WriteString(m_ColorNormal)
		fio.WriteString(m_ColorActive)
		fio.WriteString(m_textFontNormal.fontcolorStr)
		fio.WriteString(m_textFontActive.fontcolorStr)
		Return True
	End Function

	Protected Overrides Function AutoHeightCSS() As Boolean
		Return True
	End Function

	''' <summary>
	''' Hands updateStrCSSObj a "height" key mapped to Nothing for the object's CSS. It then writes
	''' that CSS followed by both state rule sets from BuildCSSString.
	''' </summary>
	Public Overrides Function ExportCSSObject(fio As KernFileIO.KernFileIO, strCSSObj As String, strCSSFrame As String, _
	  userid As String, zindex As Integer, visible As Boolean, x As Integer, y As Integer, w As Integer, h As Integer) As Boolean
		Dim dico As New Dictionary(Of String, String)
		dico.Add("height", Nothing)
		strCSSObj = updateStrCSSObj(strCSSObj, dico, Nothing)

		fio.WriteString(strCSSObj & BuildCSSString(""))
		Return True
	End Function

	''' <summary>
	''' Builds the CSS for one state. Active mode prefixes every selector with .ui-btn-active,
	''' switches to the active color and font, and scales the base RGB by 0.75 before taking hue and
	''' saturation.
	''' </summary>
	Public Function BuildCSSStringByState(Optional isActive As Boolean = False) As String
		Dim ret As String = ""
		' state
		Dim class_state As String = ""
		Dim class_activeAdds As String = ""
		Dim color_state As String = m_ColorNormal
		Dim alpha_color_state As Double = 1
		Dim font_theme As LMUtilRes11.CLogFont = m_textFontNormal

		If (isActive) Then
			class_activeAdds = ".ui-btn-active"
			color_state = m_ColorActive
			font_theme = m_textFontActive
			alpha_color_state = 0.75
		End If

		' Targets the up, down and hover button classes of the theme named after ObjectName,
		' matching the data-theme written in BuildHTMLString. For "nav1" in active mode the first
		' selector is ".ui-btn-active.ui-btn-up-nav1".
		Dim ls_button_jqm_selectors As String = "" &
		class_activeAdds & ".ui-btn-up-" & ObjectName & ", " & class_activeAdds & ".ui-btn-down-" & ObjectName & ", " & class_activeAdds & ".ui-btn-hover-" & ObjectName
		Dim ls_button_font_selectors As String = "" &
		class_activeAdds & ".ui-btn-up-" & ObjectName & " .ui-btn-text, " & class_activeAdds & ".ui-btn-down-" & ObjectName & " .ui-btn-text, " & class_activeAdds & ".ui-btn-hover-" & ObjectName & " .ui-btn-text"

		' general
		Dim ls_button_background As String = ""
		Dim ls_button_background_gradian As String = ""
		Dim ls_button_font As String = ""
		Dim ls_button_fontName As String = ""
		Dim ls_button_fontFamily As String = ""
		Dim ls_button_fontSize As String = ""
		Dim ls_button_fontStyle As String = "font-style: normal;"
		Dim ls_button_fontDecoration As String = "text-decoration: none;"

		Dim OriginalfontColor As Color
		Dim color_r As Integer, color_g As Integer, color_b As Integer, color_a As Integer
		Dim colorbase_alpha As Double

		' Returns an alpha as a double, R, G, B, and a fourth integer that the next lines treat as
		' a lightness percentage from 0 to 100.
		m_kernel.FindColorInPalette(color_state, colorbase_alpha, color_r, color_g, color_b, color_a, -1)

		' Only the hue and saturation of this color are used; an active red of 200 becomes 150
		' here.
		Dim ColorBase As Color = Color.FromArgb(Convert.ToInt32(color_r * alpha_color_state), Convert.ToInt32(color_g * alpha_color_state), Convert.ToInt32(color_b * alpha_color_state))

		' Gradient stops are the palette lightness plus and minus 10, clamped to 0..100: 55 gives
		' 65 and 45, and 95 gives 100 and 85.
		Dim colorTop As Integer = Math.Min(color_a + 10, 100)
		Dim colorBottom As Integer = Math.Max(color_a - 10, 0)
		Dim ColorTop_TOP As Color = HSL.ToRGB(ColorBase.GetHue / 360.0F, ColorBase.GetSaturation, colorTop / 100)
		Dim ColorBottom_BOTTOM As Color = HSL.ToRGB(ColorBase.GetHue / 360.0F, ColorBase.GetSaturation, colorBottom / 100)
		' Alpha is scaled to 0..255 (0.5 rounds to 128) and formatted as #AARRGGBB for the
		' DXImageTransform gradient filter.
		Dim ColorTop_TOP_HEXA As Color = Color.FromArgb(Convert.ToInt32(colorbase_alpha * 255), ColorTop_TOP.R, ColorTop_TOP.G, ColorTop_TOP.B)
		Dim ColorBottom_BOTTOM_HEXA As Color = Color.FromArgb(Convert.ToInt32(colorbase_alpha * 255), ColorBottom_BOTTOM.R, ColorBottom_BOTTOM.G, ColorBottom_BOTTOM.B)
		'// IE6 et IE7 // IE8
		Dim IE_SUX_HEXA_TOP As String = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", ColorTop_TOP_HEXA.A, ColorTop_TOP_HEXA.R, ColorTop_TOP_HEXA.G, ColorTop_TOP_HEXA.B)
		Dim IE_SUX_HEXA_BOTTOM As String = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", ColorBottom_BOTTOM_HEXA.A, ColorBottom_BOTTOM_HEXA.R, ColorBottom_BOTTOM_HEXA.G, ColorBottom_BOTTOM_HEXA.B)

		OriginalfontColor = font_theme.col
		' rgba
		Dim GLOB_BASE_RGBA As String = "rgba(" & color_r & ", " & color_g & ", " & color_b & ", " & colorbase_alpha.ToString("N3", CultureInfo.InvariantCulture) & ")"
		Dim GLOB_TOP_RGBA As String = "rgba(" & ColorTop_TOP.R & ", " & ColorTop_TOP.G & ", " & ColorTop_TOP.B & ", " & colorbase_alpha.ToString("N3", CultureInfo.InvariantCulture) & ")"
		Dim GLOB_BOTTOM_RGBA As String = "rgba(" & ColorBottom_BOTTOM.R & ", " & ColorBottom_BOTTOM.G & ", " & ColorBottom_BOTTOM.B & ", " & colorbase_alpha.ToString("N3", CultureInfo.InvariantCulture) & ")"
		' A fully opaque palette color is written in rgb() form instead of rgba().
		If (colorbase_alpha = 1) Then
			GLOB_BASE_RGBA = "rgb(" & color_r & ", " & color_g & ", " & color_b & ")"
			GLOB_TOP_RGBA = "rgb(" & ColorTop_TOP.R & ", " & ColorTop_TOP.G & ", " & ColorTop_TOP.B & ")"
			GLOB_BOTTOM_RGBA = "rgb(" & ColorBottom_BOTTOM.R & ", " & ColorBottom_BOTTOM.G & ", " & ColorBottom_BOTTOM.B & ")"
		End If

		' Background
		ls_button_background = "background-color: " & GLOB_BASE_RGBA & "; border: 1px solid #ccc; background-image: none; filter:progid:DXImageTransform.Microsoft.gradient(startColorstr=" & IE_SUX_HEXA_TOP & ",endColorstr=" & IE_SUX_HEXA_BOTTOM & ", gradientType=0);"
		ls_button_background_gradian = "background-image: -ms-linear-gradient(top, " & GLOB_TOP_RGBA & " 0%, " & GLOB_BOTTOM_RGBA & " 100%);background-image: -moz-linear-gradient(top, " & GLOB_TOP_RGBA & " 0%, " & GLOB_BOTTOM_RGBA & " 100%);background-image: -o-linear-gradient(top, " & GLOB_TOP_RGBA & " 0%, " & GLOB_BOTTOM_RGBA & " 100%);background-image: -webkit-gradient(linear, left top, left bottom, color-stop(0, " & GLOB_TOP_RGBA & "), color-stop(1, " & GLOB_BOTTOM_RGBA & "));background-image: -webkit-linear-gradient(top, " & GLOB_TOP_RGBA & " 0%, " & GLOB_BOTTOM_RGBA & " 100%);background-image: linear-gradient(to bottom, " & GLOB_TOP_RGBA & " 0%, " & GLOB_BOTTOM_RGBA & " 100%);" 'NORMAL
		' Font
		ls_button_font = "color: rgb(" & (OriginalfontColor.R) & ", " & (OriginalfontColor.G) & ", " & (OriginalfontColor.B) & ") !important; text-shadow: 0 0px;" 'NORMAL
		ls_button_fontName = "font-weight: " & font_theme.lfWeight & ";"
		ls_button_fontFamily = "font-family: """ & font_theme.lfFaceName.Replace("~", " ") & """;"
		' The size comes from the GDI font that CLogFont creates; Using disposes that font once
		' its Size has been read.
		Using fnt As Font = font_theme.CreateFont()
			ls_button_fontSize = "font-size: " & fnt.Size & "px !important;"
		End Using
		If (font_theme.lfItalic = 1) Then ls_button_fontStyle = "font-style: italic;" '' bizzare la forme lettre penché derriere les cotes me deplait
		If (font_theme.lfUnderline = 1) Then ls_button_fontDecoration = "text-decoration: underline;" '' bizzare la ligne passent devant et pas derriere le texte
		' Buildup
		ret = ls_button_jqm_selectors & " { " & ls_button_background & vbCrLf & ls_button_background_gradian & vbCrLf & ls_button_font & vbCrLf & ls_button_fontName & vbCrLf & ls_button_fontFamily & vbCrLf & ls_button_fontSize & vbCrLf & ls_button_fontStyle & vbCrLf & ls_button_fontDecoration & vbCrLf & "} " & vbCrLf & ls_button_font_selectors & " { " & ls_button_fontSize & vbCrLf & ls_button_fontDecoration & " } "
		ret &= "#" & ObjectName & " .ui-btn-inner {border-top: 0px !important;}" 'THIS ONE IS NEEDED

		Return ret
	End Function

	''' <summary>
	''' Concatenates the normal rules and the active rules, separated by a line break.
	''' </summary>
	Protected Overrides Function BuildCSSString(Optional str As String = "") As String
		Dim ret As String = ""
		' NORMAL
		ret = BuildCSSStringByState(False)
		ret &= vbCrLf & BuildCSSStringByState(True)
		Return ret
	End Function

	''' <summary>
	''' Emits a navbar div whose id and data-theme are ObjectName, adding data-position="fixed" when
	''' m_fixed is set. It then writes one li link per item.
	''' </summary>
	Protected Overrides Function BuildHTMLString(Optional rgbString As String = "") As String
		Dim ret As String
		Dim nav_item As jQNavItem
		Dim i As Integer
		Dim font As CLogFont = m_textFontNormal
		Dim fixedStr As String = ""
		If (m_fixed) Then fixedStr = "data-position=""fixed"" "
		Dim iconposStr As String = ""
		If (m_iconpos <> "notext") Then iconposStr = "data-iconpos=""" & m_iconpos & """ "

		ret = "<div id=""" & ObjectName & """ data-theme=""" & ObjectName & """ data-role=""navbar"" " & fixedStr & iconposStr & ">" & vbCrLf
		ret &= "<ul>" & vbCrLf

		'/// A CAUSE DU BUG EFFECT JQM 1.3
		Dim removeafter As Boolean = False
		' With no items, a placeholder "???" item is added for the loop and removed afterward at
		' index 0, its only position. The list is therefore unchanged on return.
		If (m_items.Count = 0) Then
			removeafter = True
			m_items.Add(New jQNavItem(m_kernel, "???"))
		End If
		For i = 0 To m_items.Count - 1
			nav_item = m_items.Item(i)

			' A branching item links to its jQuery target with its transition effect; any other
			' item links to "#".
			Dim html_effect As String = "<li><a href="
			If (nav_item.m_branch.IsBranchingSomewhere) Then
				Dim linkto As String = nav_item.m_branch.GetLinkToForjQuery
				html_effect &= """" & linkto & """ data-transition=""" & nav_item.m_branch.jQEffect & """"
			Else
				html_effect &= """#"""
			End If
			' "None" omits the attribute. Any other theme value writes ObjectName, not the item's
			' own theme, so the item value acts only as an on/off switch.
			If (nav_item.m_data_icon <> "None") Then
				html_effect &= " data-icon=""" & nav_item.m_data_icon & """"
			End If
			If (nav_item.m_data_theme <> "None") Then
				html_effect &= " data-theme=""" & ObjectName & """"
			End If
			If (nav_item.m_active) Then
				html_effect &= " class=""ui-btn-active"""
			End If
			' With "notext", no data-iconpos attribute and no caption are written. Otherwise an
			' empty caption gets &nbsp; so the link is not empty.
			If (m_iconpos <> "notext") Then
				If (nav_item.m_caption <> "") Then
					ret &= html_effect & ">" & nav_item.m_caption & "</a></li>" & vbCrLf
				Else
					ret &= html_effect & ">&nbsp;</a></li>" & vbCrLf
				End If
			Else
				ret &= html_effect & "></a></li>" & vbCrLf
			End If

		Next
		If (removeafter) Then m_items.RemoveAt(0)

		ret &= "</ul>" & vbCrLf
		ret &= "</div>" & vbCrLf
		' A non-empty rgbString closes one more div after the navbar.
		If (rgbString <> "") Then ret &= "</div>" 'rgbdiv

		Return ret
	End Function

	Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, strFrameStart As String, strFrameEnd As String, alt As String, userid As String, ByRef tab As Integer) As Boolean
		' Writes nothing for an empty navbar, so the placeholder path in BuildHTMLString is
		' reached only from other callers.
		If (m_items.Count = 0) Then Return True
		fio.WriteString(BuildHTMLString(""))
		Return True
	End Function

	Public Overrides Function ExportToDHTML(fio As KernFileIO.KernFileIO, userid As String, strBaseParam As String) As Boolean
		fio.WriteString(strBaseParam)
		Return True
	End Function

	Public Overrides Function GetPresetName() As String
		Return m_ResMan.GetString("RES_ABRVNAME")
	End Function


	Public KERNEL_CATCH_CONTROL_BAR_MENU_CLASS As System.Object
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'' Interfaces

	Public m_netcomclass As Object

	Public Overrides Function GetPropertyClass() As Object
		Return m_netcomclass
	End Function

	''' <summary>
	''' Left and right anchoring apply only when IsFullWidth is 0; Init sets -1, so a new navbar
	''' anchors neither side.
	''' </summary>
	Public Overrides Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
		bMove = True
		bForceProportional = False
		bLeft = (m_objectwrp.IsFullWidth = 0)
		bTop = False
		bRight = (m_objectwrp.IsFullWidth = 0)
		bBottom = False
	End Sub

	''' <summary>
	''' Keeps one TabjQNavbar per dllname in m_tabelems. The first call creates and initializes it,
	''' and later calls Reset it to this object, so the cached instance is reused rather than
	''' rebuilt.
	''' </summary>
	Public Overrides Sub ShowTabElement(tab As TabPage)
		'// Le bordel des anciens tab dans la maison des tab
		Dim tp As TabjQNavbar
		If (m_tabelems.ContainsKey(m_objectwrp.dllname) = False) Then
			tp = New TabjQNavbar(Me, m_objectwrp)
			tp.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
			tp.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
			tp.Init()
			m_tabelems.Add(m_objectwrp.dllname, tp)
		Else
			tp = m_tabelems.Item(m_objectwrp.dllname)
			tp.Reset(Me, m_objectwrp)
		End If
		tab.Controls.Add(CType(tp, System.Windows.Forms.Control))
	End Sub

	Public Overrides Sub SetTabOptions(ByVal tab As Object)
		' The tab is late-bound as Object, so Init and Visible are resolved at run time.
		tab.Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"))
		tab.Visible = True
	End Sub

	Public Overrides Sub SetTabActions(ByVal tab As Object)
		tab.Visible = False
	End Sub

	''' <summary>
	''' DirectCast throws InvalidCastException if obj is not an OBJjQNavbar. Items are rebuilt field
	''' by field into new jQNavItem instances.
	''' </summary>
	Public Overrides Sub CopyFrom(obj As CLMManageObject)
		Dim [cobj] As OBJjQNavbar = DirectCast(obj, OBJjQNavbar)

		' DATA
		m_iconpos = [cobj].m_iconpos
		m_fixed = [cobj].m_fixed
		m_items.Clear()
		For Each item As jQNavItem In [cobj].m_items
			Dim item2 As New jQNavItem(m_kernel)
			item2.m_caption = item.m_caption
			item2.m_data_theme = item.m_data_theme
			item2.m_data_icon = item.m_data_icon
			item2.m_active = item.m_active
			item2.m_branch.LinkTo = item.m_branch.LinkTo
			item2.m_branch.jQEffect = item.m_branch.jQEffect
			m_items.Add(item2)
		Next
		m_ColorNormal = [cobj].m_ColorNormal
		m_ColorActive = [cobj].m_ColorActive
		m_textFontNormal = [cobj].m_textFontNormal
		m_textFontActive = [cobj].m_textFontActive
	End Sub

	''' <summary>
	''' Returns 0 by 0.
	''' </summary>
	Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
		w = 0
		h = 0
	End Sub

	Public Overrides Function WantLink() As Integer
		Return 0
	End Function

	Public Overrides Function WantDefaultMouseEvents() As Boolean
		Return False
	End Function

	Public Overrides Function WantDefaultVisualActions() As Boolean
		Return True
	End Function

	Public Overrides Function WantDefaultControlBarActions() As Boolean
		Return False
	End Function

	Public Overrides Sub SetTabPosition(tab As Object)
		tab.InitTP(m_objectwrp, False, False, True, False, False, False, False, False, False)
		tab.Visible = True
	End Sub

	Public Sub GetKernel(kern As LMHypKernelWrp11.CLMKernel)
		m_objectwrp.GetKernel(kern)
	End Sub

	Public Function GetNavItemCount() As Integer
		Return m_items.Count
	End Function

	Public Function GetNavItem(idx As Integer) As jQNavItem
		' Casts the ArrayList entry back to jQNavItem; an index outside 0..Count-1 throws
		' ArgumentOutOfRangeException.
		Return m_items.Item(idx)
	End Function

	Public Sub RemoveNavItem(idx As Integer)
		m_items.RemoveAt(idx)
	End Sub

	''' <summary>
	''' Ignores the incoming value of item. It creates a new empty item, appends it last and hands
	''' it back through the ByRef argument.
	''' </summary>
	Public Sub AppendNavItem(ByRef item As jQNavItem)
		item = New jQNavItem(m_kernel)
		m_items.Add(item)
	End Sub
End Class
