' Models a menu's settings as public fields with defaults: layout, size, two parallel groups of
' primary and secondary styling, and a tree of MenuElement items. The default Item property
' reaches any field by name through reflection. It converts loosely typed JSON values to the
' field's type with a JSON round trip, and IsIdenticalToStyle and the preset applier depend on it.
' IsEquals compares most fields one by one, and compares fonts and elements as serialized JSON.
' MenuElement nodes get random IDs at construction, and MenuType and SelectType are text/value
' pairs.
Imports System.Reflection
Imports LMUtilRes11
Imports Newtonsoft.Json

Namespace Model

	Public Class MenuConfiguration
		Public Type As String = "horizontal"
		Public AutoDocking As Boolean = False
		Public AnimationType As String = "fade"
		Public KeepSameSizeInAllInstances As Boolean = False
		Public HasLoadedAPropertyBag As Boolean = False

		Public Width As Integer = 715
		Public Height As Integer = 40

		Public PrimaryTextFont As CLogFont = New CLogFont("Arial", -16, 400) With {
			.col = Color.White
		}
		''' <summary>
		''' Left Nothing by default; FixMissingValues fills it with a copy of PrimaryTextFont
		''' recolored white.
		''' </summary>
		Public PrimaryHoverTextFont As CLogFont
		Public PrimaryTextPosition As TextPosition = TextPosition.POS_MIDDLE_CENTER
		Public PrimaryBorderType As String = "all"
		''' <summary>
		''' Corner, spacing and thickness settings are strings, so IsEquals compares them as text
		''' and "5" differs from "05".
		''' </summary>
		Public PrimaryRoundedCorners As String = "5"
		Public PrimaryColor As String = "GlobalColor2"
		Public PrimaryGradientType As String = "vertical"
		Public PrimaryGradientColor As String = "GlobalColor1"
		Public PrimaryHoverColor As String = "GlobalColor2"
		Public PrimaryHoverGradientType As String = "vertical"
		Public PrimaryHoverGradientColor As String = "GlobalColor1"
		Public PrimarySpacing As String = "3"
		Public PrimaryBorderThickness As String = "1"
		Public PrimaryBorderColor As String = "GlobalRollover"
		Public PrimaryBorderRadiusStyle As String = "all"
		Public PrimaryShowCaret As Boolean = False
		''' <summary>
		''' The secondary group mirrors the primary group field for field, and IsEquals compares
		''' each pair the same way.
		''' </summary>
		Public SecondaryTextFont As CLogFont = New CLogFont("Arial", -16, 400) With {
			.col = Color.White
		}
		Public SecondaryHoverTextFont As CLogFont
		Public SecondaryTextPosition As TextPosition = TextPosition.POS_MIDDLE_CENTER
		Public SecondaryBorderType As String = "all"
		Public SecondaryRoundedCorners As String = "5"
		Public SecondaryColor As String = "GlobalColor2"
		Public SecondaryGradientType As String = "vertical"
		Public SecondaryGradientColor As String = "GlobalColor1"
		Public SecondaryHoverColor As String = "GlobalColor2"
		Public SecondaryHoverGradientType As String = "vertical"
		Public SecondaryHoverGradientColor As String = "GlobalColor1"
		Public SecondarySpacing As String = "3"
		Public SecondaryBorderThickness As String = "1"
		Public SecondaryBorderColor As String = "GlobalRollover"
		Public SecondaryBorderRadiusStyle As String = "all"
		Public SecondaryShowCaret As Boolean = False

		''' <summary>
		''' Top-level items, each holding its own Children; style application and IsIdenticalToStyle
		''' skip this field, and IsEquals compares it only on request.
		''' </summary>
		Public Elements As New List(Of MenuElement)

		Public Sub New()
		End Sub

		''' <summary>
		''' A JSON round trip makes each hover font a separate copy, so setting its colour leaves
		''' the normal font untouched; the hover colour becomes white whatever the base font's
		''' colour is.
		''' </summary>
		Public Sub FixMissingValues()
			If IsNothing(PrimaryHoverTextFont) Then
				PrimaryHoverTextFont = JsonConvert.DeserializeObject(Of CLogFont)(JsonConvert.SerializeObject(PrimaryTextFont))
				PrimaryHoverTextFont.col = Color.White
			End If
			If IsNothing(SecondaryHoverTextFont) Then
				SecondaryHoverTextFont = JsonConvert.DeserializeObject(Of CLogFont)(JsonConvert.SerializeObject(SecondaryTextFont))
				SecondaryHoverTextFont.col = Color.White
			End If
		End Sub

		''' <summary>
		''' Only public instance fields are reachable, not properties; an unknown name reads as
		''' Nothing and a write to it is silently dropped, so use ExistItem to tell a missing field
		''' from one holding Nothing.
		''' </summary>
		Default Public Property Item(fieldName As String) As Object
			Get
				Dim mbr As FieldInfo

				If Not ExistItem(fieldName) Then
					Return Nothing
				Else
					mbr = Me.[GetType]().GetField(fieldName)

					Return mbr.GetValue(Me)
				End If
			End Get
			Set(value As Object)
				Dim mbr As FieldInfo

				If Not ExistItem(fieldName) Then
					Return
				End If

				mbr = Me.[GetType]().GetField(fieldName)

				' Values from a Newtonsoft Dictionary(Of String, Object) arrive as Long, Double,
				' String or JObject. For example, Width given as Long 40 serializes to "40" and
				' deserializes as Integer 40, and a JObject font becomes a CLogFont. Nothing is
				' stored without conversion.
				If value IsNot Nothing AndAlso value.[GetType]() IsNot mbr.FieldType Then
					Dim serialiszedForAssem As String = JsonConvert.SerializeObject(value)
					Dim objForAssem = JsonConvert.DeserializeObject(serialiszedForAssem, mbr.FieldType)
					value = objForAssem
				End If
				mbr.SetValue(Me, value)
			End Set
		End Property

		''' <summary>
		''' GetField matches the exact, case-sensitive name; a Nothing name makes GetField throw
		''' instead of returning False.
		''' </summary>
		Public Function ExistItem(fieldName As String) As Boolean
			Dim mbr As FieldInfo

			mbr = Me.[GetType]().GetField(fieldName)

			Return mbr <> Nothing
		End Function

		''' <summary>
		''' Only keys present in the style are checked, so a style naming just two fields matches
		''' every configuration that agrees on those two. Keys that are not fields are skipped.
		''' Example: style {"Width":715} against the default Width gives Long 715, converted to
		''' Integer 715; both serialize to "715", so they match.
		''' </summary>
		Public Function IsIdenticalToStyle(menuStyle As MenuStyle) As Boolean
			If IsNothing(menuStyle.Properties) Then
				Return False
			End If
			For Each vl In menuStyle.Properties
				' Elements is skipped here as in PresetStyleApplier, so the menu's own items never
				' affect the match.
				If Not ExistItem(vl.Key) Or vl.Key = "Elements" Then
					Continue For
				End If
				Dim cur As Object = Me(vl.Key)
				Dim other = vl.Value
				Dim mbr As FieldInfo = Me.[GetType]().GetField(vl.Key)
				If other IsNot Nothing AndAlso other.[GetType]() IsNot mbr.FieldType Then
					Dim serialiszedForAssem As String = JsonConvert.SerializeObject(other)
					Dim objForAssem = JsonConvert.DeserializeObject(serialiszedForAssem, mbr.FieldType)
					other = objForAssem
				End If
				' Comparing serialized text makes reference types such as CLogFont compare by
				' content, not by identity.
				If JsonConvert.SerializeObject(cur) <> JsonConvert.SerializeObject(other) Then
					Return False
				End If
			Next
			Return True
		End Function

		''' <summary>
		''' Width, Height, KeepSameSizeInAllInstances, HasLoadedAPropertyBag and both hover fonts
		''' are not compared, so configurations differing only in these count as equal; passing
		''' compareElements False also ignores the item tree.
		''' </summary>
		Public Overloads Function IsEquals(temp As MenuConfiguration, Optional compareElements As Boolean = True) As Boolean
			If IsNothing(temp) Then
				Return False
			End If
			Dim response As Boolean = temp.AnimationType = AnimationType AndAlso
		temp.Type = Type AndAlso
		temp.AutoDocking = AutoDocking AndAlso
		temp.PrimaryBorderColor = PrimaryBorderColor AndAlso
		temp.PrimaryBorderRadiusStyle = PrimaryBorderRadiusStyle AndAlso
		temp.PrimaryBorderThickness = PrimaryBorderThickness AndAlso
		temp.PrimaryBorderType = PrimaryBorderType AndAlso
		temp.PrimaryColor = PrimaryColor AndAlso
		temp.PrimaryGradientColor = PrimaryGradientColor AndAlso
		temp.PrimaryGradientType = PrimaryGradientType AndAlso
		temp.PrimaryHoverColor = PrimaryHoverColor AndAlso
		temp.PrimaryHoverGradientColor = PrimaryHoverGradientColor AndAlso
		temp.PrimaryHoverGradientType = PrimaryHoverGradientType AndAlso
		temp.PrimaryRoundedCorners = PrimaryRoundedCorners AndAlso
		temp.PrimarySpacing = PrimarySpacing AndAlso
		temp.PrimaryTextPosition = PrimaryTextPosition AndAlso
		temp.PrimaryShowCaret = PrimaryShowCaret AndAlso
		temp.SecondaryBorderColor = SecondaryBorderColor AndAlso
		temp.SecondaryBorderRadiusStyle = SecondaryBorderRadiusStyle AndAlso
		temp.SecondaryBorderThickness = SecondaryBorderThickness AndAlso
		temp.SecondaryBorderType = SecondaryBorderType AndAlso
		temp.SecondaryColor = SecondaryColor AndAlso
		temp.SecondaryGradientColor = SecondaryGradientColor AndAlso
		temp.SecondaryGradientType = SecondaryGradientType AndAlso
		temp.SecondaryHoverColor = SecondaryHoverColor AndAlso
		temp.SecondaryHoverGradientColor = SecondaryHoverGradientColor AndAlso
		temp.SecondaryHoverGradientType = SecondaryHoverGradientType AndAlso
		temp.SecondaryRoundedCorners = SecondaryRoundedCorners AndAlso
		temp.SecondaryTextPosition = SecondaryTextPosition AndAlso
		temp.SecondarySpacing = SecondarySpacing AndAlso
		temp.SecondaryShowCaret = SecondaryShowCaret AndAlso
		JsonConvert.SerializeObject(temp.PrimaryTextFont) = JsonConvert.SerializeObject(PrimaryTextFont) AndAlso
		JsonConvert.SerializeObject(temp.SecondaryTextFont) = JsonConvert.SerializeObject(SecondaryTextFont)

			' Branch is excluded by JsonIgnore, but the random IDs are included, so two trees
			' built separately with the same names still differ.
			response = response AndAlso If(compareElements, JsonConvert.SerializeObject(temp.Elements) = JsonConvert.SerializeObject(Elements), True)

			Return response
		End Function

		''' <summary>
		''' A non-MenuConfiguration argument casts to Nothing, which IsEquals turns into False.
		''' </summary>
		Public Overrides Function Equals(obj As Object) As Boolean
			Dim temp As MenuConfiguration = TryCast(obj, MenuConfiguration)

			Return IsEquals(temp)
		End Function

		Public Overrides Function GetHashCode() As Integer
			Return MyBase.GetHashCode()
		End Function
	End Class

	''' <summary>
	''' One menu entry; each constructed element gets a fresh random ID, and nested entries sit in
	''' Children.
	''' </summary>
	Public Class MenuElement
		Private m_id As String
		Public Name As String
		Public Title As String
		Public RelatifLink As String = ""
		Public Cible As String
		Public Delay As Double = 0
		Public DHTML As String
		Public Property ID As String
			Get
				Return m_id
			End Get
			Set(value As String)
				' In VB, Nothing compares equal to String.Empty, so Nothing, an empty string and
				' the text "null" all leave the generated ID in place.
				If value <> String.Empty AndAlso value <> "null" Then
					m_id = value
				End If
			End Set
		End Property
		Public Children As New List(Of MenuElement)
		''' <summary>
		''' Not serialized, so JSON copies and comparisons leave it out; only the parameterless
		''' constructor creates one.
		''' </summary>
		<JsonIgnore> Public Branch As LMHypKernelWrp11.CLMBranch

		Public Sub New()
			m_id = GenerateId()
			Branch = New LMHypKernelWrp11.CLMBranch
		End Sub

		''' <summary>
		''' Leaves Branch as Nothing, so GetLink returns an empty string for elements made this way.
		''' </summary>
		Public Sub New(name As String)
			Me.Name = name
			m_id = GenerateId()
		End Sub

		Public Sub New(name As String, branch As LMHypKernelWrp11.CLMBranch)
			Me.Name = name
			m_id = GenerateId()
			Me.Branch = branch
		End Sub

		Private Function GenerateId() As String
			Dim id As String = ""
			Using generator = New System.Security.Cryptography.RNGCryptoServiceProvider
				Dim data(5) As Byte
				generator.GetBytes(data)
				id = "@ObjectName@_MenuItem" + BitConverter.ToString(data).Replace("-", "_")
			End Using
			Return id
		End Function

		''' <summary>
		''' Reads the link from Branch rather than from the RelatifLink field, and returns an empty
		''' string when there is no Branch.
		''' </summary>
		Public Function GetLink() As String
			If Not IsNothing(Branch) Then
				Return Branch.RelatifLinkTo
			End If
			Return ""
		End Function
	End Class

	''' <summary>
	''' Immutable text/value pair; ToString returns Text, so anything that shows the object through
	''' ToString displays the text rather than the value.
	''' </summary>
	Public Class MenuType

		Private mText As String
		Private mValue As String

		Public Sub New(ByVal pText As String, ByVal pValue As String)

			mText = pText
			mValue = pValue

		End Sub

		Public ReadOnly Property Text() As String
			Get
				Return (mText)
			End Get
		End Property

		Public ReadOnly Property Value() As String
			Get
				Return (mValue)
			End Get
		End Property

		Public Overrides Function ToString() As String

			Return (mText)

		End Function

	End Class

	''' <summary>
	''' Same shape as MenuType: a fixed text/value pair shown by its Text.
	''' </summary>
	Public Class SelectType

		Private mText As String
		Private mValue As String

		Public Sub New(ByVal pText As String, ByVal pValue As String)

			mText = pText
			mValue = pValue

		End Sub

		Public ReadOnly Property Text() As String
			Get
				Return (mText)
			End Get
		End Property

		Public ReadOnly Property Value() As String
			Get
				Return (mValue)
			End Get
		End Property

		Public Overrides Function ToString() As String

			Return (mText)

		End Function

	End Class

End Namespace
