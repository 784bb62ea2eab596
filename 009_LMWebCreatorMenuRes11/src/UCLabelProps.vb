' A user control that edits a menu-properties object's label settings: Init copies position, text
' style and offsets into the controls, and each control's change handler then writes its value
' straight back to that object. Init must run first, since the position and style handlers write
' nothing while the stored object is Nothing. The font button reads the current label and hands it
' to ChooseFont.
Imports LMUtilRes11

Public Class UCLabelProps
    Public lang As String
    Public slang As String

    Dim m_mnuProps As LMHYPMENUWRP11.CLMMenuProps
    Dim m_kernel As LMHypKernelWrp11.CLMKernel
    Dim ResMan As New Resources.ResourceManager("LMWebCreatorMenuRes11.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' Style codes stored in the menu properties; Init checks no radio button for any other value.
    ''' </summary>
    Private Const TS_ENGRAVED As Integer = 0
    Private Const TS_NONE As Integer = 1
    Private Const TS_EMBOSSED As Integer = 2

    Public Sub Init(ByRef prop As LMHYPMENUWRP11.CLMMenuProps, _
                    ByRef kern As LMHypKernelWrp11.CLMKernel, _
                    showOffset As Boolean, _
                    lng As String, slng As String)

        m_mnuProps = prop
        m_kernel = kern

        lang = lng
        slang = slng

        tpPosition.Position = m_mnuProps.Position

        Select Case m_mnuProps.Style
        Case TS_NONE
            radNone.Checked = True
        Case TS_ENGRAVED
            radEngraved.Checked = True
        Case TS_EMBOSSED
            radEmbossed.Checked = True
        End Select

        ' Setting these texts fires the TextChanged handlers, which parse them back into the same
        ' offsets.
        txtHorz.Text = m_mnuProps.OffsetX
        txtVert.Text = m_mnuProps.OffsetY

        ' This is the only place the offset controls change visibility; they are never hidden
        ' here.
        If showOffset Then
            lblOffset.Visible = True
            txtHorz.Visible = True
            lblHorz.Visible = True
            txtVert.Visible = True
            lblVert.Visible = True
        End If

    End Sub

    Private Sub butFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFont.Click
        Dim label As New LMHYPMENUWRP11.CLMLabel()
        ' GetLabel fills the new label from the properties before the font dialog uses it.
        m_mnuProps.GetLabel(label)
        ChooseFont(m_kernel, Me.Handle, lang, slang, label)
    End Sub
    
    Private Sub tpPosition_PositionChanged() Handles tpPosition.PositionChanged
        If m_mnuProps IsNot Nothing Then
            m_mnuProps.Position = tpPosition.Position
        End If

    End Sub

    Private Sub radEngraved_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radEngraved.CheckedChanged
        If m_mnuProps IsNot Nothing Then
            m_mnuProps.Style = TS_ENGRAVED
        End If
    End Sub

    Private Sub radNone_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNone.CheckedChanged
        If m_mnuProps IsNot Nothing Then
            m_mnuProps.Style = TS_NONE
        End If
    End Sub

    Private Sub radEmbossed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radEmbossed.CheckedChanged
        If m_mnuProps IsNot Nothing Then
            m_mnuProps.Style = TS_EMBOSSED
        End If
    End Sub

    Private Sub txtHorz_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtHorz.TextChanged
        ' Text that fails conversion, such as empty or "12a", keeps the old offset; "12.6" rounds
        ' to 13.
        Try
            m_mnuProps.OffsetX = CType(txtHorz.Text, Integer)
        Catch
        End Try
    End Sub

    Private Sub txtVert_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVert.TextChanged
        ' Same rule as the horizontal offset.
        Try
            m_mnuProps.OffsetY = CType(txtVert.Text, Integer)
        Catch
        End Try

    End Sub

End Class
