' Edits the background image filename of a menu props object. Init must run before any button is
' used, because it stores the props and kernel, gives the kernel to the file picker, and fills the
' text box. The browse and delete buttons each write their result to both the box and
' props.BmpFilename. The delete button is enabled only while the box holds text.
Option Strict Off
Public Class UCImageProps

    Public OpenFile As New LanneTec.ClassOpenFile

    Private m_kernel As LMHypKernelWrp11.CLMKernel
    Private m_props As LMHYPMENUWRP11.CLMMenuProps
    Private m_isMouseOver As Boolean = False

    Public lang As String
    Public slang As String

    'RES MAN
    Private ResMan As Resources.ResourceManager = _
           New Resources.ResourceManager("LMWebCreatorMenuRes11.strings", _
                                         [GetType]().Assembly)

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub Init( _
                    ByRef props As LMHYPMENUWRP11.CLMMenuProps, _
                    ByRef kernel As LMHypKernelWrp11.CLMKernel, _
                    ByVal lng As String, _
                    ByVal slng As String, _
                    ByVal isMouseOver As Boolean)

        m_props = props
        m_kernel = kernel

        OpenFile.m_kernel = m_kernel

        txtBmpFilename.Text = props.BmpFilename

        lang = lng
        slang = slng

        m_isMouseOver = isMouseOver

    End Sub

    Private Sub butDelBmpFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDelBmpFilename.Click
        txtBmpFilename.Text = ""
        m_props.BmpFilename = ""
    End Sub

    Private Sub butOpenBmpFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOpenBmpFilename.Click
        ' The current filename is passed in as the starting value. Whatever string the picker
        ' returns replaces both the box and the props value.
        txtBmpFilename.Text = OpenFile.GetImageFile(Me, txtBmpFilename.Text, True)
        m_props.BmpFilename = txtBmpFilename.Text
    End Sub

    Private Sub butConfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' This also runs when Init sets the text, so the delete button's state matches the loaded
    ''' filename from the start.
    ''' </summary>
    Private Sub txtBmpFilename_TextChanged() Handles txtBmpFilename.TextChanged
        If txtBmpFilename.Text = "" Then
            butDelBmpFilename.Enabled = False
        Else
            butDelBmpFilename.Enabled = True
        End If
    End Sub

End Class
