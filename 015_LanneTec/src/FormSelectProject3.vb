' Runs the new-project dialog: the user picks one of three starting points (empty project,
' template generator or legacy styles) plus a folder and a name, and the form creates the project
' folder and records the project file path for the caller. m_selectedOption drives a small state
' machine: 0, 1 and 2 are the three choices, and 3 means the legacy style page in m_UCCreatePage
' is showing. Every creation path checks the folder and name through TryBuildProjectFolderPath,
' then sets the kernel's ScnPath to the new folder. The caller reads DialogResult (OK from
' FinishClick, No from the template generator, Cancel otherwise) and then GetProjectFilename.
Imports System.ComponentModel


Public Class FormSelectProject3

    ''' <summary>
    ''' -1 until an option is pressed; 0 is empty project, 1 template generator, 2 legacy styles
    ''' chosen, 3 legacy style page shown. The hover handlers read it so the selected panel keeps
    ''' its colour.
    ''' </summary>
    Private m_selectedOption As Int16 = -1

    Private m_ResMan As Resources.ResourceManager

    ''' <summary>
    ''' Full path of the written project file, set by FinishClick or TemplateGeneratorClick and
    ''' returned by GetProjectFilename.
    ''' </summary>
    Private ProjectFilename As String

    ''' <summary>
    ''' Kernel passed in by the caller; it supplies stored folders and application data and receives
    ''' ScnPath for the new project.
    ''' </summary>
    Private m_kernel As LMHypKernelWrp11.CLMKernel
    Private m_loadingReg As Boolean = False
    ''' <summary>
    ''' Makes the setup in LegacyGeneratorBeginClick run only on the first entry to the style page.
    ''' </summary>
    Private m_blnInitDone As Boolean = False


    Private onlyCopiedProject As Boolean = False

    ''' <summary>
    ''' Size and location saved before the style page enlarges the form, restored when cancel steps
    ''' back from it.
    ''' </summary>
    Dim oldPosition As New Point(0, 0)
    Dim oldSize As New Size(0, 0)

    ' colors
    Private SELECTED_COLOR As Color = Color.FromArgb(225, 240, 255)
    ' Color.White
    Private UNSELECTED_COLOR As Color = Color.White
    Private MOUSEHOVER_COLOR As Color = Color.FromArgb(230, 245, 255)

    Public Sub New(kern As LMHypKernelWrp11.CLMKernel)

        m_ResMan = New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Cursor = Cursors.WaitCursor
        Me.StartPosition = FormStartPosition.CenterScreen

        oldPosition = Me.Location
        oldSize = Me.Size


        m_kernel = kern

        ' Prepares the embedded create page and selects its first V7 style, so GetCurrentStyle has
        ' a value if the empty-project option finishes straight away.
        m_UCCreatePage.Init(True)
        m_UCCreatePage.SetForNewProject()
        m_UCCreatePage.ListViewStyleV7.Items(0).Selected = True

        'Set default projects path
        Dim InitialPath As String = ""
        m_kernel.GetOpenFileInitialDirectory("Path_Projects", InitialPath)
        buttonNext.Text = m_ResMan.GetString("RES_BUTTON_FINISH")
        buttonCancel.Text = m_ResMan.GetString("RES_BUTTON_CANCEL")
        ' Mid keeps all but the last character of the stored directory. Setting the text fires
        ' TextBoxFolder_TextChanged, which picks a name only when the folder exists; the call
        ' below also covers a folder that does not exist yet.
        TextBoxFolder.Text = Mid(InitialPath, 1, InitialPath.Length - 1)
        SetDefaultProjectName()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Puts the RES_PROJECTSTR prefix plus the lowest number from 1 whose subfolder name is not
    ''' taken in TextBoxFolder into the name box, comparing without case. A missing folder is
    ''' created first; if that fails, the folder falls back to the kernel's ProjectDirectory under
    ''' My Documents.
    ''' </summary>
    Sub SetDefaultProjectName()
        Dim projnumber As Integer = 1
        Dim dirInfo As New System.IO.DirectoryInfo(TextBoxFolder.Text)

        If Not (dirInfo.Exists) Then
            Try
                dirInfo.Create()
            Catch ex As Exception ' Catch directory exception
                Dim DefaultDir As String = Nothing
                m_kernel.GetApplicationData("ProjectDirectory", DefaultDir)
                Dim ProjectDirPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) + "\" + DefaultDir

                'Ricreo la directory di default
                If Not System.IO.Directory.Exists(ProjectDirPath) Then
                    System.IO.Directory.CreateDirectory(ProjectDirPath)
                End If

                ' Assigning the box re-enters this method through TextChanged, since the fallback
                ' folder now exists; the outer run then carries on with the new folder.
                TextBoxFolder.Text = ProjectDirPath

                dirInfo = New IO.DirectoryInfo(TextBoxFolder.Text)
            End Try

        End If

        Dim dirInfoArray() As System.IO.DirectoryInfo
        Try
            dirInfoArray = dirInfo.GetDirectories()
        Catch ex As Exception
            ' If the folder cannot be listed, the error is shown and the name box keeps its old
            ' text.
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Dim i As Integer
        ' Each pass scans all subfolders for the current candidate; a match bumps the number and
        ' restarts the scan, so folder order does not matter. The loop ends when a full scan finds
        ' no match, leaving i one past the array. Example with prefix P and subfolders p2 and P1:
        ' pass one hits P1 and tries 2, pass two hits p2 and tries 3, pass three finds nothing,
        ' giving P3. With no subfolders the For body never runs, i stays 1 and 1 is kept.
        Do
            For i = 1 To dirInfoArray.Length

                If dirInfoArray(i - 1).Name.ToLower = (m_ResMan.GetString("RES_PROJECTSTR") & projnumber.ToString).ToLower Then
                    projnumber = projnumber + 1
                    Exit For
                End If
            Next

        Loop Until (i - 1 = dirInfoArray.Length)

        TextProjectName.Clear()
        TextProjectName.AppendText(m_ResMan.GetString("RES_PROJECTSTR") & projnumber.ToString)

    End Sub

    Function GetOnlyCopiedProject() As Boolean
        Return onlyCopiedProject
    End Function

    Private Sub TextBoxFolder_TextChanged() Handles TextBoxFolder.TextChanged
        ' DirectoryInfo rejects an empty path, so clearing the box keeps the current name. A folder
        ' typed that does not exist yet is made with the project, not at each keystroke.
        If TextBoxFolder.Text <> "" AndAlso System.IO.Directory.Exists(TextBoxFolder.Text) Then
            SetDefaultProjectName()
        End If

    End Sub

    Function GetProjectFilename() As String
        Return ProjectFilename
    End Function

    ''' <summary>
    ''' Combines the trimmed folder and project name into a full path in projectFolderPath and
    ''' returns True, or leaves it Nothing and returns False. An empty folder or name fails without
    ''' a message; other rejections show an error first. Example: folder C:\Work\ and name " P1 "
    ''' give C:\Work\P1.
    ''' </summary>
    Private Function TryBuildProjectFolderPath(ByRef projectFolderPath As String) As Boolean
        projectFolderPath = Nothing

        Dim baseFolder = If(TextBoxFolder.Text, String.Empty).Trim()
        Dim projectName = If(TextProjectName.Text, String.Empty).Trim()

        If baseFolder = "" OrElse projectName = "" Then
            Return False
        End If

        baseFolder = baseFolder.TrimEnd({IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar})

        ' Windows drops trailing dots and spaces from folder names, so such a name would not yield
        ' the folder it spells.
        If projectName.EndsWith(".") OrElse projectName.EndsWith(" ") Then
            MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER") & vbNewLine & "Invalid project name: " & projectName, MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Return False
        End If

        If projectName.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 Then
            MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER") & vbNewLine & "Invalid project name: " & projectName, MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Return False
        End If

        Try
            ' GetFullPath resolves relative and dotted parts; its exceptions, such as a malformed
            ' or too long path, are shown as folder creation errors.
            projectFolderPath = IO.Path.GetFullPath(IO.Path.Combine(baseFolder, projectName))
            Return True
        Catch ex As Exception
            MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER") & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Creates an empty project from the selected style: checks that neither the chosen folder nor
    ''' any parent holds a .LWC or .LMC file, creates the new folder, lets m_UCCreatePage write
    ''' pages and palettes into it, then writes the project file by copying the style's file with
    ''' some sections rewritten. On success DialogResult becomes OK and the form closes; each
    ''' refusal shows a message and returns with the dialog still open.
    ''' </summary>
    Private Sub FinishClick()
        Dim dirInfo As New System.IO.DirectoryInfo(TextBoxFolder.Text)
        Dim tempDirInfo As System.IO.DirectoryInfo
        tempDirInfo = dirInfo

        ' Walks from the chosen folder up to the drive root, so a project cannot be placed
        ' anywhere inside another project's tree.
        Do While tempDirInfo IsNot Nothing
            ' A typed folder that does not exist yet holds no project; its parents are checked.
            If Not tempDirInfo.Exists Then
                tempDirInfo = tempDirInfo.Parent
                Continue Do
            End If
            Dim lwcfileinfo As System.IO.FileInfo() = tempDirInfo.GetFiles("*.LWC")

            If lwcfileinfo Is Nothing Then Exit Sub
            Dim LMCfileinfo As System.IO.FileInfo() = tempDirInfo.GetFiles("*.LMC")
            If LMCfileinfo Is Nothing Then Exit Sub

            If lwcfileinfo.Length > 0 Or LMCfileinfo.Length > 0 Then
                MsgBox(m_ResMan.GetString("RES_LWC_INPATH"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Sub 'nel percorso ci sono altri progetti in totSubFolder
            End If
            tempDirInfo = tempDirInfo.Parent
        Loop

        ' An empty name box skips all the work; a name of only spaces is still caught by
        ' TryBuildProjectFolderPath.
        If Not TextProjectName.Text = "" Then
            Dim CurStyle As UCCreatePage.LibStyle
            CurStyle = Me.m_UCCreatePage.GetCurrentStyle
            Dim CurTheme As UCCreatePage.LibTheme
            CurTheme = Me.m_UCCreatePage.GetCurrentTheme

            Dim libInfo As New System.IO.FileInfo(CurStyle.Filename)
            Dim LibPath As String = libInfo.DirectoryName & "\"


            Dim destProjectPath As String
            If TryBuildProjectFolderPath(destProjectPath) = False Then Exit Sub

            Dim FullAppPath As String = destProjectPath & "\"

            ' An existing folder of that name is refused even when empty, so the new project never
            ' shares a folder with earlier files.
            If System.IO.Directory.Exists(destProjectPath) Then
                'modifica
                MsgBox(m_ResMan.GetString("RES_PROJECT_ALREADY_EXIST"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Sub
                'fine modifica

            ElseIf Not System.IO.File.Exists(CurStyle.Filename) Then
                MsgBox(m_ResMan.GetString("RES_PROJECT_SRC_NOTFOUND"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Sub
            Else

                'aggiunto
                Dim libdirInfo As New System.IO.DirectoryInfo(LibPath)
                Dim lwcfiles As System.IO.FileInfo() = libdirInfo.GetFiles("*.lwc")
                Dim LMCfiles As System.IO.FileInfo() = libdirInfo.GetFiles("*.lmc")
                ' The style's folder may hold at most one .lwc and one .lmc file. This is checked
                ' before the new project folder is created, so none stays behind on this exit.
                If lwcfiles.Length > 1 Or LMCfiles.Length > 1 Then
                    MsgBox(m_ResMan.GetString("RES_TO_MUCH_PROJECT"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                    Exit Sub 'troppi progetti nel percorso
                End If
                'end aggiunto

                Try
                    System.IO.Directory.CreateDirectory(destProjectPath)
                Catch ex As Exception
                    MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER") & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                    Exit Sub
                End Try


                ' FullAppPath is the new folder with a trailing separator; it is confirmed here
                ' before anything is written into it.
                If Not System.IO.Directory.Exists(FullAppPath) Then
                    MsgBox(m_ResMan.GetString("RES_ERROR_CREATE_FOLDER"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                    Exit Sub
                Else

                    ' Disabled while files are written so the button cannot start a second run
                    ' meanwhile.
                    ButtonNext.Enabled = False


                    ' ScnPath points at the new folder before the create page makes its pages;
                    ' palettes are then saved, copied and stored into each new page in that order.
                    m_kernel.ScnPath = FullAppPath
                    Dim MyNewPageName() As String = Me.m_UCCreatePage.CreatePages
                    Me.m_UCCreatePage.SavePalette()
                    Me.m_UCCreatePage.CopyPalettes()
                    For Each newPageName In MyNewPageName
                        Me.m_UCCreatePage.SavePaletteToPage(newPageName)
                    Next
                    'Copy LWC file with selected style into dest project path
                    Dim sourceLWCFile As String = CurStyle.Filename
                    'Rename LWC file using project name as filename
                    Dim dirInfo1 As New System.IO.DirectoryInfo(FullAppPath)
                    ' The project file is named after its folder: C:\Work\P1\ gives
                    ' C:\Work\P1\P1.lwc, or P1.lmc when the core context is mobile.
                    Dim destLWCFile As String = FullAppPath & dirInfo1.Name
                    If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
                        destLWCFile = destLWCFile & ".lmc"
                    Else
                        destLWCFile = destLWCFile & ".lwc"
                    End If
                    ProjectFilename = destLWCFile
                    'modifica
                    Dim sr As New System.IO.StreamReader(sourceLWCFile, System.Text.Encoding.UTF8)

                    Dim ws As New System.IO.StreamWriter(destLWCFile, False, System.Text.Encoding.UTF8)
                    Dim libWritten As Boolean = False
                    Dim MyNewPageRelativeName() As String
                    'fine modifica
                    MyNewPageRelativeName = MyNewPageName.Select(Function(name) Util.GetRelativePath(dirInfo1.FullName, name.Replace("\\", "\"))).ToArray()


                    Dim hasIndex As Boolean = MyNewPageRelativeName.Any(Function(name) name.ToLowerInvariant() = ".\index.pag")

                    ' Copies the style file line by line. After a GENERAL { line the next source
                    ' line is replaced by the first new page unless an index page exists; after
                    ' EXPORTHTML { it is replaced by index.html. A LIB_FROM line is followed by
                    ' the library file name, style description, theme and a closing brace, and the
                    ' source's own block up to its } line is skipped.
                    Dim sLine As String
                    While Not sr.EndOfStream
                        sLine = sr.ReadLine

                        ' When hasIndex is True the GENERAL header falls to the Else branch, so it
                        ' and its next line are copied unchanged.
                        If sLine.StartsWith("GENERAL {") And Not (hasIndex) Then
                            ws.Write(sLine & vbCrLf)
                            sLine = sr.ReadLine
                            ws.Write(MyNewPageRelativeName.First & vbCrLf)

                        ElseIf sLine.StartsWith("EXPORTHTML {") Then
                            ws.Write(sLine & vbCrLf)
                            sLine = sr.ReadLine
                            ws.Write("index.html" & vbCrLf)
                        Else
                            ws.Write(sLine & vbCrLf)
                            If sLine.StartsWith("LIB_FROM") Then
                                libWritten = True
                                ' libInfo is reused here for the library file rather than the
                                ' style file.
                                libInfo = New System.IO.FileInfo(CurStyle.LibFilename)
                                ws.Write(libInfo.Name & vbCrLf)
                                ws.Write(CurStyle.Description & vbCrLf)
                                ws.Write(CurTheme.Theme & vbCrLf)
                                ws.Write("}" & vbCrLf)

                                While Not sr.EndOfStream
                                    sLine = sr.ReadLine
                                    If sLine = "}" Then Exit While
                                End While
                            End If
                        End If


                    End While
                    ' A style file with no LIB_FROM line gets the block appended at the end, so
                    ' each written project file names its library, style and theme.
                    If Not libWritten Then
                        libInfo = New System.IO.FileInfo(CurStyle.LibFilename)
                        ws.Write("LIB_FROM {" & vbCrLf)
                        ws.Write(libInfo.Name & vbCrLf)
                        ws.Write(CurStyle.Description & vbCrLf)
                        ws.Write(CurTheme.Theme & vbCrLf)
                        ws.Write("}" & vbCrLf)
                    End If
                    sr.Close()

                    ws.Close()

                    onlyCopiedProject = False
                    ' OK marks a created project; LegacyGeneratorFinishClick reads it to decide
                    ' whether to add the Images and Temp folders.
                    DialogResult = DialogResult.OK
                    Me.Close()
                    ButtonNext.Enabled = True
                End If

            End If
            Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Passes the new, not yet existing folder path and the kernel to FormTemplateCreator as a
    ''' modal dialog. Unless that dialog was cancelled, the first .lwc file in the folder becomes
    ''' ProjectFilename and DialogResult becomes No, which sets this route apart from the OK of
    ''' FinishClick. If the folder has no .lwc file or cannot be read, the exception is shown and
    ''' the result is Cancel; either way this form closes.
    ''' </summary>
    Private Sub TemplateGeneratorClick()
        Dim dest As String

        If (Not TryBuildProjectFolderPath(dest)) Then Exit Sub

        If System.IO.Directory.Exists(dest) Then
            'modifica
            MsgBox(m_ResMan.GetString("RES_PROJECT_ALREADY_EXIST"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            Exit Sub
            'fine modifica
        End If

        Dim form1 As FormTemplateCreator = New FormTemplateCreator()
        form1.dest = dest
        form1.kern = m_kernel
        form1.ShowDialog()

        If (Not form1.DialogResult = DialogResult.Cancel) Then

            Dim FullAppPath As String = dest + "\"
            m_kernel.ScnPath = FullAppPath

            Dim dirInfo As New System.IO.DirectoryInfo(FullAppPath)
            Try
                Dim lwcfileinfo As System.IO.FileInfo() = dirInfo.GetFiles("*.lwc")

                ProjectFilename = lwcfileinfo.First.FullName
                onlyCopiedProject = False
                DialogResult = DialogResult.No

            Catch ex As Exception
                MsgBox(ex.Message)
                DialogResult = DialogResult.Cancel

            End Try

            Close()
        End If
    End Sub
    ''' <summary>
    ''' On the first entry to the legacy style page only, reloads the projects folder from the
    ''' kernel and copies the form title into the page's title box; the loop then repaints the form
    ''' 101 times before the page is shown.
    ''' </summary>
    Private Sub LegacyGeneratorBeginClick()
        If m_blnInitDone = False Then
            Dim InitialPath As String = ""
            m_kernel.GetOpenFileInitialDirectory("Path_Projects", InitialPath)
            ' Overwrites any folder typed earlier; when the folder exists, TextChanged also
            ' refreshes the default name.
            TextBoxFolder.Text = Mid(InitialPath, 1, InitialPath.Length - 1)
            'momodificato
            m_UCCreatePage.TextTitle.Text = LabelTitle.Text
            'fine modifica
            m_blnInitDone = True
            Dim t As Integer
            For t = 0 To 100
                Me.Update()

            Next

        End If

    End Sub
    ''' <summary>
    ''' Runs FinishClick first. When that created the project, for styles whose description starts
    ''' with V7, it then copies the style's Images folder into the project and adds an empty Temp folder.
    ''' </summary>
    Private Sub LegacyGeneratorFinishClick()
        FinishClick()
        ' A refused finish leaves the folder alone.
        If DialogResult <> DialogResult.OK Then Exit Sub

        ' Only styles whose description begins with V7 get Images and Temp folders; other styles
        ' end with FinishClick.
        If (m_UCCreatePage.GetCurrentStyle().Description.StartsWith("V7")) Then
            Dim CurStyle As UCCreatePage.LibStyle
            CurStyle = Me.m_UCCreatePage.GetCurrentStyle

            Dim libInfo As New System.IO.FileInfo(CurStyle.Filename)
            Dim LibPath As String = libInfo.DirectoryName & "\Images"
            Dim libDir As New System.IO.DirectoryInfo(LibPath)

            If Not libDir.Exists Then
                ' Raised after FinishClick has already created the project and closed the form.
                Throw New System.IO.DirectoryNotFoundException(
                "Source directory does not exist or could not be found: " &
                LibPath)
            End If

            Dim files() As System.IO.FileInfo
            files = libDir.GetFiles

            Dim destProjectPath As String
            ' The folder and name boxes are unchanged since FinishClick, so this yields the same
            ' project folder.
            If TryBuildProjectFolderPath(destProjectPath) = False Then Exit Sub

            ' CreateDirectory returns the Images folder whether or not it already existed; the
            ' one-argument Combine leaves the path as it is.
            Dim FullAppPath As String = System.IO.Path.Combine(System.IO.Directory.CreateDirectory(System.IO.Path.Combine(destProjectPath, "Images")).FullName)
            ' Copy the files without overwriting existing destination files.
            For Each file In files
                ' With overwrite False, CopyTo throws if a file of that name is already in Images.
                file.CopyTo(FullAppPath & "\" & file.Name, False)
            Next

            System.IO.Directory.CreateDirectory(System.IO.Path.Combine(destProjectPath, "Temp"))
        End If


    End Sub

    ''' <summary>
    ''' Opens the folder picker at the current folder; the chosen folder replaces the box text and
    ''' is stored, with a trailing separator, as the kernel's Path_Projects. Example: folder C:\Work
    ''' and name P1 give C:\Work\P1\, which loses its last character and is cut after the last
    ''' separator to C:\Work\, the form the constructor strips back to C:\Work.
    ''' </summary>
    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBrowse.Click
        FolderBrowserDialog1.SelectedPath = TextBoxFolder.Text
        FolderBrowserDialog1.ShowDialog(Me)

        ' A cancelled picker keeps the path it was opened with, so the current folder is stored
        ' again.
        If (FolderBrowserDialog1.SelectedPath <> "") Then
            TextBoxFolder.Text = FolderBrowserDialog1.SelectedPath
            Dim strCurrentLibItemPath As String = TextBoxFolder.Text & "\" & TextProjectName.Text & "\"
            strCurrentLibItemPath = Mid(strCurrentLibItemPath, 1, strCurrentLibItemPath.Length - 1)
            Dim strCurrentLibPath As String
            Dim MyPosition As Integer = InStrRev(strCurrentLibItemPath, "\")
            strCurrentLibPath = Mid(strCurrentLibItemPath, 1, MyPosition)
            m_kernel.SetOpenFileInitialDirectory("Path_Projects", strCurrentLibPath)
        End If

    End Sub
    ''' <summary>
    ''' Gives this panel the sunken border and selected colour and resets the other two, then runs
    ''' next_MouseDown at once, so a single press on this option already tries to create the
    ''' project. It also forces the V7 radio and first V7 style that FinishClick reads.
    ''' </summary>
    Private Sub empty_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelEmptyPage.MouseDown, IconEmpty.MouseDown, LabelEmptyText.MouseDown
        panelEmptyPage.BorderStyle = BorderStyle.Fixed3D
        panelEmptyPage.BackColor = SELECTED_COLOR

        panelTemplateCreator.BorderStyle = BorderStyle.FixedSingle
        panelTemplateCreator.BackColor = UNSELECTED_COLOR

        panelLegacyTemplate.BorderStyle = BorderStyle.FixedSingle
        panelLegacyTemplate.BackColor = UNSELECTED_COLOR

        buttonNext.Enabled = True
        buttonNext.Text = m_ResMan.GetString("RES_BUTTON_FINISH")

        m_UCCreatePage.RadioStyleV7.Checked = True
        m_UCCreatePage.RadioStyleV6.Checked = False
        m_UCCreatePage.RadioStyleV5.Checked = False
        m_UCCreatePage.RadioStyleVx.Checked = False

        m_UCCreatePage.ListViewStyleV7.Items(0).Selected = True

        m_selectedOption = 0

        Me.next_MouseDown(sender, e)
    End Sub
    ''' <summary>
    ''' Hover colour applies only while this option is not selected, so the selected colour survives
    ''' mouse movement.
    ''' </summary>
    Private Sub empty_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelEmptyPage.MouseEnter, IconEmpty.MouseEnter, LabelEmptyText.MouseEnter
        If m_selectedOption <> 0 Then
            panelEmptyPage.BackColor = MOUSEHOVER_COLOR
        End If
    End Sub
    Private Sub empty_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelEmptyPage.MouseLeave, IconEmpty.MouseLeave, LabelEmptyText.MouseLeave
        If m_selectedOption <> 0 Then
            panelEmptyPage.BackColor = UNSELECTED_COLOR
        End If
    End Sub
    ''' <summary>
    ''' Same panel swap as the empty option, but state 1 makes next_MouseDown open the template
    ''' generator.
    ''' </summary>
    Private Sub template_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelTemplateCreator.MouseDown, IconTemplate.MouseDown, LabelTemplateText.MouseDown
        panelTemplateCreator.BorderStyle = BorderStyle.Fixed3D
        panelTemplateCreator.BackColor = SELECTED_COLOR

        panelEmptyPage.BorderStyle = BorderStyle.FixedSingle
        panelEmptyPage.BackColor = UNSELECTED_COLOR

        panelLegacyTemplate.BorderStyle = BorderStyle.FixedSingle
        panelLegacyTemplate.BackColor = UNSELECTED_COLOR

        buttonNext.Enabled = True
        buttonNext.Text = m_ResMan.GetString("RES_BUTTON_NEXT")

        m_selectedOption = 1

        Me.next_MouseDown(sender, e)
    End Sub
    Private Sub template_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelTemplateCreator.MouseEnter, IconTemplate.MouseEnter, LabelTemplateText.MouseEnter
        If m_selectedOption <> 1 Then
            panelTemplateCreator.BackColor = MOUSEHOVER_COLOR
        End If
    End Sub
    Private Sub template_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelTemplateCreator.MouseLeave, IconTemplate.MouseLeave, LabelTemplateText.MouseLeave
        If m_selectedOption <> 1 Then
            panelTemplateCreator.BackColor = UNSELECTED_COLOR
        End If
    End Sub
    ''' <summary>
    ''' Every WC4 to WC7 panel, label and icon counts as a press on the legacy option.
    ''' </summary>
    Private Sub legacy_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelLegacyTemplate.MouseDown, PanelWC4.MouseDown, PanelWC5.MouseDown, PanelWC6.MouseDown, PanelWC7.MouseDown, LabelWC4Text.MouseDown, LabelWC5Text.MouseDown, LabelWC6Text.MouseDown, labelWC7Text.MouseDown, LabelLegacyText.MouseDown, IconWC4.MouseDown, IconWC5.MouseDown, IconWC6.MouseDown, IconWC7.MouseDown
        panelLegacyTemplate.BorderStyle = BorderStyle.Fixed3D
        panelLegacyTemplate.BackColor = SELECTED_COLOR

        panelEmptyPage.BorderStyle = BorderStyle.FixedSingle
        panelEmptyPage.BackColor = UNSELECTED_COLOR

        panelTemplateCreator.BorderStyle = BorderStyle.FixedSingle
        panelTemplateCreator.BackColor = UNSELECTED_COLOR

        buttonNext.Enabled = True
        buttonNext.Text = m_ResMan.GetString("RES_BUTTON_NEXT")

        m_selectedOption = 2
        Me.next_MouseDown(sender, e)

    End Sub
    Private Sub legacy_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelLegacyTemplate.MouseEnter, PanelWC4.MouseEnter, PanelWC5.MouseEnter, PanelWC6.MouseEnter, PanelWC7.MouseEnter, labelLegacyText.MouseEnter, LabelWC5Text.MouseEnter, LabelWC6Text.MouseEnter, LabelWC4Text.MouseEnter, labelWC7Text.MouseEnter, IconWC4.MouseEnter, IconWC5.MouseEnter, IconWC6.MouseEnter, IconWC7.MouseEnter
        If m_selectedOption <> 2 Then
            panelLegacyTemplate.BackColor = MOUSEHOVER_COLOR
        End If
    End Sub
    Private Sub legacy_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panelLegacyTemplate.MouseLeave, PanelWC4.MouseLeave, PanelWC5.MouseLeave, PanelWC6.MouseLeave, PanelWC7.MouseLeave, LabelWC4Text.MouseLeave, LabelWC5Text.MouseLeave, LabelWC6Text.MouseLeave, LabelLegacyText.MouseLeave, labelWC7Text.MouseLeave, IconWC4.MouseLeave, IconWC5.MouseLeave, IconWC6.MouseLeave, IconWC7.MouseLeave
        If m_selectedOption <> 2 Then
            panelLegacyTemplate.BackColor = UNSELECTED_COLOR
        End If
    End Sub

    ''' <summary>
    ''' Acts on m_selectedOption: 0 finishes an empty project, 1 opens the template generator, 2
    ''' switches to the style page and moves to state 3, and 3 finishes from that page. It handles
    ''' double-clicks on every option control and presses on the next button; at -1 it does nothing.
    ''' </summary>
    Private Sub next_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panelEmptyPage.MouseDoubleClick, IconEmpty.MouseDoubleClick, LabelEmptyText.MouseDoubleClick, panelTemplateCreator.MouseDoubleClick, IconTemplate.MouseDoubleClick, LabelTemplateText.MouseDoubleClick, panelLegacyTemplate.MouseDoubleClick, PanelWC4.MouseDoubleClick, PanelWC5.MouseDoubleClick, PanelWC6.MouseDoubleClick, PanelWC7.MouseDoubleClick, LabelWC4Text.MouseDoubleClick, LabelWC5Text.MouseDoubleClick, LabelWC6Text.MouseDoubleClick, LabelLegacyText.MouseDoubleClick, labelWC7Text.MouseDoubleClick, IconWC4.MouseDoubleClick, IconWC5.MouseDoubleClick, IconWC6.MouseDoubleClick, IconWC7.MouseDoubleClick, buttonNext.MouseDown

        If m_selectedOption = 0 Then
            FinishClick()

        ElseIf m_selectedOption = 1 Then 'If Currently selected is Template Generator
            TemplateGeneratorClick()
        ElseIf m_selectedOption = 2 Then
            LegacyGeneratorBeginClick()
            buttonNext.Text = m_ResMan.GetString("RES_BUTTON_FINISH")
            buttonCancel.Text = m_ResMan.GetString("RES_BUTTON_BACK")
            panelEmptyPage.Visible = False
            panelTemplateCreator.Visible = False
            panelLegacyTemplate.Visible = False
            m_UCCreatePage.Visible = True
            m_UCCreatePage.SetForNewProject()
            m_selectedOption = 3
            ' The current size and location are saved before the form grows to 90% of the primary
            ' screen at its top-left corner; on a 1920 by 1080 screen it becomes 1728 by 972.
            oldSize = Me.Size
            oldPosition = Me.Location
            Me.Width = Screen.PrimaryScreen.Bounds.Width * 0.9
            Me.Height = Screen.PrimaryScreen.Bounds.Height * 0.9
            Me.Location = New System.Drawing.Point(0, 0)
        ElseIf m_selectedOption = 3 Then
            LegacyGeneratorFinishClick()

        End If
    End Sub

    ''' <summary>
    ''' In state 3 cancel acts as back: the option panels return, the style page hides, state
    ''' becomes 2 and the saved size and position come back. In any other state it closes with
    ''' Cancel.
    ''' </summary>
    Private Sub cancelbutton_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles buttonCancel.MouseDown
        If m_selectedOption = 3 Then '-- um den ucformat page state wieder --> selectoption
            panelEmptyPage.Visible = True
            panelTemplateCreator.Visible = True
            panelLegacyTemplate.Visible = True
            m_UCCreatePage.Visible = False
            m_selectedOption = 2

            buttonNext.Text = m_ResMan.GetString("RES_BUTTON_NEXT")
            buttonCancel.Text = m_ResMan.GetString("RES_BUTTON_CANCEL")
            Me.Location = oldPosition
            Me.Size = oldSize

        Else
            DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub FormSelectProject3_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Releases the create page's own resources once the form has closed.
        m_UCCreatePage.UCDispose()
    End Sub
    ''' <summary>
    ''' m_open is True only between Load and Closing, so focus changes while the form is built or
    ''' closing raise no messages. If the named folder already exists and holds a .LWC or .LMC file,
    ''' the user is warned and the name resets to the next free default.
    ''' </summary>
    Private Sub TextProjectName_LostFocus(sender As Object, e As EventArgs) Handles TextProjectName.LostFocus
        If m_open Then

            Dim destProjectPath As String
            If TryBuildProjectFolderPath(destProjectPath) = False Then Exit Sub

            'Modifica 29/04/2022
            Dim sdirInfo As New System.IO.DirectoryInfo(destProjectPath)
            If sdirInfo.Exists Then
                Dim lwcfileinfo As System.IO.FileInfo() = sdirInfo.GetFiles("*.LWC")
                Dim LMCfileinfo As System.IO.FileInfo() = sdirInfo.GetFiles("*.LMC")
                If lwcfileinfo.Length > 0 Or LMCfileinfo.Length > 0 Then
                    MsgBox(m_ResMan.GetString("RES_PROJECT_ALREADY_EXIST"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                    SetDefaultProjectName()
                    Exit Sub 'nel percorso ci sono altri progetti in totSubFolder
                End If
            End If
        End If

        'End modifica 29/04/2022
    End Sub

    Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click

    End Sub
    ''' <summary>
    ''' Set in Load and cleared in Closing; read by TextProjectName_LostFocus.
    ''' </summary>
    Dim m_open As Boolean = False
    Private Sub FormSelectProject3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_open = True
    End Sub

    Private Sub FormSelectProject3_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        m_open = False
    End Sub
End Class
