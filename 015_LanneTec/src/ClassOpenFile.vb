''' <summary>
''' Wraps the file pickers of one shared LMUtilRes11.ClassOpenFile instance so that each media kind
''' opens in a sensible starting folder. The kinds are images, sounds, animations, Flash, Flash
''' video, HTML5 video, projects, executables, podcasts, pages and links. Most methods follow the
''' same path: fetch a remembered folder from the kernel under a per-kind key, replace it with the
''' folder of the caller's current Filename when that can be resolved, show the picker, then hand
''' the first chosen path back to the kernel under the same key. The page and link pickers instead
''' start from the kernel's ScnPath plus "Pages" and record nothing. m_kernel must be assigned
''' before any call, because every method uses it first.
''' </summary>
Public Class ClassOpenFile
    ''' <summary>
    ''' Public so the owner can set the kernel from outside. While it is Nothing, each method fails
    ''' with a NullReferenceException at its first kernel access.
    ''' </summary>
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' One picker helper, created with the class and reused by every method below. Each call passes
    ''' in everything it needs.
    ''' </summary>
    Dim OpenFile As New LMUtilRes11.ClassOpenFile


    ''' <summary>
    ''' Multi-select image picker: it returns the picked paths, or Nothing when the helper returns
    ''' Nothing.
    ''' </summary>
    Public Function GetImageFiles(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal allowMulti As Boolean, ByVal SameScnDrive As Boolean) As String()

        Dim InitialDirectory As String = Nothing
        ' The "Path_Images" key is shared with GetImageFile and GetImageFaviconFile, so all three
        ' image pickers start from the same remembered location.
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Images", InitialDirectory)

        ' Unlike the other methods, only a file that still exists on disk moves the start folder;
        ' a stale or empty Filename keeps the remembered folder. Because FileInfo is never built
        ' from an empty string here, no Try is needed. In VB a Nothing Filename compares equal to
        ' "", so it is skipped too.
        If Filename <> "" AndAlso System.IO.File.Exists(Filename) Then
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        End If

        Dim FileNames() As String = Nothing
        ' The second argument is "" in every call in this class. The result is either Nothing or
        ' an array whose first element is used below.
        FileNames = OpenFile.GetImageFiles(parent, "", InitialDirectory, allowMulti)
        ' Nothing means no selection, and the kernel's stored value is then left alone. Otherwise
        ' FileNames(0), a full file path rather than its folder, is what gets recorded, so with a
        ' multi-selection only the first file decides the next starting point.
        If (FileNames Is Nothing) Then
            ' Assigning to the function name sets the return value. Control then falls through to
            ' End Function, so the caller receives Nothing.
            GetImageFiles = Nothing
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Images", FileNames(0))
            Return FileNames
        End If
    End Function


    ''' <summary>
    ''' Single-file image picker with an empty filter argument. On cancel it returns "" rather than
    ''' echoing Filename, unlike the sound, animation and later single-file pickers.
    ''' </summary>
    Public Function GetImageFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Images", InitialDirectory)
        ' The Try absorbs FileInfo's exceptions. An empty Filename raises ArgumentException and
        ' Nothing raises ArgumentNullException; either way the remembered folder stays in effect.
        ' The file need not exist: "D:\art\logo.png" starts the dialog in "D:\art" even if
        ' logo.png is gone, and a bare "logo.png" resolves against the process's current
        ' directory.
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try
        ' A one-element array that only holds the single result.
        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetImageFile(parent, "", InitialDirectory, "")
        ' VB string equality treats Nothing as "", so a Nothing result from the helper is handled
        ' as a cancel as well.
        If (FileNames(0) = "") Then
            GetImageFile = ""
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Images", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Same flow as GetImageFile, sharing the "Path_Images" key, but the dialog is limited to icon,
    ''' PNG and GIF files.
    ''' </summary>
    Public Function GetImageFaviconFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Images", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try
        Dim FileNames(0) As String

        ' The filter uses the dialog form description|patterns, with the patterns separated by
        ' semicolons after the bar. To accept another type, add its pattern there.
        FileNames(0) = OpenFile.GetImageFile(parent, "", InitialDirectory, "Image |*.ico;*.png;*.gif")
        If (FileNames(0) = "") Then
            ' On cancel the result is "", so callers must not treat it as the previous icon path.
            GetImageFaviconFile = ""
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Images", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Multi-select sound picker keyed on "Path_Sounds". Unlike GetImageFiles, a Filename that no
    ''' longer exists still supplies the start folder, because existence is not checked.
    ''' </summary>
    Public Function GetSoundFiles(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal allowMulti As Boolean, ByVal SameScnDrive As Boolean) As String()

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Sounds", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try

        Dim FileNames() As String = Nothing
        FileNames = OpenFile.GetSoundFiles(parent, "", InitialDirectory, allowMulti)
        ' The first selected sound is recorded under "Path_Sounds", so the single-file
        ' GetSoundFile reopens near it as well.
        If (FileNames Is Nothing) Then
            GetSoundFiles = Nothing
        Else

            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Sounds", FileNames(0))
            Return FileNames
        End If
    End Function

    ''' <summary>
    ''' Returns the chosen path, or the incoming Filename on cancel, so a caller can assign the
    ''' result straight back to its own field.
    ''' </summary>
    Public Function GetSoundFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Sounds", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try
        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetSoundFile(parent, "", InitialDirectory)
        If (FileNames(0) = "") Then
            ' Echo on cancel: with Filename "C:\snd\beep.wav", closing the dialog yields
            ' "C:\snd\beep.wav", not "".
            GetSoundFile = Filename
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Sounds", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Same pattern as GetSoundFiles, keyed on "Path_Animations", which is shared with GetAnimFile.
    ''' </summary>
    Public Function GetAnimFiles(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal allowMulti As Boolean, ByVal SameScnDrive As Boolean) As String()
        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Animations", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try

        Dim FileNames() As String = Nothing
        FileNames = OpenFile.GetAnimFiles(parent, "", InitialDirectory, allowMulti)
        If (FileNames Is Nothing) Then
            GetAnimFiles = Nothing
        Else

            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Animations", FileNames(0))
            Return FileNames
        End If
    End Function

    ''' <summary>
    ''' Single-file animation picker keyed on "Path_Animations"; it returns Filename unchanged on
    ''' cancel.
    ''' </summary>
    Public Function GetAnimFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Animations", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try

        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetAnimFile(parent, "", InitialDirectory)
        If (FileNames(0) = "") Then
            GetAnimFile = Filename
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Animations", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Multi-select Flash picker keyed on "Path_Flash". FileNames is declared without an initial
    ''' value here, but the helper call assigns it before it is read.
    ''' </summary>
    Public Function GetFlashFiles(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal allowMulti As Boolean, ByVal SameScnDrive As Boolean) As String()
        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Flash", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try

        Dim FileNames() As String
        FileNames = OpenFile.GetFlashFiles(parent, "", InitialDirectory, allowMulti)
        If (FileNames Is Nothing) Then
            GetFlashFiles = Nothing
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Flash", FileNames(0))
            Return FileNames
        End If
    End Function

    ''' <summary>
    ''' Single-file Flash picker sharing the "Path_Flash" key with GetFlashFiles; it returns
    ''' Filename on cancel.
    ''' </summary>
    Public Function GetFlashFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Flash", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try
        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetFlashFile(parent, "", InitialDirectory)
        If (FileNames(0) = "") Then
            GetFlashFile = Filename
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Flash", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Multi-select picker keyed on "Path_FlashVideo", shared with GetFlashVideoFile.
    ''' </summary>
    Public Function GetFlashVideoFiles(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal allowMulti As Boolean, ByVal SameScnDrive As Boolean) As String()

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_FlashVideo", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try

        Dim FileNames() As String
        FileNames = OpenFile.GetFlashVideoFiles(parent, "", InitialDirectory, allowMulti)
        If (FileNames Is Nothing) Then
            GetFlashVideoFiles = Nothing
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_FlashVideo", FileNames(0))
            Return FileNames
        End If
    End Function

    Public Function GetFlashVideoFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_FlashVideo", InitialDirectory)
        Try
            ' This guard keeps an empty or Nothing Filename away from FileInfo, so the Catch only
            ' sees malformed paths. The outcome matches the other methods, where that exception is
            ' simply swallowed.
            If Filename <> "" Then
                Dim fi As New System.IO.FileInfo(Filename)
                If (fi.DirectoryName <> "") Then
                    InitialDirectory = fi.DirectoryName
                End If
            End If
        Catch
        End Try
        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetFlashVideoFile(parent, "", InitialDirectory)

        If (FileNames(0) = "") Then
            ' On cancel the caller gets its own Filename back, and the "Path_FlashVideo" entry is
            ' not touched.
            GetFlashVideoFile = Filename
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_FlashVideo", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Keyed on "Path_HTML5Video", which is separate from the Flash video key, so the two video
    ''' pickers remember different folders.
    ''' </summary>
    Public Function GetHTML5VideoFiles(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal allowMulti As Boolean, ByVal SameScnDrive As Boolean) As String()

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_HTML5Video", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try

        Dim FileNames() As String
        FileNames = OpenFile.GetHTML5VideoFiles(parent, "", InitialDirectory, allowMulti)
        If (FileNames Is Nothing) Then
            GetHTML5VideoFiles = Nothing
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_HTML5Video", FileNames(0))
            Return FileNames
        End If
    End Function

    Public Function GetHTML5VideoFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_HTML5Video", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try
        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetHTML5VideoFile(parent, "", InitialDirectory)
        ' An empty or Nothing result counts as cancel and returns Filename. Any other result is
        ' recorded under "Path_HTML5Video" and returned.
        If (FileNames(0) = "") Then
            GetHTML5VideoFile = Filename
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_HTML5Video", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Starts in the Pages folder under the kernel's ScnPath. Unlike the keyed pickers it never
    ''' stores the selection, so each call starts again from Pages or from the folder of Filename.
    ''' </summary>
    Public Function GetLinkFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        ' Plain concatenation with no separator, so ScnPath must end with one. For example,
        ' "C:\site\" gives "C:\site\Pages", while "C:\site" would give "C:\sitePages".
        Dim InitialDirectory As String = CType(m_kernel, LMHypKernelWrp11.ILMKernel).ScnPath & "Pages"

        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try
        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetLinkFile(parent, "", InitialDirectory)
        If (FileNames(0) = "") Then
            GetLinkFile = Filename
        Else
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Project picker keyed on "Path_Projects"; it returns Filename unchanged on cancel.
    ''' </summary>
    Public Function GetProjectFile(ByVal parent As Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String
        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Projects", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try
        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetProjectFile(parent, "", InitialDirectory)
        If (FileNames(0) = "") Then
            GetProjectFile = Filename
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Projects", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Multi-select page picker with the same ScnPath-based start folder as GetLinkFile. It returns
    ''' Nothing on cancel and records nothing in the kernel.
    ''' </summary>
    Public Function GetPageFiles(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal allowMulti As Boolean, ByVal SameScnDrive As Boolean) As String()

        Dim InitialDirectory As String = CType(m_kernel, LMHypKernelWrp11.ILMKernel).ScnPath & "Pages"

        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try


        Dim FileNames() As String = Nothing
        FileNames = OpenFile.GetPageFiles(parent, "", InitialDirectory, allowMulti)
        If (FileNames Is Nothing) Then
            GetPageFiles = Nothing
        Else
            Return FileNames
        End If
    End Function

    ''' <summary>
    ''' Single-file page picker. It starts in ScnPath &amp; "Pages" unless Filename yields a folder,
    ''' returns Filename on cancel, and stores no selection.
    ''' </summary>
    Public Function GetPageFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = CType(m_kernel, LMHypKernelWrp11.ILMKernel).ScnPath & "Pages"

        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try

        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetPageFile(parent, "", InitialDirectory)
        If (FileNames(0) = "") Then
            GetPageFile = Filename
        Else
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Executable picker keyed on "Path_Exe"; it returns Filename on cancel.
    ''' </summary>
    Public Function GetExeFile(ByVal parent As System.Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String

        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Exe", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If
        Catch
        End Try
        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetExeFile(parent, "", InitialDirectory)
        If (FileNames(0) = "") Then
            GetExeFile = Filename
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Exe", FileNames(0))
            Return FileNames(0)
        End If
    End Function

    ''' <summary>
    ''' Podcast picker keyed on "Path_Podcast", with the same flow as GetSoundFile.
    ''' </summary>
    Public Function GetPodcastFile(ByVal parent As Windows.Forms.IWin32Window, ByRef Filename As String, ByVal SameScnDrive As Boolean) As String
        Dim InitialDirectory As String = Nothing
        CType(m_kernel, LMHypKernelWrp11.ILMKernel).GetOpenFileInitialDirectory("Path_Podcast", InitialDirectory)
        Try
            Dim fi As New System.IO.FileInfo(Filename)
            If (fi.DirectoryName <> "") Then
                InitialDirectory = fi.DirectoryName
            End If


        Catch
        End Try

        Dim FileNames(0) As String

        FileNames(0) = OpenFile.GetPodcastFile(parent, "", InitialDirectory)
        ' An empty or Nothing result returns the incoming Filename. A real selection is first
        ' recorded under "Path_Podcast" so that the next podcast pick opens near it.
        If (FileNames(0) = "") Then
            GetPodcastFile = Filename
        Else
            'Insert the filename 
            CType(m_kernel, LMHypKernelWrp11.ILMKernel).SetOpenFileInitialDirectory("Path_Podcast", FileNames(0))
            Return FileNames(0)
        End If
    End Function
End Class
