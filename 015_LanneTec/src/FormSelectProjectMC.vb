' A dialog that picks a parent folder and a name for a new project, creates the project folder,
' and writes a project file copied from the chosen style's template with some sections rewritten.
' The constructor loads the saved window placement. The first Activated event fills in the folder,
' proposes a free default name and initializes the embedded page control. The Finish handler
' checks the inputs, has the page control create the page and palettes, writes the file and
' records its path for GetProjectFilename. Closing disposes the page control and saves the window
' placement under the kernel's registry base.
Imports LMHypKernelWrp11
Imports LMUtilRes11
Imports LMWebCreatorCommon
Imports System.Drawing
Imports Microsoft.Win32
Imports System.IO

Public Class FormSelectProjectMC

    ''' <summary>
    ''' Activated fires each time the form gains focus, so this flag limits the setup there to the
    ''' first activation.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' True while LoadWindowState applies registry values, so SaveWindowState does not write during
    ''' that time.
    ''' </summary>
    Private m_loadingReg As Boolean = False

    ''' <summary>
    ''' Set only when Finish has written the project file; stays Nothing if the dialog is cancelled
    ''' or fails.
    ''' </summary>
    Private ProjectFilename As String
    Private m_kernel As CLMKernel
    Private m_ResMan As Resources.ResourceManager = New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' Returns False without a message when either field is blank, and with a message for a bad
    ''' name or an unresolvable path. On success it returns the full folder path, e.g. "C:\Work\"
    ''' and "Proj1" become "C:\Work" and then "C:\Work\Proj1".
    ''' </summary>
    Private Function TryBuildProjectFolderPath(ByRef projectFolderPath As String) As Boolean
        Dim folderPath As String
        Dim projectName As String

        ' Every False return leaves the output as Nothing.
        projectFolderPath = Nothing

        folderPath = If(TextBoxFolder.Text, String.Empty).Trim()
        projectName = If(TextProjectName.Text, String.Empty).Trim()

        If folderPath = "" OrElse projectName = "" Then
            Return False
        End If

        folderPath = folderPath.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)

        ' Windows drops trailing dots and spaces from names, so "Proj." would end up as a
        ' different folder than the one checked.
        If projectName.EndsWith(".") OrElse projectName.EndsWith(" ") Then
            MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER") & vbCrLf & "Invalid project name: " & projectName, vbExclamation, m_ResMan.GetString("RES_ERROR"))
            Return False
        End If

        ' The invalid file-name characters include both directory separators, so the name cannot
        ' reach into another folder.
        If projectName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
            MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER") & vbCrLf & "Invalid project name: " & projectName, vbExclamation, m_ResMan.GetString("RES_ERROR"))
            Return False
        End If

        Try
            ' GetFullPath throws on malformed or too-long paths; that is reported as a folder
            ' creation error.
            projectFolderPath = Path.GetFullPath(Path.Combine(folderPath, projectName))
        Catch ex As Exception
            MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER") & vbCrLf & ex.Message, vbExclamation, m_ResMan.GetString("RES_ERROR"))
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Rejects placing the project inside an existing project tree, an existing folder, or a
    ''' template folder with several project files. It then creates the folder, page and palettes
    ''' and writes the project file.
    ''' </summary>
    Private Sub ButFinish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UCCreatePageMC.FinishClick
        Dim di As DirectoryInfo
        Dim diarr As DirectoryInfo()
        Dim fi As FileInfo()
        Dim fi2 As FileInfo()

        'Check if there is already a lwc or lmc file in the selected directory

        If TextBoxFolder.Text.Trim() = "" Then
            Exit Sub
        End If

        ' Walks from the chosen folder up to the drive root. A project file in the folder or in
        ' any existing ancestor blocks creation.
        di = New DirectoryInfo(TextBoxFolder.Text)
        Do While Not di Is Nothing
            ' A typed folder that does not exist yet holds no project; its parents are checked.
            If Not di.Exists Then
                di = di.Parent
                Continue Do
            End If
            fi = di.GetFiles("*.LWC")
            If fi Is Nothing Then Exit Sub

            fi2 = di.GetFiles("*.LMC")
            If fi2 Is Nothing Then Exit Sub

            If fi.Length > 0 Or fi2.Length > 0 Then
                MsgBox(m_ResMan.GetString("RES_LWC_INPATH"), vbExclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Sub
            End If
            di = di.Parent
        Loop

        'OK the current folder has no lwc in it.

        If TextProjectName.Text = "" Then
            Exit Sub
        End If

        'Create the new subdirectory

        Dim cs As UCCreatePageMC.LibStyle = UCCreatePageMC.GetCurrentStyle
        Dim filePrj As System.IO.FileInfo = New FileInfo(cs.Filename)
        Dim srcDirectory As String = filePrj.DirectoryName & "\"
        Dim projectFolderPath As String = Nothing

        If Not TryBuildProjectFolderPath(projectFolderPath) Then
            Exit Sub
        End If

        Dim newdir As String = projectFolderPath & "\"

        ' An existing folder is refused even if it is empty.
        If Directory.Exists(projectFolderPath) Then
            MsgBox(m_ResMan.GetString("RES_PROJECT_ALREADY_EXIST"), vbExclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        If Not File.Exists(cs.Filename) Then
            MsgBox(m_ResMan.GetString("RES_PROJECT_SRC_NOTFOUND"), vbExclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        Dim di2 = New System.IO.DirectoryInfo(srcDirectory)
        Dim fis As FileInfo() = di2.GetFiles("*.lwc")
        Dim fi2s As FileInfo() = di2.GetFiles("*.lmc")
        ' The template folder may hold at most one .lwc and one .lmc file.
        If fis.Length > 1 Or fi2s.Length > 1 Then
            MsgBox(m_ResMan.GetString("RES_TO_MUCH_PROJECT"), vbExclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        Try
            System.IO.Directory.CreateDirectory(projectFolderPath)
        Catch ex As Exception
            MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER") & vbCrLf & ex.Message, vbExclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End Try

        If Not System.IO.Directory.Exists(newdir) Then
            MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER"), vbExclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
        End If

        ' The kernel's scene path points at the new folder before the page and palettes are
        ' created and saved.
        m_kernel.ScnPath = newdir
        Dim page As Object
        page = UCCreatePageMC.CreatePage
        UCCreatePageMC.SavePalette()
        UCCreatePageMC.CopyPalettes()
        UCCreatePageMC.SavePaletteToPage(page)

        'Create the project file
        Dim newscn As String
        newscn = cs.Filename
        Dim di3 As DirectoryInfo = New DirectoryInfo(newdir)
        ' The project file takes the folder's name, e.g. "C:\Work\Proj1\" gives
        ' "C:\Work\Proj1\Proj1.lwc", or ".lmc" in mobile mode.
        Dim di4 As String = newdir + di3.Name

        If Context.CoreCtx.IsMobile Then
            di4 = (((di4 + ".lmc")))
        Else
            di4 = (((di4 + ".lwc")))
        End If
        ProjectFilename = di4

        Dim sr As StreamReader
        Dim sw As StreamWriter
        ' Both template and output are read and written as UTF-8, line by line, with CRLF endings.
        sr = New StreamReader(newscn, System.Text.Encoding.UTF8)
        sw = New StreamWriter(di4, False, System.Text.Encoding.UTF8)

        Dim blnLibAdded As Boolean = False

        Dim line As String
        While Not sr.EndOfStream
            line = sr.ReadLine
            ' In the GENERAL block, the header is kept and the next template line is replaced by
            ' ".\" plus the page name plus ".pag". The variable page is reused here to hold that
            ' name.
            If line.StartsWith("GENERAL {") Then
                sw.Write(line + vbCrLf)
                line = sr.ReadLine
                page = UCCreatePageMC.TextPageName.Text.Trim + ".pag"
                sw.Write(".\" + page + vbCrLf)
            ElseIf line.StartsWith("EXPORTHTML {") Then
                sw.Write(line + vbCrLf)
                line = sr.ReadLine
                sw.Write("index.html" + vbCrLf)
            Else
                sw.Write(line + vbCrLf)
                ' The LIB_FROM header is kept. Its body is rewritten as library file name,
                ' description, NULL and a closing brace, and the template lines up to and
                ' including its own "}" are skipped.
                If line.StartsWith("LIB_FROM") Then
                    blnLibAdded = True
                    filePrj = New FileInfo(cs.LibFilename)
                    sw.Write(filePrj.Name + vbCrLf)
                    sw.Write(cs.Description + vbCrLf)
                    sw.Write("NULL" + vbCrLf)
                    sw.Write("}" + vbCrLf)
                    While Not sr.EndOfStream
                        line = sr.ReadLine
                        If line = "}" Then Exit While
                    End While
                End If
            End If
        End While
        ' A template without a LIB_FROM block gets one appended at the end.
        If Not blnLibAdded Then
            filePrj = New FileInfo(cs.LibFilename)
            sw.Write("LIB_FROM {" + vbCrLf)
            sw.Write(filePrj.Name + vbCrLf)
            sw.Write(cs.Description + vbCrLf)
            sw.Write("NULL" + vbCrLf)
            sw.Write("}" + vbCrLf)
        End If

        sr.Close()
        sw.Close()
        ' Only this path sets OK, so the caller can read GetProjectFilename only after a completed
        ' Finish.
        DialogResult = DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Escape goes through the cancel handler, so the dialog ends with DialogResult Cancel.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = Keys.Escape Then
            ButCancel_Click(Nothing, Nothing)
            Return True
        End If
        Return MyBase.ProcessDialogKey(keyData)
    End Function

    'Compute a default project name
    Public Sub SetDefaultProjectName()
        Dim n As Integer = 1

        Dim di As New DirectoryInfo(TextBoxFolder.Text)
        If Not di.Exists Then
            Try
                di.Create()
            Catch ex As Exception
                Dim ProjectSubDir As String
                m_kernel.GetApplicationData("ProjectDirectory", ProjectSubDir)
                Dim BasePath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                Dim NewPathDefaultProjet = BasePath & "\" & ProjectSubDir

                If Not System.IO.Directory.Exists(NewPathDefaultProjet) Then
                    System.IO.Directory.CreateDirectory(NewPathDefaultProjet)
                End If
                ' Setting the text raises TextChanged; since the folder now exists, this method
                ' runs once more before the current call goes on.
                TextBoxFolder.Text = NewPathDefaultProjet

                di = New DirectoryInfo(TextBoxFolder.Text)
            End Try
        End If
        Dim undl As DirectoryInfo()
        Try
            undl = di.GetDirectories
        Catch ex As Exception
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Dim i As Integer
        Dim l As Integer
        ' Each pass scans all subfolders. A match raises n and restarts the scan, and a full pass
        ' without a match leaves i at Length + 1 and ends the loop. With subfolders Project1 and
        ' project2 and prefix "Project", n goes 1, 2, 3 and gives Project3. With no subfolders the
        ' loop ends at once with n = 1.
        Do
            l = undl.Length
            For i = 1 To l
                Dim s = m_ResMan.GetString("RES_PROJECTSTR") & n.ToString
                If undl(i - 1).Name.ToLower = (s).ToLower Then
                    n = n + 1
                    Exit For
                End If
            Next
            If i - 1 = undl.Length Then Exit Do
        Loop
        TextProjectName.Clear()
        TextProjectName.AppendText(m_ResMan.GetString("RES_PROJECTSTR") & n.ToString)
    End Sub

    ''' <summary>
    ''' Stores the chosen folder with a trailing separator as the kernel's "Path_Projects" start
    ''' folder.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        FolderBrowserDialog1.SelectedPath = TextBoxFolder.Text
        FolderBrowserDialog1.ShowDialog(Me)
        If FolderBrowserDialog1.SelectedPath <> "" Then
            TextBoxFolder.Text = FolderBrowserDialog1.SelectedPath
            ' "C:\Work" and "Proj1" give "C:\Work\Proj1\", then "C:\Work\Proj1", then the text up
            ' to the last "\", which is "C:\Work\". An empty name gives the same result.
            Dim d = TextBoxFolder.Text + "\" + TextProjectName.Text + "\"
            d = Mid(d, 1, d.Length - 1)
            Dim i = InStrRev(d, "\")
            d = Mid(d, 1, i)
            m_kernel.SetOpenFileInitialDirectory("Path_Projects", d)
        End If
    End Sub

    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' When the typed name points at an existing folder that already holds a project file, warns
    ''' and replaces the name with a free default.
    ''' </summary>
    Private Sub TextProjectName_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextProjectName.LostFocus
        Dim di As DirectoryInfo
        Try
            ' The DirectoryInfo constructor throws on characters not allowed in a path; such input
            ' is ignored here and checked again at Finish.
            di = New DirectoryInfo(TextBoxFolder.Text + "\" + TextProjectName.Text)
        Catch ex As Exception
            Exit Sub
        End Try

        If di.Exists Then
            Dim fi() As FileInfo
            Dim fi2() As FileInfo

            fi = di.GetFiles("*.LWC")
            fi2 = di.GetFiles("*.LMC")

            If fi.Length > 0 Or fi2.Length > 0 Then
                MsgBox(m_ResMan.GetString("RES_PROJECT_ALREADY_EXIST"), vbExclamation, m_ResMan.GetString("RES_ERROR"))
                SetDefaultProjectName()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes the default name only for a folder that already exists.
    ''' </summary>
    Private Sub TextBoxFolder_TextChanged() Handles TextBoxFolder.TextChanged
        ' A folder typed that does not exist yet is made with the project, not at each keystroke.
        If TextBoxFolder.Text <> "" AndAlso System.IO.Directory.Exists(TextBoxFolder.Text) Then
            SetDefaultProjectName()
        End If

    End Sub

    Public Function GetProjectFilename() As String
        Return ProjectFilename
    End Function


#Region "State and registry handling"

    ''' <summary>
    ''' Writes under the kernel's registry base plus "Environnement\LibProject", creating the key if
    ''' needed.
    ''' </summary>
    Public Sub SaveWindowState()
        If m_kernel Is Nothing Then Exit Sub
        If m_loadingReg Then Exit Sub

        Dim regkey As String = Nothing
        m_kernel.GetRegKeyBase(regkey)
        regkey &= "Environnement\LibProject"
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(regkey, True)

        If key Is Nothing Then
            key = Registry.CurrentUser.CreateSubKey(regkey)
            If key Is Nothing Then Exit Sub
        End If

        ' A start position of 0 is FormStartPosition.Manual, so the next load uses the saved
        ' location.
        key.SetValue("StartPosition", 0)
        key.SetValue("WindowState", CInt(Me.WindowState))

        ' Save the window state
        If Me.WindowState = FormWindowState.Normal Then
            key.SetValue("Width", Me.Width)
            key.SetValue("Height", Me.Height)
            key.SetValue("X", Location.X)
            key.SetValue("Y", Location.Y)
        Else
            'keep previously saved value
        End If
        key.Close()

    End Sub

    ''' <summary>
    ''' Applies the saved placement, using the form's current values for missing entries, then pulls
    ''' the form back onto a visible screen.
    ''' </summary>
    Public Sub LoadWindowState()
        If m_kernel Is Nothing Then Exit Sub

        m_loadingReg = True

        Dim regkey As String = Nothing
        m_kernel.GetRegKeyBase(regkey)
        regkey &= "Environnement\LibProject"
        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey(regkey, True)

        ' With no saved key the form centers on its parent; the new empty key then yields the
        ' current values as defaults.
        If key Is Nothing Then
            StartPosition = FormStartPosition.CenterParent
            key = Registry.CurrentUser.CreateSubKey(regkey)
            If key Is Nothing Then
                m_loadingReg = False
                Exit Sub
            End If
        End If

        Me.StartPosition = CType(key.GetValue("StartPosition", FormStartPosition.CenterParent), FormStartPosition)
        Me.Width = CType(key.GetValue("Width", Me.Width), Integer)
        Me.Height = CType(key.GetValue("Height", Me.Height), Integer)
        Me.Location = New System.Drawing.Point(CType(key.GetValue("X", Me.Location.X), Integer), CType(key.GetValue("Y", Location.Y), Integer))
        Me.WindowState = CType(key.GetValue("WindowState", FormWindowState.Normal), FormWindowState)
        VBHelpers.ForceOnScreen(Me)
        key.Close()
        m_loadingReg = False

    End Sub

#End Region

    ''' <summary>
    ''' The kernel must be given before LoadWindowState, which returns at once without it.
    ''' </summary>
    Public Sub New(ByVal kern As CLMKernel)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        m_kernel = kern

        If Context.CoreCtx.IsMobile Then
            Dim imageDir As New FileInfo(Application.ExecutablePath)
            Me.Icon = New Drawing.Icon(imageDir.Directory.FullName + "\mobile.ico")
        End If


        LoadWindowState()


        ' The project name and folder panel is moved into the page control's bottom panel, at its
        ' top-left corner.
        PanelProject.Parent = Me.UCCreatePageMC.PanelBottom
        PanelProject.Left = 0
        PanelProject.Top = 0

    End Sub

    'When Form is closed save the Configuration for future running (Registry)
    Private Sub FormSelectProjectMC_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' The page control is disposed before the window placement is saved.
        UCCreatePageMC.UCDispose()
        SaveWindowState()
    End Sub

    Private Sub FormSelectProjectMC_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If m_blnInitDone = False Then
            Dim d As String
            Dim i As Object
            m_kernel.GetOpenFileInitialDirectory("Path_Projects", d)
            ' The stored start folder ends with a separator, which is cut off here. The
            ' BrowseButton handler stores it in that form.
            TextBoxFolder.Text = Mid(d, 1, d.Length - 1)
            ' The stored folder is made here if it is missing, as typing no longer makes one.
            SetDefaultProjectName()

            Me.Cursor = Cursors.WaitCursor

            UCCreatePageMC.Init()
            UCCreatePageMC.SetForNewProject()

            Me.Cursor = Cursors.Default
            UCCreatePageMC.TextTitle.Text = LabelTitle.Text

            m_blnInitDone = True

            ' The form is repainted 101 times after the page control setup.
            For i = 0 To 100
                Me.Update()
            Next
        End If
    End Sub

    Private Sub LabelTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelTitle.Click

    End Sub

    Private Sub UCCreatePageMC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UCCreatePageMC.Load

    End Sub
End Class
