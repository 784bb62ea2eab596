''' <summary>
''' Dialog for editing the grid cell width, height and snap-to-grid flag. The constructor keeps the
''' starting values in fields, and Load copies them into the controls. The properties read and write
''' the controls directly, so after the dialog closes they return what the user entered. Enter
''' accepts and Escape cancels from any control.
''' </summary>
Public Class FormGridPreferences

    Protected m_nGridWidth As Integer
    Protected m_nGridHeight As Integer
    Protected m_bSnapToGrid As Boolean

    Public Sub New(ByVal nGridWidth As Integer, ByVal nGridHeight As Integer, ByVal bSnapToGrid As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Values are only pushed into the controls at Load, so anything assigned through the
        ' properties before the form loads is replaced by these constructor values.
        m_nGridWidth = nGridWidth
        m_nGridHeight = nGridHeight
        m_bSnapToGrid = bSnapToGrid
        LMInitControls(Controls)
    End Sub

    Public Property GridWidth() As Integer
        Get
            ' Reads the live control rather than the stored field, so the edited value is what
            ' comes back.
            Return nGridWidth.CNumValue()
        End Get
        Set(ByVal Value As Integer)
            nGridWidth.CNumValue = Value
        End Set
    End Property

    Public Property GridHeight() As Integer
        Get
            Return nGridHeight.CNumValue()
        End Get
        Set(ByVal Value As Integer)
            nGridHeight.CNumValue = Value
        End Set
    End Property

    Public Property SnapToGrid() As Boolean
        Get
            Return cbSnapToGrid.Checked
        End Get
        Set(ByVal Value As Boolean)
            cbSnapToGrid.Checked = Value
        End Set
    End Property

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub FormGridPreferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        nGridWidth.CNumValue = m_nGridWidth
        nGridHeight.CNumValue = m_nGridHeight
        cbSnapToGrid.Checked = m_bSnapToGrid

    End Sub

    ''' <summary>
    ''' Setting DialogResult on a modal form closes it, so Enter and Escape end the dialog here
    ''' without the default button handling.
    ''' </summary>
    Protected Overloads Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Intercept Escape key
        If keyData = Keys.Escape Then
            butCancel_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Enter Then
            butOK_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function


End Class
