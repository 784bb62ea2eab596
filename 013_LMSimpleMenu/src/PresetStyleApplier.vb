''' <summary>
''' Copies settings onto a menu's configuration through its by-name indexer. ApplyStyle reads a
''' style's parsed dictionary, and ApplyDefault reads a factory default serialized into one. Both
''' skip Elements, so existing items survive, and the indexer drops keys that match no field.
''' </summary>
Public Class PresetStyleApplier

	Public Sub New()
	End Sub

	Public Sub ApplyStyle(ByRef simplemenu As OBJSimpleMenu, menuStyle As MenuStyle)
		For Each value In menuStyle.Properties
			If value.Key = "Elements" Then
				Continue For
			End If
			simplemenu.MenuConfiguration(value.Key) = value.Value
		Next
	End Sub

	Public Sub ApplyDefault(ByRef simplemenu As OBJSimpleMenu)
		Dim defaultConfiguration = MenuConfigurationFactory.CreateDefaultConfiguration(simplemenu.GetKernel())
		Dim str = Newtonsoft.Json.JsonConvert.SerializeObject(defaultConfiguration)
		Dim dic = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, Object))(str)
		For Each value In dic
			If value.Key = "Elements" Then
				Continue For
			End If
			simplemenu.MenuConfiguration(value.Key) = value.Value
		Next
	End Sub
End Class
