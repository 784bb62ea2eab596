' Shows a line object's dash, cap, thickness, color and shadow settings in a tab and writes each
' user edit back into the OBJLine. The constructor reads the application language and prepares the
' controls. Init fills the controls from the line once, and Reset points the tab at another line
' and fills it again. Edit handlers do nothing while m_blnInitDone is False, so filling controls
' from code does not record undo steps. Each accepted edit follows the same order: push an undo
' entry for the object, change the field, then ask the kernel to reflect the property change.
Imports System.Resources
Imports LMWebCreatorCommon

Public Class TabLine
    Public m_objwrp As LMHypKernelWrp11.CLMObject
    Public m_line As OBJLine
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    Public lang As String
    Public slang As String
    ''' <summary>
    ''' Stays False until FillLineTab has run, which is the window in which most change handlers
    ''' return without effect.
    ''' </summary>
    Private m_blnInitDone As Boolean = False

    Private ResMan As New ResourceManager("LMLine.strings", Me.GetType().Assembly)

    Private KernelUtil As New LanneTec.Util
    ''' <summary>
    ''' The language string is split on a hyphen, so "fr-FR" gives lang "fr" and slang "FR"; the
    ''' constructor expects a string with at least one hyphen, because langstring(1) is read.
    ''' </summary>
    Public Sub New(objmanage As OBJLine, obj As LMHypKernelWrp11.CLMObject)
        Dim langue As String
        Dim langstring() As String
        m_line = objmanage
        m_objwrp = obj
        ' m_kernel is obtained from the wrapper here and is used by every later undo and change
        ' call; Reset does not replace it.
        m_objwrp.GetKernel(m_kernel)
        m_kernel.GetAppliactionLanguage(langue)
        langstring = langue.Split("-"c)
        lang = langstring(0)
        slang = langstring(1)
        ' Cet appel est requis par le concepteur.

        InitializeComponent()

        ' The name panel is shown only on mobile.
        If Not Context.CoreCtx.IsMobile Then
            PanelName.Visible = False
        End If

        ' Font problem resolve
        LanneTec.VBHelpers.LMInitControls(Me.Controls)
    End Sub

    ''' <summary>
    ''' The early exit makes repeated calls do nothing; the flag is set only after FillLineTab so
    ''' events raised while filling are ignored.
    ''' </summary>
    Public Sub Init()
        If m_blnInitDone Then
            Exit Sub
        End If
        UcLibShadowColor.Init(m_kernel)
        UcLibGradientColor1.Init(m_kernel)
        UcLibGradientColor2.Init(m_kernel)

        UcManageNameAndAlt1.Init(m_kernel, m_objwrp, m_line.GetPresetName)
        FillLineTab()
        m_blnInitDone = True

    End Sub
    ''' <summary>
    ''' Clearing the flag first is what lets Init run again for the new line.
    ''' </summary>
    Public Sub Reset(objmanage As OBJLine, obj As LMHypKernelWrp11.CLMObject)
        m_blnInitDone = False
        m_line = objmanage
        m_objwrp = obj
        Init()
    End Sub


    ''' <summary>
    ''' Combo boxes take the stored integers directly as selected indexes.
    ''' </summary>
    Private Sub FillLineTab()
        cbDashStyle.SelectedIndex = m_line.m_DashStyle
        cbDashCap.SelectedIndex = m_line.m_DashCap
        cbStartCap.SelectedIndex = m_line.m_StartCap
        cbEndCap.SelectedIndex = m_line.m_EndCap
        txtThickness.Value = m_line.m_Thickness
        UcLibShadowColor.Couleur = m_line.m_ShadowColor
        UcLibGradientColor1.Couleur = m_line.m_GradientColor1
        UcLibGradientColor2.Couleur = m_line.m_GradientColor2

        txtLightAngle.Text = m_line.m_LightAngle
        txtElevation.Text = m_line.m_Elevation
        txtShadowBlur.Text = m_line.m_ShadowBlur
        ' The shadow box is derived, not stored: it is checked when any of the three values is
        ' non-zero, so angle 0, elevation 0, blur 3 gives checked.
        CheckBoxEnableShadow.Checked = m_line.m_LightAngle <> 0 Or m_line.m_Elevation <> 0 Or m_line.m_ShadowBlur <> 0
        PanelShadowSettings.Visible = CheckBoxEnableShadow.Checked
    End Sub

    Private Sub txtThickness_ValueChanged(sender As Object, e As EventArgs) Handles txtThickness.ValueChanged
        Try
            If m_blnInitDone = False Then Exit Sub
            ' Skipping an equal value keeps an unchanged spin box from adding an empty undo step.
            If m_line.m_Thickness = txtThickness.Value Then Exit Sub
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_line.m_Thickness = txtThickness.Value
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        Catch
        End Try
    End Sub

    Private Sub txtLightAngle_KeyUp(sender As Object, e As KeyEventArgs) Handles txtLightAngle.KeyUp
        ' Return commits through the LostFocus handler; Escape restores the stored value and puts
        ' the caret at the end.
        If e.KeyCode = Keys.Return Then txtLightAngle_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            txtLightAngle.Text = m_line.m_LightAngle
            txtLightAngle.SelectionStart = txtLightAngle.Text.Length
        End If
    End Sub

    Private Sub txtLightAngle_LostFocus(sender As Object, e As EventArgs) Handles txtLightAngle.LostFocus
        Try
            ' Unlike the other handlers this one does not check m_blnInitDone; non-numeric text
            ' makes CInt throw before the undo push, and the empty Catch leaves the line
            ' unchanged.
            If m_line.m_LightAngle = CInt(txtLightAngle.Text) Then Exit Sub
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            ' The text is assigned as is and converted implicitly to the field's type.
            m_line.m_LightAngle = txtLightAngle.Text
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        Catch
        End Try
    End Sub

    Private Sub txtElevation_KeyUp(sender As Object, e As KeyEventArgs) Handles txtElevation.KeyUp
        If e.KeyCode = Keys.Return Then txtElevation_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            txtElevation.Text = m_line.m_Elevation
            txtElevation.SelectionStart = txtElevation.Text.Length
        End If
    End Sub

    Private Sub txtElevation_LostFocus(sender As Object, e As EventArgs) Handles txtElevation.LostFocus
        Try
            ' Same commit path as the light angle: compare, push undo, store, reflect.
            If m_line.m_Elevation = CInt(txtElevation.Text) Then Exit Sub
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_line.m_Elevation = txtElevation.Text
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        Catch
        End Try
    End Sub

    Private Sub txtShadowBlur_KeyUp(sender As Object, e As KeyEventArgs) Handles txtShadowBlur.KeyUp
        If e.KeyCode = Keys.Return Then txtShadowBlur_LostFocus(Nothing, Nothing)
        If e.KeyCode = Keys.Escape Then
            txtShadowBlur.Text = m_line.m_ShadowBlur
            txtShadowBlur.SelectionStart = txtShadowBlur.Text.Length
        End If
    End Sub

    Private Sub txtShadowBlur_LostFocus(sender As Object, e As EventArgs) Handles txtShadowBlur.LostFocus
        Try
            ' Same commit path as the light angle, for the blur value.
            If m_line.m_ShadowBlur = CInt(txtShadowBlur.Text) Then Exit Sub
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_line.m_ShadowBlur = txtShadowBlur.Text
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' There is no equality check here, so each change of selection after Init pushes an undo
    ''' entry.
    ''' </summary>
    Private Sub cbDashStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDashStyle.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub

        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_line.m_DashStyle = cbDashStyle.SelectedIndex
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Private Sub cbDashCap_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbDashCap.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_line.m_DashCap = cbDashCap.SelectedIndex
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Private Sub cbStartCap_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbStartCap.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_line.m_StartCap = cbStartCap.SelectedIndex
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Private Sub cbEndCap_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbEndCap.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_line.m_EndCap = cbEndCap.SelectedIndex
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Private Sub UcLibShadowColor_SettingChanged() Handles UcLibShadowColor.SettingChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_line.m_ShadowColor = UcLibShadowColor.Couleur
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Private Sub UcLibGradientColor1_SettingChanged() Handles UcLibGradientColor1.SettingChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_line.m_GradientColor1 = UcLibGradientColor1.Couleur
        ' On mobile the second gradient color follows the first, so both stay equal.
        If Context.CoreCtx.IsMobile Then
            m_line.m_GradientColor2 = m_line.m_GradientColor1
        End If
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub
    Private Sub UcLibGradientColor2_SettingChanged() Handles UcLibGradientColor2.SettingChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_line.m_GradientColor2 = UcLibGradientColor2.Couleur
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub
    ''' <summary>
    ''' Turning the shadow on loads the line's default values; turning it off zeroes all three,
    ''' which FillLineTab reads back as unchecked.
    ''' </summary>
    Private Sub CheckBoxEnableShadow_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxEnableShadow.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        PanelShadowSettings.Visible = CheckBoxEnableShadow.Checked
        If CheckBoxEnableShadow.Checked Then
            m_line.m_LightAngle = m_line.m_defaultLightAngle
            m_line.m_Elevation = m_line.m_defaultElevation
            m_line.m_ShadowBlur = m_line.m_defaultShadowBlur
        Else
            m_line.m_LightAngle = 0
            m_line.m_Elevation = 0
            m_line.m_ShadowBlur = 0
        End If
        ' Refilling updates the three text boxes and the panel to match the values just set.
        FillLineTab()
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub
End Class
