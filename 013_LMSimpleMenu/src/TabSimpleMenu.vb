' Provides a tab that lets the user pick, create, rename, reset, delete and configure the menu
' instances of one OBJSimpleMenu. The combo box is rebuilt from the instance manager after every
' change. Handlers check m_blnInitDone, and callers clear it while the combo is refilled, so
' selection events raised by rebinding are ignored. Edits push an undo step first and then either
' flag the menu as changed or regenerate it through the kernel. The button enabled states are
' recomputed from the current selection.
Imports System.Resources
Imports LMSimpleMenu.Model.PresetManager
Imports System.Drawing.Text
Imports Microsoft.VisualBasic.ApplicationServices
Imports LMUtilRes11
Imports LMWebCreatorCommon
Imports LanneTec

Public Class TabSimpleMenu

    Public m_objwrp As LMHypKernelWrp11.CLMObject
    ''' <summary>
    ''' Filled in the constructor from m_objwrp and kept by Reset, which does not re-read it.
    ''' </summary>
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Split from the application language tag at the hyphen, so "fr-CH" gives lang "fr" and slang
    ''' "CH". The tag must have a second part or indexing langParts(1) fails.
    ''' </summary>
    Public lang As String
    Public slang As String

    ''' <summary>
    ''' Guards every event handler: false during construction and while the combo is being rebound,
    ''' true only after Init has filled the tab.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    Private ResMan As New ResourceManager("LMSimpleMenu.strings", Me.GetType().Assembly)

    Private WithEvents bgWorkerGetPhotogalleries As New System.ComponentModel.BackgroundWorker

    Public Sub New(objmanage As OBJSimpleMenu, obj As LMHypKernelWrp11.CLMObject)
        m_simplemenu = objmanage
        m_objwrp = obj

        m_objwrp.GetKernel(m_kernel)

        Dim langParts() As String
        Dim appLang As String
        m_kernel.GetAppliactionLanguage(appLang)
        langParts = appLang.Split("-"c)
        lang = langParts(0)
        slang = langParts(1)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' PanelName stays visible only in the mobile context.
        If (Not LMWebCreatorCommon.Context.CoreCtx.IsMobile) Then PanelName.Visible = False


    End Sub


    ''' <summary>
    ''' Initialization
    ''' </summary>
    Public Sub Init()
        ' Makes Init run once per object. Reset clears the flag to force a refill.
        If (m_blnInitDone) Then
            Exit Sub
        End If

        UcManageNameAndAlt1.Init(m_kernel, m_objwrp, m_simplemenu.GetPresetName())

        FillTab()

        ' Set last so that events raised while FillTab binds the combo are ignored.
        m_blnInitDone = True

    End Sub

    Public m_simplemenu As OBJSimpleMenu
    Private m_ResMan As New ResourceManager("LMSimpleMenu.strings", Me.GetType().Assembly)


    Public Sub Reset(objmanage As OBJSimpleMenu, obj As LMHypKernelWrp11.CLMObject)
        ' Clearing the flag first lets Init run again for the new object.
        m_blnInitDone = False
        m_simplemenu = objmanage
        m_objwrp = obj
        Init()
    End Sub

    ''' <summary>
    ''' Fill Combo for infos in Tab
    ''' </summary>
    Private Sub FillTab()

        FillInstanceCombo()
        EnsureControlsEnabledDisabled()
    End Sub

    ''' <summary>
    ''' Builds one view model per instance. The placeholder named by BidonInstanceName gets empty
    ''' display text and is moved to the top. For instances Main, placeholder and Footer, the list
    ''' becomes placeholder (""), Main, Footer.
    ''' </summary>
    Private Sub FillInstanceCombo()
        Dim currentInstanceName As String = m_simplemenu.MenuInstance.Name

        Dim instanceList As New List(Of InstanceViewModel)()
        Dim selectedInstance As InstanceViewModel = Nothing
        For Each instance As String In m_simplemenu.InstanceManager.GetAvailableInstance(False)
            Dim instanceName As String = If(m_simplemenu.InstanceManager.BidonInstanceName = instance, "", instance)
            Dim vm As New InstanceViewModel(instanceName, instance)

            If (m_simplemenu.InstanceManager.BidonInstanceName = instance) Then
                instanceList.Insert(0, vm)
            Else
                instanceList.Add(vm)
            End If

            ' Matches on the real name, so the current instance is preselected. When nothing
            ' matches, the selection is Nothing.
            If (currentInstanceName = instance) Then
                selectedInstance = vm
            End If
        Next

        ' Rebinding can raise SelectedIndexChanged, which is why callers clear m_blnInitDone
        ' around this method.
        instanceCombo.DataSource = instanceList
        instanceCombo.DisplayMember = "InstanceName"
        instanceCombo.ValueMember = "InstanceValue"
        instanceCombo.SelectedItem = selectedInstance
    End Sub


    Private Sub RenameBtn_Click(sender As System.Object, e As System.EventArgs) Handles renameBtn.Click
        If (m_blnInitDone = False) Then
            Exit Sub
        End If

        Try
            Dim instanceName As String = ""
            Dim oldInstanceName As String = m_simplemenu.MenuInstance.Name
            Dim available As IList(Of String) = m_simplemenu.InstanceManager.GetAvailableInstance(False)
            ' Removing the current name means that only the other instances count as duplicates.
            available.Remove(oldInstanceName)
            ' InputBox returns an empty string on cancel, and that case is handled below as a
            ' silent abort.
            instanceName = InputBox(m_ResMan.GetString("RES_ENTER_NEWMENUNAME"), m_ResMan.GetString("RES_NEWMENUNAME"), oldInstanceName)

            If instanceName = "" Or oldInstanceName = instanceName Then
                ' An empty message marks a quiet exit. The catch block shows a message box only
                ' for non-empty messages.
                Throw New Exception("")
            End If

            If (available.Contains(instanceName)) Then
                Throw New Exception(m_ResMan.GetString("RES_MENU_NAME_ALREADY_EXIST"))
            End If

            m_simplemenu.InstanceManager.RenameInstance(oldInstanceName, instanceName)
            ' The guard is cleared while rebinding so the combo refresh does not trigger an
            ' instance switch.
            m_blnInitDone = False
            FillInstanceCombo()
            m_blnInitDone = True
        Catch ex As Exception
            If (ex.Message <> String.Empty) Then
                MessageBox.Show(ex.Message, m_ResMan.GetString("RES_ENTER_VALIDMENUNAME"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Try
    End Sub

    Private Sub NewButton_Click(sender As System.Object, e As System.EventArgs) Handles newBtn.Click
        If (m_blnInitDone = False) Then
            Exit Sub
        End If
        Dim instanceName As String = ""
        Dim createStarted As Boolean = False
        Try
            Dim available As IList(Of String) = m_simplemenu.InstanceManager.GetAvailableInstance(False)
            instanceName = InputBox(m_ResMan.GetString("RES_ENTER_NEWMENUNAME"), m_ResMan.GetString("RES_NEWMENUNAME"))

            If instanceName = "" Then
                Throw New Exception("")
            End If

            If (available.Contains(instanceName)) Then
                Throw New Exception(m_ResMan.GetString("RES_MENU_NAME_ALREADY_EXIST"))
            End If

            ' The undo step is recorded before the instance is created, so the menu state before
            ' the addition can be restored.
            m_simplemenu.PushUndo()

            ' From here on, a failure must remove the partly created instance.
            createStarted = True
            m_simplemenu.InstanceManager.CreateInstance(instanceName, m_simplemenu)

            m_blnInitDone = False
            FillInstanceCombo()
            m_blnInitDone = True

            RegenerateObject()
        Catch ex As Exception
            If (ex.Message <> String.Empty) Then
                MessageBox.Show(ex.Message, m_ResMan.GetString("RES_ENTER_VALIDMENUNAME"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                ' This rollback runs only inside the non-empty-message branch.
                If (createStarted) Then
                    m_simplemenu.InstanceManager.DeleteInstance(instanceName)
                End If
            End If
        Finally
            ' Button states are refreshed whether creation succeeded, was cancelled or failed.
            EnsureControlsEnabledDisabled()
        End Try
    End Sub

    ''' <summary>
    ''' Enables the editing buttons only when a real instance is selected. The selection must be
    ''' non-null, must not be the placeholder, and at least one instance must exist.
    ''' </summary>
    Private Sub EnsureControlsEnabledDisabled()
        Dim available As IList(Of String) = m_simplemenu.InstanceManager.GetAvailableInstance(False)
        ' SelectedValue reads InstanceValue through ValueMember, so this is the real name and not
        ' the empty display text.
        Dim current As String = CStr(instanceCombo.SelectedValue)
        Dim idiotName As String = m_simplemenu.InstanceManager.BidonInstanceName
        Dim enabled As Boolean = current IsNot Nothing AndAlso current <> idiotName AndAlso available.Any()
        ConfigureStyleButton.Enabled = enabled
        ConfigureElementsButton.Enabled = enabled
        renameBtn.Enabled = enabled
        ResetStyleBtn.Enabled = enabled
        DeleteButton.Enabled = enabled
    End Sub

    Private Sub ResetStyleBtn_Click(sender As System.Object, e As System.EventArgs) Handles ResetStyleBtn.Click
        If m_blnInitDone = False Then
            Exit Sub
        End If

        Dim result As Integer = MessageBox.Show(m_ResMan.GetString("RES_SURE_RESET_STYLE") & " '" & m_simplemenu.MenuInstance.Name & "' ?", m_ResMan.GetString("RES_RESET_MENU_STYLE"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If (result = DialogResult.Yes) Then
            ' Nothing is done without a selection, even after confirming.
            If (instanceCombo.SelectedIndex < 0) Then Exit Sub
            m_simplemenu.PushUndo()
            ' InstanceViewModel.ToString returns the real instance name, not the display text.
            m_simplemenu.InstanceManager.ResetInstance(instanceCombo.SelectedItem.ToString())
            m_blnInitDone = False
            FillInstanceCombo()
            m_blnInitDone = True
            EnsureControlsEnabledDisabled()
        End If
    End Sub

    Private Sub DeleteButton_Click(sender As System.Object, e As System.EventArgs) Handles DeleteButton.Click
        If m_blnInitDone = False Then
            Exit Sub
        End If

        Dim result As Integer = MessageBox.Show(String.Format(m_ResMan.GetString("RES_SUREDELETE"), m_simplemenu.MenuInstance.Name), m_ResMan.GetString("RES_DELETEMENU"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If (result = DialogResult.Yes) Then
            If (instanceCombo.SelectedIndex < 0) Then Exit Sub
            m_simplemenu.InstanceManager.DeleteInstance(instanceCombo.SelectedItem.ToString())
            ' Deletion marks the menu as changed instead of pushing an undo step.
            m_simplemenu.HasChanged(True)
            m_blnInitDone = False
            FillInstanceCombo()
            m_blnInitDone = True
            EnsureControlsEnabledDisabled()
        End If
    End Sub

    Private Sub instanceCombo_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles instanceCombo.SelectedIndexChanged
        If m_blnInitDone = False Then
            Exit Sub
        End If
        ' This is the real instance name, the same value that MenuInstance.Name is compared
        ' against.
        Dim newInstance As String = instanceCombo.SelectedItem.ToString()

        ' Reselecting the current instance returns early, so no redundant undo step or
        ' regeneration happens.
        If newInstance = m_simplemenu.MenuInstance.Name Then
            Exit Sub
        End If

        m_simplemenu.PushUndo()
        ' The undo step is pushed before switching, and the object is regenerated afterwards to
        ' show the switched instance.
        m_simplemenu.InstanceManager.SwitchInstanceForElement(newInstance, m_simplemenu)

        RegenerateObject()
        EnsureControlsEnabledDisabled()
    End Sub

    ''' <summary>
    ''' Tells the kernel that the object's properties and size changed, then rebuilds the menu
    ''' object.
    ''' </summary>
    Private Sub RegenerateObject()
        m_kernel.ReflectPropertyChange(m_simplemenu.ObjectName)
        m_kernel.ReflectSizeChange(m_simplemenu.ObjectName)
        m_simplemenu.ReGenerate()
    End Sub


    Private Sub ConfigureElementsButton_Click(sender As System.Object, e As System.EventArgs) Handles ConfigureElementsButton.Click
        Dim configElementsForm As New FormAdvancedMenuConfiguration(m_simplemenu)
        Dim result As DialogResult = configElementsForm.ShowDialog()

        ' Only a Yes result applies the configuration. The undo step is pushed before
        ' MenuConfiguration is replaced.
        If result = DialogResult.Yes Then
            m_simplemenu.PushUndo()
            m_simplemenu.MenuConfiguration = configElementsForm.GetMenuConfiguration()
            m_simplemenu.HasChanged(True)
        End If
        ' Forms shown with ShowDialog are not disposed on close, so disposal is done here
        ' explicitly.
        configElementsForm.Dispose()
    End Sub

    Private Sub ConfigureStyleButton_Click(sender As System.Object, e As System.EventArgs) Handles ConfigureStyleButton.Click
        Dim configStyleForm As New FormAdvancedMenuStyleConfigurration(m_simplemenu)
        Dim result As DialogResult = configStyleForm.ShowDialog()

        ' Here a Yes result only flags the change. No undo step is pushed and nothing is copied
        ' back from the form.
        If result = DialogResult.Yes Then
            m_simplemenu.HasChanged(True)
        End If
        configStyleForm.Dispose()
    End Sub

End Class


''' <summary>
''' Pairs the text shown in the combo box with the real instance name, letting the placeholder
''' appear blank while keeping its stored name.
''' </summary>
Public Class InstanceViewModel
    Private _name As String
    Private _value As String
    Public Property InstanceName As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
        End Set
    End Property

    Public Property InstanceValue As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property

    Public Sub New(name As String, value As String)
        _name = name
        _value = value
    End Sub

    ''' <summary>
    ''' Returns the value rather than the display name, and the handlers' SelectedItem.ToString
    ''' calls rely on this to get real instance names.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _value
    End Function
End Class
