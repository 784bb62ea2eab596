' Shows a folder tree with Desktop, My Documents, OneDrive and Computer roots, and reports project
' files in the selected folder. The constructor loads the four permanent icons and names,
' subclasses the tree through SubClass, and builds the roots with RefreshTree. Folders below the
' desktop entries and drives are filled later by LMTreeNode.RefreshNode: when the window callback
' sees a click on a node's arrow or a double-click, or when PopulateAndSelectPath walks down to a
' path. Nodes are owner-drawn at positions computed by NodeBounds, with images from the shared
' imgSmallIcons list, whose first four entries are permanent. Selecting a node raises
' SelectionChanged with its full path, and GetProjects then reads *.lmc or *.lwc files according
' to the mode set by Init.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Public Class UCExplorerBrowser
    ''' <summary>
    ''' Supplies the RES_ERROR text that the constructor passes as the starting display name of each
    ''' special folder.
    ''' </summary>
    Dim m_resMan As New System.Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    ''' <summary>
    ''' Selects the project extension in GetProjects: 1 means *.lmc, while 0 and the initial -1
    ''' (Init not yet called) both mean *.lwc.
    ''' </summary>
    Dim m_mobile As Integer = -1

    ''' <summary>
    ''' Init is the only place that assigns m_mobile, so it must run before GetProjects to pick the
    ''' mobile extension.
    ''' </summary>
    Public Sub Init(mobile As Boolean)
        If mobile Then
            m_mobile = 1
        Else
            m_mobile = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when no node is selected. Otherwise it returns the full paths of project
    ''' files directly in the selected folder, followed by those directly in each immediate
    ''' subfolder. Each directory read has its own Try, so an unreadable subfolder is skipped while
    ''' the others still count. A virtual node such as Desktop has no real path, so both reads fail
    ''' and the result is an empty array.
    ''' </summary>
    Public Function GetProjects() As String()
        If TreeView1.SelectedNode Is Nothing Then Return Nothing


        Dim c As LMTreeNode = TreeView1.SelectedNode
        Dim result As System.Collections.ArrayList
        result = New System.Collections.ArrayList()

        Try
            Dim files2 As String()
            If m_mobile = 1 Then
                files2 = Directory.GetFiles(
                    c.m_fullPath, "*.lmc", System.IO.SearchOption.TopDirectoryOnly)
            Else
                files2 = Directory.GetFiles(
                    c.m_fullPath, "*.lwc", System.IO.SearchOption.TopDirectoryOnly)
            End If

            For Each thing In files2
                result.Add(thing)
            Next

        Catch
        End Try
        Try
            ' One level only: for a selected C:\Work\ with subfolder A, files in C:\Work\ and
            ' C:\Work\A\ are returned, but not those in C:\Work\A\B\.
            Dim dirs As String() = Directory.GetDirectories(c.m_fullPath)
            For Each project As String In dirs
                Try
                    Dim files As String()
                    If m_mobile = 1 Then
                        files = System.IO.Directory.GetFiles(
                            project, "*.lmc", System.IO.SearchOption.TopDirectoryOnly)
                    Else
                        files = System.IO.Directory.GetFiles(
                            project, "*.lwc", System.IO.SearchOption.TopDirectoryOnly)
                    End If

                    For Each thing As String In files
                        result.Add(thing)
                    Next
                Catch
                End Try
            Next
        Catch
        End Try
        ' With no files, Count is 0 and the upper bound is -1, so the array is empty rather than
        ' Nothing. Callers therefore get Nothing only when no node is selected.
        Dim resultString(result.Count - 1) As String
        For i As Integer = 0 To result.Count - 1
            resultString(i) = result.Item(i)
        Next
        Return resultString
    End Function

    ''' <summary>
    ''' Normalizes a real folder path to end with one backslash and start with an upper-case
    ''' character, e.g. "c:\data" becomes "C:\data\". Virtual paths beginning with "&lt;" pass
    ''' through unchanged. Every LMTreeNode path goes through here, and the goodPath &amp; element
    ''' concatenation in PopulateAndSelectPath depends on that trailing backslash.
    ''' </summary>
    Public Shared Function FixDirBackSlash(directory As String) As String
        ' Virtual markers such as VD_DESKTOP must keep their exact text, because nodes and callers
        ' compare them against the constants.
        If Mid(directory, 1, 1) = "<" Then
            ' Directory non physique : rien a faire
            FixDirBackSlash = directory
            Return directory
        End If

        Dim lAddBackSlash As Boolean
        Try
            ' For an empty string, Mid$ gets a start of 0 and throws. The catch returns ""
            ' unchanged.
            ' A path already ending in the platform's separator keeps it ("/" must not become "/\").
            lAddBackSlash = (Mid$(directory, Len(directory), 1) <> "\") AndAlso Not directory.EndsWith(IO.Path.DirectorySeparatorChar)
            If lAddBackSlash Then
                directory = directory & "\"
            End If

            ' Upper-cases only the first character, so a drive letter shows as "C:\" while the
            ' rest of the path keeps its case.
            directory = UCase(Mid(directory, 1, 1)) & Mid(directory, 2)
        Catch
        End Try

        FixDirBackSlash = directory
        Return directory
    End Function

    ''' <summary>
    ''' Marker paths for nodes that have no folder of their own. The leading "&lt;" is what
    ''' FixDirBackSlash, LMTreeNode and RefreshNode test to skip file-system access.
    ''' </summary>
    Public Const VD_DESKTOP As String = "<DESKTOP>"
    Public Const VD_MY_COMPUTER As String = "<MY.COMPUTER>"
    Public Const VD_MY_NETWORK_PLACES As String = "<MY.NETWORK.PLACES>"
    
#Region "Imports and constants"
    Private Declare Function ScreenToClient Lib "user32.dll" (ByVal hwnd As Integer, ByRef lpPoint As POINTAPI) As Integer
    Private Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwndOwner As IntPtr, ByVal nFolder As Integer, ByRef pidl As IntPtr) As Integer
    Private Declare Sub CoTaskMemFree Lib "ole32" (ByVal pv As IntPtr)

    ''' <summary>
    ''' Two overloads of the shell call, one taking a path and one taking an item ID list pointer;
    ''' both fill an SHFILEINFO.
    ''' </summary>
    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function SHGetFileInfo(ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    End Function

    <DllImport("shell32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function SHGetFileInfo(ByVal pidl As IntPtr, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    End Function

    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_DISPLAYNAME = &H200
    Private Const SHGFI_PIDL = &H8

    ''' <summary>
    ''' Standard Windows message numbers, compared against Message.Msg in TreeSC_CallBackProc.
    ''' </summary>
    Private Const WM_LBUTTONDOWN As Long = &H201
    Private Const WM_LBUTTONUP As Long = &H202
    Private Const WM_LBUTTONDBLCLK As Long = &H203
    Private Const WM_ERASEBKGND As Long = &H14

    Private Const WM_KEYUP As Integer = &H101

#End Region

#Region "TreeView Related"

    '-------------------------------------------------------------------------------------------------
    'TreeView Related
    '-------------------------------------------------------------------------------------------------
    Private WithEvents TreeSC As SubClass 'Used for subclassing Treeview for the WM_ERASEBKGND

    'Special Folders OFFSET:
    Private imgSmallIcons As New ImageList()

    ''' <summary>
    ''' Display names of the four permanent roots, indexed by IMAGE_INDEXES. The OneDrive slot stays
    ''' unset when no OneDrive folder is registered.
    ''' </summary>
    Private permanentDisplayNames(3) As String
    Private nIndex = 0
    ''' <summary>
    ''' These values are both image-list positions and name slots. They must match the order in
    ''' which the constructor adds the first four images: desktop, documents, computer, OneDrive.
    ''' </summary>
    Private Enum IMAGE_INDEXES
        IMG_DESKTOP = 0
        IMG_MY_DOCUMENTS = 1
        IMG_MY_COMPUTER = 2
        IMG_ONE_DRIVE = 3
    End Enum
    ''' <summary>
    ''' OneDrive folder read from the registry at construction; RefreshTree adds a OneDrive root
    ''' only when it is not blank.
    ''' </summary>
    Private oneDrivePath As String

    ''' <summary>
    ''' Order matters here. The three GetBitmapFromCLSID calls and the final Add each append one
    ''' image, so imgSmallIcons entries 0 to 3 line up with IMAGE_INDEXES before RefreshTree keeps
    ''' only those four and builds the roots.
    ''' </summary>
    Public Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        imgSmallIcons.ColorDepth = ColorDepth.Depth32Bit
        imgSmallIcons.ImageSize = New Size(16, 16)
        imgSmallIcons.TransparentColor = System.Drawing.Color.FromArgb(255, 255, 255)

        ' Each call starts from the RES_ERROR text. GetBitmapFromCLSID overwrites it through ByRef
        ' with the folder name, or with "???" when its icon load fails.
        Dim name As String = m_resMan.GetString("RES_ERROR")

        GetBitmapFromCLSID(CSIDL.CSIDL_DESKTOP, name)
        permanentDisplayNames(IMAGE_INDEXES.IMG_DESKTOP) = name

        name = m_resMan.GetString("RES_ERROR")
        GetBitmapFromCLSID(CSIDL.CSIDL_MYDOCUMENTS, name)
        permanentDisplayNames(IMAGE_INDEXES.IMG_MY_DOCUMENTS) = name

        name = m_resMan.GetString("RES_ERROR")
        GetBitmapFromCLSID(CSIDL.CSIDL_DRIVES, name)
        permanentDisplayNames(IMAGE_INDEXES.IMG_MY_COMPUTER) = name

        Dim regPath As String = "HKEY_CURRENT_USER\Software\Microsoft\OneDrive"
        ' Registry.GetValue gives Nothing when the key is missing and the "" default when the
        ' value is missing; either one counts as no OneDrive below.
        oneDrivePath = CStr(Registry.GetValue(regPath, "UserFolder", ""))
        Dim oneDriveIconPath As String = CStr(Registry.GetValue(regPath, "OneDriveTrigger", ""))
        Dim assemblyFileInfo As New FileInfo(Application.ExecutablePath)
        Dim certainIcon As Icon = My.Resources.Images.questionMark
        If Not String.IsNullOrEmpty(oneDrivePath) Then
            permanentDisplayNames(IMAGE_INDEXES.IMG_ONE_DRIVE) = "OneDrive"
            Try
                If Not String.IsNullOrEmpty(oneDriveIconPath) Then
                    certainIcon = Drawing.Icon.ExtractAssociatedIcon(oneDriveIconPath)
                End If
            Catch
            End Try
        End If
        ' Added whether or not OneDrive exists, falling back to the question-mark icon, so index 3
        ' is filled even without OneDrive and the permanent count stays four.
        imgSmallIcons.Images.Add(certainIcon)

        'Subclassing the TreeView
        TreeSC = New SubClass(Me.TreeView1.Handle)

        RefreshTree()
    End Sub

    ''' <summary>
    ''' Appends one image for a special folder and returns its index. The name is the folder's last
    ''' path part, e.g. "Desktop" for C:\Users\Name\Desktop, or the executable's drive root such as
    ''' "C:\" when the framework gives no folder. The image is the running program's own associated
    ''' icon; if loading it fails, the question-mark icon and "???" are used, so one image is added
    ''' either way once GetFolderPath has returned.
    ''' </summary>
    Private Function GetBitmapFromCLSID(ByVal clsid As Integer, ByRef displayName As String) As Integer
        Dim sfi As SHFILEINFO
        sfi = New SHFILEINFO()

        ' The shell's special folder through the framework (the CSIDL numbers are SpecialFolder's);
        ' the computer has no folder and shows the file system's root.
        Dim folder As String = Environment.GetFolderPath(CType(clsid, Environment.SpecialFolder))

        'Captures Desktop icon and displayname and adds them to the treeview...
        sfi.szDisplayName = If(folder = "", IO.Path.GetPathRoot(Application.ExecutablePath), IO.Path.GetFileName(folder))

        displayName = sfi.szDisplayName
        Dim largeIcon As Icon = Nothing
        Try
            largeIcon = System.Drawing.Icon.ExtractAssociatedIcon(Application.ExecutablePath)
            imgSmallIcons.Images.Add(largeIcon)
        Catch
            Dim assemblyFileInfo As FileInfo = New FileInfo(Application.ExecutablePath)
            largeIcon = My.Resources.Images.questionMark
            displayName = "???"

            imgSmallIcons.Images.Add(largeIcon)
        End Try
        ' The constructor ignores this index and relies on the call order instead.
        Return imgSmallIcons.Images.Count - 1
    End Function

    ''' <summary>
    ''' Returns the image index for one folder and passes its display name back through ByRef.
    ''' Trailing separators are trimmed first, so "C:\Data\Projects\" shows "Projects". A root like
    ''' "D:\" trims to "D:", which has no file name, so the full "D:\" is shown. Each call appends a
    ''' new copy of the program icon.
    ''' </summary>
    Public Function GetBitmap(ByVal item As String, ByRef displayName As String) As Integer
        Dim someIcon As Icon
        Dim sfi As SHFILEINFO
        sfi = New SHFILEINFO()

        ' The folder's own name (a drive's root keeps its path), and the program's icon.
        sfi.szDisplayName = If(IO.Path.GetFileName(item.TrimEnd("\"c, "/"c)) = "", item, IO.Path.GetFileName(item.TrimEnd("\"c, "/"c)))
        displayName = sfi.szDisplayName
        ' Nothing here trims the list; only RefreshTree removes the non-permanent images, so each
        ' child that RefreshNode adds also adds an image.
        someIcon = Icon.ExtractAssociatedIcon(Application.ExecutablePath)
        imgSmallIcons.Images.Add(someIcon)
        Return imgSmallIcons.Images.Count - 1
    End Function

    ''' <summary>
    ''' Rebuilds the whole tree: the roots Desktop, My Documents (if found), OneDrive (if
    ''' registered) and Computer. It then adds the folders on the user's and the common desktop
    ''' under Desktop, and each logical drive under Computer. Folders below those levels are not
    ''' read here; they appear when a node is expanded.
    ''' </summary>
    Public Sub RefreshTree()
        ' Drops each image beyond the four permanent ones, because the nodes using those indexes
        ' are cleared on the next line and their images are re-added as the tree is rebuilt.
        While imgSmallIcons.Images.Count > 4 'or the designated number of permanent icons
            imgSmallIcons.Images.RemoveAt(imgSmallIcons.Images.Count - 1)
        End While
        Me.TreeView1.Nodes.Clear()

        ' VD_DESKTOP keeps this node off the file system; its children come from the two desktop
        ' loops below.
        Dim DesktopNode As Windows.Forms.TreeNode = New LMTreeNode(permanentDisplayNames(IMAGE_INDEXES.IMG_DESKTOP), IMAGE_INDEXES.IMG_DESKTOP, LM_ENTRY_LEVEL.DESKTOP, VD_DESKTOP)
        TreeView1.Nodes.Add(DesktopNode)

        ''Captures My Documents icon and displayname and adds them to the treeview
        Dim FileName As String
        FileName = ""
        Try
            FileName = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Catch
        End Try
        ' When the framework returns no Documents path, the per-user Shell Folders registry value
        ' "Personal" is tried; if both are empty, the root is omitted.
        If FileName = "" Then 'on n'est pas dans un contexte XP avec utilisateur non privilegie
            Dim regkey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders", False)
            If regkey IsNot Nothing Then
                FileName = CStr(regkey.GetValue("Personal"))
            End If
        End If
        If FileName <> "" Then
            Me.TreeView1.Nodes.Add(New LMTreeNode(permanentDisplayNames(IMAGE_INDEXES.IMG_MY_DOCUMENTS), IMAGE_INDEXES.IMG_MY_DOCUMENTS, LM_ENTRY_LEVEL.COMPUTER, FileName))
        End If

        ' OneDrive
        If Not String.IsNullOrWhiteSpace(oneDrivePath) Then
            ' A path of only blanks gets no node here, so the OneDrive name slot, which the
            ' constructor leaves unset in that case, is never shown.
            Dim oneDriveNode As Windows.Forms.TreeNode = New LMTreeNode(permanentDisplayNames(IMAGE_INDEXES.IMG_ONE_DRIVE), IMAGE_INDEXES.IMG_ONE_DRIVE, LM_ENTRY_LEVEL.FOLDER, oneDrivePath)
            TreeView1.Nodes.Add(oneDriveNode)
        End If

        ' Ordinateur
        Dim myComputerNode As Windows.Forms.TreeNode = New LMTreeNode(permanentDisplayNames(IMAGE_INDEXES.IMG_MY_COMPUTER), IMAGE_INDEXES.IMG_MY_COMPUTER, LM_ENTRY_LEVEL.COMPUTER, VD_MY_COMPUTER)
        TreeView1.Nodes.Add(myComputerNode)
        'add the desktop icons as sub folder of the desktop node

        Dim currentdir As String
        currentdir = ""
        Try
            ' FixDirBackSlash supplies the trailing backslash, so currentdir & folder forms a full
            ' path, e.g. "C:\Users\Name\Desktop\" & "Work".
            currentdir = FixDirBackSlash(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Catch
        End Try
        If currentdir <> "" Then
            Dim nodeText As String 'the text of the node
            Dim folder As String
            Dim imgIndex As String
            ' Dir$ is stateful: this call with a pattern starts an enumeration, and each
            ' argument-less Dir$() returns the next entry, or "" at the end. vbDirectory adds
            ' folders to the files returned, hence the GetAttr test. Any Dir call inside the loop
            ' would restart the enumeration.
            folder = Dir$(currentdir & "*.*", vbDirectory)
            Do While folder <> "" 'Start the loop
                Try
                    'make sure this object is a dir and not a file
                    If (GetAttr(currentdir & folder) And vbDirectory) = vbDirectory Then
                        imgIndex = GetBitmap(currentdir & folder, nodeText)
                        DesktopNode.Nodes.Add(
                       New LMTreeNode(
                        nodeText,
                        imgIndex,
                        LM_ENTRY_LEVEL.COMPUTER, currentdir & folder))
                    End If
                Catch
                End Try
                folder = Dir$() 'Next folder/file
            Loop
        End If
        Try
            ' Folders shared by all users go under the same Desktop node; the backslash is
            ' appended directly here rather than through FixDirBackSlash.
            currentdir = Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory) & "\"
        Catch
            MsgBox("TODO")
        End Try
        Dim folder2 As String
        Dim imgIndex2 As String
        Dim nodeText2 As String
        ' Restarts Dir$ with the new pattern, which ends the earlier enumeration.
        folder2 = Dir$(currentdir & "*.*", vbDirectory)
        Do While folder2 <> "" 'Start the loop
            Try
                'make sure this object is a dir and not a file
                If (GetAttr(currentdir & folder2) And vbDirectory) = vbDirectory Then
                    imgIndex2 = GetBitmap(currentdir & folder2, nodeText2)
                    DesktopNode.Nodes.Add(
                    New LMTreeNode(
                        nodeText2,
                        imgIndex2,
                        LM_ENTRY_LEVEL.COMPUTER, currentdir & folder2))
                End If
            Catch
            End Try
            folder2 = Dir$() 'Next folder/file
        Loop

        'add the drives as subfolder of the drives node

        Dim i As Integer = 0
        ' GetLogicalDrives yields roots like "C:\", which GetBitmap uses as each node's name. The
        ' LMTreeNode constructor skips the subfolder probe for drives that are not ready.
        For Each directory As String In System.IO.Directory.GetLogicalDrives()
            Dim imgIndex As String
            Dim nodeText As String 'the text of the node
            imgIndex = GetBitmap(directory, nodeText)
            myComputerNode.Nodes.
                            Add(New LMTreeNode(
                            nodeText,
                            imgIndex,
                            LM_ENTRY_LEVEL.DRIVES,
                            directory))
            i = i + 1
        Next
        myComputerNode.Expand()
        DesktopNode.Expand()
        ' After Nodes.Clear there is normally no selection, so Desktop, the first root, is
        ' selected; that raises AfterSelect and SelectionChanged with VD_DESKTOP.
        If (Me.TreeView1.SelectedNode Is Nothing) Then
            Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Kind of entry passed to each LMTreeNode and kept in its m_level.
    ''' </summary>
    Public Enum LM_ENTRY_LEVEL As Integer
        DESKTOP = 0
        COMPUTER = 1
        DRIVES = 2
        FOLDER = 3
    End Enum
    ''' <summary>
    ''' A TreeNode that also carries its own text, image index, entry kind and normalized full path,
    ''' plus whether to show an expand arrow. The owner-drawn tree paints from these fields.
    ''' </summary>
    Public Class LMTreeNode
        Inherits TreeNode
        Public Enum HIT_TYPE As Integer
            TRIANGLE = 0
            ICON = 1
            TEXT = 2
        End Enum
        ''' <summary>
        ''' Set by the constructor when the folder has at least one subfolder, and forced True by
        ''' DrawNode once the node has children.
        ''' </summary>
        Public m_canExpand As Boolean
        Public m_text As String
        Public m_imgIndex As Integer
        Public m_level As LM_ENTRY_LEVEL
        Public m_fullPath As String
        Public Sub New(text As String, imgIndex As Integer, level As LM_ENTRY_LEVEL, fullpath As String)
            'this one is to specify the text for this node
            m_text = text
            m_imgIndex = imgIndex
            m_level = level
            ' Normalized to end with a backslash, which PopulateAndSelectPath's goodPath & element
            ' concatenation needs.
            m_fullPath = FixDirBackSlash(fullpath)
            m_canExpand = False

            Dim driveready As Boolean = True
            ' Paths of three characters or fewer are treated as drive roots. For "E:\" a DriveInfo
            ' for "E" is built, and a drive that is not ready is not probed, leaving m_canExpand
            ' False.
            If m_fullPath.Length <= 3 Then
                Dim d As DriveInfo = New DriveInfo(m_fullPath.Chars(0))
                If Not d.IsReady Then
                    driveready = False
                End If
            End If

            If Not m_fullPath.StartsWith("<") Then
                If driveready Then
                    'check if it can expand as our custom
                    Try
                        ' Reads only the count of direct subfolders, a one-level look-ahead that
                        ' decides the arrow without building children. Any access error just
                        ' leaves the node without an arrow.
                        Dim dirs As Integer = System.IO.Directory.GetDirectories(m_fullPath).Length
                        If dirs > 0 Then
                            m_canExpand = True
                        End If
                    Catch
                        m_canExpand = False
                    End Try
                End If
            End If
            ' The base Text is kept equal to m_text, the string DrawNode measures and paints.
            Me.Text = text
        End Sub

        ''' <summary>
        ''' Computes the hit and paint areas on the node's row, left to right: a 10-pixel arrow
        ''' column at Level * 19, a 16-pixel icon 2 pixels after it, then the text 5 pixels after
        ''' the icon, as wide as m_text measures. For a root (Level 0) that is x 0-10, 12-28 and
        ''' text from 33; each level deeper shifts all three by 19.
        ''' </summary>
        Public Function NodeBounds(type As HIT_TYPE) As Rectangle
            'function to represent different areas of the tree node
            Dim entireBlock As Rectangle
            Dim rcCollapse As Rectangle
            rcCollapse = New Rectangle(Level * 19, Bounds.Y, 10, Bounds.Height)

            If type = HIT_TYPE.TRIANGLE Then
                Return rcCollapse
            End If

            Dim rcicons As Rectangle
            rcicons = New Rectangle(rcCollapse.Right + 2, Bounds.Y, 16, Bounds.Height)

            If type = HIT_TYPE.ICON Then
                Return rcicons
            End If

            Dim offScreen As Graphics
            Dim textLen As Int32

            ' The node must belong to a tree, since TreeView supplies the Graphics and Font used
            ' to measure the text; the Graphics is disposed before returning.
            offScreen = TreeView.CreateGraphics()
            Dim myFont As Font = TreeView.Font
            textLen = CInt(offScreen.MeasureString(m_text, myFont).Width)

            entireBlock = New Rectangle(rcicons.Right + 5, Bounds.Top, textLen, Bounds.Height)
            offScreen.Dispose()

            If type = HIT_TYPE.TEXT Then
                Return entireBlock
            End If
            ' TEXT and any other value both get the text rectangle.
            Return entireBlock
        End Function

        ''' <summary>
        ''' Rebuilds this node's children from its folder's direct subfolders. Each child is a
        ''' FOLDER node that probes its own subfolders for an arrow, and deeper levels wait for
        ''' their own refresh. The control shows a wait cursor meanwhile, and each return resets it
        ''' to the default.
        ''' </summary>
        Public Sub RefreshNode(ByRef uc As UCExplorerBrowser)

            ' Virtual nodes keep the children RefreshTree gave them, so Desktop and Computer are
            ' never cleared here.
            If m_fullPath.StartsWith("<") Then
                uc.Cursor = Cursors.Default
                Return
            End If
            'refresh img and name, self and children
            Me.Nodes.Clear()
            uc.Cursor = Cursors.WaitCursor

            ' The children are already cleared, so a folder that no longer exists is left with
            ' none.
            If Not System.IO.Directory.Exists(m_fullPath) Then
                uc.Cursor = Cursors.Default
                Return
            End If
            Dim dirInfo = New DirectoryInfo(m_fullPath)

            Try
                ' If listing is refused, GetDirectories throws before any child is added, and the
                ' node stays empty.
                For Each dir As DirectoryInfo In dirInfo.GetDirectories()
                    Dim str As String = ""
                    Dim id As Integer = uc.GetBitmap(dir.FullName, str)
                    Me.Nodes.
                       Add(New LMTreeNode(
                       str,
                       id,
                       LM_ENTRY_LEVEL.FOLDER,
                       dir.FullName))

                Next
            Catch ex As System.UnauthorizedAccessException
            End Try

            uc.Cursor = Cursors.Default
        End Sub
    End Class

    ''' <summary>
    ''' X/Y pair used as scratch space for the click position in TreeSC_CallBackProc.
    ''' </summary>
    Private Structure POINTAPI
        Dim X As Int32
        Dim Y As Int32
    End Structure

    Private Declare Function GetLastError Lib "kernel32" () As Int32

    <DllImport("kernel32.dll", SetLastError:=True)>
    Public Shared Sub SetLastError(ByVal errorCode As Integer)
    End Sub

    <DllImportAttribute("User32.dll", CharSet:=CharSet.Auto)>
    Public Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Integer

    End Function

    ''' <summary>
    ''' Sequential layout with in-line strings of 260 and 80 characters mirrors the shell's
    ''' SHFILEINFO record. GetBitmap and GetBitmapFromCLSID set only szDisplayName, as a holder for
    ''' the name.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr ' /* : handle to the icon that represents the file */
        Public iIcon As Integer ' /* : index of the icon image within the system image list */
        Public dwAttributes As UInt32 ' /* : SFGAO_ flags */
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public szDisplayName As String ' /* : the name of the file as it appears in the Windows shell */
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
        Public szTypeName As String ' /* : the string that describes the type of file */
    End Structure

#End Region

#Region "TreeView Events"
    '-------------------------------------------------------------------------------------------------
#Region "EVENT: SelectionChanged"
    ''' <summary>
    ''' Receives the selected node's m_fullPath: a VD_ marker, a folder path ending in "\", or
    ''' Nothing when nothing is selected.
    ''' </summary>
    Public Delegate Sub SelectionChangedEventHandler(newFolder As String)

    Public Event SelectionChanged As SelectionChangedEventHandler
#End Region


#Region "EVENT: ProjectFound"
    Public Delegate Sub ProjectFoundEventHandler(fullPath As String)

    Public Event ProjectFound As ProjectFoundEventHandler

    ''' <summary>
    ''' ProjectFound is raised only through this method, which lets other code announce a project
    ''' path through this control.
    ''' </summary>
    Public Sub RaiseProjectFoundEvent(fullpath As String)
        RaiseEvent ProjectFound(fullpath)
    End Sub

#End Region


    ''' <summary>
    ''' Runs on each selection change, whether it comes from the callback's click handling,
    ''' RefreshTree's default selection or PopulateAndSelectPath.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(sender As Object, e As System.EventArgs) Handles TreeView1.AfterSelect
        If TreeView1.SelectedNode Is Nothing Then
            RaiseEvent SelectionChanged(Nothing)
            Return
        End If

        Dim c As LMTreeNode = TreeView1.SelectedNode

        RaiseEvent SelectionChanged(c.m_fullPath)
    End Sub


    ''---------------------------------------------------------------------------------------------------------
    ''Called by Directory File explorer which will manage the bad pages and project in terms of buttons and lists
    ''---------------------------------------------------------------------------------------------------------
    Public Property Enabled As Boolean
        Get
            Return Me.TreeView1.Enabled
        End Get
        Set(value As Boolean)
            ' Only the tree is toggled. Refresh repaints at once, so DrawNode switches the row
            ' background between the Window and Control colors.
            Me.TreeView1.Enabled = value
            Me.TreeView1.Refresh()
        End Set
    End Property

#Region " Draw a node with a blank rectangle left of the root node"

    ''' <summary>
    ''' Paints each node itself: background, expand arrow, selection highlight, icon and text, all
    ''' placed by NodeBounds. The cast of e.Node assumes every node is an LMTreeNode.
    ''' </summary>
    Private Sub TreeView1_DrawNode(sender As Object, e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles TreeView1.DrawNode

        ' An all-zero rectangle leaves nothing to paint, so the row is skipped.
        If e.Bounds.Top = 0 And e.Bounds.Left = 0 And e.Bounds.Width = 0 And e.Bounds.Height = 0 Then Exit Sub

        Dim c As LMTreeNode = e.Node 'assume owner draw
        Dim bSelected As Boolean = ((e.State And TreeNodeStates.Selected) <> 0)

        If (TreeView1.Enabled) Then
            e.Graphics().FillRectangle(System.Drawing.SystemBrushes.Window, e.Bounds)
        Else
            e.Graphics().FillRectangle(System.Drawing.SystemBrushes.Control, e.Bounds)
        End If

        Dim textBrush As Brush 'the brush for the text
        If (bSelected) Then
            textBrush = System.Drawing.SystemBrushes.HighlightText
        Else
            textBrush = System.Drawing.SystemBrushes.ControlText
        End If

        ' ImageList1 holds the arrows: index 0 points right for a collapsed node, index 1 points
        ' down for an expanded one.
        Dim collapseimg As Bitmap = ImageList1.Images(0) 'fleche vers la droite

        If (e.Node.IsExpanded) Then
            collapseimg = ImageList1.Images(1) ' Down arrow
        End If

        'show the collapse/expand sign if the node has children (of its own will)
        Dim triangleRect As Rectangle = c.NodeBounds(LMTreeNode.HIT_TYPE.TRIANGLE)

        '''''''''''''''''''''''''''
        If c.Nodes.Count > 0 Then c.m_canExpand = True ' Cas des disques a droite double DOS ?
        '''''''''''''''''''''''''''

        If c.m_canExpand Then
            ' m_canExpand is forced True above whenever children exist, which gives Desktop and
            ' Computer their arrow even though their virtual paths leave the constructor's value
            ' False. Centering example: an arrow 8 pixels wide in the 10-pixel column is drawn at
            ' Left + 1.
            e.Graphics().DrawImage(collapseimg,
            triangleRect.Left + CInt((triangleRect.Width - collapseimg.Width) / 2), 'x
            e.Bounds.Top + CInt((triangleRect.Height - collapseimg.Height) / 2)) 'y
        End If

        ' The highlight covers only the text rectangle, not the whole row. It is painted before
        ' the text so the text stays on top.
        If (bSelected) Then
            e.Graphics().FillRectangle(System.Drawing.SystemBrushes.Highlight, c.NodeBounds(LMTreeNode.HIT_TYPE.TEXT))
        End If

        'draw its image:
        e.Graphics().DrawImage(imgSmallIcons.Images(c.m_imgIndex), c.NodeBounds(LMTreeNode.HIT_TYPE.ICON).Location)

        'draw its text
        Dim rc As Rectangle = c.NodeBounds(LMTreeNode.HIT_TYPE.TEXT)
        ' Drawn 2 pixels below the row top, in the highlight text color when selected.
        e.Graphics().DrawString(c.m_text, TreeView1.Font, textBrush, rc.Left, rc.Top + 2)

    End Sub
#End Region

    'In this procedure, we will only tweak the messages that will otherwise just show the 8x1 and 8x2 icons
    '(while loading child nodes).
    Private Sub TreeSC_CallBackProc(ByRef m As System.Windows.Forms.Message) Handles TreeSC.CallBackProc
        ' Every tree message comes here first, and any message not passed to CallDefWndProc never
        ' reaches the TreeView. A button-down on a node's arrow toggles it, and elsewhere on a
        ' node it selects it. In neither case, nor on empty space, is the click forwarded, so the
        ' native tree does no expanding or selecting of its own.
        If m.Msg = WM_LBUTTONDOWN Then 'the user is clicking, is (s)he clicking on a node + ?
            Dim pt As POINTAPI
            pt = New POINTAPI()
            pt.X = MousePosition.X
            pt.Y = MousePosition.Y

            ' MousePosition is in screen coordinates, but GetNodeAt and NodeBounds expect the
            ' tree's client coordinates, so the screen values set just above are overwritten.
            pt.X = TreeView1.PointToClient(MousePosition).X
            pt.Y = TreeView1.PointToClient(MousePosition).Y
            Dim p As Point = New Point(pt.X, pt.Y)

            Dim hitNode As LMTreeNode = TreeView1.GetNodeAt(p.X, p.Y)
            If (hitNode IsNot Nothing) Then 'if the click is over node...
                If (hitNode.NodeBounds(LMTreeNode.HIT_TYPE.TRIANGLE).Contains(p.X, p.Y)) Then
                    If (hitNode.IsExpanded) Then
                        hitNode.Collapse(True)
                    Else
                        ' Children are re-read from disk on each expand, inside
                        ' BeginUpdate/EndUpdate so the tree repaints once.
                        TreeView1.BeginUpdate()
                        hitNode.RefreshNode(Me)
                        hitNode.Expand()
                        TreeView1.EndUpdate()
                    End If
                    Return
                Else
                    ' Setting SelectedNode raises AfterSelect and therefore SelectionChanged.
                    TreeView1.SelectedNode = hitNode
                End If
            End If
        ElseIf m.Msg = WM_LBUTTONDBLCLK Then 'the user is double-clicking, is (s)he clicking on a node?

            Dim pt As POINTAPI
            pt = New POINTAPI()
            pt.X = MousePosition.X
            pt.Y = MousePosition.Y

            pt.X = TreeView1.PointToClient(MousePosition).X
            pt.Y = TreeView1.PointToClient(MousePosition).Y
            Dim p As Point = New Point(pt.X, pt.Y)

            ' A double-click anywhere on a node toggles it the same way the arrow does.
            Dim hitNode As LMTreeNode = CType(TreeView1.GetNodeAt(p.X, p.Y), LMTreeNode)
            If (hitNode IsNot Nothing) Then 'if the click is over node...
                If (hitNode.IsExpanded) Then
                    hitNode.Collapse(True)
                Else
                    TreeView1.BeginUpdate()
                    hitNode.RefreshNode(Me)
                    hitNode.Expand()
                    TreeView1.EndUpdate()
                End If
                Return
            End If
        ElseIf m.Msg = WM_ERASEBKGND OrElse m.Msg = WM_LBUTTONUP Then
            Return
        Else
            If m.Msg = WM_KEYUP Then 'User pressed a key
                ' 116 is the virtual-key code of F5. The current node is refreshed, and the key-up
                ' still goes on to the default procedure.
                If m.WParam = 116 Then 'User pressed F5
                    Me.RefreshCurrentNode()
                End If
            End If
            TreeSC.CallDefWndProc(m)

        End If
    End Sub

    'In here, we're going to set the focus to the tree during a mouseenter event
    Private Sub TreeView1_MouseEnter(sender As Object, e As System.EventArgs) Handles TreeView1.MouseEnter
        ' Button-down messages never reach the native tree, so focus is given here, which lets
        ' key-ups such as F5 arrive.
        Me.TreeView1.Focus()
    End Sub
#End Region

#Region " Sub Class "

    ''' <summary>
    ''' Attaches to an existing window handle and turns each incoming message into a CallBackProc
    ''' event instead of processing it. The handler decides, message by message, whether to call
    ''' CallDefWndProc.
    ''' </summary>
    Public Class SubClass
        Inherits NativeWindow
        Public Event CallBackProc(ByRef m As System.Windows.Forms.Message)

#Region " Constructor "

        Public Sub New(ByVal handle As IntPtr)
            Me.AssignHandle(handle)
        End Sub


#End Region

#Region " Overloads & Public "

        ' Override the WndProc
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            ' The base WndProc is not called here, so any message the handler does not forward is
            ' dropped.
            RaiseEvent CallBackProc(m)
        End Sub

        'Basically, we need to call the default wndproc to keep everything running
        Public Sub CallDefWndProc(ByRef m As System.Windows.Forms.Message)
            ' Runs the tree's normal processing for a message the handler keeps.
            MyBase.WndProc(m)
        End Sub

#End Region

    End Class

#End Region

    ''' <summary>
    ''' Selects the node for a path, building the tree down to it; virtual markers select their
    ''' root. Otherwise the path is split on "\". A drive element picks the matching drive under
    ''' Computer and reads its subfolders. Each later element is matched among the current parent's
    ''' children, and the match is refreshed, expanded and becomes the new parent. The deepest node
    ''' reached is selected, so a path whose lower part is not in the tree stops at its last match.
    ''' </summary>
    Private Sub PopulateAndSelectPath(path As String)

        Try
            If path = VD_DESKTOP Or
            path = VD_MY_COMPUTER Then
                For Each tn As LMTreeNode In Me.TreeView1.Nodes
                    If ComparePaths(tn.m_fullPath, path) Then

                        Me.TreeView1.SelectedNode = tn
                        Return
                    End If
                Next
            End If

            ' Example: "C:\Data\Web" gives "C:", "Data", "Web". "C:" takes drive node "C:\", then
            ' "Data" matches "C:\Data\", and "Web" matches "C:\Data\Web\", which is selected.
            Dim elements() As String = path.Split("\"c)

            Dim lastGoodParent As LMTreeNode = Nothing
            Dim goodPath As String = ""
            For Each element In elements
                If element = "" Then Continue For

                ' Test si c'est un disque (ex: "C:")
                If element.Contains(":") Then

                    For Each tn As LMTreeNode In Me.TreeView1.Nodes
                        If tn.m_fullPath = VD_MY_COMPUTER Then
                            If Not tn.IsExpanded Then
                                tn.RefreshNode(Me)
                                tn.Expand()
                            End If

                            For Each subtn As LMTreeNode In tn.Nodes
                                ' Prefix test on upper-cased text, so "c:" matches the drive node
                                ' "C:\".
                                If subtn.m_fullPath.ToUpper.StartsWith(element.ToUpper) Then
                                    subtn.RefreshNode(Me)
                                    lastGoodParent = subtn
                                    goodPath = subtn.m_fullPath
                                    Exit For
                                End If
                            Next

                            Exit For
                        End If
                    Next
                End If

                ' With no drive element first (e.g. a path starting "\\"), lastGoodParent is still
                ' Nothing, so this loop throws and the outer Try ends the search with nothing
                ' selected. The drive element itself is also tested here, as goodPath & "C:",
                ' which matches no child.
                For Each tn As LMTreeNode In lastGoodParent.Nodes

                    If ComparePaths(tn.m_fullPath, goodPath & element) Then
                        tn.RefreshNode(Me)
                        tn.Expand()
                        lastGoodParent = tn
                        goodPath = tn.m_fullPath
                    End If
                Next
            Next

            If Not lastGoodParent Is Nothing Then
                Me.TreeView1.SelectedNode = lastGoodParent
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Compares two paths without regard to case, first adding one trailing backslash to whichever
    ''' lacks it when the other has one, so "C:\Data" equals "c:\data\". Forward slashes and doubled
    ''' separators are not normalized.
    ''' </summary>
    Private Function ComparePaths(path1 As String, path2 As String) As Boolean
        path1 = path1.ToUpper
        path2 = path2.ToUpper
        If path1.EndsWith("\") And Not path2.EndsWith("\") Then
            path2 = path2 & "\"
        End If
        If path2.EndsWith("\") And Not path1.EndsWith("\") Then
            path1 = path1 & "\"
        End If
        Return path1 = path2
    End Function


#Region "New Functions"

    ''' <summary>
    ''' Selects newPath when it is a virtual marker or an existing folder. Otherwise it falls back
    ''' to a "Web Creator" folder under Documents, created when absent, and then to C:\. If none of
    ''' these applies, the selection is left unchanged.
    ''' </summary>
    Public Sub SetPath(newPath As String)
        If newPath = VD_DESKTOP Or
            newPath = VD_MY_COMPUTER Then
            PopulateAndSelectPath(newPath)
            Return
        End If
        'Root is C:\
        ' Try "My Documents/Web Creator"
        ' Else Try "C:\"

        'vérifie si le path est toujours valide 
        If System.IO.Directory.Exists(newPath) Then
            PopulateAndSelectPath(newPath)
            Return
        End If

        Dim FileName As String
        FileName = ""
        Try
            FileName = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Catch
        End Try
        If FileName <> "" AndAlso System.IO.Directory.Exists(FileName) Then
            Dim fileNameWebCreator As String = System.IO.Path.Combine(FileName, "Web Creator")
            If Not System.IO.Directory.Exists(fileNameWebCreator) Then
                ' Create it 
                System.IO.Directory.CreateDirectory(fileNameWebCreator)
            End If

            ' Select it
            PopulateAndSelectPath(fileNameWebCreator)
            Return
        End If

        If System.IO.Directory.Exists("C:\") Then
            PopulateAndSelectPath("C:\")
        End If

    End Sub

    ''' <summary>
    ''' Re-reads the selected node's subfolders and raises SelectionChanged again, with Nothing when
    ''' no node is selected, so listeners can reload their file lists. This runs on F5.
    ''' </summary>
    Public Sub RefreshCurrentNode()

        If Me.TreeView1.SelectedNode Is Nothing Then
            RaiseEvent SelectionChanged(Nothing)
            Return
        End If

        Dim node = CType(Me.TreeView1.SelectedNode, LMTreeNode)

        Me.Cursor = Cursors.WaitCursor
        Me.TreeView1.BeginUpdate()
        node.RefreshNode(Me)
        Me.TreeView1.EndUpdate()
        Me.Cursor = Cursors.Default

        RaiseEvent SelectionChanged(node.m_fullPath)
    End Sub
#End Region

End Class
