' Modal picker that lists kernel objects by name, each with a small icon and an optional second
' line of info, and returns the chosen name. The constructor fills the list once. It can skip one
' given name and, when asked, any object whose managed counterpart is missing, unnamed or of type
' OBJGrp. m_images runs parallel to the list items, since both are appended together. The
' owner-draw handler relies on that pairing, using list index plus one as the image key. The
' bitmaps are disposed when the list is cleared or the form is disposed.
Imports System.Windows.Forms
Imports LMHypKernelWrp11.ConstantsLMObjType

Public Class FormObjectChooser

    Private m_loadingReg As Boolean = False
    Private m_kernel As LMHypKernelWrp11.CLMKernel
    Private m_kernelmanage As New KernManage.CKernelManage

    ''' <summary>
    ''' One-based VB collection: entry k holds the icon for list item k - 1, or Nothing when the
    ''' object has no image.
    ''' </summary>
    Private m_images As New Microsoft.VisualBasic.Collection

    Public Sub New(ByVal kern As LMHypKernelWrp11.CLMKernel, ByVal removeGroup As Boolean, _
      ByVal namenotshowen As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_kernel = kern

        FillElementList(removeGroup, namenotshowen)

        LMInitControls(Controls)
    End Sub

    Public Property ObjectName() As String
        Get
            ' An empty string means nothing is selected.
            If lbObjects.SelectedIndex < 0 Then
                Return ""
            End If
            Return CStr(lbObjects.SelectedItem)
        End Get
        Set(ByVal Value As String)
            ' Any error from setting the selection is swallowed.
            Try
                lbObjects.SelectedItem = Value
            Catch ex As Exception
            End Try
        End Set
    End Property


    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub FillElementList(ByVal removeGroup As Boolean, ByVal namenotshowen As String)
        Dim kernelid() As Integer, w, ict As Integer
        Dim iobjtype() As Integer, imwidth() As Integer, names() As String
        If m_kernel Is Nothing Then Exit Sub
        ClearElementsInList()
        ' Icons are requested square and two pixels smaller than a row, so they fit inside the row
        ' bounds.
        w = lbObjects.ItemHeight - 2
        ' Fills the parallel arrays by reference; each imwidth entry is used below as a bitmap
        ' handle.
        m_kernel.GetListObjectNameFull(names, iobjtype, kernelid, imwidth, w, w)

        lbObjects.BeginUpdate()

        ' Runs from the upper bound down to 1, so element 0 is never listed and the items appear
        ' in reverse array order; with UBound 3 the list gets 3, 2, 1.
        For ict = UBound(names) To 1 Step -1
            If names(ict) <> namenotshowen Then
                If (removeGroup = True) Then
                    Dim obj As Object
                    obj = m_kernelmanage.GetManageObjectFromName(m_kernel, names(ict))
                    If obj Is Nothing Then
                        Continue For
                    End If

                    ' Late-bound member access on an Object, so this only compiles with Option
                    ' Strict Off.
                    If obj.ObjectName = "" Then Continue For
                    If obj.GetType.Name = "OBJGrp" Then Continue For

                End If

                lbObjects.Items.Add(names(ict))
                ' A zero handle still adds a placeholder so image positions stay aligned with list
                ' positions.
                If imwidth(ict) = 0 Then
                    m_images.Add(Nothing)
                Else
                    ' The GDI+ bitmap is cloned and the source disposed; the clone is kept, and
                    ' magenta pixels become transparent.
                    Dim src As Bitmap = Bitmap.FromHbitmap(New System.IntPtr(imwidth(ict)))
                    Dim bmp As Bitmap = src.Clone
                    src.Dispose()
                    bmp.MakeTransparent(System.Drawing.Color.Magenta)
                      m_images.Add(bmp)
                End If
            End If
        Next
        lbObjects.EndUpdate()
        ' Errors from resetting the scroll position, such as on an empty list, are ignored.
        Try
            lbObjects.TopIndex = 0
        Catch
        End Try
    End Sub

    Private Sub ClearElementsInList()
        lbObjects.Items.Clear()
        ReleaseImages()
    End Sub

    Private Sub ReleaseImages()
        ' Always removes the first entry, disposing any bitmap, until the collection is empty.
        Do While m_images.Count > 0
            If Not (m_images(1) Is Nothing) Then
                CType(m_images(1), Bitmap).Dispose()
            End If
            m_images.Remove(1)
        Loop
    End Sub

    Private Sub FormObjectChooser_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        ReleaseImages()
    End Sub


    Private Sub lbObjects_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbObjects.DrawItem
        Dim forecolor As Color
        Dim x, y, w As Integer
        Dim bluebrush As Brush
        Dim img As Bitmap
        Dim name As String
        Dim font As Font
        Dim bslct As Boolean
        If m_kernel Is Nothing Then Exit Sub
        If lbObjects.Items.Count <= 0 Then Exit Sub
        If e.Index < 0 Then
            Exit Sub
        ElseIf e.Index >= lbObjects.Items.Count Then
            e.DrawBackground()
            Exit Sub
        End If


        ' Flag test through And; a nonzero result counts as True.
        If e.State And DrawItemState.Selected Then
            bluebrush = New SolidBrush(SystemColors.Highlight)
            e.Graphics.FillRectangle(bluebrush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
            bluebrush.Dispose()
            forecolor = SystemColors.HighlightText
        Else
            e.DrawBackground()
            forecolor = SystemColors.WindowText
        End If

        w = e.Bounds.Height - 2
        x = e.Bounds.X + 5
        y = e.Bounds.Y + 1

        ' Converts the zero-based list index to the one-based image key.
        img = m_images(e.Index + 1)
        If Not (img Is Nothing) Then
              e.Graphics.DrawImage(img, New Rectangle(x, y, w, w), _
               0, 0, img.Width, img.Height, GraphicsUnit.Pixel)
        End If

        name = CStr(lbObjects.Items(e.Index))

        ' Fonts and brush are created per item and disposed at the end of the handler.
        font = New Font(m_kernel.GetEditFont(), 9)

        Dim secondFont As New Font(m_kernel.GetEditFont(), 8, FontStyle.Italic)

        bluebrush = New SolidBrush(forecolor)
        x = x + w + 5
        Dim Info As String
        Dim lmobj As LMHypKernelWrp11.CLMObject
        With m_kernel
            info = ""
            .GetObjectFromName(name, lmobj)
            If Not lmobj Is Nothing Then
                info = lmobj.Info
            End If
            ' With info text the name goes 2 pixels and the info 18 pixels below the row top.
            ' Without it the name is centered on the form font: a 20-pixel row and a 13-pixel font
            ' give (20 - 13) / 2 = 3.5, stored in the Integer as 4.
            If info <> "" Then
                y = e.Bounds.Y + 2
                e.Graphics.DrawString(name, font, bluebrush, x, y)
                y = e.Bounds.Y + 18
                e.Graphics.DrawString(info, secondFont, bluebrush, x, y)
            Else
                y = e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2
                e.Graphics.DrawString(name, font, bluebrush, x, y)
            End If

            If e.State And DrawItemState.Focus Then
                e.DrawFocusRectangle()
            End If
        End With
        bluebrush.Dispose()
        font.Dispose()
        secondFont.Dispose()
    End Sub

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

    ''' <summary>
    ''' A double-click accepts the clicked item just as OK does.
    ''' </summary>
    Private Sub lbObjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbObjects.DoubleClick
        butOK_Click(Nothing, Nothing)
    End Sub
End Class
