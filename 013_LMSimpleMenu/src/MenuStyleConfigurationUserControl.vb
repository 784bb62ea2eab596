' Binds the menu-wide settings of an OBJSimpleMenu to form controls and writes each user change
' back to its MenuConfiguration. Those settings are orientation, auto-docking, same size across
' instances and animation type. InitForm fills the controls from the configuration while m_init is
' True, and during that time every change handler exits early, so filling neither records undo
' steps nor writes values back. Each handler pushes an undo entry through the kernel before
' changing the configuration, and orientation changes also ask the menu to regenerate. Load
' rebinds the control to another menu and passes that menu to the two nested item-style controls.
Imports System.Drawing.Drawing2D

Public Class MenuStyleConfigurationUserControl
    ''' <summary>
    ''' While True, the change handlers return at once, so filling the controls from code is not
    ''' treated as a user edit.
    ''' </summary>
    Dim m_init As Boolean = False
    Dim m_kernel As LMHypKernelWrp11.CLMKernel
    Dim m_simpleMenu As OBJSimpleMenu

    Public Sub New()

        ' INITIALISER LE CONTROLE D'UTILISATEUR
        InitializeComponent()

    End Sub

    Public Sub New(ByRef simplemenu As OBJSimpleMenu)
        m_init = True
        m_simpleMenu = simplemenu
        m_kernel = simplemenu.GetKernel()

        ' INITIALISER LE CONTROLE D'UTILISATEUR
        InitializeComponent()


        InitForm()

        m_init = False

    End Sub

    Public Sub Load(ByRef simplemenu As OBJSimpleMenu)
        m_init = True
        m_simpleMenu = simplemenu
        m_kernel = simplemenu.GetKernel()


        InitForm()
        Me.MenuItemStyleConfigurationUserControl.Load(simplemenu)
        Me.SubMenuItemStyleConfigurationUserControl.Load(simplemenu)
        m_init = False
    End Sub



    Private Sub PushUndo()

        ' Each handler calls this before it writes to the configuration, so the pushed undo entry
        ' comes before the change.
        m_kernel.PushUndoModifyObject(m_simpleMenu.m_objectwrp, False)
    End Sub


    Private Sub InitForm()

        Me.AutodockingCheckbox.Checked = m_simpleMenu.MenuConfiguration.AutoDocking

        ' If Type is neither of these two values, both options are left unchecked.
        Me.OrientationHorizontal.Checked = m_simpleMenu.MenuConfiguration.Type = "horizontal"
        Me.OrientationVertical.Checked = m_simpleMenu.MenuConfiguration.Type = "vertical"

        KeepSameSizeCheckBox.Checked = m_simpleMenu.MenuConfiguration.KeepSameSizeInAllInstances

        FillAnimationTypesComboBox()

    End Sub


    Private Sub FillAnimationTypesComboBox()

        Dim selectedAnimationType As String = m_simpleMenu.MenuConfiguration.AnimationType
        Dim animationTypesList As New ArrayList
        Dim animationTypeObject As Object

        animationTypesList = MenuRessourceManager.GetAnimationTypes()

        AnimationTypeComboBox.Items.Clear()

        For Each animationTypeObject In animationTypesList
            AnimationTypeComboBox.Items.Add(animationTypeObject)
            ' Value is read late-bound. If no item matches, no selection is set.
            If selectedAnimationType = animationTypeObject.Value Then
                AnimationTypeComboBox.SelectedItem = animationTypeObject
            End If
        Next

    End Sub

    Private Sub Orientation_CheckedChanged(sender As Object, e As EventArgs) Handles OrientationHorizontal.CheckedChanged, OrientationVertical.CheckedChanged
        If m_init Or m_simpleMenu Is Nothing Then Exit Sub
        PushUndo()
        If Me.OrientationVertical.Checked = True Then
            m_simpleMenu.MenuConfiguration.Type = "vertical"
        End If
        If Me.OrientationHorizontal.Checked = True Then
            m_simpleMenu.MenuConfiguration.Type = "horizontal"
        End If
        ' Only orientation changes regenerate the menu here, and they pass the default False for
        ' updateAllInstances.
        RegenerateObject()
    End Sub

    Private Sub AutodockingCheckbox_CheckedChanged(sender As Object, e As EventArgs) Handles AutodockingCheckbox.CheckedChanged
        If m_init Or m_simpleMenu Is Nothing Then Exit Sub
        PushUndo()
        m_simpleMenu.MenuConfiguration.AutoDocking = AutodockingCheckbox.Checked
    End Sub

    Private Sub KeepSameSizeCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles KeepSameSizeCheckBox.CheckedChanged
        If m_init Or m_simpleMenu Is Nothing Then Exit Sub
        PushUndo()
        m_simpleMenu.MenuConfiguration.KeepSameSizeInAllInstances = KeepSameSizeCheckBox.Checked
    End Sub

    Private Sub AnimationTypeCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AnimationTypeComboBox.SelectedIndexChanged
        If m_init Or m_simpleMenu Is Nothing Then Exit Sub
        PushUndo()
        ' SelectedItem is read late-bound, and its Value is stored as a string.
        m_simpleMenu.MenuConfiguration.AnimationType = AnimationTypeComboBox.SelectedItem.Value.ToString()
    End Sub

    Private Sub RegenerateObject(Optional updateAllInstances As Boolean = False)
        m_simpleMenu.HasChanged(updateAllInstances)
    End Sub
End Class
