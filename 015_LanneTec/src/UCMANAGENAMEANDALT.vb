' A user control that edits an object's name and its alternate text, which is kept as the object's
' tooltip. Init must run first: it stores the kernel and the object, locks the name box for a root
' object, and shows the alternate fields only when the object supports them. It then gives an
' unnamed object a default name, fills the boxes and adjusts the layout on mobile. A name edit is
' checked on Validating or on Enter, and an accepted rename pushes an undo entry, notifies the
' kernel and then renames. Alternate text is committed on focus loss or Enter, and Escape restores
' the stored value in either box.
Imports LMHypKernelWrp11
Imports LMUtilRes11
Imports LMWebCreatorCommon
Public Class UCManageNameAndAlt
    ''' <summary>
    ''' Set by Init; until then the name checks are skipped, because the Validating handler tests
    ''' m_kernel for Nothing.
    ''' </summary>
    Dim m_objet As CLMObject
    Dim m_kernel As CLMKernel
    Dim vbhelper As New VBHelpers
    ''' <summary>
    ''' Cleared at the start of Init and set again at its end, so it is True only once a full Init
    ''' has completed.
    ''' </summary>
    Dim m_blnInitDone As Boolean = False
    ''' <summary>
    ''' Looks up localized message and label strings in the "LanneTec.strings" resources of this
    ''' control's assembly.
    ''' </summary>
    Dim ResMan As Resources.ResourceManager = New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

    Public Sub Init(ByVal kernel As CLMKernel, ByVal obj As CLMObject, ByVal defObjNamePrefix As String)
        m_blnInitDone = False
        ' The root object's name cannot be edited here.
        If obj.IsRoot = True Then
            txtName.Enabled = False
        Else
            txtName.Enabled = True
        End If
        lblAlternate.Visible = obj.SupportsAlternate
        txtAlternate.Visible = obj.SupportsAlternate
        ' The alternate text shown is the object's tooltip message.
        If obj.SupportsAlternate Then
            Dim tip As CLMToolTip
            tip = New CLMToolTip
            obj.GetToolTip(tip)
            txtAlternate.Text = tip.Message
        End If
        m_objet = obj
        m_kernel = kernel
        ' Tries prefix1, prefix2 and so on, and keeps the first valid name that is not taken and
        ' is not "Page". With prefix "Image" and "Image1" taken, this gives "Image2". A prefix
        ' that gives no valid name leaves the object unnamed.
        If m_objet.objectname = "" Then
            '-- Impose a default object name
            Dim i As Integer = 1
            Dim blnok As Object = False
            Dim nameImg As String = ""
            Do While (blnok = False)
                nameImg = defObjNamePrefix & i
                If vbhelper.IsObjectNameValid(m_kernel, nameImg) = True Then
                    If m_kernel.IsObjectNameExist(nameImg) = 0 And Not nameImg = "Page" Then
                        blnok = True
                    Else
                        i = i + 1
                    End If
                Else
                    Exit Do
                End If
            Loop
            ' Only a name from a completed search is assigned; the Exit Do path leaves blnok
            ' False.
            If blnok Then m_objet.objectname = nameImg
        End If
        ' Runs after the default name is assigned, so the name box shows that name, and it
        ' rewrites the alternate box from the tooltip again.
        FillControls()

        ' On mobile the label gets the image alt caption and both controls move to fixed
        ' positions, with the text box narrowed.
        If Context.CoreCtx.IsMobile Then
            lblAlternate.Text = ResMan.GetString("RES_IMG_ALT") & ":"
            lblAlternate.Location = New Point(147, 27)
            txtAlternate.Location = New Point(230, 25)
            txtAlternate.Size = New Size(65, 20)
        End If
        m_blnInitDone = True
    End Sub
    Private Sub FillControls()
        If Not m_objet Is Nothing Then
            txtName.Text = m_objet.objectname
            Dim tip As CLMToolTip
            tip = New CLMToolTip
            m_objet.GetToolTip(tip)
            If tip Is Nothing Then
                txtAlternate.Enabled = False
            Else
                txtAlternate.Text = tip.Message
            End If
        End If
    End Sub

    Private Sub txtName_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtName.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter runs the same checks with Nothing arguments, so a failure shows its message
            ' but cannot cancel a focus change.
            txtName_Validating(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            ' Escape discards the edit and puts the caret at the end of the restored name.
            txtName.Text = m_objet.objectname
            txtName.SelectionStart = txtName.Text.Length
        End If
    End Sub
    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
        If Not m_kernel Is Nothing Then
            '-- Check if the text box contains an allowed and non empty name
            If txtName.Text = "" Then
                MsgBox(ResMan.GetString("RES_GENERAL_EMPTY_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                If Not e Is Nothing Then
                    e.Cancel = True
                End If
                Exit Sub
            End If
            If vbhelper.IsObjectNameValid(m_kernel, txtName.Text) = False Then
                MsgBox(ResMan.GetString("RES_GENERAL_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                If Not e Is Nothing Then
                    e.Cancel = True
                End If
                Exit Sub
            End If

            '---Maybe the name wasn't modified
            If txtName.Text = m_objet.objectname Then
            Else
                If m_kernel.IsObjectNameExist(txtName.Text) = True Or txtName.Text = "Page" Then
                    MsgBox(ResMan.GetString("RES_GENERAL_BAD_NAME_EXISTS"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
                    If Not e Is Nothing Then
                        e.Cancel = True
                    End If
                Else
                    ' The undo entry is pushed before anything changes, and the notification
                    ' receives the old and the new name, so it must come before the assignment.
                    m_kernel.PushUndoModifyObject(m_objet, False)
                    m_kernel.NotifyObjectNameChanged(m_objet.objectname, txtName.Text)
                    m_objet.objectname = txtName.Text
                End If
            End If
        End If
    End Sub



    Private Sub txtAlternate_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlternate.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Enter commits the alternate text just as leaving the box does.
            txtAlternate_LostFocus(Nothing, Nothing)
        End If
        If e.KeyCode = Keys.Escape Then
            txtAlternate.Text = m_objet.TextToolTip
            txtAlternate.SelectionStart = txtAlternate.Text.Length
        End If
    End Sub
    Private Sub txtAlternate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlternate.LostFocus
        ' Any exception from the kernel or the object is swallowed, and the box keeps the typed
        ' text.
        Try
            ' Only a real change pushes an undo entry.
            If Not m_objet.TextToolTip = txtAlternate.Text Then
                m_kernel.PushUndoModifyObject(m_objet, False)
                m_objet.TextToolTip = txtAlternate.Text
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Only fills the box; the name is checked and applied when the box validates.
    ''' </summary>
    Public Function SetName(ByVal name As String) As Boolean
        txtName.Text = name
    End Function
End Class
