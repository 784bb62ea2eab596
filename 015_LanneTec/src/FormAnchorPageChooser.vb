' A modal dialog for picking an anchor target: an object on the current page or on another page
' file, returned as "page#ANCHOR_object". Selecting a page or a radio button points m_activekernel
' either at the application's shared kernel or at a private kernel that has loaded the chosen
' file. FillElementList then rebuilds the owner-drawn object list and the m_images collection,
' which holds one icon for each list entry. Window size, position and splitter are read from the
' registry in the constructor and written back when the dialog is closed with OK or Cancel.
Imports Microsoft.Win32
Imports LMHypKernelWrp11
Imports LMHypAppWRP11
Imports System.Windows.Forms
Imports LMWebCreatorCommon.Context

<CLSCompliant(False)> _
Public Class FormAnchorPageChooser

    Inherits Form


    ''' <summary>
    ''' True while LoadWindowState applies stored values, so SaveWindowState does not write them
    ''' back halfway through.
    ''' </summary>
    Private m_loadingReg As Boolean = False

    Private ReadOnly versionTag As String


    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez du code d'initialisation après l'appel InitializeComponent

        Me.versionTag = versionTag


        ' The mobile variant takes its icon from "mobile.ico" in the executable's folder.
        If (CoreCtx.IsMobile) Then
            Dim fi As New IO.FileInfo(Application.ExecutablePath)
            Me.Icon = New Icon(fi.Directory.FullName + "\mobile.ico")
        End If

        ' Runs before the page selector and app utilities are initialised, so the size and
        ' splitter position are in place first.
        Call LoadWindowState()


        UcPageSelection1.Init()

        m_apputil.ValidQuicktimeAndOS()
        m_apputil.Init(Application.ExecutablePath)
       
        LMInitControls(Me.Controls)

    End Sub

    Public Property AnchorName() As String
        Get
            ' With no object selected the result is "" whatever page is chosen.
            If lbObjects.SelectedIndex < 0 Then
                Return ""
            Else
                If radCurrentPage.Checked Then
                    ' For example, page "a.pag" and object "Btn1" give "a.pag#ANCHOR_Btn1".
                    Return AppCtx.Kernel.GetCurrentPageFilename + "#ANCHOR_" + lbObjects.SelectedItem
                Else
                    Return UcPageSelection1.PageName + "#ANCHOR_" + lbObjects.SelectedItem
                End If
            End If
        End Get
        Set(ByVal value As String)
            ' Any exception is swallowed, so a value that does not match leaves the dialog partly
            ' set rather than failing.
            Dim pageName As String
            Dim anchorName As String
            Dim objectName As String
            Try
                ' A value with no page part, such as "#ANCHOR_Btn1", targets the current page.
                ' Mid(value, 9) yields "Btn1". Checking the radio first fires its handler, which
                ' fills the list so that SelectedItem can match.
                If UCase(Mid(value, 1, 8)) = "#ANCHOR_" Then
                    ' On regarde si on pointe sur la page courante
                    radCurrentPage.Checked = True
                    objectName = Mid(value, 9)
                    lbObjects.SelectedItem = objectName
                ElseIf InStr(UCase(value), ".PAG#ANCHOR_") Then
                    ' On pointe sure une autre page
                    radOtherPage.Checked = True
                    ' For "intro.pag#ANCHOR_Btn", the split gives page "intro.pag" and anchor
                    ' "#ANCHOR_Btn", and Mid(anchor, 9) gives "Btn". The file is loaded before
                    ' selecting, because the list must already hold the name.
                    SplitPageAnchor(value, pageName, anchorName)
                    objectName = Mid(anchorName, 9)
                    UcPageSelection1.PageName = pageName
                    FillElementListFromFilename(pageName)
                    lbObjects.SelectedItem = objectName
                Else
                    ' Any other value, including an empty one, falls back to the current page with
                    ' no object selected.
                    radCurrentPage.Checked = True
                    UcPageSelection1.Enabled = False
                End If
            Catch ex As Exception
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Both outputs are reset to "" first, so on early exit they stay empty. Links shorter than 4
    ''' characters, links without the marker, and links starting with it all give empty results.
    ''' </summary>
    Public Sub SplitPageAnchor(ByVal link As String, ByRef page As String, ByRef anchor As String)
        Dim ind As Long

        page = ""
        anchor = ""
        If link.Length < 4 Then
            Exit Sub
        End If
        ind = link.IndexOf("#ANCHOR_")
        If ind = -1 OrElse ind = 0 Then
            Exit Sub
        End If
        page = link.Substring(0, ind)
        ' The anchor keeps its "#ANCHOR_" prefix, so callers strip 8 characters.
        anchor = link.Substring(ind)
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' OK is refused without a selection, so AnchorName never returns "" after an OK result.
        If lbObjects.SelectedIndex < 0 Then
            MsgBox(ResMan.GetString("RES_MUST_CHOOSE_OBJECT"), MsgBoxStyle.Exclamation, ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If
        Call SaveWindowState()
        ' Setting DialogResult closes the modal dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Call SaveWindowState()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Picking another page reloads the object list from that file.
    ''' </summary>
    Private Sub UcPageSelection1_SelectionChanged() Handles UcPageSelection1.SelectionChanged
        FillElementListFromFilename(UcPageSelection1.PageName)
    End Sub


    ' Kernel utilisé pour remplir la liste des clickObjects
    Private m_activekernel As CLMKernel
    Private m_apputil As New CLMAppUtil()

    ''' <summary>
    ''' Localised strings for the message boxes.
    ''' </summary>
    Private ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' A 1-based collection parallel to lbObjects.Items: list index i has its icon at m_images(i +
    ''' 1), or Nothing.
    ''' </summary>
    Private m_images As New Collection

    ''' <summary>
    ''' Only a private kernel is cleared and disposed. The shared AppCtx.Kernel stays alive because
    ''' it belongs to the application. Passing Nothing just releases any private kernel.
    ''' </summary>
    Private Sub SwitchActiveKernel(ByVal kernel As CLMKernel)

        If Not m_activekernel Is Nothing AndAlso Not m_activekernel Is AppCtx.Kernel Then
            m_activekernel.ClearLoadedFile()
            m_activekernel.Dispose()
            m_activekernel = Nothing
        End If
        m_activekernel = kernel
    End Sub

    Private Sub FillElementListFromFilename(ByVal pagename As String)
        ' Each call builds a fresh silent kernel that uses the application's scene path, then
        ' makes it active. The previous private kernel is disposed in SwitchActiveKernel.
        Dim kernel As CLMKernel = New CLMKernel()
        kernel.Initialise(Me.Handle(), "", "", Application.ExecutablePath, "", "", "LMHyp", 0, CoreCtx.IsMobile, versionTag, 0)
        kernel.ScnPath = AppCtx.Kernel.ScnPath
        kernel.SetSilent(-1)
        kernel.LoadFile(pagename)
        SwitchActiveKernel(kernel)

        FillElementList()

    End Sub

    Private Sub FillElementList()
        If m_activekernel Is Nothing Then
            Exit Sub
        End If

        ClearElementsInList()

        Dim objects As String()
        Dim images As Integer()
        Dim XRef As Integer()
        Dim YRef As Integer()

        Dim imageheigth As Integer
        Dim imagewidth As Integer
        ' Icons are requested as squares 2 pixels smaller than a list row, for example 14×14 for a
        ' 16-pixel row.
        imageheigth = lbObjects.ItemHeight - 2
        imagewidth = imageheigth

        ' The kernel fills parallel arrays. Images holds bitmap handles as integers, and 0 means
        ' no icon.
        m_activekernel.GetListObjectNameFull(objects, XRef, YRef, images, imagewidth, imageheigth)

        Dim u As Integer
        lbObjects.BeginUpdate()

        ' The loop walks from the last index down to 1, so entries appear in reverse array order
        ' and index 0 is not listed. One m_images entry is added for each item to keep the two
        ' collections aligned.
        For u = UBound(objects) To 1 Step -1
            lbObjects.Items.Add(objects(u))
            If images(u) = 0 Then
                m_images.Add(Nothing)
            Else
                ' The bitmap is cloned and the source disposed, so m_images owns an independent
                ' bitmap. Magenta pixels become transparent.
                Dim src As System.Drawing.Bitmap = System.Drawing.Image.FromHbitmap(New System.IntPtr(images(u)))
                Dim bmp As System.Drawing.Bitmap = CType(src.Clone(), System.Drawing.Bitmap)
                src.Dispose()
                bmp.MakeTransparent(System.Drawing.Color.Magenta) 'on se met en transparent sur cette couleur 
                m_images.Add(bmp)
            End If
        Next
        lbObjects.EndUpdate()
        Try
            ' Guarded because setting TopIndex on an empty list can throw.
            lbObjects.TopIndex = 0
        Catch
        End Try

    End Sub

    Private Sub ClearElementsInList()
        lbObjects.Items.Clear()
        ' Removes entries from the front until the collection is empty, disposing each bitmap so
        ' no GDI handles are left behind.
        While m_images.Count()
            If Not m_images(1) Is Nothing Then CType(m_images(1), System.Drawing.Bitmap).Dispose()
            m_images.Remove(1)
        End While
    End Sub
   
    Private Sub lbObjects_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbObjects.DrawItem
        If m_activekernel Is Nothing Then
            Exit Sub
        End If
        If lbObjects.Items.Count <= 0 Then
            Exit Sub
        End If
        If e.Index < 0 Then
            Exit Sub
        End If

        ' Rows past the item count get only a background.
        If e.Index >= lbObjects.Items.Count Then
            e.DrawBackground()
            Exit Sub
        End If

        Dim rectBrush As SolidBrush
        Dim col As Color
        If (e.State And DrawItemState.Selected) <> 0 Then
            rectBrush = New SolidBrush(SystemColors.Highlight)
            e.Graphics.FillRectangle(rectBrush, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
            rectBrush.Dispose()
            col = SystemColors.HighlightText
        Else
            e.DrawBackground()
            col = SystemColors.WindowText
        End If


        Dim h As Integer = e.Bounds.Height - 2
        Dim x As Integer = e.Bounds.X
        Dim y As Integer = e.Bounds.Y + 1

        ' The list index is 0-based and the collection is 1-based, hence the + 1.
        Dim bmp As System.Drawing.Bitmap = m_images(e.Index + 1)

        If Not bmp Is Nothing Then
            ' The icon is scaled into an h×h square at the left. With a 34-pixel row, h = 32 and
            ' the text starts at X + 37.
            e.Graphics.DrawImage(bmp, New Rectangle(x, y, h, h), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel)
        End If

        Dim thename As String = lbObjects.Items(e.Index)
        Dim normalFont As New Font(AppCtx.Kernel.GetEditFont(), 9)

        Dim ItalicFont As New Font(AppCtx.Kernel.GetEditFont(), 8, FontStyle.Italic)

        rectBrush = New SolidBrush(col)

        x = x + h + 5

        Dim thead As String = ""

        Dim ob As CLMObject
        ' Info is looked up in the active kernel, so it describes the object on whichever page is
        ' loaded.
        m_activekernel.GetObjectFromName(thename, ob)
        If Not ob Is Nothing Then
            thead = ob.Info
        End If
        ' With Info present, the row shows the name at Y + 2 and the Info below it in smaller
        ' italics at Y + 18. Otherwise the name is centred using the form font height. With a
        ' 20-pixel row and a 13-pixel font, (20 − 13) / 2 = 3.5, which is rounded to 4 when stored
        ' in the Integer.
        If thead <> "" Then

            y = e.Bounds.Y + 2

            e.Graphics.DrawString(thename, normalFont, rectBrush, x, y)

            y = e.Bounds.Y + 18
            e.Graphics.DrawString(thead, ItalicFont, rectBrush, x, y)
        Else
            y = e.Bounds.Y + (e.Bounds.Height - Font.Height) / 2
            e.Graphics.DrawString(thename, normalFont, rectBrush, x, y)
        End If
        rectBrush.Dispose()
        normalFont.Dispose()
        ItalicFont.Dispose()
        If (e.State And DrawItemState.Focus) <> 0 Then
            e.DrawFocusRectangle()
        End If

    End Sub

    Public Sub SaveWindowState()

        If Not AppCtx.Kernel Is Nothing AndAlso Not m_loadingReg Then
            Dim RegKey As String = Nothing
            AppCtx.Kernel.GetRegKeyBase(RegKey)
            ' Settings live under the kernel's registry base in HKEY_CURRENT_USER.
            RegKey = RegKey & "Environnement\AnchorPageChooser"
            Dim hklm As RegistryKey = Registry.CurrentUser.OpenSubKey(RegKey, True)
            If IsNothing(hklm) Then
                hklm = Registry.CurrentUser.CreateSubKey(RegKey)
                If (IsNothing(hklm)) Then
                    Return
                End If
            End If
            'valeurs de position
            hklm.SetValue("StartPosition", 0)
            hklm.SetValue("WindowState", CInt(Me.WindowState))
            ' Bounds are saved only in the Normal state, so a maximised size never replaces the
            ' restored size.
            If Me.WindowState = FormWindowState.Normal Then
                hklm.SetValue("Width", Me.Width)
                hklm.SetValue("Height", Me.Height)
                hklm.SetValue("X", Me.Location.X)
                hklm.SetValue("Y", Me.Location.Y)
            End If
            hklm.SetValue("SplitPosition", Splitter1.SplitPosition)
            hklm.Close()
        End If
    End Sub
    Public Sub LoadWindowState()
        If Not AppCtx.Kernel Is Nothing Then
            m_loadingReg = True
            Dim RegKey As String = Nothing
            AppCtx.Kernel.GetRegKeyBase(RegKey)
            RegKey = RegKey & "Environnement\AnchorPageChooser"
            Dim hklm As RegistryKey = Registry.CurrentUser.OpenSubKey(RegKey, True)
            ' On first use the key is missing: the dialog centres on its parent and the key is
            ' created empty. The reads below then fall back to their defaults.
            If IsNothing(hklm) Then
                Me.StartPosition = FormStartPosition.CenterParent
                hklm = Registry.CurrentUser.CreateSubKey(RegKey)
                If (IsNothing(hklm)) Then
                    m_loadingReg = False
                    Exit Sub
                End If
            End If
            ' Valeurs par défaut
            Me.StartPosition = CType(hklm.GetValue("StartPosition", FormStartPosition.CenterParent), FormStartPosition)
            Me.Width = CInt(hklm.GetValue("Width", Me.Width))
            Me.Height = CInt(hklm.GetValue("Height", Me.Height))
            Me.Location = New Point(CInt(hklm.GetValue("X", Me.Location.X)), CInt(hklm.GetValue("Y", Me.Location.Y)))
            ' Mono's splitter answers -1 until it is laid out: that position is not restored, it would
            ' shrink the left panel to its minimum.
            Dim split As Integer = CInt(hklm.GetValue("SplitPosition", -1))
            If split > 0 Then Splitter1.SplitPosition = split
            ' The window state is applied after the bounds, so restoring from maximised returns to
            ' the saved size.
            Me.WindowState = CType(hklm.GetValue("WindowState", FormWindowState.Normal), FormWindowState)
            hklm.Close()

            ' After the saved values are applied, the window is passed to ForceOnScreen.
            VBHelpers.ForceOnScreen(Me)

            m_loadingReg = False
        End If
    End Sub

    ' Valider les BP et escape
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Escape and Enter go through the same handlers as the buttons, including the check for a
        ' selection. Returning True stops further handling of the key.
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

    Private Sub radCurrentPage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radCurrentPage.CheckedChanged
        If radCurrentPage.Checked Then
            ' Returning to the current page drops any private kernel and lists the shared kernel's
            ' objects.
            SwitchActiveKernel(AppCtx.Kernel)
            FillElementList()
            UcPageSelection1.Enabled = False
        End If
    End Sub

    Private Sub radOtherPage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radOtherPage.CheckedChanged
        If radOtherPage.Checked Then
            ' The list is refilled only if a page is already chosen. Otherwise it stays empty
            ' until SelectionChanged fires.
            ClearElementsInList()
            UcPageSelection1.Enabled = True
            If Not UcPageSelection1.PageName Is Nothing AndAlso UcPageSelection1.PageName <> "" Then
                FillElementListFromFilename(UcPageSelection1.PageName)
            End If
        End If
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' fermeture de la window
        SwitchActiveKernel(Nothing)
        While m_images.Count <> 0
            If Not m_images(1) Is Nothing Then CType(m_images(1), System.Drawing.Bitmap).Dispose()
            m_images.Remove(1)
        End While
    End Sub

    Private Sub lbObjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbObjects.DoubleClick
        ' A double-click acts like OK, including the check for a selection.
        butOK_Click(Nothing, Nothing)
    End Sub

End Class
