' Edits a private copy of a menu configuration. The constructor copies the model through JSON and
' then gives each copied element its own copy of the source's kernel branch, and
' GetMenuConfiguration hands out the edited copy. The flow panel holds one level control per menu
' depth, and selecting an element at one depth replaces every deeper control with a control for
' that element's children. The selection, add and remove events set currentElement and
' currentMenuLevelConfigurationsUserControl, which the editing pane reads. Title and branch edits
' write into currentElement and then tell that level control to refresh.
Imports LMHypKernelWrp11
Imports LMSimpleMenu.Model
Imports Newtonsoft.Json

Public Class FormAdvancedMenuConfiguration
    ''' <summary>
    ''' kernel and objectName come from the source menu and are handed to every level control that
    ''' AddMenuLevelConfigurationsUserControl creates.
    ''' </summary>
    Dim kernel As CLMKernel
    Dim objectName As String

    Private editedMenuConfiguration As MenuConfiguration

    ''' <summary>
    ''' currentElement is the element shown in the editing pane, and Nothing hides the pane; the
    ''' level-control field is the control that last raised an event and is refreshed after edits.
    ''' </summary>
    Private currentElement As MenuElement
    Private currentMenuLevelConfigurationsUserControl As MenuLevelConfigurationUserControl

    Public Sub New(ByRef simplemenu As OBJSimpleMenu)
        ' The serialize-then-deserialize round trip builds a separate object graph with the same
        ' shape, so edits here leave simplemenu's own elements unchanged.
        Dim jsoncString As String = JsonConvert.SerializeObject(simplemenu.MenuConfiguration)
        'Copy the model
        Me.editedMenuConfiguration = JsonConvert.DeserializeObject(Of MenuConfiguration)(jsoncString)
        'We have to copy the kernel branch manually or it dies during serialization
        RecursiveBranchCopy(editedMenuConfiguration.Elements, simplemenu.MenuConfiguration.Elements)

        Me.kernel = simplemenu.GetKernel()
        Me.objectName = simplemenu.ObjectName
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Walks both trees together, pairing elements by position. Each copied element gets a fresh
    ''' CLMBranch that the source branch is copied into, and then the walk recurses into the
    ''' children. An empty source list ends that branch of the recursion.
    ''' </summary>
    Private Sub RecursiveBranchCopy(ByRef elements As List(Of MenuElement), ByRef elementsToCopy As List(Of MenuElement))
        'Initialize kernel branch
        Dim collectionIsEmpty As Boolean = Not elementsToCopy.Any()
        If collectionIsEmpty Then
            Return
        End If
        For i = 0 To elements.Count - 1
            elements(i).Branch = New CLMBranch
            elementsToCopy(i).Branch.copyto(elements(i).Branch)
            RecursiveBranchCopy(elements(i).Children, elementsToCopy(i).Children)
        Next
    End Sub


    'Used to return the edited menu configuration object
    Function GetMenuConfiguration() As MenuConfiguration
        ' Returns the working copy itself, not a further copy.
        Return editedMenuConfiguration
    End Function

    Private Sub saveBtn_Click(sender As Object, e As EventArgs) Handles saveBtn.Click
        ' Yes is the result that marks a save; every edit went to the copy, so closing any other
        ' way leaves the source configuration as it was.
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

#Region "Form display methods"
    Private Sub FormConfigureMenu_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Put controls on the form
        Init()
    End Sub


    Private Sub Init()
        ' The panel is empty at load, so the root level lands at index 0, which the cast on the
        ' next lines depends on.
        AddMenuLevelConfigurationsUserControl(editedMenuConfiguration.Elements)
        InitializeEditingPane()
        Dim menuLevelConfigurationsUserControl As MenuLevelConfigurationUserControl = DirectCast(MenuConfigFlowLayoutPanel.Controls(0), MenuLevelConfigurationUserControl)
        menuLevelConfigurationsUserControl.SetFirstItemAsSelected()
    End Sub
#End Region


#Region "MenuElementSelected"
    Protected Sub AddMenuLevelConfigurationsUserControl(ByRef elements As List(Of MenuElement))
        Me.MenuConfigFlowLayoutPanel.SuspendLayout()

        ' Each control's index is its position in the panel, and the handlers later get it back as
        ' senderIndex; with two levels shown, the next one gets index 2.
        Dim index As Integer = Me.MenuConfigFlowLayoutPanel.Controls.Count

        Dim menuLevelConfigurationsUserControl As MenuLevelConfigurationUserControl = New MenuLevelConfigurationUserControl(index, elements)


        menuLevelConfigurationsUserControl.Kernel = Me.kernel
        menuLevelConfigurationsUserControl.ObjectName = Me.objectName



        AddHandler menuLevelConfigurationsUserControl.ElementSeleted, AddressOf Me.OnMenuElementSelected
        AddHandler menuLevelConfigurationsUserControl.ElementRemoved, AddressOf Me.OnMenuElementRemoved
        AddHandler menuLevelConfigurationsUserControl.ElementAdded, AddressOf Me.OnMenuElementAdded

        Me.MenuConfigFlowLayoutPanel.Controls.Add(menuLevelConfigurationsUserControl)

        Me.MenuConfigFlowLayoutPanel.ResumeLayout()
    End Sub

    ''' <summary>
    ''' The new element becomes current so the pane shows it at once, and the level panels are not
    ''' rebuilt.
    ''' </summary>
    Public Sub OnMenuElementAdded(ByVal senderIndex As Integer, ByRef element As MenuElement)
        currentElement = element
        If senderIndex >= 0 And senderIndex < MenuConfigFlowLayoutPanel.Controls.Count Then
            currentMenuLevelConfigurationsUserControl = DirectCast(MenuConfigFlowLayoutPanel.Controls(senderIndex), MenuLevelConfigurationUserControl)
        End If
        InitializeEditingPane()
    End Sub

    ''' <summary>
    ''' Trims the panel back to the sender's level and then appends one control for the selected
    ''' element's children. For example, with levels 0, 1 and 2 shown and a selection at level 0,
    ''' count is 3 - 0 - 1 = 2, so levels 2 and 1 go and a new level 1 is added.
    ''' </summary>
    Public Sub OnMenuElementSelected(ByVal senderIndex As Integer, ByRef element As MenuElement)
        'Reset the current element
        currentElement = Nothing
        currentMenuLevelConfigurationsUserControl = Nothing

        If element Is Nothing Then
            Return
        End If

        If currentElement IsNot Nothing AndAlso currentElement.ID = element.ID Then
            Return
        End If

        currentElement = element

        'Get the current menu level configurations user control
        If senderIndex >= 0 And senderIndex < MenuConfigFlowLayoutPanel.Controls.Count Then
            Me.MenuConfigFlowLayoutPanel.SuspendLayout()
            currentMenuLevelConfigurationsUserControl = DirectCast(MenuConfigFlowLayoutPanel.Controls(senderIndex), MenuLevelConfigurationUserControl)
            Dim count As Integer = MenuConfigFlowLayoutPanel.Controls.Count - senderIndex - 1

            If count > 0 And senderIndex + 1 < MenuConfigFlowLayoutPanel.Controls.Count Then
                ' The Count > 1 guard keeps the root level even if count were larger than the
                ' number of deeper levels.
                While count > 0 AndAlso MenuConfigFlowLayoutPanel.Controls.Count > 1
                    'remove all next level menu element configuration panels
                    MenuConfigFlowLayoutPanel.Controls.RemoveAt(MenuConfigFlowLayoutPanel.Controls.Count - 1)
                    count -= 1
                End While
            End If

            'Create new user control
            Me.AddMenuLevelConfigurationsUserControl(currentElement.Children)
            Me.MenuConfigFlowLayoutPanel.ResumeLayout()

        End If

        InitializeEditingPane()

    End Sub

    ''' <summary>
    ''' After a removal no element is current, so the pane hides. Deeper levels are trimmed only
    ''' when element arrives as Nothing, and they are cut back in the same way as on selection.
    ''' </summary>
    Public Sub OnMenuElementRemoved(ByVal senderIndex As Integer, ByRef element As MenuElement)
        currentElement = Nothing
        If senderIndex >= 0 And senderIndex < MenuConfigFlowLayoutPanel.Controls.Count Then
            currentMenuLevelConfigurationsUserControl = DirectCast(MenuConfigFlowLayoutPanel.Controls(senderIndex), MenuLevelConfigurationUserControl)
        End If

        If element Is Nothing Then
            Dim count As Integer = MenuConfigFlowLayoutPanel.Controls.Count - senderIndex - 1

            If count > 0 And senderIndex + 1 < MenuConfigFlowLayoutPanel.Controls.Count Then
                While count > 0 AndAlso MenuConfigFlowLayoutPanel.Controls.Count > 1
                    'remove all next level menu element configuration panels
                    MenuConfigFlowLayoutPanel.Controls.RemoveAt(MenuConfigFlowLayoutPanel.Controls.Count - 1)
                    count -= 1
                End While
            End If
        End If

        InitializeEditingPane()
    End Sub
#End Region

    Private Sub InitializeEditingPane()


        If currentElement Is Nothing Then
            Me.txtTitle.Text = ""
            Me.EditItemGroupBox.Visible = False
            Return
        End If
        EditItemGroupBox.Visible = True

        Me.txtTitle.Text = currentElement.Name
        ' Only the file-name part of the element's link is shown, without its directory.
        Me.txtLink.Text = System.IO.Path.GetFileName(currentElement.GetLink())


    End Sub

    ''' <summary>
    ''' Each keystroke writes the name into the model and refreshes the level control. This event
    ''' also fires when InitializeEditingPane loads or clears the box; the Nothing guard covers the
    ''' clearing case.
    ''' </summary>
    Private Sub txtTitle_TextChanged(sender As Object, e As EventArgs) Handles txtTitle.TextChanged
        If currentElement Is Nothing Then
            Return
        End If

        currentElement.Name = txtTitle.Text

        currentMenuLevelConfigurationsUserControl.CurrentElementChanged()
    End Sub

    Private Sub editBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editBtn.Click
        If currentElement Is Nothing Then
            Return
        End If
        Dim language As String
        ' The language is filled into the variable by the kernel call and passed to the branch
        ' dialog.
        kernel.GetAppliactionLanguage(language)

        Dim formBranch = New LanneTec.FormBranch(language, kernel)

        ' The dialog edits currentElement's copied branch in place, so the list refreshes only on
        ' OK, while the pane reloads either way to show the new link.
        formBranch.SetKernelBranch(kernel, currentElement.Branch)
        ' The first open form is used as the dialog's owner.
        Dim mainform As Form = Application.OpenForms.Item(0)
        Dim result As DialogResult = formBranch.ShowDialog(mainform)

        If result = DialogResult.OK Then
            currentMenuLevelConfigurationsUserControl.CurrentElementChanged()
        End If
        formBranch.Dispose()
        formBranch = Nothing
        InitializeEditingPane()

    End Sub

End Class
