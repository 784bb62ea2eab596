Imports System.Drawing
''' <summary>
''' Drop-down of icon positions. It shows localised names and reports the fixed value through
''' IconPositionChanged.
''' </summary>
Public Class UCjQueryIconPos
	Public Event IconPositionChanged(position As String)
	Private m_blnInitDone As Boolean = False
	''' <summary>
	''' Display names come from the strings resources of this assembly. The values sent to the host
	''' are not localised.
	''' </summary>
	Private ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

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
	''' Selects "top" before setting the flag, so the default choice raises no IconPositionChanged.
	''' </summary>
	Public Sub Init()
		If Not m_blnInitDone Then
			Me.FillComboIconPosition()
			Me.ComboIconPos.SelectedItem = Me.ComboIconPos.Items(0)
			m_blnInitDone = True
		End If
	End Sub
	''' <summary>
	''' Ignored before Init. When no value matches, the current selection is kept.
	''' </summary>
	Public Sub SelectIconPosition(itemsel As String)
		If Not m_blnInitDone Then Exit Sub

		For Each itm As cItem In ComboIconPos.Items
			If itm.value = itemsel Then
				ComboIconPos.SelectedItem = itm
				Exit Sub
			End If
		Next
		m_blnInitDone = True

	End Sub

	''' <summary>
	''' Items(0) must stay "top", since Init selects index 0 as the default.
	''' </summary>
	Public Sub FillComboIconPosition()
		'Remplissage de la liste Combo
		ComboIconPos.Items.Clear()
		ComboIconPos.Items.Add(New cItem(ResMan.GetString("RES_ICON_POS_TOP"), "top"))
		ComboIconPos.Items.Add(New cItem(ResMan.GetString("RES_ICON_POS_BOTTOM"), "bottom"))
		ComboIconPos.Items.Add(New cItem(ResMan.GetString("RES_ICON_POS_LEFT"), "left"))
		ComboIconPos.Items.Add(New cItem(ResMan.GetString("RES_ICON_POS_RIGHT"), "right"))
		ComboIconPos.Items.Add(New cItem(ResMan.GetString("RES_ICON_POS_NO_TEXT"), "notext"))

	End Sub
	Private Sub cboIcon_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)


		'On placera ici les instructions relatives au tracé
		Dim g As Graphics = e.Graphics
		'On tape les textes dans une ComboBox

		'Avec pour chacun d'eux une une puce de couleur propre.

		'S'il ne s'agit pas de la première ligne de la liste déroulante
		'donc de la ligne permettant de sélectionner un type pour la puce
		'Pas encore d'entrée sélectionnée
		Dim Couleur As SolidBrush

		e.DrawBackground()

		If e.Index <> -1 Then

			If (e.State And DrawItemState.Selected) <> 0 Then
				Couleur = SystemBrushes.HighlightText
			Else
				Couleur = SystemBrushes.WindowText
			End If

			If Me.Enabled = False Then
				Couleur = Brushes.Silver
			End If

			Try
				g.DrawImage(ImageListPicto.Images.Item(e.Index), e.Bounds.X + 2, e.Bounds.Y + 1 + 1, 22, 22)
			Catch
			End Try

		End If

	End Sub

	Private Sub ComboIconPos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboIconPos.SelectedIndexChanged
		' Selection changes made while filling or setting the default are not reported.
		If Not m_blnInitDone Then Exit Sub

		Dim itm As cItem = ComboIconPos.SelectedItem
		RaiseEvent IconPositionChanged(itm.value)
	End Sub
End Class
