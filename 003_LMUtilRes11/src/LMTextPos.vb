''' <summary>
''' Lets the user pick one of nine text positions from a 3×3 grid of picture boxes and reports the
''' choice. m_position holds the selected position code. Each box's Click handler sets that code,
''' calls ResetAll and raises PositionChanged. The Position setter and the Load handler only call
''' ResetAll, so setting Position from code raises no event. ResetAll gives each box its highlighted
''' or plain image from ImageListPosition.
''' </summary>
Public Class LMTextPos

    Public Event PositionChanged()

    ''' <summary>
    ''' Exposes the grid's image list so callers can reuse the same position images.
    ''' </summary>
    Public ReadOnly Property propImageList() As System.Windows.Forms.ImageList
        Get
            Return ImageListPosition
        End Get
    End Property

    ''' <summary>
    ''' Each box has an image pair in ImageListPosition: the even index is plain and the next odd
    ''' index is highlighted, so the list needs images 0 to 17 in this box order. For example, with
    ''' m_position = 2, pbTC shows Images(3) and pbTL shows Images(0). If m_position matches no
    ''' constant, every box shows its plain image.
    ''' </summary>
    Private Sub ResetAll()
        If (m_position = POS_TOP_LEFT) Then
            Me.pbTL.Image = Me.ImageListPosition.Images(1)
        Else
            Me.pbTL.Image = Me.ImageListPosition.Images(0)
        End If
        If (m_position = POS_TOP_CENTER) Then
            Me.pbTC.Image = Me.ImageListPosition.Images(3)
        Else
            Me.pbTC.Image = Me.ImageListPosition.Images(2)
        End If
        If (m_position = POS_TOP_RIGHT) Then
            Me.pbTR.Image = Me.ImageListPosition.Images(5)
        Else
            Me.pbTR.Image = Me.ImageListPosition.Images(4)
        End If
        If (m_position = POS_CENTER_LEFT) Then
            Me.pbCL.Image = Me.ImageListPosition.Images(7)
        Else
            Me.pbCL.Image = Me.ImageListPosition.Images(6)
        End If
        If (m_position = POS_CENTER_CENTER) Then
            Me.pbCC.Image = Me.ImageListPosition.Images(9)
        Else
            Me.pbCC.Image = Me.ImageListPosition.Images(8)
        End If
        If (m_position = POS_CENTER_RIGHT) Then
            Me.pbCR.Image = Me.ImageListPosition.Images(11)
        Else
            Me.pbCR.Image = Me.ImageListPosition.Images(10)
        End If
        If (m_position = POS_BOTTOM_LEFT) Then
            Me.pbBL.Image = Me.ImageListPosition.Images(13)
        Else
            Me.pbBL.Image = Me.ImageListPosition.Images(12)
        End If
        If (m_position = POS_BOTTOM_CENTER) Then
            Me.pbBC.Image = Me.ImageListPosition.Images(15)
        Else
            Me.pbBC.Image = Me.ImageListPosition.Images(14)
        End If
        If (m_position = POS_BOTTOM_RIGTH) Then
            Me.pbBR.Image = Me.ImageListPosition.Images(17)
        Else
            Me.pbBR.Image = Me.ImageListPosition.Images(16)
        End If
    End Sub

    ''' <summary>
    ''' The codes do not follow grid order: center-center is 0 and top-left is 5, so Position values
    ''' must use these codes, not row-by-column indices.
    ''' </summary>
    Private Const POS_TOP_LEFT As Integer = 5
    Private Const POS_TOP_CENTER As Integer = 2
    Private Const POS_TOP_RIGHT As Integer = 6
    Private Const POS_CENTER_RIGHT As Integer = 3
    Private Const POS_CENTER_CENTER As Integer = 0
    Private Const POS_CENTER_LEFT As Integer = 1
    Private Const POS_BOTTOM_LEFT As Integer = 7
    Private Const POS_BOTTOM_CENTER As Integer = 4
    Private Const POS_BOTTOM_RIGTH As Integer = 8

    ''' <summary>
    ''' Defaults to 0, which is POS_CENTER_CENTER, so the center box is highlighted until another
    ''' position is set.
    ''' </summary>
    Private m_position As Integer

    Public Property Position() As Integer
        Get
            Return m_position
        End Get
        Set(ByVal Value As Integer)
            ' Any integer is stored unchecked; a value outside 0 to 8 leaves no box highlighted.
            m_position = Value
            Me.ResetAll()
        End Set
    End Property

    Private Sub LMTextPos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Applies the images at load so the initial or preset Position is shown before any click.
        Me.ResetAll()
    End Sub


    Private Sub pbTL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbTL.Click
        ' Every click handler uses the same order: store the code, refresh the images, then raise
        ' the event. Listeners therefore read the new Position and see the grid already updated.
        m_position = POS_TOP_LEFT
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub

    Private Sub pbTC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbTC.Click
        m_position = POS_TOP_CENTER
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub

    Private Sub pbTR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbTR.Click
        m_position = POS_TOP_RIGHT
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub

    Private Sub pbCL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbCL.Click
        m_position = POS_CENTER_LEFT
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub

    Private Sub pbCC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbCC.Click
        m_position = POS_CENTER_CENTER
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub

    Private Sub pbCR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbCR.Click
        m_position = POS_CENTER_RIGHT
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub

    Private Sub pbBL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbBL.Click
        m_position = POS_BOTTOM_LEFT
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub

    Private Sub pbBC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbBC.Click
        m_position = POS_BOTTOM_CENTER
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub


    Private Sub pbBR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbBR.Click
        ' POS_BOTTOM_RIGTH is the bottom-right code, 8.
        m_position = POS_BOTTOM_RIGTH
        Call ResetAll()
        RaiseEvent PositionChanged()
    End Sub

End Class
