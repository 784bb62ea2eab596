' Handles the editing controls for slider, select, radio, checkbox, file, date and submit
' elements, as well as the form-wide color and validation settings. Each change is written
' directly into the JSON held in m_form.m_content. Element handlers address the entry at
' ElementsListbox.SelectedIndex in the "elements" array, and most of them return early while
' panelInitializing is set. Writes follow a PushUndo call. The object is then redrawn at once, or,
' for caption text boxes, changedSomething is set and the redraw waits for the Leave event. Choice
' lists are changed by building a fresh JSON array, and the list box, default combo and button
' states are then resynced through the Fill...FromObject helpers.
Imports System.ComponentModel

Imports Kernel
Imports Kernel.Wrp
Imports LMKernel
Imports LMUtils
Imports System.Web

Imports LMWebCreatorCommon
Imports LitJson

Partial Public Class TabLMSimpleForm
  Inherits UserControl

#Region "EditSlider editing events"
  ''' <summary>
  ''' Keeps the selected slider's caption and variableName equal to the text box. Each field that
  ''' differs gets its own PushUndo, so one keystroke that changes both records two entries. The
  ''' element list is refilled on every keystroke, but the object redraw is deferred to the Leave
  ''' handler through changedSomething.
  ''' </summary>
  Private Sub EditSliderCaption_TextChanged(sender As Object, e As EventArgs) Handles EditSliderCaption.TextChanged

    ' Setting Text while the panel loads the selected element raises this event too. The guard
    ' keeps that load from writing JSON or pushing undo entries.
    If panelInitializing = True Then Exit Sub

    ' Comparing first means that text already equal to the stored caption neither writes nor
    ' records undo.
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption").ToString <> EditSliderCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption") = EditSliderCaption.Text
      changedSomething = True
    End If

    'for the moment we chose to have same name for variable and title
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName").ToString <> EditSliderCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName") = EditSliderCaption.Text
      changedSomething = True
    End If

    FillElementsListbox()

  End Sub

  ''' <summary>
  ''' Redraws only if a keystroke actually changed the JSON since the last redraw. Clearing the flag
  ''' stops a later Leave with no edits from redrawing again.
  ''' </summary>
  Private Sub EditSliderCaption_Leave(sender As Object, e As EventArgs) Handles EditSliderCaption.Leave
    If changedSomething = True Then
      RedrawObject()
      changedSomething = False
    End If
  End Sub

  ''' <summary>
  ''' The slider default is stored as text through ToString, so a value of 5 is saved as "5". Unlike
  ''' captions, each change redraws at once.
  ''' </summary>
  Private Sub EditSliderDefaultValue_ValueChanged(sender As Object, e As EventArgs) Handles EditSliderDefaultValue.ValueChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue") = EditSliderDefaultValue.Value.ToString
    RedrawObject()
  End Sub

  ''' <summary>
  ''' Min is stored as text in the same way as the default value, with an immediate redraw.
  ''' </summary>
  Private Sub EditSliderMin_ValueChanged(sender As Object, e As EventArgs) Handles EditSliderMin.ValueChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("min") = EditSliderMin.Value.ToString
    RedrawObject()
  End Sub

  ''' <summary>
  ''' Max is stored as text in the same way as min, with an immediate redraw.
  ''' </summary>
  Private Sub EditSliderMax_ValueChanged(sender As Object, e As EventArgs) Handles EditSliderMax.ValueChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("max") = EditSliderMax.Value.ToString
    RedrawObject()
  End Sub

#End Region

#Region "EditSelect editing events"

  ''' <summary>
  ''' Uses the same caption and variableName mirroring as the slider caption, applied to the
  ''' selected select element.
  ''' </summary>
  Private Sub EditSelectCaption_TextChanged(sender As Object, e As EventArgs) Handles EditSelectCaption.TextChanged

    If panelInitializing = True Then Exit Sub

    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption").ToString <> EditSelectCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption") = EditSelectCaption.Text
      changedSomething = True
    End If

    'for the moment we chose to have same name for variable and title
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName").ToString <> EditSelectCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName") = EditSelectCaption.Text
      changedSomething = True
    End If

    FillElementsListbox()

  End Sub

  ''' <summary>
  ''' Redraws only after a caption edit changed the JSON, then clears the shared flag.
  ''' </summary>
  Private Sub EditSelectCaption_Leave(sender As Object, e As EventArgs) Handles EditSelectCaption.Leave
    If changedSomething = True Then
      RedrawObject()
      changedSomething = False
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds both the choices list box and the default-choice combo from the element's "choices"
  ''' array, then updates the button states and reselects the stored default. Refilling the list box
  ''' drops its selection, so callers that need to keep it save SelectedIndex before the call and
  ''' restore it afterwards.
  ''' </summary>
  Private Sub FillSelectOptionsFromObject()
    Dim numoptions As Integer

    ' With an empty choices array the count is 0, the loop body never runs and both controls stay
    ' empty.
    numoptions = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count
    EditSelectChoices.Items.Clear()
    EditSelectDefaultChoice.Items.Clear()

    For i = 0 To numoptions - 1
      EditSelectChoices.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
      EditSelectDefaultChoice.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
    Next

    ' Runs after the refill, because the button states depend on the new item count and on the
    ' cleared selection.
    ManageEnableDisableSelectChoiceButtons()
    FillSelectDefaultChoiceComboBox()
  End Sub

  ''' <summary>
  ''' Radio counterpart of FillSelectOptionsFromObject, reading the same "choices" array into the
  ''' radio list box and combo.
  ''' </summary>
  Private Sub FillRadioOptionsFromObject()
    Dim numoptions As Integer

    numoptions = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count
    EditRadioChoices.Items.Clear()
    EditRadioDefaultChoice.Items.Clear()

    For i = 0 To numoptions - 1
      EditRadioChoices.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
      EditRadioDefaultChoice.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
    Next

    ManageEnableDisableRadioChoiceButtons()
    FillRadioDefaultChoiceComboBox()
  End Sub

  ''' <summary>
  ''' Checkbox counterpart of the same refill. Its default-selection step reads defaultValue as an
  ''' array instead of a single string.
  ''' </summary>
  Private Sub FillCheckboxOptionsFromObject()
    Dim numoptions As Integer

    numoptions = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count
    EditCheckboxChoices.Items.Clear()
    EditCheckboxDefaultChoice.Items.Clear()

    For i = 0 To numoptions - 1
      EditCheckboxChoices.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
      EditCheckboxDefaultChoice.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
    Next

    ManageEnableDisableCheckboxChoiceButtons()
    FillCheckboxDefaultChoiceComboBox()
  End Sub

  ''' <summary>
  ''' Delete needs only a selection. Down needs a selection, at least two items and an index below
  ''' the last. Up needs a selection, at least two items and an index above 0. With three items,
  ''' index 0 enables Delete and Down, index 2 enables Delete and Up, and index 1 enables all three.
  ''' These bounds keep the move handlers from reading past either end of the choices array.
  ''' </summary>
  Private Sub ManageEnableDisableSelectChoiceButtons()

    If EditSelectChoices.SelectedIndex = ListBox.NoMatches Then
      EditSelectDeleteButton.Enabled = False
    Else
      EditSelectDeleteButton.Enabled = True
    End If

    ' VB's And evaluates all three operands, which causes no harm here because each operand is a
    ' plain comparison.
    If Not EditSelectChoices.SelectedIndex = ListBox.NoMatches And
       EditSelectChoices.Items.Count > 1 And
       Not EditSelectChoices.SelectedIndex >= EditSelectChoices.Items.Count - 1 Then
      EditSelectDownButton.Enabled = True
    Else
      EditSelectDownButton.Enabled = False
    End If

    If Not EditSelectChoices.SelectedIndex = ListBox.NoMatches And
       EditSelectChoices.Items.Count > 1 And
       Not EditSelectChoices.SelectedIndex <= 0 Then
      EditSelectUpButton.Enabled = True
    Else
      EditSelectUpButton.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Applies the same enable rules as the select buttons to the radio choices list.
  ''' </summary>
  Private Sub ManageEnableDisableRadioChoiceButtons()
    If EditRadioChoices.SelectedIndex = ListBox.NoMatches Then
      EditRadioDeleteButton.Enabled = False
    Else
      EditRadioDeleteButton.Enabled = True
    End If

    If Not EditRadioChoices.SelectedIndex = ListBox.NoMatches And
       EditRadioChoices.Items.Count > 1 And
       Not EditRadioChoices.SelectedIndex >= EditRadioChoices.Items.Count - 1 Then
      EditRadioDownButton.Enabled = True
    Else
      EditRadioDownButton.Enabled = False
    End If

    If Not EditRadioChoices.SelectedIndex = ListBox.NoMatches And
       EditRadioChoices.Items.Count > 1 And
       Not EditRadioChoices.SelectedIndex <= 0 Then
      EditRadioUpButton.Enabled = True
    Else
      EditRadioUpButton.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Applies the same enable rules as the select buttons to the checkbox choices list.
  ''' </summary>
  Private Sub ManageEnableDisableCheckboxChoiceButtons()
    If EditCheckboxChoices.SelectedIndex = ListBox.NoMatches Then
      EditCheckboxDeleteButton.Enabled = False
    Else
      EditCheckboxDeleteButton.Enabled = True
    End If

    If Not EditCheckboxChoices.SelectedIndex = ListBox.NoMatches And
       EditCheckboxChoices.Items.Count > 1 And
       Not EditCheckboxChoices.SelectedIndex >= EditCheckboxChoices.Items.Count - 1 Then
      EditCheckboxDownButton.Enabled = True
    Else
      EditCheckboxDownButton.Enabled = False
    End If

    If Not EditCheckboxChoices.SelectedIndex = ListBox.NoMatches And
       EditCheckboxChoices.Items.Count > 1 And
       Not EditCheckboxChoices.SelectedIndex <= 0 Then
      EditCheckboxUpButton.Enabled = True
    Else
      EditCheckboxUpButton.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' The new choice is appended to the end of the JSON array. Empty text adds nothing, but the list
  ''' is still refilled and the object redrawn.
  ''' </summary>
  Private Sub EditSelectChoiceAdd_Click(sender As Object, e As EventArgs) Handles EditSelectChoiceAdd.Click
    Dim selElt As Integer

    If EditSelectNewChoice.Text <> "" Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Add(EditSelectNewChoice.Text)
      EditSelectNewChoice.Text = ""
      ' Focus returns to the entry box so that several choices can be typed in a row.
      EditSelectNewChoice.Focus()
    End If

    ' The refill clears the selection, so it is saved here. Restoring the old index keeps the same
    ' item highlighted, because appending never shifts earlier entries. A saved -1 restores no
    ' selection.
    selElt = EditSelectChoices.SelectedIndex
    FillSelectOptionsFromObject()
    EditSelectChoices.SelectedIndex = selElt
    RedrawObject()

  End Sub

  ''' <summary>
  ''' Selection only changes which buttons are enabled; the JSON is not touched.
  ''' </summary>
  Private Sub EditSelectChoices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditSelectChoices.SelectedIndexChanged

    ManageEnableDisableSelectChoiceButtons()
  End Sub

  ''' <summary>
  ''' Removes the selected choice by copying every other entry into a new array and putting that
  ''' array in place of "choices". For example, deleting B from [A,B,C] yields [A,C], and
  ''' reselecting index 1 highlights C. Deleting C leaves the saved index 2 past the end, so nothing
  ''' is selected.
  ''' </summary>
  Private Sub EditSelectDeleteButton_Click(sender As Object, e As EventArgs) Handles EditSelectDeleteButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditSelectChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditSelectChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        If i <> EditSelectChoices.SelectedIndex Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillSelectOptionsFromObject()
      If selElt < EditSelectChoices.Items.Count Then
        EditSelectChoices.SelectedIndex = selElt
      End If
      RedrawObject()
    End If

  End Sub

  ''' <summary>
  ''' Moves the selected choice one place up. Entries are copied into a new array with the selected
  ''' entry and the one above it swapped, and the new array then replaces "choices".
  ''' </summary>
  Private Sub EditSelectUpButton_Click(sender As Object, e As EventArgs) Handles EditSelectUpButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditSelectChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditSelectChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        ' On reaching the entry above the selection, the loop adds the selected entry and then the
        ' one above it. It then advances i so the selected entry is not copied twice, since VB
        ' lets the body change a For counter. For example, [A,B,C] with index 2: i=0 adds A; i=1
        ' adds C then B, i becomes 2 and Next ends the loop, giving [A,C,B]. With index 0 no i
        ' matches and the order is unchanged, but the Up button is disabled in that case.
        If i = EditSelectChoices.SelectedIndex - 1 Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i + 1))
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
          i += 1
        Else
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillSelectOptionsFromObject()
      ' The selection follows the moved item, here from index 2 to 1. The range check covers a
      ' move from index 0 to -1.
      selElt -= 1
      If selElt >= 0 And selElt < EditSelectChoices.Items.Count Then
        EditSelectChoices.SelectedIndex = selElt
      End If

      RedrawObject()
    End If

  End Sub

  ''' <summary>
  ''' Moves the selected choice one place down by swapping it with the entry after it. For example,
  ''' [A,B,C] with index 0 becomes [B,A,C] and the selection moves to 1. Reading (i + 1) requires an
  ''' index below the last, which is the only case in which the Down button is enabled. Entries are
  ''' copied as their ToString text, so the new array holds strings.
  ''' </summary>
  Private Sub EditSelectDownButton_Click(sender As Object, e As EventArgs) Handles EditSelectDownButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditSelectChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditSelectChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        If i = EditSelectChoices.SelectedIndex Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i + 1).ToString)
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
          i += 1
        Else
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillSelectOptionsFromObject()
      selElt += 1
      If selElt >= 0 And selElt < EditSelectChoices.Items.Count Then
        EditSelectChoices.SelectedIndex = selElt
      End If

      RedrawObject()
    End If

  End Sub

  ''' <summary>
  ''' Clears and refills the default-choice combo from "choices", then selects the item whose text
  ''' equals the stored defaultValue string. If nothing matches, the combo keeps no selection. If
  ''' duplicates match, the last one wins, because the loop does not stop at the first match.
  ''' </summary>
  Private Sub FillSelectDefaultChoiceComboBox()
    Dim numoptions As Integer

    EditSelectDefaultChoice.Items.Clear()

    numoptions = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
    For i = 0 To numoptions
      EditSelectDefaultChoice.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
    Next

    For i = 0 To EditSelectDefaultChoice.Items.Count - 1
      If EditSelectDefaultChoice.Items.Item(i).ToString = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").ToString Then
        EditSelectDefaultChoice.SelectedIndex = i
      End If
    Next
  End Sub

  ''' <summary>
  ''' Radio version of the default fill, matching items against a single defaultValue string.
  ''' </summary>
  Private Sub FillRadioDefaultChoiceComboBox()
    Dim numoptions As Integer

    EditRadioDefaultChoice.Items.Clear()

    numoptions = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
    For i = 0 To numoptions
      EditRadioDefaultChoice.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
    Next

    For i = 0 To EditRadioDefaultChoice.Items.Count - 1
      If EditRadioDefaultChoice.Items.Item(i).ToString = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").ToString Then
        EditRadioDefaultChoice.SelectedIndex = i
      End If
    Next
  End Sub

  ''' <summary>
  ''' A checkbox defaultValue is a JSON array, so each combo item is checked against every entry.
  ''' The combo holds one selection, so the last item in choice order that appears anywhere in
  ''' defaultValue ends up selected. For example, choices [A,B,C] with defaultValue [C,A]: i=0
  ''' selects 0, then i=2 selects 2, so C is shown.
  ''' </summary>
  Private Sub FillCheckboxDefaultChoiceComboBox()
    Dim numoptions As Integer
    Dim txtItem As String
    Dim wasInitializing As Boolean = panelInitializing

    EditCheckboxDefaultChoice.Items.Clear()

    numoptions = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
    For i = 0 To numoptions
      EditCheckboxDefaultChoice.Items.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
    Next

    ' Forcing the flag on stops the SelectedIndex changes below from running
    ' EditCheckboxDefaultChoice_SelectedIndexChanged, which would replace the whole defaultValue
    ' array with a one-item array. The earlier value is restored afterwards, so a caller that was
    ' already initializing stays in that state.
    panelInitializing = True
    For i = 0 To EditCheckboxDefaultChoice.Items.Count - 1
      txtItem = EditCheckboxDefaultChoice.Items.Item(i).ToString

      For j = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").Count - 1
        If txtItem = m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue")(j).ToString Then
          EditCheckboxDefaultChoice.SelectedIndex = i
        End If
      Next
    Next
    panelInitializing = wasInitializing
  End Sub

  ''' <summary>
  ''' The select default is stored as the combo's plain text string, replacing the previous value.
  ''' </summary>
  Private Sub EditSelectDefaultChoice_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditSelectDefaultChoice.SelectedIndexChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue") = EditSelectDefaultChoice.Text
    RedrawObject()
  End Sub
#End Region

#Region "EditRadio editing events"

  ''' <summary>
  ''' Mirrors the radio caption into caption and variableName, as the other caption handlers do, and
  ''' defers the redraw to Leave.
  ''' </summary>
  Private Sub EditRadioCaption_TextChanged(sender As Object, e As EventArgs) Handles EditRadioCaption.TextChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()

    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption").ToString <> EditRadioCaption.Text) Then
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption") = EditRadioCaption.Text
      changedSomething = True
    End If

    'for the moment we chose to have same name for variable and title
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName").ToString <> EditRadioCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName") = EditRadioCaption.Text
      changedSomething = True
    End If

    FillElementsListbox()

  End Sub

  ''' <summary>
  ''' Redraws only after a radio caption edit changed the JSON, then clears the shared flag.
  ''' </summary>
  Private Sub EditRadioCaption_Leave(sender As Object, e As EventArgs) Handles EditRadioCaption.Leave
    If changedSomething = True Then
      RedrawObject()
      changedSomething = False
    End If
  End Sub

  ''' <summary>
  ''' Same swap-with-previous rebuild as the select Up button, applied to the radio element's
  ''' choices.
  ''' </summary>
  Private Sub EditRadioUpButton_Click(sender As Object, e As EventArgs) Handles EditRadioUpButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditRadioChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditRadioChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        If i = EditRadioChoices.SelectedIndex - 1 Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i + 1))
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
          i += 1
        Else
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillRadioOptionsFromObject()
      selElt -= 1
      If selElt >= 0 And selElt < EditRadioChoices.Items.Count Then
        EditRadioChoices.SelectedIndex = selElt
      End If

      RedrawObject()
    End If

  End Sub

  ''' <summary>
  ''' Same swap-with-next rebuild as the select Down button. It relies on the Down button being
  ''' disabled on the last item, and it likewise stores the entries as strings.
  ''' </summary>
  Private Sub EditRadioDownButton_Click(sender As Object, e As EventArgs) Handles EditRadioDownButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditRadioChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditRadioChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        If i = EditRadioChoices.SelectedIndex Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i + 1).ToString)
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
          i += 1
        Else
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillRadioOptionsFromObject()
      selElt += 1
      If selElt >= 0 And selElt < EditRadioChoices.Items.Count Then
        EditRadioChoices.SelectedIndex = selElt
      End If

      RedrawObject()
    End If

  End Sub

  ''' <summary>
  ''' Same copy-all-but-selected delete as for select choices. The item that moves into the freed
  ''' index becomes selected.
  ''' </summary>
  Private Sub EditRadioDeleteButton_Click(sender As Object, e As EventArgs) Handles EditRadioDeleteButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditRadioChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditRadioChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        If i <> EditRadioChoices.SelectedIndex Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillRadioOptionsFromObject()
      If selElt < EditRadioChoices.Items.Count Then
        EditRadioChoices.SelectedIndex = selElt
      End If
      RedrawObject()
    End If

  End Sub

  ''' <summary>
  ''' Appends a non-empty radio choice, then refills and restores the previous selection index as
  ''' the select Add does.
  ''' </summary>
  Private Sub EditRadioChoiceAdd_Click(sender As Object, e As EventArgs) Handles EditRadioChoiceAdd.Click
    Dim selElt As Integer

    If EditRadioNewChoice.Text <> "" Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Add(EditRadioNewChoice.Text)
      EditRadioNewChoice.Text = ""
      EditRadioNewChoice.Focus()
    End If

    selElt = EditRadioChoices.SelectedIndex
    FillRadioOptionsFromObject()
    EditRadioChoices.SelectedIndex = selElt
    RedrawObject()

  End Sub

  Private Sub EditRadioChoices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditRadioChoices.SelectedIndexChanged

    ManageEnableDisableRadioChoiceButtons()
  End Sub

  ''' <summary>
  ''' The radio default is stored as the combo's text string.
  ''' </summary>
  Private Sub EditRadioDefaultChoice_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditRadioDefaultChoice.SelectedIndexChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue") = EditRadioDefaultChoice.Text
    RedrawObject()
  End Sub

#End Region

#Region "EditCheckbox editing events"

  ''' <summary>
  ''' Keeps the checkbox element's caption and variableName in step with the text box, one undo
  ''' entry per changed field.
  ''' </summary>
  Private Sub EditCheckboxCaption_TextChanged(sender As Object, e As EventArgs) Handles EditCheckboxCaption.TextChanged

    If panelInitializing = True Then Exit Sub

    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption").ToString <> EditCheckboxCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption") = EditCheckboxCaption.Text
      changedSomething = True
    End If

    'for the moment we specifically chose to have same name for variable and title
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName").ToString <> EditCheckboxCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName") = EditCheckboxCaption.Text
      changedSomething = True
    End If

    FillElementsListbox()
  End Sub

  ''' <summary>
  ''' Redraws only after a checkbox caption edit changed the JSON, then clears the shared flag.
  ''' </summary>
  Private Sub EditCheckboxCaption_Leave(sender As Object, e As EventArgs) Handles EditCheckboxCaption.Leave
    If changedSomething = True Then
      RedrawObject()
      changedSomething = False
    End If
  End Sub

  Private Sub EditCheckboxChoices_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditCheckboxChoices.SelectedIndexChanged

    ManageEnableDisableCheckboxChoiceButtons()
  End Sub

  ''' <summary>
  ''' Same swap-with-previous rebuild as the select Up button, applied to the checkbox choices.
  ''' </summary>
  Private Sub EditCheckboxUpButton_Click(sender As Object, e As EventArgs) Handles EditCheckboxUpButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditCheckboxChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditCheckboxChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        If i = EditCheckboxChoices.SelectedIndex - 1 Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i + 1))
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
          i += 1
        Else
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillCheckboxOptionsFromObject()
      selElt -= 1
      If selElt >= 0 And selElt < EditCheckboxChoices.Items.Count Then
        EditCheckboxChoices.SelectedIndex = selElt
      End If

      RedrawObject()
    End If

  End Sub

  ''' <summary>
  ''' Same swap-with-next rebuild as the select Down button, applied to the checkbox choices, with
  ''' entries copied as strings.
  ''' </summary>
  Private Sub EditCheckboxDownButton_Click(sender As Object, e As EventArgs) Handles EditCheckboxDownButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditCheckboxChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditCheckboxChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        If i = EditCheckboxChoices.SelectedIndex Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i + 1).ToString)
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
          i += 1
        Else
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i).ToString)
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillCheckboxOptionsFromObject()
      selElt += 1
      If selElt >= 0 And selElt < EditCheckboxChoices.Items.Count Then
        EditCheckboxChoices.SelectedIndex = selElt
      End If

      RedrawObject()
    End If
  End Sub

  ''' <summary>
  ''' Same copy-all-but-selected delete as for select choices, keeping the old index selected when
  ''' it is still in range.
  ''' </summary>
  Private Sub EditCheckboxDeleteButton_Click(sender As Object, e As EventArgs) Handles EditCheckboxDeleteButton.Click
    Dim selElt As Integer
    Dim NewData As JsonData

    If EditCheckboxChoices.SelectedIndex <> ListBox.NoMatches Then
      selElt = EditCheckboxChoices.SelectedIndex

      'because I simply got no answer trying to do remove in JsonData
      'I rewrite a new variable
      NewData = New JsonData
      NewData.SetJsonType(JsonType.Array)
      For i = 0 To m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Count - 1
        If i <> EditCheckboxChoices.SelectedIndex Then
          NewData.Add(m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices")(i))
        End If
      Next

      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices") = NewData

      FillCheckboxOptionsFromObject()
      If selElt < EditCheckboxChoices.Items.Count Then
        EditCheckboxChoices.SelectedIndex = selElt
      End If
      RedrawObject()
    End If

  End Sub

  ''' <summary>
  ''' Appends a non-empty checkbox choice and keeps the previously selected index after the refill.
  ''' </summary>
  Private Sub EditCheckboxChoiceAdd_Click(sender As Object, e As EventArgs) Handles EditCheckboxChoiceAdd.Click
    Dim selElt As Integer

    If EditCheckboxNewChoice.Text <> "" Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("choices").Add(EditCheckboxNewChoice.Text)
      EditCheckboxNewChoice.Text = ""
      EditCheckboxNewChoice.Focus()
    End If

    selElt = EditCheckboxChoices.SelectedIndex
    FillCheckboxOptionsFromObject()
    EditCheckboxChoices.SelectedIndex = selElt
    RedrawObject()

  End Sub

  ''' <summary>
  ''' Replaces the checkbox defaultValue with a new one-item array holding the combo's text. The
  ''' stored value keeps the array shape that FillCheckboxDefaultChoiceComboBox reads, but this
  ''' control sets only one default.
  ''' </summary>
  Private Sub EditCheckboxDefaultChoice_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditCheckboxDefaultChoice.SelectedIndexChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue") = New JsonData
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").SetJsonType(JsonType.Array)
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("defaultValue").Add(EditCheckboxDefaultChoice.Text)
    RedrawObject()
  End Sub

#End Region

#Region "Form global editing events"

  ''' <summary>
  ''' Writes the color to the form-level "config" object rather than to an element. It then calls
  ''' ReflectPropertyChange with the wrapper's object name before redrawing.
  ''' </summary>
  Private Sub FormColorCombo_SettingChanged() Handles FormColorCombo.SettingChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("config")("color") = FormColorCombo.Couleur
    m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    RedrawObject()
  End Sub

  ''' <summary>
  ''' The validation choice is stored as the combo index in string form, so the third entry gives
  ''' "2". Unlike most handlers, no RedrawObject call follows.
  ''' </summary>
  Private Sub EditTextValidation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EditTextValidation.SelectedIndexChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("elements")(ElementsListbox.SelectedIndex)("validation") = EditTextValidation.SelectedIndex.ToString
  End Sub

  Private Sub ConfigureFormButton_Click(sender As Object, e As EventArgs) Handles ConfigureFormButton.Click
    'open dialog to configure form
    Dim configDialog As ConfigPopup

    ' The dialog receives this tab's kernel, form and wrapper, and ShowDialog blocks until it
    ' closes.
    configDialog = New ConfigPopup(m_kernel, m_form, m_objwrp)
    configDialog.ShowDialog()

  End Sub

  ''' <summary>
  ''' Each handler here that records undo does so through this method, calling it before its JSON
  ''' write. The object wrapper is passed to the kernel's PushUndoModifyObject.
  ''' </summary>
  Private Sub PushUndo()
    Dim param

    param = m_objwrp
    m_kernel.PushUndoModifyObject(param, False)
  End Sub

#End Region

#Region "Submit editing"
  ''' <summary>
  ''' Button-like elements keep their label in different places. For "agreeboxRGPD" it is
  ''' choices(0), and for "submit" it is caption. For any other type no field is written. As with
  ''' captions, the redraw waits for Leave.
  ''' </summary>
  Private Sub submitButtonText_TextChanged(sender As Object, e As EventArgs) Handles submitButtonText.TextChanged
    Dim SubmitElt As JsonData

    If panelInitializing = True Then Exit Sub

    SubmitElt = m_form.m_content("elements")(ElementsListbox.SelectedIndex)

    PushUndo()
    If SubmitElt("type").ToString = "agreeboxRGPD" Then
      If SubmitElt("choices")(0).ToString <> submitButtonText.Text Then
        SubmitElt("choices")(0) = submitButtonText.Text
        changedSomething = True
      End If
    End If
    If SubmitElt("type").ToString = "submit" Then
      If SubmitElt("caption").ToString <> submitButtonText.Text Then
        SubmitElt("caption") = submitButtonText.Text
        changedSomething = True
      End If
    End If
    FillElementsListbox()

  End Sub

  ''' <summary>
  ''' Redraws after a label edit changed the JSON, then clears the flag shared with the caption
  ''' editors.
  ''' </summary>
  Private Sub submitButtonText_Leave(sender As Object, e As EventArgs) Handles submitButtonText.Leave

    If changedSomething = True Then
      RedrawObject()
      changedSomething = False
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Same flow as the form color, but it writes the "backgroundcolor" key of "config".
  ''' </summary>
  Private Sub BackgroundColorCombo_SettingChanged() Handles BackgroundColorCombo.SettingChanged

    If panelInitializing = True Then Exit Sub

    PushUndo()
    m_form.m_content("config")("backgroundcolor") = BackgroundColorCombo.Couleur
    m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    RedrawObject()
  End Sub

  Private Sub TabLMSimpleForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
  End Sub


  ''' <summary>
  ''' Bound to KeyUp rather than TextChanged, so it runs only when the user releases a key. Text set
  ''' from code while the panel loads does not raise it, and so no panelInitializing check appears
  ''' here. Keys that leave the text unchanged, such as arrows, pass both comparisons without
  ''' writing, though the element list is still refilled.
  ''' </summary>
  Private Sub EditFileCaption_TextChanged(sender As Object, e As KeyEventArgs) Handles EditFileCaption.KeyUp
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption").ToString <> EditFileCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption") = EditFileCaption.Text
      changedSomething = True
    End If

    'for the moment we chose to have same name for variable and title
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName").ToString <> EditFileCaption.Text) Then
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName") = EditFileCaption.Text
      changedSomething = True
    End If

    FillElementsListbox()
  End Sub

  ''' <summary>
  ''' Date version of the KeyUp caption handler. Caption and variableName follow the text box in the
  ''' same way as for file elements.
  ''' </summary>
  Private Sub EditDateCaption_TextChanged(sender As Object, e As KeyEventArgs) Handles EditDateCaption.KeyUp
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption").ToString <> EditDateCaption.Text) Then
      PushUndo()
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("caption") = EditDateCaption.Text
      changedSomething = True
    End If

    'for the moment we chose to have same name for variable and title
    If (m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName").ToString <> EditDateCaption.Text) Then
      m_form.m_content("elements")(ElementsListbox.SelectedIndex)("variableName") = EditDateCaption.Text
      changedSomething = True
    End If

    FillElementsListbox()
  End Sub
End Class
