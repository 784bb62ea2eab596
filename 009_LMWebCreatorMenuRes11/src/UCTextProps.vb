Option Explicit On 
Imports LMHYPMENUWRP11
Imports LMHypKernelWrp11
Imports System.Resources

''' <summary>
''' Contrôle utilisateur permettant de gérer les propriétés d'un menu
''' </summary>
Public Class UCTextProps
    Dim ResMan As New ResourceManager("LMWebCreatorMenuRes11.strings", Me.GetType.Assembly)
    Dim KernelUtil As New LanneTec.Util
    Public lang As String
    Public slang As String
    Private m_mnuProps As CLMMenuProps
    Private m_kernel As CLMKernel
    ''' <summary>
    ''' Initialisation du contrôle
    ''' </summary>
    ''' <param name="prop">instance de la classe CLMMenuProps à modifier</param>
    ''' <param name="kern">kernel Garlevan</param>
    ''' <param name="lng">Code langue de l'interface (ISO 639-1)</param>
    ''' <param name="slng">Sous code langue de l'interface (ISO 3166-1 alpha-2 country code)</param>
    ''' <param name="isOverride">Indique si les propriétés à modifier ont été surchargées par des propriétés de boutons</param>
    Public Sub Init(ByRef prop As CLMMenuProps, ByRef kern As CLMKernel, ByVal lng As String, ByVal slng As String, ByVal isOverride As Boolean)
        ' Both fields are set before any control is touched, so the change handlers fired below
        ' pass their guards and write back to the properties.
        m_mnuProps = prop
        m_kernel = kern
        Dim bFlag As Boolean
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        m_mnuProps.GetBackgroundColor(r, g, b, bFlag)
        ' Only a set flag changes the box; checking it fires chkTransFond_CheckedChanged, which
        ' disables the colour button and refreshes the preview.
        If bFlag = True Then
            chkTransFond.Checked = True
        End If
        m_mnuProps.GetFrameColor(r, g, b, bFlag)
        If bFlag = True Then
            chkTransBordure.Checked = True
        End If
        ' Setting Text fires txtEpaisseur_TextChanged, which writes the same width back to
        ' frameWidth.
        txtEpaisseur.Text = CStr(m_mnuProps.frameWidth)
        ' Overridden properties hide only the border controls; the background controls stay
        ' editable.
        If isOverride = True Then
            chkTransBordure.Visible = False
            txtEpaisseur.Visible = False
            butColBordure.Visible = False
            Label19.Visible = False
            Label20.Visible = False
            panFrameColor.Visible = False
        End If
        UpdatePreview()
        lang = lng
        slang = slng
    End Sub
    ''' <summary>
    ''' Modification de la couleur d'arrière plan
    ''' </summary>
    Private Sub butColFond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butColFond.Click
        ' Until Init has run both fields are Nothing, so clicks before then do nothing.
        If m_kernel Is Nothing Or m_mnuProps Is Nothing Then Exit Sub
        Dim leurFlag As Boolean
        Dim red, green, blue As Integer
        m_mnuProps.GetBackgroundColor(red, green, blue, leurFlag)
        Dim bkColor As System.Drawing.Color
        ' Color.FromArgb throws unless each component is 0 to 255; alpha is always 255 here.
        bkColor = Color.FromArgb(CInt(red), CInt(green), CInt(blue))
        ' The stored colour changes only when the dialog returns True.
        If KernelUtil.ChooseColor(m_kernel, Me.ParentForm, bkColor, bkColor) = True Then
            ' The transparency flag read above is written back unchanged, so picking a colour
            ' never alters transparency.
            m_mnuProps.SetBackgroundColor(CByte(bkColor.R), CByte(bkColor.G), CByte(bkColor.B), leurFlag)
            UpdatePreview()
        End If
    End Sub
    ''' <summary>
    ''' Modification de la couleur de bordure
    ''' </summary>
    Private Sub butColBordure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butColBordure.Click
        If m_kernel Is Nothing Or m_mnuProps Is Nothing Then Exit Sub
        Dim leurFlag As Boolean
        Dim red, green, blue As Integer
        m_mnuProps.GetFrameColor(red, green, blue, leurFlag)
        Dim bkColor As System.Drawing.Color
        bkColor = Color.FromArgb(CInt(red), CInt(green), CInt(blue))
        If KernelUtil.ChooseColor(m_kernel, Me.ParentForm, bkColor, bkColor) = True Then
            m_mnuProps.SetFrameColor(CByte(bkColor.R), CByte(bkColor.G), CByte(bkColor.B), leurFlag)
            UpdatePreview()
        End If
    End Sub
    ''' <summary>
    ''' Gestion du flag indiquant la transparence du fond
    ''' </summary>
    Private Sub chkTransFond_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTransFond.CheckedChanged
        If m_kernel Is Nothing Or m_mnuProps Is Nothing Then Exit Sub
        ' The RGB values stay stored while transparent, so unchecking brings back the previous
        ' colour.
        butColFond.Enabled = Not chkTransFond.Checked
        Dim leurFlag As Boolean
        Dim red, green, blue As Integer
        m_mnuProps.GetBackgroundColor(red, green, blue, leurFlag)
        ' Only the flag changes; CByte throws if a stored component lies outside 0 to 255.
        m_mnuProps.SetBackgroundColor(CByte(red), CByte(green), CByte(blue), chkTransFond.Checked)
        UpdatePreview()
    End Sub
    ''' <summary>
    ''' Gestion du flag indiquant la transparence de la bordure
    ''' </summary>
    Private Sub chkTransBordure_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTransBordure.CheckedChanged
        If m_kernel Is Nothing Or m_mnuProps Is Nothing Then Exit Sub
        butColBordure.Enabled = Not chkTransBordure.Checked
        Dim leurFlag As Boolean
        Dim red, green, blue As Integer
        m_mnuProps.GetFrameColor(red, green, blue, leurFlag)
        m_mnuProps.SetFrameColor(CByte(red), CByte(green), CByte(blue), chkTransBordure.Checked)
        UpdatePreview()
    End Sub
    ''' <summary>
    ''' Gestion de l'épaisseur
    ''' </summary>
    Private Sub txtEpaisseur_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEpaisseur.TextChanged
        If m_kernel Is Nothing Or m_mnuProps Is Nothing Then Exit Sub
        If m_mnuProps IsNot Nothing Then
            Try
                ' Empty or non-numeric text throws and is ignored, so frameWidth keeps its last
                ' valid value.
                m_mnuProps.frameWidth = CInt(txtEpaisseur.Text)
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Mise à jour de l'affichage des couleurs sélectionnées pour le fond et la bordure
    ''' </summary>
    Private Sub UpdatePreview()
        ' Called from Init and after every colour change; before Init it does nothing.
        If m_mnuProps Is Nothing Then Exit Sub
        Dim bFlag As Boolean
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        m_mnuProps.GetBackgroundColor(r, g, b, bFlag)
        ' A transparent background shows as the system control colour with a single border, so it
        ' stays distinct from an opaque colour of that shade.
        If bFlag = True Then
            panBackColor.BackColor = System.Drawing.SystemColors.Control
            panBackColor.BorderStyle = BorderStyle.FixedSingle
        Else
            panBackColor.BackColor = Color.FromArgb(CInt(r), CInt(g), CInt(b))
            panBackColor.BorderStyle = BorderStyle.None
        End If
        m_mnuProps.GetFrameColor(r, g, b, bFlag)
        panFrameColor.BackColor = Color.FromArgb(CInt(r), CInt(g), CInt(b))
        If bFlag = True Then
            panFrameColor.BackColor = System.Drawing.SystemColors.Control
            panFrameColor.BorderStyle = BorderStyle.FixedSingle
        Else
            panFrameColor.BackColor = Color.FromArgb(CInt(r), CInt(g), CInt(b))
            panFrameColor.BorderStyle = BorderStyle.None
        End If
    End Sub
End Class
