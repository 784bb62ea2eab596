''' <summary>
''' Holds a named style whose JSON text is parsed once, at construction, into a key/value
''' dictionary, with the raw text kept beside it; the keys are read as MenuConfiguration field names
''' when the style is applied or matched.
''' </summary>
Public Class MenuStyle
	Private _name As String
	Public ReadOnly Properties As Dictionary(Of String, Object)
	Public ReadOnly JsonContent As String
	Public Property Name As String
		Get
			Return _name
		End Get
		Private Set(value As String)
			_name = value
		End Set
	End Property

	Public Sub New(name As String, Optional styleContent As String = "")
		_name = name
		Properties = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(styleContent)
		JsonContent = styleContent
	End Sub
End Class
