' Lets the user browse page files (*.pag) in the scene folder and its subfolders and pick one.
' UpdateFolderList fills the combo box with the root entry and every subfolder that holds pages.
' Changing the combo selection calls UpdateListView, which lists that folder's pages with
' thumbnails and titles read from each file. Picking a single item stores its full path as
' PageName and raises SelectionChanged. Disabling the control empties both lists, and enabling it
' rebuilds them through Init.
Imports System.IO
Imports System.Text
Imports LMWebCreatorCommon

Public Class UCPageSelection
    Inherits System.Windows.Forms.UserControl
    Dim m_ResMan As System.Resources.ResourceManager = New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    Private m_pagename As String
    Public Event DoubleClick()
    Public Event SelectionChanged()

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Setting the value switches the combo to the file's folder name, which can reload the list,
    ''' and then selects only the item whose Tag equals the exact path. An empty or Nothing value
    ''' leaves the current name unchanged.
    ''' </summary>
    Public Property PageName() As String
        Get
            Return m_pagename
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing OrElse Value = "" Then
            Else
                'try to select item
                m_pagename = Value
                Try
                    Dim fi As New IO.FileInfo(Value)
                    Dim di As New IO.DirectoryInfo(fi.DirectoryName)
                    Try
                        ComboBoxFolder.Text = di.Name
                        Dim Ct As Integer
                        Dim item As ListViewItem
                        For Ct = 0 To ListView.Items.Count - 1
                            item = ListView.Items(Ct)
                            If CStr(item.Tag) = Value Then
                                item.Selected = True
                            Else
                                item.Selected = False
                            End If
                        Next Ct
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Prefers the "Pages" folder. If no entry matches that text, SelectedIndex stays -1, so the
    ''' first entry (the root) is chosen instead. The selection change then fills the list view.
    ''' </summary>
    Public Sub Init()
        UpdateFolderList()
        'show page
        If ComboBoxFolder.Items.Count > 0 Then
            Try
                ComboBoxFolder.Text = "Pages"
            Catch ex As Exception
                ComboBoxFolder.SelectedIndex = 0
            End Try
            If ComboBoxFolder.SelectedIndex < 0 Then
                ComboBoxFolder.SelectedIndex = 0
            End If
        End If
    End Sub


    ''' <summary>
    ''' Looks only at the direct subfolders of targetDirectory, not deeper ones, and adds only those
    ''' that contain at least one .pag file.
    ''' </summary>
    Public Sub ProcessDirectory(ByVal targetDirectory As String)
        ' Process the list of files found in the directory.
        Dim fileEntry As String
        Dim strFolderName As String
        Dim infFolder As DirectoryInfo
        Dim entries() As String = System.IO.Directory.GetDirectories(targetDirectory)
        For Each fileEntry In entries
            infFolder = New DirectoryInfo(fileEntry)
            'check if folder contains pages
            If System.IO.Directory.GetFiles(fileEntry, "*.pag").Length > 0 Then
                'convert folder
                strFolderName = PathUtilities.FileToRelatifPath(Context.AppCtx.Doc.ScnPath, fileEntry)
                ' Drops the first two characters of the relative path and puts ".\" in front, so
                ' subfolder entries take the same form as the root entry ".\".
                ComboBoxFolder.Items.Add(".\" & Mid(strFolderName, 3))
            End If
        Next fileEntry
    End Sub


    Public Sub UpdateFolderList()
        If Not Context.AppCtx.Kernel Is Nothing Then
            ComboBoxFolder.Items.Clear()
            ComboBoxFolder.BeginUpdate()
            ' The root entry is always first, so index 0 is a valid fallback in Init.
            ComboBoxFolder.Items.Add(".\")
            ProcessDirectory(Context.AppCtx.Kernel.ScnPath)
            ComboBoxFolder.EndUpdate()
        End If
    End Sub


    Public Sub UpdateListView()
        If Not Context.AppCtx.Kernel Is Nothing Then
            Dim fiExe As FileInfo = New FileInfo(Application.ExecutablePath)
            Dim strAppPath As String = fiExe.Directory.FullName & "\"
            Dim cbmpURL As New Context.Pages.CBmp((strAppPath & "Lib\Materials\Pages\notfound.bmp").Replace("\", IO.Path.DirectorySeparatorChar))
            Dim strFiles() As String
            Dim fiFile As FileInfo
            Dim lvwItem As ListViewItem

            Dim strPage As String
            'clear list failed!
            ImageList.Images.Clear()
            'con kernel
            ListView.Clear()

            If ComboBoxFolder.SelectedIndex < 0 Then
                Return
            End If
            ' Turns the selected combo entry back into an absolute folder path. An unreadable
            ' folder leaves the list empty.
            Dim strFolder As String = PathUtilities.FileToAbsolutePath(Context.AppCtx.Kernel.ScnPath, CStr(ComboBoxFolder.Items(ComboBoxFolder.SelectedIndex)))
            Try
                strFiles = Directory.GetFiles(strFolder, "*.pag")
            Catch
                Return
            End Try
            '
            ListView.BeginUpdate()
            ' With more than 100 pages, the list switches to a details view with one 500-pixel
            ' "File" column, and every item gets the not-found image instead of loading a
            ' thumbnail.
            If strFiles.Count > 100 Then
                ListView.View = View.Details
                ListView.Columns.Clear()
                ListView.Columns.Add("File", 500, HorizontalAlignment.Left)
            Else
                ListView.View = View.LargeIcon
                ListView.Columns.Clear()
            End If
            '
            For Each strFile As String In strFiles
                fiFile = New FileInfo(strFile)
                ' Removes the extension, so "home.pag" has length 8 minus 4 for ".pag", which
                ' gives "home". The thumbnail looked for is then "~tn_home.png", with
                ' "~tn_home.gif" as the fallback.
                Dim strName As String = Mid(fiFile.Name, 1, Len(fiFile.Name) - Len(fiFile.Extension))
                Dim strThumbail As String = fiFile.DirectoryName & "\~tn_" & strName & ".png"
                If Not File.Exists(strThumbail) Then
                    strThumbail = fiFile.DirectoryName & "\~tn_" & strName & ".png"
                    If Not File.Exists(strThumbail) Then
                        strThumbail = fiFile.DirectoryName & "\~tn_" & strName & ".gif"
                    End If
                End If
                If strFiles.Count <= 100 Then
                    If File.Exists(strThumbail) Then
                        ' A thumbnail that cannot be added is replaced by the not-found image, so
                        ' each file adds exactly one image. ImageIndex below depends on that.
                        Using cbmp As New Context.Pages.CBmp(strThumbail.Replace("\", IO.Path.DirectorySeparatorChar))
                            Try
                                ImageList.Images.Add(cbmp.GetCopyBitmap)
                            Catch
                                ImageList.Images.Add(cbmpURL.GetCopyBitmap)
                            End Try
                        End Using
                    Else
                        ImageList.Images.Add(cbmpURL.GetCopyBitmap)
                    End If
                Else
                    ImageList.Images.Add(cbmpURL.GetCopyBitmap)
                End If
                '
                Dim stmReader As New StreamReader(fiFile.FullName, System.Text.Encoding.UTF8)
                strPage = ""
                Dim strLine As String

                ' Reads the whole file. The line after the last "PAGE {" line becomes the title,
                ' and a title of "NULL" is treated as empty.
                Do While stmReader.Peek <> -1
                    strLine = stmReader.ReadLine
                    If strLine = "PAGE {" Then
                        strPage = stmReader.ReadLine
                        If strPage = "NULL" Then
                            strPage = ""
                        End If
                    End If
                Loop
                stmReader.Close()
                ' The label becomes "Title (home.pag)", with every "TT:" removed. The Tag keeps
                ' the full path that PageName matches against.
                strPage = strPage & " (" & fiFile.Name & ")"
                lvwItem = ListView.Items.Add(strPage.Replace("TT:", ""))
                lvwItem.Tag = strFile
                lvwItem.ImageIndex = ImageList.Images.Count - 1
            Next
            ListView.EndUpdate()
        End If
    End Sub


    Private Sub ComboBoxFolder_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxFolder.SelectedIndexChanged
        If Not Context.AppCtx.Kernel Is Nothing Then
            UpdateListView()
        End If
    End Sub

    ''' <summary>
    ''' Only a single selection updates m_pagename. Clearing the selection keeps the previous name
    ''' and raises no event.
    ''' </summary>
    Private Sub ListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.SelectedIndexChanged
        'enter in page mode
        If ListView.SelectedIndices.Count = 1 Then
            Dim lvi As ListViewItem = ListView.SelectedItems(0)
            If Not lvi Is Nothing Then
                m_pagename = CStr(lvi.Tag)
                RaiseEvent SelectionChanged()
            End If
        End If
    End Sub

    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.DoubleClick
        RaiseEvent DoubleClick()
    End Sub

    ''' <summary>
    ''' The lists are rebuilt before the base call, so EnabledChanged handlers see controls that are
    ''' already filled.
    ''' </summary>
    Protected Overrides Sub OnEnabledChanged(ByVal e As System.EventArgs)
        If Enabled = False Then
            ComboBoxFolder.Items.Clear()
            ImageList.Images.Clear()
            'con kernel
            ListView.Clear()
        Else
            Init()
        End If
        MyBase.OnEnabledChanged(e)
    End Sub

End Class
