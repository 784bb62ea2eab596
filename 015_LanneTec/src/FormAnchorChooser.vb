' Lets the user pick a named object from a kernel's object list as an anchor target, in an
' owner-drawn list box that shows each object's icon, name and optional info line. The constructor
' restores the saved window geometry, makes the passed kernel active and fills the list from it.
' Icons are kept in a 1-based Collection whose order mirrors the list items, so drawing and
' clearing rely on the two staying in step. OK, Cancel, Enter, Escape and double-click all end the
' dialog through the two button handlers, which save the geometry under the current user's
' registry. Callers read or preset the choice through AnchorName as a "#ANCHOR_" string.
Imports LMUtilRes11.LMFileUtil
Imports LMUtilRes11
Imports System.Resources
Imports System.IO

Public Class FormAnchorChooser
    ''' <summary>
    ''' True only while LoadWindowState applies stored values, so that SaveWindowState writes
    ''' nothing during that time.
    ''' </summary>
    Private m_loadingReg As Boolean = False

    Public Sub New(ByVal kern As LMHypKernelWrp11.CLMKernel)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_kernel = kern

        ' m_kernel must be assigned before this call, because LoadWindowState reads the registry
        ' base path from it and does nothing when it is Nothing.
        Call LoadWindowState()
        ' On mobile, the form icon is loaded from mobile.ico in the executable's folder.
        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            Dim info As IO.FileInfo = New IO.FileInfo(Application.ExecutablePath)
            Me.Icon = New Icon(info.Directory.FullName & "\mobile.ico")
        End If

        Me.m_apputil.ValidQuicktimeAndOS()
        Me.m_apputil.Init(Application.ExecutablePath)


        LMInitControls(Me.Controls)

        ' Must run before FillElementList, which leaves the list empty while no active kernel is
        ' set.
        SwitchActiveKernel(m_kernel)

        FillElementList()

    End Sub

    Private m_kernel As LMHypKernelWrp11.CLMKernel
    Private m_activekernel As LMHypKernelWrp11.CLMKernel
    Public m_apputil As New LMHypAppWRP11.CLMAppUtil()
    ''' <summary>
    ''' Supplies the localized message and caption texts from the "LanneTec.strings" resources of
    ''' this form's assembly.
    ''' </summary>
    Private ResMan As ResourceManager = New ResourceManager("LanneTec.strings", Me.GetType().Assembly())

    Public Property AnchorName() As String
        Get
            ' With no selection the getter returns an empty string rather than a bare prefix.
            If lbObjects.SelectedIndex < 0 Then Return ""
            Return "#ANCHOR_" + lbObjects.SelectedItem
        End Get
        Set(ByVal Value As String)
            'Set Anchor name ("#ANCHOR_titi")
            Try
                ' The prefix test ignores case, so "#anchor_Logo" selects the item "Logo"; values
                ' without the prefix are ignored, and any error from setting the selection is
                ' swallowed.
                If UCase(Mid(Value, 1, 8)) = "#ANCHOR_" Then
                    Dim Name As String = Mid(Value, 9)
                    lbObjects.SelectedItem = Name
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' Without a selection the dialog stays open after the message; otherwise setting
        ' DialogResult closes the modal dialog.
        If lbObjects.SelectedIndex < 0 Then
            MsgBox(ResMan.GetString("RES_MUST_CHOOSE_OBJECT"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
        Else
            SaveWindowState()
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butCancel.Click
        SaveWindowState()
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub SwitchActiveKernel(ByVal kernel As LMHypKernelWrp11.CLMKernel)
        ' Only a kernel other than the caller's m_kernel is cleared and disposed, so the kernel
        ' passed to the constructor is never disposed here.
        If Not m_activekernel Is Nothing AndAlso Not m_activekernel Is m_kernel Then
            m_activekernel.ClearLoadedFile()
            m_activekernel.Dispose()
            m_activekernel = Nothing
        End If
        m_activekernel = kernel

    End Sub
    Private Sub FillElementList()
        If Not m_activekernel Is Nothing Then
            ClearElementsInList()

            ' The item height less 2 is passed for both size arguments, which matches the h×h
            ' square DrawItem uses when the item bounds are ItemHeight tall.
            Dim vItemHeight As Object = lbObjects.ItemHeight - 2
            Dim sNames() As String
            Dim iHandles(), iID(), iTypes() As Integer
            m_activekernel.GetListObjectNameFull(sNames, iTypes, iID, iHandles, vItemHeight, vItemHeight)
            Dim i As Integer

            lbObjects.BeginUpdate()
            ' Walks from the upper bound down to 1, so index 0 is skipped and items appear in
            ' reverse order; with an upper bound of 3, list index 0 holds sNames(3) and its icon
            ' sits at m_images(1).
            For i = UBound(sNames) To 1 Step -1
                lbObjects.Items.Add(sNames(i))
                If iHandles(i) = 0 Then
                    ' A Nothing placeholder keeps the icon collection aligned with the list items
                    ' when an object has no bitmap.
                    m_images.Add(Nothing)
                Else
                    ' The GDI bitmap is cloned and the wrapper disposed; the clone is what gets
                    ' magenta made transparent and stored for drawing.
                    Dim src As Bitmap = Image.FromHbitmap(New System.IntPtr(iHandles(i)))
                    Dim b As Bitmap = CType(src.Clone, Bitmap)
                    src.Dispose()
                    b.MakeTransparent(System.Drawing.Color.Magenta)
                    m_images.Add(b)
                End If
            Next
            lbObjects.EndUpdate()

            Try
                ' Any error from resetting the scroll position is ignored.
                lbObjects.TopIndex = 0
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' 1-based icon store: entry i+1 belongs to list item i; each bitmap is disposed when the list
    ''' is cleared or the form closes.
    ''' </summary>
    Private m_images As Collection = New Collection

    Private Sub ClearElementsInList()
        lbObjects.Items.Clear()
        ' Repeatedly removes the first entry, disposing real bitmaps and skipping placeholders,
        ' until the collection is empty.
        While m_images.Count <> 0
            If Not m_images(1) Is Nothing Then CType(m_images(1), Bitmap).Dispose()
            m_images.Remove(1)
        End While
    End Sub

    Private Sub lbObjects_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbObjects.DrawItem
        'Dessin de l'item:
        '1- remplissage du fond avec la couleur appropriée
        '2- dessin de l'image et du texte
        '3- dessin des traits autour de l'item s'il a le focus
        If m_activekernel IsNot Nothing AndAlso lbObjects.Items.Count > 0 Then
            If e.Index >= 0 Then
                ' An index past the item count only gets its background painted.
                If e.Index >= lbObjects.Items.Count Then
                    e.DrawBackground()
                    Exit Sub
                End If

                'Choisit la couleur en fonction de la sélection
                Dim crText As Color
                If (e.State And DrawItemState.Selected) Then
                    'Dessine la couleur sous-jacente
                    Dim backBrush As SolidBrush = New SolidBrush(SystemColors.Highlight)
                    e.Graphics.FillRectangle(backBrush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
                    backBrush.Dispose()
                    crText = SystemColors.HighlightText
                Else
                    e.DrawBackground()
                    crText = SystemColors.WindowText
                End If

                ' The icon is a square one pixel inside the item bounds: for a 34-pixel item it is
                ' 32×32 at Y+1, and the text starts h+5 pixels to its right.
                Dim h As Integer = e.Bounds.Height - 2
                Dim x As Integer = e.Bounds.X
                Dim y As Integer = e.Bounds.Y + 1

                'dessin de l'image
                Dim bmp As Bitmap = CType(m_images(e.Index + 1), Bitmap)
                If Not bmp Is Nothing Then
                    e.Graphics.DrawImage(bmp, New Rectangle(x, y, h, h), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel)
                End If

                'Dessin du texte

                Dim ItemText As String = CType(lbObjects.Items.Item(e.Index), String)
                ' Fonts come from m_kernel, while object lookups below use the active kernel.
                Dim fontE As Font = New Font(m_kernel.GetEditFont(), 9)
                Dim fontT As Font = New Font(m_kernel.GetEditFont(), 8, FontStyle.Italic)

                Dim textBrush As SolidBrush = New SolidBrush(crText)

                x = x + h + 5
                Dim info As String = ""

                Dim obj As LMHypKernelWrp11.CLMObject
                m_activekernel.GetObjectFromName(ItemText, obj)
                If Not obj Is Nothing Then
                    info = obj.Info()
                End If
                ' With info text, the name is drawn at Y+2 and the italic info line at Y+18;
                ' otherwise the name alone is centred using the form's Font height, e.g. (34-13)/2
                ' gives an offset of about 10.
                If info <> "" Then
                    y = e.Bounds.Y + 2
                    e.Graphics.DrawString(ItemText, fontE, textBrush, x, y)
                    y = e.Bounds.Y + 18
                    e.Graphics.DrawString(info, fontT, textBrush, x, y)
                Else
                    y = e.Bounds.Y + (e.Bounds.Height - Font.Height) / 2
                    e.Graphics.DrawString(ItemText, fontE, textBrush, x, y)
                End If
                textBrush.Dispose()
                fontE.Dispose()
                fontT.Dispose()


                'Dessine les traits autour de l'item s'il a le focus
                If (e.State And DrawItemState.Focus) Then
                    e.DrawFocusRectangle()
                End If
            End If
        End If

    End Sub

#Region "Fenetre"
    Public Function SaveWindowState() As Object
        If (Not Me.m_kernel Is Nothing) Then
            If Not m_loadingReg Then
                Dim regpath As String = Nothing
                m_kernel.GetRegKeyBase(regpath)
                ' The key sits under the kernel's own registry base, and LoadWindowState reads the
                ' same key.
                regpath = regpath + "Environnement\AnchorChooser"
                Dim regkey As Microsoft.Win32.RegistryKey = Nothing
                regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regpath, True)
                If regkey Is Nothing Then
                    regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(regpath)
                    If regkey Is Nothing Then
                        Exit Function
                    End If
                End If
                ' StartPosition is stored as 0, which is FormStartPosition.Manual, so the next
                ' load places the form at the saved X and Y.
                regkey.SetValue("StartPosition", 0)
                regkey.SetValue("WindowState", CType(Me.WindowState, Integer))
                ' Size and position are saved only in the Normal state, so maximizing or
                ' minimizing does not overwrite the last normal bounds.
                If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                    regkey.SetValue("Width", Me.Width)
                    regkey.SetValue("Height", Me.Height)
                    regkey.SetValue("X", Me.Location.X)
                    regkey.SetValue("Y", Me.Location.Y)
                End If
                regkey.Close()
            End If
        End If
    End Function
    Public Sub LoadWindowState()
        If Not m_kernel Is Nothing Then
            m_loadingReg = True
            Dim regpath As String = Nothing
            m_kernel.GetRegKeyBase(regpath)
            regpath = regpath + "Environnement\AnchorChooser"
            Dim regkey As Microsoft.Win32.RegistryKey = Nothing
            regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regpath, True)
            If regkey Is Nothing Then
                ' On first use the form is centred on its parent, and an empty key is created; the
                ' reads below then fall back to the current values.
                Me.StartPosition = FormStartPosition.CenterParent
                regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(regpath)
                If regkey Is Nothing Then
                    m_loadingReg = False
                    Exit Sub
                End If
            End If
            Me.StartPosition = CType(regkey.GetValue("StartPosition", FormStartPosition.CenterParent), FormStartPosition)
            Me.Width = CType(regkey.GetValue("Width", Me.Width), Integer)
            Me.Height = CType(regkey.GetValue("Height", Me.Height), Integer)
            Me.Location = New Point(CType(regkey.GetValue("X", Me.Location.X), Integer), CType(regkey.GetValue("Y", Me.Location.Y), Integer))
            Me.WindowState = CType(regkey.GetValue("WindowState", FormWindowState.Normal), FormWindowState)
            regkey.Close()
            ' Called after the stored location has been applied.
            LanneTec.VBHelpers.ForceOnScreen(Me)
            m_loadingReg = False
        End If
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Returning True consumes the key; Enter goes through butOK_Click, so with nothing
        ' selected it shows the message and keeps the dialog open.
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

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Passing Nothing disposes only a kernel that differs from m_kernel, then the icons are
        ' released the same way ClearElementsInList does.
        SwitchActiveKernel(Nothing)
        While m_images.Count <> 0
            If Not m_images(1) Is Nothing Then CType(m_images(1), Bitmap).Dispose()
            m_images.Remove(1)
        End While
    End Sub

#End Region

    Private Sub lbObjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbObjects.DoubleClick
        ' Double-clicking an item behaves exactly like pressing OK.
        butOK_Click(Nothing, Nothing)
    End Sub
End Class
