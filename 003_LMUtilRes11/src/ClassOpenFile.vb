''' <summary>
''' The open-file dialogs of each kind of file the program takes. A single pick returns the path, or
''' "" when cancelled; a multiple pick returns the paths, or Nothing when cancelled. A filter passed
''' in ("label|patterns") replaces the kind's own.
''' </summary>
Public Class ClassOpenFile
    ''' <summary>
    ''' Each filter is a "label|patterns" pair with patterns joined by ";", the form
    ''' OpenFileDialog.Filter takes. Pick appends an "All files" pair to every one, so the kind's
    ''' own filter is listed first and everything second.
    ''' </summary>
    Private Const FILTER_IMAGES As String = "Images|*.png;*.jpg;*.jpeg;*.gif;*.bmp;*.svg;*.webp"
    Private Const FILTER_SOUNDS As String = "Sounds|*.mp3;*.wav;*.ogg;*.mid;*.midi"
    Private Const FILTER_ANIMS As String = "Animations|*.gif;*.png"
    Private Const FILTER_FLASH As String = "Flash|*.swf"
    Private Const FILTER_FLASHVIDEO As String = "Flash video|*.flv;*.mp4"
    Private Const FILTER_HTML5VIDEO As String = "Video|*.mp4;*.webm;*.ogv"
    ''' <summary>
    ''' Pick still adds its own "All files|*.*" pair after this one.
    ''' </summary>
    Private Const FILTER_LINK As String = "All files|*.*"
    Private Const FILTER_PROJECT As String = "Projects|*.scn"
    Private Const FILTER_PAGES As String = "Pages|*.pag"
    Private Const FILTER_EXE As String = "Programs|*.exe"
    Private Const FILTER_PODCAST As String = "Podcasts|*.mp3;*.m4a;*.mp4"

    ''' <summary>
    ''' Any result other than OK, including cancel, returns Nothing. Otherwise the result is
    ''' FileNames, which holds a single path when Multiselect is False. CheckFileExists lets the
    ''' user confirm only existing files. In VB, Nothing &lt;&gt; "" is False, so both Nothing and
    ''' "" leave the dialog's own start folder. A filter with an odd number of "|" parts makes the
    ''' Filter setter throw ArgumentException. Using disposes the dialog even on the early Return.
    ''' </summary>
    Private Function Pick(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal filter As String, ByVal allowMulti As Boolean) As String()
        Using dlg As New OpenFileDialog()
            dlg.Filter = filter & "|All files|*.*"
            dlg.FileName = Filename
            If InitialDirectory <> "" Then dlg.InitialDirectory = InitialDirectory
            dlg.Multiselect = allowMulti
            dlg.CheckFileExists = True
            If dlg.ShowDialog(parent) <> DialogResult.OK Then Return Nothing
            Return dlg.FileNames
        End Using
    End Function

    ''' <summary>
    ''' Turns Pick's Nothing, or an empty array, into "". Callers of the single-file getters
    ''' therefore test for "", while callers of the multi-file getters must test for Nothing.
    ''' </summary>
    Private Function PickOne(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal filter As String) As String
        Dim files() As String = Pick(parent, Filename, InitialDirectory, filter, False)
        If files Is Nothing OrElse files.Length = 0 Then Return ""
        Return files(0)
    End Function

    ''' <summary>
    ''' The multi-pick getters pass allowMulti through and return Pick's array unchanged, Nothing on
    ''' cancel.
    ''' </summary>
    Public Function GetImageFiles(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal allowMulti As Boolean) As String()
        Return Pick(parent, Filename, InitialDirectory, FILTER_IMAGES, allowMulti)
    End Function

    ''' <summary>
    ''' This is the only getter that takes a filter. Because VB compares Nothing equal to "", both
    ''' fall back to FILTER_IMAGES, and any other value replaces it entirely.
    ''' </summary>
    Public Function GetImageFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal filter As String) As String
        Return PickOne(parent, Filename, InitialDirectory, If(filter = "", FILTER_IMAGES, filter))
    End Function

    Public Function GetSoundFiles(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal allowMulti As Boolean) As String()
        Return Pick(parent, Filename, InitialDirectory, FILTER_SOUNDS, allowMulti)
    End Function

    Public Function GetSoundFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_SOUNDS)
    End Function

    Public Function GetAnimFiles(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal allowMulti As Boolean) As String()
        Return Pick(parent, Filename, InitialDirectory, FILTER_ANIMS, allowMulti)
    End Function

    ''' <summary>
    ''' A single animation pick offers only *.gif and *.png, which FILTER_IMAGES also lists.
    ''' </summary>
    Public Function GetAnimFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_ANIMS)
    End Function

    Public Function GetFlashFiles(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal allowMulti As Boolean) As String()
        Return Pick(parent, Filename, InitialDirectory, FILTER_FLASH, allowMulti)
    End Function

    Public Function GetFlashFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_FLASH)
    End Function

    Public Function GetFlashVideoFiles(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal allowMulti As Boolean) As String()
        Return Pick(parent, Filename, InitialDirectory, FILTER_FLASHVIDEO, allowMulti)
    End Function

    Public Function GetFlashVideoFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_FLASHVIDEO)
    End Function

    Public Function GetHTML5VideoFiles(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal allowMulti As Boolean) As String()
        Return Pick(parent, Filename, InitialDirectory, FILTER_HTML5VIDEO, allowMulti)
    End Function

    Public Function GetHTML5VideoFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_HTML5VIDEO)
    End Function

    ''' <summary>
    ''' A link may point to any file, so the kind's filter is itself *.*.
    ''' </summary>
    Public Function GetLinkFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_LINK)
    End Function

    ''' <summary>
    ''' A project pick offers *.scn, and a page pick offers *.pag.
    ''' </summary>
    Public Function GetProjectFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_PROJECT)
    End Function

    Public Function GetPageFiles(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String, ByVal allowMulti As Boolean) As String()
        Return Pick(parent, Filename, InitialDirectory, FILTER_PAGES, allowMulti)
    End Function

    Public Function GetPageFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_PAGES)
    End Function

    Public Function GetExeFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_EXE)
    End Function

    ''' <summary>
    ''' Podcasts accept *.mp4, which the two video filters list as well.
    ''' </summary>
    Public Function GetPodcastFile(ByVal parent As IWin32Window, ByVal Filename As String, ByVal InitialDirectory As String) As String
        Return PickOne(parent, Filename, InitialDirectory, FILTER_PODCAST)
    End Function

End Class
