Imports System.Drawing
''' <summary>
''' Drop-down of button icons. It reports the chosen item's value through IconChanged once Init has
''' filled the list.
''' </summary>
Public Class UCjQueryIcon
	Public Event IconChanged(icon As String)
	Private m_blnInitDone As Boolean = False

	''' <summary>
	''' ToString returns text, so the combo shows text while the host receives value.
	''' </summary>
	Public Class cItem
		Public text As String
		Public value As String
		Public Overrides Function ToString() As String
			Return text
		End Function
		Public Sub New(t As String, v As String)
			text = t
			value = v
		End Sub
	End Class

	Public Sub New()
		InitializeComponent()
	End Sub
	''' <summary>
	''' Only the first call fills the list. The flag is set after filling, so selection changes made
	''' while filling raise no IconChanged.
	''' </summary>
	Public Sub Init()
		If Not m_blnInitDone Then
			Me.FillComboIcon()
			m_blnInitDone = True
		End If
	End Sub
	''' <summary>
	''' Ignored before Init. When no item matches itemsel, the current selection is kept.
	''' </summary>
	Public Sub SelectIcon(itemsel As String)
		If Not m_blnInitDone Then Exit Sub

		For Each itm As cItem In ComboIcon.Items
			If itm.value = itemsel Then
				ComboIcon.SelectedItem = itm
				Exit Sub
			End If
		Next
		m_blnInitDone = True

	End Sub

	''' <summary>
	''' Item order must match the ImageListPicto key order, because DrawItem draws the image at the
	''' item's own index. For example, item 5 "delete" draws image 5.
	''' </summary>
	Private Sub FillComboIcon()

		ComboIcon.Items.Clear()

		ComboIcon.Items.Add(New cItem(ChrW(0), "None"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE760), "arrow-l"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE761), "arrow-r"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE762), "arrow-u"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE763), "arrow-d"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE764), "delete"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE765), "plus"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE766), "minus"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE767), "check"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE768), "gear"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE769), "refresh"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE76B), "foward"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE76A), "back"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE76C), "grid"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE76D), "star"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE76E), "alert"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE76F), "info"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE770), "home"))
		ComboIcon.Items.Add(New cItem(ChrW(&HE771), "search"))

	End Sub

	Private Sub cboIcon_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboIcon.DrawItem


		'On placera ici les instructions relatives au tracé
		Dim g As Graphics = e.Graphics
		'On tape les textes dans une ComboBox

		'Avec pour chacun d'eux une une puce de couleur propre.

		'S'il ne s'agit pas de la première ligne de la liste déroulante
		'donc de la ligne permettant de sélectionner un type pour la puce
		'Pas encore d'entrée sélectionnée
		Dim Couleur As SolidBrush

		e.DrawBackground()

		' Index is -1 when no list item is being drawn, and then only the background is painted.
		If e.Index <> -1 Then

			'Ajoute le texte de chacun des éléments de la liste déroulante
			If (e.State And DrawItemState.Selected) <> 0 Then
				Couleur = SystemBrushes.HighlightText
			Else
				Couleur = SystemBrushes.WindowText
			End If

			' The disabled grey overrides the selection colour.
			If Me.Enabled = False Then
				Couleur = Brushes.Silver
			End If

			Dim itm As cItem = ComboIcon.Items(e.Index)

			' Text starts at X+30, past the 22-pixel image drawn at X+2.
			g.DrawString(itm.text, ComboIcon.Font, Couleur, CSng(e.Bounds.X + 30), CSng(e.Bounds.Y + 7))

			' The text is already drawn, so an index without an image still shows its text.
			Try
				g.DrawImage(ImageListPicto.Images.Item(e.Index), e.Bounds.X + 2, e.Bounds.Y + 1 + 1, 22, 22)
			Catch
			End Try


		End If

	End Sub

	Private Sub ComboIcon_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboIcon.SelectedIndexChanged
		If Not m_blnInitDone Then Exit Sub

		Dim itm As cItem = ComboIcon.SelectedItem
		RaiseEvent IconChanged(itm.value)
	End Sub
End Class
