' Provides a property panel for one navbar object: the bar's icon position, normal and active
' colours and fonts, and the caption, active flag, icon and link of whichever item is selected in
' the embedded item editor. The constructor fetches the kernel from the wrapped object, and Init
' then fills the child controls and sets m_blnInitDone. Each edit handler records an undo step on
' the kernel before changing the navbar model. It then writes the item list back through the item
' editor and calls RedrawObject, so the kernel is notified and the navbar regenerated. Reset swaps
' in another navbar and object, then runs Init again.
Imports LanneTec.LMString
Imports LanneTec.Lib
Imports System.Windows.Forms

Public Class TabjQNavbar
	Inherits System.Windows.Forms.UserControl
	Public m_objwrp As LMHypKernelWrp11.CLMObject
	Public m_kernel As LMHypKernelWrp11.CLMKernel
	Public lang As String
	Public slang As String
	Dim m_jQNavbar As OBJjQNavbar
	Dim m_blnInitDone As Boolean = False

	Dim ResMan As New Resources.ResourceManager("NorlaBex.strings", Me.GetType().Assembly)
	''' <summary>
	''' Splits the application language at "-", so "fr-FR" gives lang "fr" and slang "FR". The item
	''' panel stays disabled until the item editor reports a selection.
	''' </summary>
	Public Sub New(objmanage As OBJjQNavbar, obj As LMHypKernelWrp11.CLMObject)
		Dim d() As String
		m_jQNavbar = objmanage
		m_objwrp = obj
		m_objwrp.GetKernel(m_kernel)
		m_kernel.GetAppliactionLanguage(lang)
		d = lang.Split("-")
		Me.lang = d(0)
		Me.slang = d(1)

		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		Call LanneTec.VBHelpers.LMInitControls(Me.Controls)

		panProps.Enabled = False

	End Sub

	Private WithEvents m_panel As System.Windows.Forms.Panel

	''' <summary>
	''' Later calls do nothing until Reset clears the flag. An exception while filling the name/alt
	''' control or the icon position is ignored, so the rest of Init still runs.
	''' </summary>
	Public Sub Init()
		If m_blnInitDone Then Return
		Try
			UcManageNameAndAlt1.Init(m_kernel, m_objwrp, m_jQNavbar.GetPresetName)

			FilljQNavbarTab()

		Catch
		End Try

		' Assigning the WithEvents field hooks m_panel_SizeChanged to panScroller's resize events.
		m_panel = panScroller

		' The item editor is rebuilt on every Init so it is bound to the current navbar. Assigning
		' the WithEvents field re-attaches the SelectionChanged and NeedsRefresh handlers to the
		' new instance.
		If Not (UcItemEditor1 Is Nothing) Then
			panScroller.Controls.Remove(UcItemEditor1)
			UcItemEditor1.Dispose()
		End If
		UcItemEditor1 = New UCItemEditor
		panScroller.Controls.Add(UcItemEditor1)
		UcItemEditor1.Name = "UcItemEditor1"
		UcItemEditor1.Init(m_jQNavbar, panScroller)

		UCjQueryIcon1.Init()
		' Called directly once so the scrollbars fit the new editor before any resize happens.
		m_panel_SizeChanged(Nothing, Nothing)

		UCStyleCSS1.Init(m_kernel)
		UCStyleCSS2.Init(m_kernel)

		UCStyleCSS1.HideTrans = False
		UCStyleCSS2.HideTrans = False
		UCStyleCSS1.Couleur = m_jQNavbar.m_ColorNormal
		UCStyleCSS2.Couleur = m_jQNavbar.m_ColorActive
		' Set last, so the icon-position and active-checkbox handlers ignore the change events
		' raised while the controls are being filled above.
		m_blnInitDone = True
	End Sub

	Public Sub Reset(objmanage As OBJjQNavbar, obj As LMHypKernelWrp11.CLMObject)
		m_blnInitDone = False
		m_jQNavbar = objmanage
		m_objwrp = obj
		Init()
	End Sub

	Private Sub RedrawPage()
		m_jQNavbar.ReGenerate()
	End Sub
	''' <summary>
	''' Notifies the kernel that this object's properties changed, then regenerates the navbar.
	''' </summary>
	Private Sub RedrawObject()
		m_kernel.ReflectPropertyChange(m_objwrp.objectname)
		RedrawPage()
	End Sub

	Private Sub FilljQNavbarTab()
		UCjQueryIconPos.Init()
		UCjQueryIconPos.SelectIconPosition(m_jQNavbar.m_iconpos)
	End Sub

	Private Sub m_panel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_panel.SizeChanged
		Try
			' ReajustScrollbars can move the view, so the scroll position is saved first and
			' restored afterwards.
			Dim positionA As Point = panScroller.AutoScrollPosition
			UcItemEditor1.ReajustScrollbars()
			panScroller.AutoScrollPosition = positionA
		Catch
		End Try
	End Sub

	''' <summary>
	''' A null item means nothing is selected, so the edit panel is disabled. The tree is redrawn
	''' from the root in both cases.
	''' </summary>
	Private Sub UcItemEditor1_SelectionChanged(ByRef newitem As jQNavItem) Handles UcItemEditor1.SelectionChanged
		If Not (newitem Is Nothing) Then
			FillItemPanel(newitem)
		Else
			panProps.Enabled = False
		End If
		UcItemEditor1.RefreshTree(UCItemEditor.MIstruct.root)
	End Sub
	Private Sub UcItemEditor1_NeedsRefresh() Handles UcItemEditor1.NeedsRefresh

		m_kernel.ReflectPropertyChange(m_objwrp.objectname)
		RedrawPage()
	End Sub
	Private Sub CjQueryIconPos_IconPositionChanged(ByVal value As String) Handles UCjQueryIconPos.IconPositionChanged
		If Not m_blnInitDone Then Exit Sub
		m_kernel.PushUndoModifyObject(m_objwrp, False)
		m_jQNavbar.m_iconpos = value
		RedrawObject()
	End Sub

#Region "edit panel"
	''' <summary>
	''' Focusing and selecting the caption lets the user type a new caption over it at once.
	''' </summary>
	Private Sub FillItemPanel(ByRef item As jQNavItem)
		txtCaption.Text = item.m_caption
		txtCaption.SelectAll()
		txtCaption.Focus()

		CheckActive.Checked = item.m_active

		UCjQueryIcon1.SelectIcon(item.m_data_icon)

		RefreshTextLinkInPanel(item.m_branch, txtLink)
		panProps.Enabled = True
	End Sub


	Private Sub txtCaption_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtCaption.KeyDown
		If UcItemEditor1.mis_edit Is Nothing Then Exit Sub
		' Enter commits through the same path as leaving the box. Suppressing the key press keeps
		' Enter from reaching the text box.
		If e.KeyCode = Keys.Enter Then
			e.SuppressKeyPress = True
			txtCaption_LostFocus(Nothing, Nothing)
		End If

	End Sub
	Private Sub txtCaption_LostFocus(sender As System.Object, e As System.EventArgs) Handles txtCaption.LostFocus
		If UcItemEditor1.mis_edit Is Nothing Then Exit Sub

		' Returning early when the text is unchanged means no empty undo step is recorded just
		' because focus moved.
		If UcItemEditor1.mis_edit.m_jQNavItem.m_caption = txtCaption.Text Then Exit Sub

		m_kernel.PushUndoModifyObject(m_objwrp, False)
		UcItemEditor1.mis_edit.m_jQNavItem.m_caption = txtCaption.Text

		UcItemEditor1.CommitItemsToListLisview()
		UcItemEditor1.RefreshTree(UCItemEditor.MIstruct.root)
		RedrawObject()
	End Sub

	Private Sub CheckActive_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckActive.CheckedChanged
		If Not m_blnInitDone Then Exit Sub
		If UcItemEditor1.mis_edit.m_jQNavItem.m_active = CheckActive.Checked Then Exit Sub

		m_kernel.PushUndoModifyObject(m_objwrp, False)
		' Checking the box goes through the editor's activeSelectedItem. Unchecking only clears
		' the flag on the edited item.
		If CheckActive.Checked Then
			UcItemEditor1.activeSelectedItem()
		Else
			UcItemEditor1.mis_edit.m_jQNavItem.m_active = False
		End If

		UcItemEditor1.CommitItemsToListLisview()
		UcItemEditor1.RefreshTree(UCItemEditor.MIstruct.root)
		RedrawObject()
	End Sub

	Private Sub ComboIcon_SelectedIndexChanged(ByVal value As String) Handles UCjQueryIcon1.IconChanged
		If UcItemEditor1.mis_edit Is Nothing Then Exit Sub
		If UcItemEditor1.mis_edit.m_jQNavItem.m_data_icon = value Then Exit Sub

		m_kernel.PushUndoModifyObject(m_objwrp, False)
		UcItemEditor1.mis_edit.m_jQNavItem.m_data_icon = value

		UcItemEditor1.CommitItemsToListLisview()
		UcItemEditor1.RefreshTree(UCItemEditor.MIstruct.root)
		RedrawObject()
	End Sub

	''' <summary>
	''' Every prefix or suffix test below copies LinkTo unchanged, and so does the final fallback.
	''' Only two cases give different text. A gadget link becomes "GADGET : " plus the name whose id
	''' matches GadgetID, and the last match in the list wins. A .pag link whose parameter starts
	''' with "#ANCHOR_" gets the parameter appended: "page2.pag" with "#ANCHOR_top" shows
	''' "page2.pag#ANCHOR_top".
	''' </summary>
	Private Sub RefreshTextLinkInPanel(ByVal b As LMHypKernelWrp11.CLMBranch, tb As TextBox)

		tb.Text = ""
		If b Is Nothing Then Exit Sub
		If b.LinkTo = "" Then Exit Sub

		If UCase(Mid(b.LinkTo, 1, 6)) = "MAILTO" Then tb.Text = b.LinkTo
		If UCase(Mid(b.LinkTo, 1, 4)) = "TEL:" Then tb.Text = b.LinkTo
		If UCase(Mid(b.LinkTo, 1, 8)) = "#ANCHOR_" Then tb.Text = b.LinkTo
		If UCase(Mid(b.LinkTo, 1, 11)) = "JAVASCRIPT:" Then tb.Text = b.LinkTo

		If LanneTec.VBHelpers.IsExternalLink(b.LinkTo) Then tb.Text = b.LinkTo
		If UCase(Microsoft.VisualBasic.Strings.Right(b.LinkTo, 3)) = "PAG" Then tb.Text = b.LinkTo
		If UCase(Microsoft.VisualBasic.Strings.Right(b.LinkTo, 3)) = "EXE" Then tb.Text = b.LinkTo
		If UCase(Microsoft.VisualBasic.Strings.Right(b.LinkTo, 3)) = "COM" Then tb.Text = b.LinkTo

		If UCase(Mid(b.LinkTo, 1, 6)) = "GADGET" And b.GadgetID > 0 Then
			Dim i As Integer
			Dim GadList() As Integer
			Dim GadNameList() As String
			Dim GadName As String
			m_kernel.GetListGadget(GadList, GadNameList)
			For i = 0 To UBound(GadList)
				If GadList(i) = b.GadgetID Then
					GadName = GadNameList(i)
				End If
			Next
			tb.Text = "GADGET : " & GadName
		End If
		Dim sl As String
		sl = b.LinkTo
		sl = sl.ToLower()
		If UCase(Mid(b.Parameter, 1, 8)) = "#ANCHOR_" And sl.EndsWith(".pag") Then
			tb.Text = b.LinkTo & b.Parameter
		End If
		If tb.Text = "" Then tb.Text = b.LinkTo
	End Sub

	Private Sub butLinkt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butLink.Click
		If UcItemEditor1.mis_edit Is Nothing Then Exit Sub

		Dim lang As String
		m_kernel.GetAppliactionLanguage(lang)

		' The dialog edits a copy of the branch, so Cancel leaves the item untouched. The undo
		' step and the copy-back happen only on OK.
		Dim b As LMHypKernelWrp11.CLMBranch = New LMHypKernelWrp11.CLMBranch
		UcItemEditor1.mis_edit.m_jQNavItem.m_branch.CopyTo(b)
		Dim f As New LanneTec.FormBranch(lang, m_kernel)
		f.SetKernelBranch(m_kernel, b)
		' The first open form is the dialog's owner.
		If f.ShowDialog(Application.OpenForms.Item(0)) = Windows.Forms.DialogResult.OK Then
			m_kernel.PushUndoModifyObject(m_objwrp, False)
			b.CopyTo(UcItemEditor1.mis_edit.m_jQNavItem.m_branch)

			UcItemEditor1.CommitItemsToListLisview()

			RefreshTextLinkInPanel(b, txtLink)

		End If
		f.Dispose()
		f = Nothing

	End Sub
	Private Sub butLinkDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butLinkDelete.Click
		If UcItemEditor1.mis_edit Is Nothing Then Exit Sub

		m_kernel.PushUndoModifyObject(m_objwrp, False)
		' Only the link target is cleared. The branch's other fields, such as its parameter, stay
		' as they were.
		UcItemEditor1.mis_edit.m_jQNavItem.m_branch.LinkTo = ""
		UcItemEditor1.CommitItemsToListLisview()
		RefreshTextLinkInPanel(UcItemEditor1.mis_edit.m_jQNavItem.m_branch, txtLink)

	End Sub

#End Region
	''' <summary>
	''' Copies the colour from the first style control into the navbar's normal colour. The next
	''' handler does the same for the active colour.
	''' </summary>
	Private Sub UCStyleCSS1_SettingChanged() Handles UCStyleCSS1.SettingChanged
		m_kernel.PushUndoModifyObject(m_objwrp, False)
		m_jQNavbar.m_ColorNormal = UCStyleCSS1.Couleur
		RedrawObject()
	End Sub
	Private Sub UCStyleCSS2_SettingChanged() Handles UCStyleCSS2.SettingChanged
		m_kernel.PushUndoModifyObject(m_objwrp, False)
		m_jQNavbar.m_ColorActive = UCStyleCSS2.Couleur
		RedrawObject()
	End Sub

	Private Sub ButPrjH1_Click(sender As System.Object, e As System.EventArgs) Handles ButPrjH1.Click

		m_kernel.PushUndoModifyObject(m_objwrp, False)

		' The new font object is replaced at once by the navbar's own font object, which is
		' assigned back after the dialog closes. The undo step is recorded before the dialog
		' opens, whatever the user picks.
		Dim fnt As New LMUtilRes11.CLogFont("", 0, 0)
		fnt = m_jQNavbar.m_textFontNormal

		Dim f As New LanneTec.FormChooseFont(m_kernel)
		f.ChooseFontStr(fnt.fontcolorStr)
		f.Dispose()
		m_jQNavbar.m_textFontNormal = fnt

		m_kernel.ReflectPropertyChange(m_objwrp.objectname)
		m_jQNavbar.ReGenerate()
	End Sub

	''' <summary>
	''' Same flow as the button above, but applied to the navbar's active-state font.
	''' </summary>
	Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
		m_kernel.PushUndoModifyObject(m_objwrp, False)

		Dim fnt As New LMUtilRes11.CLogFont("", 0, 0)
		fnt = m_jQNavbar.m_textFontActive

		Dim f As New LanneTec.FormChooseFont(m_kernel)
		f.ChooseFontStr(fnt.fontcolorStr)
		f.Dispose()
		m_jQNavbar.m_textFontActive = fnt

		m_kernel.ReflectPropertyChange(m_objwrp.objectname)
		m_jQNavbar.ReGenerate()
	End Sub


End Class
