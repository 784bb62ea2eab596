' Shared helpers for an editor that works through a CLMKernel: checking object names, mapping
' stored color names to localized labels, copying library files next to the current page, applying
' edit fonts to forms, logging, comparing files, fitting rectangles, and splitting and escaping
' strings. Several methods build on others here: LMInitControls sizes fonts with GetEditFontSize,
' ForceOnScreen relies on IsOnScreen, WriteInitLogMessage goes through WriteLogMessage, and
' OptimiseFileCompare decides which file to keep with CompareBinary. The only shared state is the
' ResMan resource manager; everything else comes from arguments, the kernel or the application
' context.
Imports System.Runtime.InteropServices
Imports System.IO
Imports LMHypKernelWrp11
Imports System.Drawing
Imports LMWebCreatorCommon
Imports System.Text

''' <summary>
''' Shared members need no instance. IsObjectNameValid, ChooseFont, ChooseFontNoColor,
''' CopyFileSrcToDest and OptimiseFileCompare need a VBHelpers object, and of these only
''' IsObjectNameValid reads instance state (jsKeywords).
''' </summary>
<CLSCompliant(False)> Public Class VBHelpers
    ''' <summary>
    ''' These values match the Win32 show-window commands for normal, maximized and minimized
    ''' windows.
    ''' </summary>
    Public Const SW_NORMAL As Integer = 1
    Public Const SW_MAXIMIZE As Integer = 3
    Public Const SW_MINIMIZE As Integer = 6
    Public Const G_NB_FIXED_COLORS As Integer = 10
    ''' <summary>
    ''' Shared, so one manager serves every caller; it reads localized text from the "strings"
    ''' resource embedded in the executing assembly.
    ''' </summary>
    Private Shared ResMan As Resources.ResourceManager = New Resources.ResourceManager("LanneTec.strings", Reflection.Assembly.GetExecutingAssembly)
    ''' <summary>
    ''' Names that IsObjectNameValid refuses. The comparison is exact, so each entry only matches
    ''' text with the same letter case.
    ''' </summary>
    Private jsKeywords As String() = {
        "abstract",
        "body",
        "boolean",
        "break",
        "byte",
        "case",
        "catch",
        "char",
        "class",
        "const",
        "continue",
        "default",
        "delete",
        "do",
        "double",
        "else",
        "extends",
        "false",
        "final",
        "finally",
        "float",
        "for",
        "function",
        "goto",
        "if",
        "implements",
        "import",
        "in",
        "instanceof",
        "Int",
        "interface",
        "long",
        "native",
        "new",
        "null",
        "package",
        "private",
        "protected",
        "public",
        "return",
        "screen",
        "short",
        "static",
        "super",
        "switch",
        "synchronized",
        "this",
        "throw",
        "throws",
        "transient",
        "true",
        "try",
        "typeof",
        "var",
        "void",
        "while",
        "with",
        "reset",
        "submit"}
    ''' <summary>
    ''' A name passes only if its first character is a letter or underscore, each later character is
    ''' a letter, digit or underscore, and it equals no entry of jsKeywords. UCase makes the letter
    ''' tests case-insensitive. Example: "_btn2" passes, "2btn" fails the first test, "my-btn" fails
    ''' in the loop at "-", and "class" fails the keyword check.
    ''' </summary>
    Public Function IsObjectNameValid(ByVal kern As CLMKernel, ByVal name As String) As Boolean
        If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZ_", UCase(Mid(name, 1, 1))) = 0 Then
            Return False
        End If
        If InStr(" ", name) <> 0 Then
            Return False
        End If

        Dim l As Integer = Len(name)
        Dim i As Integer
        For i = 2 To l
            If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZ01234567890_", UCase(Mid(name, i, 1))) = 0 Then
                Return False
            End If
        Next

        ' Test reserved JavaScript keywords
        For i = 0 To UBound(jsKeywords)
            If name = jsKeywords(i) Then
                Return False
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' logfontstr is handed on by reference to the form's method, and the form is disposed by Using
    ''' once the result is returned.
    ''' </summary>
    Public Function ChooseFont(ByVal kernel As CLMKernel, ByRef logfontstr As String) As Boolean
        Using FormChooseFont As New FormChooseFont(kernel)
            Return FormChooseFont.ChooseFontStr(logfontstr)
        End Using
    End Function

    ''' <summary>
    ''' Follows the same flow as ChooseFont, but through the form's no-color variant.
    ''' </summary>
    Public Function ChooseFontNoColor(ByVal kernel As CLMKernel, ByRef logfontstr As String) As Boolean
        Using FormChooseFont As New FormChooseFont(kernel)
            Return FormChooseFont.ChooseFontNoColorStr(logfontstr)
        End Using
    End Function

    ''' <summary>
    ''' Stored names can carry extra data after ":" or ";". Any "ARGB:" value maps to one generic
    ''' label; otherwise the name is cut at the first ":" and then at the first ";". Example:
    ''' "GlobalColor1:..." becomes "GlobalColor1" and returns the RES_GLOBAL_COLOR_1 text. An
    ''' unknown name comes back as the shortened name.
    ''' </summary>
    Public Shared Function ConvertColorName(ByVal name As String) As String
        If name.StartsWith("ARGB:") Then
            Return ResMan.GetString("RES_DEFINED_COLOR")
        End If
        Dim i As Integer = InStr(name, ":")
        If i > 0 Then
            name = Mid(name, 1, i - 1)
        End If
        i = InStr(name, ";")
        If i > 0 Then
            name = Mid(name, 1, i - 1)
        End If
        If name = "GlobalColor1" Then
            Return ResMan.GetString("RES_GLOBAL_COLOR_1")
        ElseIf name = "GlobalColor2" Then
            Return ResMan.GetString("RES_GLOBAL_COLOR_2")
        ElseIf name = "GlobalRollover" Then
            Return ResMan.GetString("RES_GLOBAL_ROLLOVER")
        ElseIf name = "GlobalSelect" Then
            Return ResMan.GetString("RES_GLOBAL_SELECT")
        ElseIf name = "Color5" Then
            Return ResMan.GetString("RES_COLOR_5")
        ElseIf name = "Color6" Then
            Return ResMan.GetString("RES_COLOR_6")
        ElseIf name = "Color7" Then
            Return ResMan.GetString("RES_COLOR_7")
        ElseIf name = "Color8" Then
            Return ResMan.GetString("RES_COLOR_8")
        ElseIf name = "Color9" Then
            Return ResMan.GetString("RES_COLOR_9")
        ElseIf name = "Color10" Then
            Return ResMan.GetString("RES_COLOR_10")
        End If
        Return name
    End Function

    ''' <summary>
    ''' Copies a library file into the current page's folder, or into a subfolder of it, and returns
    ''' the full destination path in filenamedest. If the source is missing, the user is first asked
    ''' to locate it.
    ''' </summary>
    Public Function CopyFileSrcToDest(ByVal formparent As Windows.Forms.Form, ByVal kernel As CLMKernel,
                                      ByVal subpath As String, ByVal filenamesrc As String,
                                      ByRef filenamedest As String) As Boolean
        Dim finfoSrc As New FileInfo(filenamesrc)
        ' The dialog opens in the missing file's folder with its name preselected. Cancelling ends
        ' the method with False and leaves filenamedest unchanged.
        If File.Exists(filenamesrc) = False Then
            Dim FileDialog As New Windows.Forms.OpenFileDialog
            FileDialog.Title = ResMan.GetString("RES_FILE_NOT_FOUND_IN_LIB")
            FileDialog.InitialDirectory = finfoSrc.Directory.FullName
            FileDialog.RestoreDirectory = False
            FileDialog.FileName = filenamesrc
            FileDialog.AddExtension = True
            FileDialog.CheckFileExists = True
            FileDialog.CheckPathExists = True
            ' The filter shows only the source's extension; for ".png" it reads "(*.PNG)|*.png".
            FileDialog.Filter = "(*" & finfoSrc.Extension.ToUpper & ")|*" & finfoSrc.Extension
            FileDialog.FilterIndex = 0
            FileDialog.Multiselect = False
            FileDialog.ShowReadOnly = False
            FileDialog.ValidateNames = True
            If (FileDialog.ShowDialog(formparent)) = Windows.Forms.DialogResult.Cancel Then
                Return False
            End If
            filenamesrc = FileDialog.FileName
        End If
        ' The destination folder comes from the kernel's current page file name, not from the
        ' source location.
        Dim pagefilename As String = kernel.GetCurrentPageFilename
        Dim fi As New FileInfo(pagefilename)
        Dim dirname As String = fi.Directory.FullName & "\"
        If subpath <> "" Then
            filenamedest = dirname & subpath & "\"
        Else
            filenamedest = dirname
        End If
        Try
            Directory.CreateDirectory(filenamedest)
            ' finfoSrc was built from the path given by the caller. The copy therefore keeps the
            ' original file name, even when the user picked a file with a different name in the
            ' dialog.
            filenamedest = filenamedest & finfoSrc.Name
            FileCopy(filenamesrc, filenamedest)
        Catch e As Exception
            If Not File.Exists(filenamedest) Then Return False
        End Try
        ' False is returned if creating the folder or copying threw and no copy is in place, as
        ' when CreateDirectory throws and filenamedest holds only the folder path.
        Return True
    End Function

    ''' <summary>
    ''' Walks a control tree and applies the kernel's edit font to every PropertyGrid and TextBox.
    ''' Each 22x22 Button gets a ButExtender.
    ''' </summary>
    Public Shared Sub LMInitControls(ByVal controls As Windows.Forms.Control.ControlCollection)
        Dim fontName As String
        Dim refFontName As String
        Dim refFontSize As Integer
        Dim classname As String

        ' The three font settings are read once before the walk and reused for every control.
        fontName = CType(Context.AppCtx.BidonKernel, ILMKernel).GetEditFont
        refFontName = CType(Context.AppCtx.BidonKernel, ILMKernel).GetEditFontRef
        refFontSize = CType(Context.AppCtx.BidonKernel, ILMKernel).GetEditFontSizeRef

        For Each control As Windows.Forms.Control In controls
            classname = control.GetType.FullName
            ' Matching uses the exact full type name, so controls of classes derived from these
            ' types are left as they are.
            If classname = "System.Windows.Forms.PropertyGrid" Then
                control.Font = _
                    New System.Drawing.Font( _
                        fontName, _
                        GetEditFontSize( _
                            refFontName, fontName, refFontSize _
                        ), _
                    FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            ElseIf classname = "System.Windows.Forms.TextBox" Then
                control.Font = _
                    New System.Drawing.Font( _
                        fontName, _
                        GetEditFontSize( _
                            refFontName, fontName, refFontSize _
                        ), _
                    FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            ElseIf (classname = "System.Windows.Forms.Button") Then
                ' The ButExtender is built around the button, and no reference to it is kept here.
                If control.Width = 22 And control.Height = 22 Then
                    Dim butExt As New LMWebCreatorCommon.ButExtender(CType(control, Windows.Forms.Button))
                End If
            End If
            ' The recursion reaches controls nested inside panels, group boxes and other
            ' containers.
            LMInitControls(control.Controls)
        Next
    End Sub

    ''' <summary>
    ''' StartPosition is only applied when a form is shown, so this must run before the form is
    ''' displayed to take effect.
    ''' </summary>
    Public Shared Sub ForceOnScreen(ByVal form As Windows.Forms.Form)
        If (Not (IsOnScreen(form))) Then
            form.WindowState = Windows.Forms.FormWindowState.Normal
            form.StartPosition = Windows.Forms.FormStartPosition.CenterParent
        End If
    End Sub

    ''' <summary>
    ''' The form's whole rectangle must fit inside a single screen's working area. A form that
    ''' straddles two monitors, or overlaps a taskbar, returns False.
    ''' </summary>
    Public Shared Function IsOnScreen(ByVal form As Windows.Forms.Form) As Boolean
        Dim screens() As Windows.Forms.Screen = Windows.Forms.Screen.AllScreens()
        For Each screen As Windows.Forms.Screen In screens
            Dim formRectangle As New Rectangle(form.Left, form.Top, form.Width, form.Height)

            If screen.WorkingArea.Contains(formRectangle) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Does the same button pass as LMInitControls, but changes no fonts.
    ''' </summary>
    Public Shared Sub LMInitControlsButton(ByVal controls As Windows.Forms.Control.ControlCollection)
        Dim classname As String

        For Each control As Windows.Forms.Control In controls
            classname = control.GetType.FullName
            If classname = "System.Windows.Forms.Button" Then
                If control.Width = 22 And control.Height = 22 Then
                    Dim butExt As New LMWebCreatorCommon.ButExtender(CType(control, Windows.Forms.Button))
                End If
            End If
            LMInitControlsButton(control.Controls)
        Next
    End Sub

    ''' <summary>
    ''' Finds a size for EditFont that gives a TextBox no taller than a TextBox using RefFont at
    ''' RefFontSize. Sizes are tried from 20 downward in steps of 0.75: 20, 19.25, 18.5 and so on.
    ''' The result is the first size that fits.
    ''' </summary>
    Public Shared Function GetEditFontSize(ByVal RefFont As String, _
                                    ByVal EditFont As String, _
                                    ByVal RefFontSize As Single) As Single
        Dim tbref As New Windows.Forms.TextBox
        Dim tbtest As New Windows.Forms.TextBox
        Dim fRef As New Font(RefFont, RefFontSize)
        Dim fTest As Font = Nothing
        tbref.Font = fRef
        Dim i As Single = 20
        While i >= 1
            Dim fNew As New Font(EditFont, i)
            tbtest.Font = fNew
            ' Each previous test font is disposed when it is replaced, so only the last one
            ' remains to be disposed at the end.
            If fTest IsNot Nothing Then fTest.Dispose()
            fTest = fNew
            If tbtest.Height <= tbref.Height Then
                Exit While
            End If
            i = i - 0.75F
        End While
        ' If no size fits, the loop stops after 1.25, when i reaches 0.5, and about 0.5 is
        ' returned.
        GetEditFontSize = i + 0.0000001F
        tbtest.Dispose()
        tbref.Dispose()
        fRef.Dispose()
        If fTest IsNot Nothing Then fTest.Dispose()
    End Function

    Public Shared Sub WriteInitLogMessage(ByVal msg As String, Optional ByVal reset As Boolean = False)
        WriteLogMessage("WC8INIT.LOG", msg, reset)
    End Sub

    Public Shared Sub WriteLogMessage(ByVal logFileName As String, ByVal msg As String, Optional ByVal reset As Boolean = False)
        ' Any error is skipped silently, whether it comes from creating the folder, opening the
        ' file or writing to it, so logging never raises to the caller.
        On Error Resume Next
        ' Make sure directory originally exists
        Dim finfoExe As New FileInfo(Windows.Forms.Application.ExecutablePath)
        ' Logs live under the roaming application data folder in DALSATIX\<exe file name>\, so each
        ' executable gets its own folder.
        Dim dirname As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DALSATIX\" & finfoExe.Name & "\"
        If Not (Directory.Exists(dirname)) Then
            Directory.CreateDirectory(dirname)
        End If
        dirname += logFileName
        ' With reset the file is opened in Output mode and truncated; otherwise each message is
        ' appended.
        Dim mode As OpenMode = OpenMode.Append
        If reset = True Then
            mode = OpenMode.Output
        End If
        ' FreeFile supplies an unused file number. LockWrite lets other processes read the log but
        ' not write to it while it is open.
        Dim i As Integer = FreeFile()
        FileOpen(i, dirname, mode, OpenAccess.Write, OpenShare.LockWrite)
        Print(i, Format(Now, "yyyy-MM-dd HH:mm:ss") & " --- " & msg & vbCrLf)
        FileClose(i)
    End Sub

    ''' <summary>
    ''' Builds a multi-line text report of the kernel's current page: file name, title, web name,
    ''' handle in hexadecimal, and every object name.
    ''' </summary>
    Public Shared Function GetKernelDump(ByVal kern As CLMKernel) As String

        Dim dump As String = vbCrLf & "********** KERNEL DUMP STARTED **********" & vbCrLf
        dump = dump & "Filename=      " & kern.GetCurrentPageFilename() & vbCrLf
        dump = dump & "Title=         " & kern.GetCurrentTitlePage() & vbCrLf
        Dim s As String
        ' The web name and the handle are returned through ByRef arguments.
        kern.GetCurrentHTMLName(s)
        dump = dump & "Web filename=  " & s & vbCrLf
        Dim l As Integer
        kern.GetObjectWrapped(l)
        dump = dump & "Kernel Handle= " & Format(l, "X") & vbCrLf
        dump = dump + "Object Dump" & vbCrLf
        Dim obj As CLMObject = Nothing
        kern.GetObjectFromName(kern.GetPageObjectName, obj)
        ' A missing page object adds a marker line, and the object list is still dumped after it.
        If obj Is Nothing Then
            dump = dump & "    => !!!PAGE OBJECT IS NULL!!!" & vbCrLf
        End If
        Dim k As Object = Nothing
        kern.GetListObjectName(k)
        Dim i As Integer
        ' Each object name is numbered with its position and the total count, for example "    =>
        ' Button1 (1 / 3)".
        For i = 0 To CType(k, String()).GetUpperBound(0)
            dump = dump & "    => " & CType(k, String())(i) & " (" & CStr(i + 1) & " / " & CStr(CType(k, String()).GetLength(0)) & ")" & vbCrLf
        Next
        dump = dump & "********** KERNEL DUMP ENDED **********"
        Return dump
    End Function

    ''' <summary>
    ''' Writes each byte as two uppercase hex digits; {10, 255} becomes "0AFF".
    ''' </summary>
    Private Function ByteToString(ByVal Value As Byte()) As String

        Dim stringReturn As String
        Dim sw As StringWriter = New StringWriter()
        Try
            For i As Integer = 0 To Value.Length - 1
                stringReturn = Hex(Value(i))
                If stringReturn.Length = 1 Then
                    stringReturn = "0" & stringReturn
                End If
                sw.Write(stringReturn)
            Next
        Catch ex As Exception
        End Try
        Return sw.ToString()

    End Function

    ''' <summary>
    ''' Reverses ByteToString by reading two characters per byte. Example: "0AFF" gives 0*16+10 = 10
    ''' and 15*16+15 = 255.
    ''' </summary>
    Private Function StringToByte(ByVal Value As String) As Byte()

        Dim val1, val2 As Integer
        Dim byteCount As Integer = CType(Value.Length / 2, Integer)
        Dim sr As StringReader = New StringReader(Value)
        Dim arrReturn(byteCount - 1) As Byte
        Dim i As Integer = 0
        Dim j As Integer = 0
        Try
            For i = 0 To byteCount - 1
                val1 = sr.Read()
                ' Character codes above 60 are treated as letters, so "A" (65) becomes 10. Lower
                ' codes are digits, so "0" (48) becomes 0. This expects the uppercase digits that
                ' ByteToString writes.
                If val1 > 60 Then
                    val1 = val1 - 55
                Else
                    val1 = val1 - 48
                End If
                val2 = sr.Read()
                If val2 > 60 Then
                    val2 = val2 - 55
                Else
                    val2 = val2 - 48
                End If
                Dim b As Byte = (val1 * 16 + val2)
                arrReturn(j) = b
                j = j + 1
            Next
        Catch ex As Exception
        End Try
        Return arrReturn

    End Function

    ''' <summary>
    ''' Files of different length are never opened. Otherwise both streams are read byte by byte,
    ''' and the first mismatch jumps to Finished with False.
    ''' </summary>
    Public Shared Function CompareBinary(ByVal file1 As String, ByVal file2 As String) As Boolean
        Dim b As Boolean = False
        With My.Computer.FileSystem
            If .GetFileInfo(file1).Length = .GetFileInfo(file2).Length Then
                Using fs1 As New FileStream(file1, FileMode.Open)
                    Using fs2 As New FileStream(file2, FileMode.Open)
                        Dim byte1 As Integer = fs1.ReadByte
                        Dim byte2 As Integer = fs2.ReadByte
                        Do While byte1 >= 0 And byte2 >= 0
                            If byte1 <> byte2 Then
                                b = False
                                GoTo Finished
                            End If
                            b = True
                            byte1 = fs1.ReadByte
                            byte2 = fs2.ReadByte
                        Loop
                    End Using
                End Using
            End If
Finished:
        End With
        Return b
    End Function

    ''' <summary>
    ''' Computes a rectangle with the source's aspect ratio that fits inside the destination and is
    ''' centred on the axis with spare room. Results are written to x, y, w and h.
    ''' </summary>
    Public Shared Sub GetBestFitRect(ByVal nSrcWidth As Integer, _
                           ByVal nSrcHeight As Integer, _
                           ByVal nDestWidth As Integer, _
                           ByVal nDestHeight As Integer, _
                           ByRef x As Integer, _
                           ByRef y As Integer, _
                           ByRef w As Integer, _
                           ByRef h As Integer)

        ' With any zero dimension the method returns early and leaves the caller's x, y, w and h
        ' unchanged.
        If nSrcWidth = 0 Or _
            nSrcHeight = 0 Or _
            nDestWidth = 0 Or _
            nDestHeight = 0 Then
            Exit Sub
        End If
        x = 0
        y = 0
        w = nDestWidth
        h = nDestHeight

        ' With equal scale ratios the whole destination is used.
        If CType(nDestWidth, Double) / CType(nSrcWidth, Double) = CType(nDestHeight, Double) / CType(nSrcHeight, Double) Then
            Exit Sub
        End If
        ' When the width ratio is larger, height limits the fit. Example: source 300x220 in
        ' destination 201x100 gives w = 100*300/220 + 0.5, about 136.9, stored as 137, and x =
        ' (201-137)/2 = 32.
        If CType(nDestWidth, Double) / CType(nSrcWidth, Double) > CType(nDestHeight, Double) / CType(nSrcHeight, Double) Then
            w = ((nDestHeight * nSrcWidth) / nSrcHeight) + 0.5
            x = (nDestWidth - w) / 2
            Exit Sub
        End If
        ' When the width ratio is smaller, width limits the fit. Example: source 300x200 in
        ' destination 110x100 gives h = 110*200/300 + 0.5, about 73.8, stored as 74, and y =
        ' (100-74)/2 = 13.
        h = ((nDestWidth * nSrcHeight) / nSrcWidth) + 0.5
        y = (nDestHeight - h) / 2

    End Sub

    ''' <summary>
    ''' fileouttmp holds freshly generated output. If identical content already exists, that
    ''' existing file is reused; otherwise fileout is replaced. The web-relative path of whichever
    ''' file is kept is returned.
    ''' </summary>
    Public Function OptimiseFileCompare(ByVal kernel As CLMKernel, ByVal fileout As String,
                                        ByVal fileouttmp As String) As String
        Dim currenthtmlname As String = ""
        Dim pageNameSav As String
        Dim fi As FileInfo
        Dim pageName As String
        ' Paths built with "\" are compared with the folder listing below, which uses the
        ' platform's separator.
        fileout = fileout.Replace("\", Path.DirectorySeparatorChar)
        fileouttmp = fileouttmp.Replace("\", Path.DirectorySeparatorChar)

        kernel.GetCurrentHTMLName(currenthtmlname)
        fi = New FileInfo(currenthtmlname)
        pageNameSav = fi.Name
        ' The page name is the current HTML file name without its extension; "index.html" gives
        ' "index".
        pageName = pageNameSav.Substring(0, pageNameSav.Length - fi.Extension.Length)

        Dim file_tocompare As New FileInfo(fileout)
        ' Candidate files are the page's other outputs in fileout's folder, matching "<page>_*.*".
        Dim list() As String = Directory.GetFiles(file_tocompare.DirectoryName, pageName & "_*.*")
        Dim found As Boolean = False
        For Each el As String In list
            If el <> fileout AndAlso el <> fileouttmp Then
                If CompareBinary(fileouttmp, el) Then
                    ' An identical older file wins: both new files are deleted and the returned
                    ' path points to the older file.
                    System.IO.File.Delete(fileout)
                    System.IO.File.Delete(fileouttmp)
                    fileout = el
                    found = True
                    Exit For
                End If
            End If
        Next

        ' With no match among the other files, fileout is kept if it has the same content as
        ' fileouttmp. Otherwise fileouttmp takes its place.
        If found = False Then
            If File.Exists(fileout) Then
                If CompareBinary(fileouttmp, fileout) Then
                    File.Delete(fileouttmp)
                Else
                    System.IO.File.Delete(fileout)
                    Rename(fileouttmp, fileout)
                End If
            Else
                Rename(fileouttmp, fileout)
            End If
        End If
        ' The kernel converts the chosen path into a path relative to the web output.
        Return kernel.FileToRelatifPathWeb(fileout)
    End Function

    ''' <summary>
    ''' Splits on separator, except inside double quotes. Quotes stay in the pieces and each piece
    ''' is trimmed. Example: splitting a, "b,c" , on "," gives a and "b,c"; the empty text after the
    ''' last comma is dropped.
    ''' </summary>
    Public Shared Function LMSplitString(ByVal buff As String, ByVal separator As String) As String()
        Dim al As New ArrayList
        Dim curstr As String = ""
        Dim inDQuotes As Boolean = False

        For Each ch As Char In buff.ToCharArray
            If ch = """" Then
                inDQuotes = Not (inDQuotes)
                curstr = curstr + ch
            ElseIf ch = separator And inDQuotes = False Then
                al.Add(curstr.Trim)
                curstr = ""
            Else
                curstr = curstr + ch
            End If
        Next

        ' Empty pieces between two separators are kept, but an empty final piece is not.
        If (curstr.Length > 0) Then
            al.Add(curstr.Trim)
        End If
        ' OfType turns the untyped ArrayList into a String array.
        Dim listFiltered = CType(al, IEnumerable).OfType(Of String)()
        Return listFiltered.ToArray
    End Function

    ''' <summary>
    ''' Replaces apostrophes with &amp;rsquo; and double quotes with &amp;quot;. The result then
    ''' holds neither quote character and can sit inside a quoted HTML attribute or script string.
    ''' </summary>
    Public Shared Function Quotify(ByVal str As String) As String
        str = str.Replace("'", "&rsquo;")
        str = str.Replace("""", "&quot;")
        Return str
    End Function

    ''' <summary>
    ''' Returns True for text with a scheme separator "://" anywhere, or for text starting with "//"
    ''' (a scheme-relative reference). Relative page names such as "page.html" return False, and so
    ''' do blank or null values.
    ''' </summary>
    Public Shared Function IsExternalLink(ByVal text As String) As Boolean
        If String.IsNullOrWhiteSpace(text) Then
            Return False
        End If

        ' is it a link to external page ?
        If text.Contains("://") OrElse Mid(text, 1, 2) = "//" Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
