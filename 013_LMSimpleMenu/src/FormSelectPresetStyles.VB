Public Class FormSelectPresetStyles

	Public m_objwrp As LMHypKernelWrp11.CLMObject
	Dim m_init As Boolean = False
	Public m_tmpcontent As String
	Dim m_kernel As LMHypKernelWrp11.CLMKernel
	Dim menuStyleManager As MenuLibraryStyleManager
	Dim m_simplemenu As OBJSimpleMenu

	Public Sub New(ByVal simplemenu As OBJSimpleMenu, ByRef kernel As LMHypKernelWrp11.CLMKernel)
		m_init = False
		m_init = True

		m_simplemenu = simplemenu
		m_kernel = kernel

		menuStyleManager = New MenuLibraryStyleManager()

		Me.InitializeComponent()
		InitForm()

		m_objwrp = m_simplemenu.m_objectwrp
		m_tmpcontent = Newtonsoft.Json.JsonConvert.SerializeObject(m_simplemenu.MenuConfiguration)

		m_init = False

	End Sub

	Private Sub InitForm()
		If Not m_init Then
			Return
		End If
		Dim menuStyles As List(Of MenuStyle) = menuStyleManager.GetMenuStyles()
		menuStyles.Insert(0, New MenuStyle(""))
		Dim currentStyle = menuStyles(0)
		For Each style In menuStyles
			Dim deserializedConf = Newtonsoft.Json.JsonConvert.DeserializeObject(Of LMSimpleMenu.Model.MenuConfiguration)(style.JsonContent)
			If m_simplemenu.MenuConfiguration.IsEquals(deserializedConf, False) Then
				currentStyle = style
				Exit For
			End If
		Next
		presetStylesCombo.DataSource = menuStyles
		presetStylesCombo.DisplayMember = "Name"
		presetStylesCombo.SelectedItem = currentStyle
	End Sub

	Private Sub presetStylesCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles presetStylesCombo.SelectedIndexChanged
		If m_init Or IsNothing(presetStylesCombo.SelectedItem) Then
			Return
		End If
		Dim selectedStyle As MenuStyle = presetStylesCombo.SelectedItem

		If String.IsNullOrEmpty(selectedStyle.Name) Then
			'do  nothing
			Return
		End If
		Dim appl = New PresetStyleApplier()
		m_simplemenu.MenuConfiguration = Newtonsoft.Json.JsonConvert.DeserializeObject(Of LMSimpleMenu.Model.MenuConfiguration)(m_tmpcontent)
		appl.ApplyStyle(m_simplemenu, selectedStyle)
		m_simplemenu.HasChanged(False)
	End Sub

	Private Sub ApplySyleButton_Click(sender As Object, e As EventArgs) Handles ApplySyleButton.Click
		Me.Close()
	End Sub

	Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
		m_simplemenu.MenuConfiguration = Newtonsoft.Json.JsonConvert.DeserializeObject(Of LMSimpleMenu.Model.MenuConfiguration)(m_tmpcontent)
		m_tmpcontent = ""

		m_simplemenu.HasChanged(True)

		Me.Close()
	End Sub

End Class
