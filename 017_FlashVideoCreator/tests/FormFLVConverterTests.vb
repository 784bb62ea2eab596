Imports System.IO
Imports System.Threading
Imports FlashVideoCreator

' Videos made with ffmpeg's test sources for the tests, in a folder of their own.
Public Class VideoFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture instance gets its own temporary folder, named from a fresh Guid, and Dispose
    ''' deletes it with everything the tests wrote into it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "fvc-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Clip As String
    Public ReadOnly LongClip As String
    Public ReadOnly Flv As String

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' Makes a one-second 320x240 test pattern at 25 fps with a sine tone, encoded as mpeg4
        ' video and mp2 audio in an AVI.
        Clip = Make("clip.avi", "-f lavfi -i testsrc=size=320x240:rate=25 -f lavfi -i sine -t 1 -c:v mpeg4 -c:a mp2")
        ' Makes a thirty-second 1280x720 clip, long enough that the progress test can watch the
        ' bar between 0 and 100 while the conversion runs.
        LongClip = Make("long.avi", "-f lavfi -i testsrc=size=1280x720:rate=30 -f lavfi -i sine -t 30 -c:v mpeg4 -q:v 10 -c:a mp2")
        ' Built from Clip, so it must come after Clip has been made; it gives the tests a source
        ' that is already an FLV.
        Flv = Make("ready.flv", "-i " & Clip & " -c:v flv -c:a libmp3lame -ar 22050")
    End Sub

    Private Function Make(name As String, args As String) As String
        Dim target = Path.Combine(Folder, name)
        ' With -y, ffmpeg overwrites an existing file, and with -v error it prints only errors;
        ' the target path is the last argument.
        Tool("ffmpeg", "-v error -y " & args & " " & target)
        Return target
    End Function

    ''' <summary>
    ''' Runs a tool, reads all of its standard output before waiting for it to exit, and fails the
    ''' calling test on a non-zero exit code. Reading first keeps a full output pipe from blocking
    ''' the child while the test waits.
    ''' </summary>
    Public Shared Function Tool(name As String, args As String) As String
        Dim psi As New ProcessStartInfo(name, args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(psi)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
            Return output
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes the fixture folder recursively, including every .flv the tests converted into
        ' it.
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' xUnit builds one VideoFixture and shares it across every test in this class, so the ffmpeg clips
''' are made only once.
''' </summary>
Public Class FormFLVConverterTests
    Implements IClassFixture(Of VideoFixture)

    Private ReadOnly v As VideoFixture

    Public Sub New(fixture As VideoFixture)
        v = fixture
    End Sub

    ' The form as the program starts it: shown, then activated (no window manager raises
    ' Activated under a bare Xvfb).
    Private Class StartedForm
        Inherits FormFLVConverter

        Public ReadOnly Dialogs As New List(Of String)
        ''' <summary>
        ''' A Windows Forms timer ticks only while messages are pumped, for example during
        ''' WaitForResult's DoEvents calls.
        ''' </summary>
        Private WithEvents Watcher As New System.Windows.Forms.Timer With {.Interval = 50}

        Public Sub New()
            Show()
            OnActivated(EventArgs.Empty)
            Watcher.Start()
        End Sub

        ' Closes each message box the form raises and keeps its caption.
        Private Sub Watcher_Tick(sender As Object, e As EventArgs) Handles Watcher.Tick
            ' The open forms are copied into a list first, because closing a form changes
            ' Application.OpenForms during the loop.
            For Each f In Application.OpenForms.Cast(Of Form)().ToList()
                If f IsNot Me Then
                    Dialogs.Add(f.Text)
                    f.Close()
                End If
            Next
        End Sub

        Public Function Ctl(Of T As Control)(name As String) As T
            ' Find searches nested controls too; indexing the result with (0) throws when no
            ' control has that name.
            Return DirectCast(Controls.Find(name, True)(0), T)
        End Function

        Public ReadOnly Property PlayerMovie As String
            Get
                ' The movie the player is showing is read from the Text of Panel1's first child
                ' control.
                Return Ctl(Of Panel)("Panel1").Controls(0).Text
            End Get
        End Property

        ' Pumps the message loop until the conversion has been handed to the player.
        Public Function WaitForResult(Optional onTick As Action = Nothing) As Boolean
            ' The wait is capped at 60 seconds, so a stalled conversion returns False and fails
            ' the assertion instead of hanging the run.
            Dim limit = DateTime.Now.AddSeconds(60)
            While DateTime.Now < limit
                Application.DoEvents()
                If onTick IsNot Nothing Then onTick()
                ' Success means the form has cleared SourceFilename and the player's movie carries
                ' a ?file= query.
                If SourceFilename = "" AndAlso PlayerMovie.Contains("?file=") Then Return True
                Thread.Sleep(20)
            End While
            Return False
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            Watcher.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Private Shared Function Probe(file As String) As String
        ' The compact format with p=0 prints key=value pairs joined by |, such as
        ' codec_name=mp3|sample_rate=22050|bit_rate=..., which the assertions match as substrings.
        Return VideoFixture.Tool("ffprobe", "-v error -show_entries format=format_name:stream=codec_name,bit_rate,sample_rate -of compact=p=0 """ & file & """")
    End Function

    <Fact>
    Public Sub PickingASourceProposesAnFlvBesideIt()
        Using form As New StartedForm
            form.SourceFilename = v.Clip

            ' The proposed destination keeps the source's folder and name and swaps the extension:
            ' clip.avi becomes clip.flv.
            Assert.Equal(Path.Combine(v.Folder, "clip.flv"), form.DestinationFilename)
            Assert.True(form.Ctl(Of Button)("ConvertButton").Enabled)
            Assert.Empty(form.Dialogs)
            form.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Each row holds the ComboQuality index, then the expected video kbps, audio kbps and audio
    ''' sample rate. For example, index 1 expects flv1 at 400 kbps and mp3 at 112 kbps and 22050 Hz.
    ''' </summary>
    <Theory>
    <InlineData(0, 24, 24, 11025)>
    <InlineData(1, 400, 112, 22050)>
    <InlineData(2, 1304, 192, 44100)>
    Public Sub ConvertsAtTheChosenQualityAndPlaysTheResult(quality As Integer, videoKbps As Integer, audioKbps As Integer, rate As Integer)
        Dim dest = Path.Combine(v.Folder, "q" & quality & ".flv")
        Using form As New StartedForm
            form.SourceFilename = v.Clip
            form.DestinationFilename = dest
            form.Ctl(Of ComboBox)("ComboQuality").SelectedIndex = quality
            form.Ctl(Of Button)("ConvertButton").PerformClick()

            Assert.True(form.WaitForResult())
            ' The finished conversion raises no error and hands the file to the player.
            Assert.Empty(form.Dialogs)
            ' The player is given lmplayer.swf from the output folder, with the output file's bare
            ' name after ?file= and autostart=true.
            Assert.Equal(v.Folder & "\lmplayer.swf?file=q" & quality & ".flv&autostart=true", form.PlayerMovie)
            form.Close()
        End Using

        Dim info = Probe(dest)
        Assert.Contains("format_name=flv", info)
        ' Values are multiplied by 1000 because ffprobe reports bit rates in bits per second, so
        ' 400 kbps appears as bit_rate=400000.
        Assert.Contains("codec_name=flv1|bit_rate=" & videoKbps * 1000, info)
        Assert.Contains("codec_name=mp3|sample_rate=" & rate & "|bit_rate=" & audioKbps * 1000, info)
    End Sub

    <Fact>
    Public Sub TheTimerShowsTheProgressOfALongConversion()
        Using form As New StartedForm
            Dim bar = form.Ctl(Of ProgressBar)("ProgressBar1")
            Dim seen As New List(Of Integer)
            form.SourceFilename = v.LongClip
            form.DestinationFilename = Path.Combine(v.Folder, "long.flv")
            form.Ctl(Of Button)("ConvertButton").PerformClick()

            ' On every pump the bar's value is recorded. At least one reading strictly between 0
            ' and 100 shows that progress was displayed, and the bar is hidden once the conversion
            ' finishes.
            Assert.True(form.WaitForResult(Sub() seen.Add(bar.Value)))
            Assert.Contains(seen, Function(p) p > 0 AndAlso p < 100)
            Assert.False(bar.Visible)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AnFlvSourceIsPreviewedNotConverted()
        Using form As New StartedForm
            form.SourceFilename = v.Flv

            ' An FLV source does not enable Convert; it is put straight into the player.
            Assert.False(form.Ctl(Of Button)("ConvertButton").Enabled)
            Assert.Equal(v.Folder & "\lmplayer.swf?file=ready.flv&autostart=true", form.PlayerMovie)
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AMissingSourceShowsAnErrorAndTheFailedConversionUnlocksTheForm()
        Using form As New StartedForm
            form.SourceFilename = Path.Combine(v.Folder, "missing.avi")
            ' Pumping the message loop lets the watcher tick, which closes the error box raised
            ' for the missing source and records its caption.
            Application.DoEvents()
            Assert.Single(form.Dialogs)

            form.Ctl(Of Button)("ConvertButton").PerformClick()
            ' A second dialog is expected after the click. Afterwards the source panel and the
            ' Convert button must be enabled again, and no output file may exist.
            Assert.Equal(2, form.Dialogs.Count)
            Assert.True(form.Ctl(Of Panel)("PanelSource").Enabled)
            Assert.True(form.Ctl(Of Button)("ConvertButton").Enabled)
            Assert.False(File.Exists(Path.Combine(v.Folder, "missing.flv")))
            form.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TheLanguageComesFromFlashVideoIni()
        ' The test changes the shipped ini in the startup folder; its original text is saved first
        ' and written back in Finally.
        Dim ini = Path.Combine(Application.StartupPath, "FlashVideo.ini")
        Dim culture = Thread.CurrentThread.CurrentUICulture
        Dim shipped = File.ReadAllText(ini)
        Try
            ' The form's constructor is expected to read lang from the [FlashVideo] section and
            ' set the UI culture from it.
            File.WriteAllText(ini, "[FlashVideo]" & vbCrLf & "lang=fr-CA" & vbCrLf)
            Using New FormFLVConverter
                Assert.Equal("fr-CA", Thread.CurrentThread.CurrentUICulture.Name)
            End Using
            ' With the ini removed, the form is expected to fall back to en-CA.
            File.Delete(ini)
            Using New FormFLVConverter
                Assert.Equal("en-CA", Thread.CurrentThread.CurrentUICulture.Name)
            End Using
        Finally
            File.WriteAllText(ini, shipped)
            ' Both thread cultures are restored, so the culture this test forced does not leak
            ' into later tests on the same thread.
            Thread.CurrentThread.CurrentUICulture = culture
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub TheCommandLineSourceIsLoaded()
        ' Started as "FlashVideoCreator.exe <source> <destination>" from the program folder:
        ' an .flv source is put in the player, which copies lmplayer.swf beside it.
        Dim folder = Path.Combine(v.Folder, "cmdline")
        Directory.CreateDirectory(folder)
        Dim source = Path.Combine(folder, "ready.flv")
        File.Copy(v.Flv, source)
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FlashVideoCreator.exe")
        ' The program runs under mono with the quoted source and destination as its two arguments.
        Dim psi As New ProcessStartInfo("mono", """" & exe & """ """ & source & """ """ & Path.Combine(folder, "out.flv") & """") With {.UseShellExecute = False}
        ' MONO_IOMAP=all makes Mono map Windows-style paths, such as backslashes and case
        ' differences, onto the file system.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(psi)
            Try
                Dim limit = DateTime.Now.AddSeconds(30)
                ' The loop waits up to 30 seconds for lmplayer.swf to appear beside the source,
                ' and stops early if the program exits.
                While Not File.Exists(Path.Combine(folder, "lmplayer.swf")) AndAlso DateTime.Now < limit AndAlso Not p.HasExited
                    Thread.Sleep(100)
                End While
                Assert.True(File.Exists(Path.Combine(folder, "lmplayer.swf")))
            Finally
                ' The program stays open after loading the source, so it is killed in Finally,
                ' whether the assertion passed or not.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub
End Class
