' Edits the "config" section of a form object's JSON content, letting the user choose one of three
' submit modes: dataform, post to a URL, or call a JavaScript function. The constructor fills the
' mode list, stacks the panels at one spot, selects the stored mode and loads its fields, then
' clears the init flag so later selection changes toggle panels. OK pushes an undo step on the
' kernel before writing the edited values back into the shared content. Cancel closes without
' writing.
Imports LMWebCreatorCommon
Imports LitJson

Public Class ConfigPopup
   Dim m_form As OBJSimpleForm
   Public m_objwrp As LMHypKernelWrp11.CLMObject
   Dim m_kernel As LMHypKernelWrp11.CLMKernel
   ''' <summary>
   ''' Stays True until the constructor finishes, so the selection-changed handler ignores the index
   ''' set while loading.
   ''' </summary>
   Dim m_init As Boolean = True
   Dim m_ResMan As New Resources.ResourceManager("LMSimpleForm.strings", Me.GetType.Assembly)

   Public Sub New(ByVal kernel As LMHypKernelWrp11.CLMKernel, ByVal form As OBJSimpleForm, ByVal objwrp As LMHypKernelWrp11.CLMObject)
      InitializeComponent()

      Me.Size = New Size(290, 370)

      m_kernel = kernel
      m_form = form
      m_objwrp = objwrp

      FillEditTechnologyItems()
      RepositionPanels()
      SelectCorrectTechnologyItem()
      FillElementsCorrectly()

      m_init = False
   End Sub

   ''' <summary>
   ''' Loads only the keys of the selected mode. With no mode selected (unknown technologytype), no
   ''' field is filled.
   ''' </summary>
   Private Sub FillElementsCorrectly()
      Select Case EditTechnology.SelectedIndex
         Case 0 'dataform
            SerialNumber.Text = m_form.m_content("config")("validation")("serialNumber").ToString
            ActivationEmail.Text = m_form.m_content("config")("validation")("email").ToString
            ToEmail.Text = m_form.m_content("config")("to").ToString
            Subject.Text = m_form.m_content("config")("subject").ToString
            txtUrl.Text = m_form.m_content("config")("redirectTo").ToString
         Case 1 'url
            EditUrl.Text = m_form.m_content("config")("action").ToString
         Case 2 'js
            EditJsCode.Text = m_form.m_content("config")("action").ToString
      End Select
   End Sub

   ''' <summary>
   ''' All three panels share one location, so visibility alone decides which one shows.
   ''' </summary>
   Private Sub RepositionPanels()
      PanelEmail.Location = PanelDataform.Location
      PanelJs.Location = PanelDataform.Location
   End Sub

   Private Sub FillEditTechnologyItems()
      EditTechnology.Items.Clear()

      EditTechnology.Items.Add("DATAFORM")
      EditTechnology.Items.Add("Post to URL/Script")
      EditTechnology.Items.Add("Call a Javascript Function")

   End Sub

   Private Sub SelectCorrectTechnologyItem()

      ' Indexes must match the item order in FillEditTechnologyItems: "dataform"=0, "url"=1,
      ' "js"=2.
      Select Case m_form.m_content("config")("technologytype").ToString
         Case "dataform"
            EditTechnology.SelectedIndex = 0
            EnsureCorrectEditingPanelIsShown()

         Case "url"
            EditTechnology.SelectedIndex = 1
            EnsureCorrectEditingPanelIsShown()

         Case "js"
            EditTechnology.SelectedIndex = 2
            EnsureCorrectEditingPanelIsShown()

         ' SelectedIndex stays -1, so panels keep their designer visibility and UpdateFormObject
         ' writes nothing.
         Case Else
            'do nothing

      End Select

   End Sub

   Private Sub EnsureCorrectEditingPanelIsShown()
      Me.PanelDataform.Visible = False
      Me.PanelEmail.Visible = False
      Me.PanelJs.Visible = False

      Select Case Me.EditTechnology.SelectedIndex
         Case 0 'dataform
            Me.PanelDataform.Visible = True
         Case 1 'url
            Me.PanelEmail.Visible = True
         Case 2 'js
            Me.PanelJs.Visible = True
      End Select
   End Sub

   Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
      Me.Close()
   End Sub

   Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

      ' The undo entry is pushed before UpdateFormObject changes the content, so undo can restore
      ' the earlier config.
      m_kernel.PushUndoModifyObject(m_objwrp, False)
      UpdateFormObject()

      Me.Close()
   End Sub

   ''' <summary>
   ''' Dataform mode clears "action". The url and js modes overwrite "action" but leave the stored
   ''' dataform keys untouched.
   ''' </summary>
   Private Sub UpdateFormObject()
      Select Case Me.EditTechnology.SelectedIndex
         Case 0 'dataform
            m_form.m_content("config")("technologytype") = "dataform"
            m_form.m_content("config")("action") = ""

            m_form.m_content("config")("validation")("serialNumber") = SerialNumber.Text
            m_form.m_content("config")("validation")("email") = ActivationEmail.Text
            m_form.m_content("config")("to") = ToEmail.Text
            m_form.m_content("config")("subject") = Subject.Text
            m_form.m_content("config")("redirectTo") = txtUrl.Text

         Case 1 'url
            m_form.m_content("config")("technologytype") = "url"
            m_form.m_content("config")("action") = EditUrl.Text

         Case 2 'js
            m_form.m_content("config")("technologytype") = "js"
            m_form.m_content("config")("action") = EditJsCode.Text

      End Select
   End Sub


   Private Sub EditTechnology_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditTechnology.SelectedIndexChanged
      If m_init Then Exit Sub

      EnsureCorrectEditingPanelIsShown()
   End Sub

   ''' <summary>
   ''' Clears only the text box. "redirectTo" becomes empty in the content only if OK is then
   ''' pressed in dataform mode.
   ''' </summary>
   Private Sub butDelLink_Click(sender As Object, e As EventArgs) Handles butDelLink.Click
      txtUrl.Text = ""
   End Sub
End Class
