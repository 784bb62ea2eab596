' Provides a dialog that converts a video file to FLV with Project1.VideoConverter and previews
' the result in an embedded Flash player. Source and destination paths come from the command line,
' the public p_source and p_dest fields, or file dialogs. Setting SourceFilename resets the player
' and the converter, proposes a destination and reads the source length. ConvertButton_Click
' applies the quality settings and starts the conversion, and Timer1 then polls the converter to
' drive the progress bar and load the finished file. Each preview copies lmplayer.swf next to the
' movie, and that copy is deleted on the next reset or on close.
Imports System.IO

Public Class FormFLVConverter

    ' PROPERTIES
    Private m_lang As String = "en-CA"
    ''' <summary>
    ''' Built in the constructor from m_lang and applied to the thread's culture and UI culture.
    ''' </summary>
    Private m_cultureInfo As System.Globalization.CultureInfo = Nothing
    ''' <summary>
    ''' Recreated by ResetVideoConverter on first activation and on every source assignment.
    ''' </summary>
    Private enc As Project1.VideoConverter
    ''' <summary>
    ''' The lmplayer.swf copy that SetFilenameInPlayer made, or Nothing when there is nothing to
    ''' delete.
    ''' </summary>
    Private fi_ToRemove As FileInfo = Nothing
    ''' <summary>
    ''' Source length from GetVideoTimeLength, used as the progress divisor; zero turns off the
    ''' progress and completion logic in Timer1_Tick.
    ''' </summary>
    Private len As Long = 0
    ''' <summary>
    ''' The first ResetPlayer disposes this initial instance and docks a new one in Panel1.
    ''' </summary>
    Private player As AxShockwaveFlashObjects.AxShockwaveFlash = New AxShockwaveFlashObjects.AxShockwaveFlash
    ''' <summary>
    ''' Makes OnActivated's setup run only once, although activation repeats whenever the form
    ''' regains focus.
    ''' </summary>
    Private m_blnInitDone As Boolean = False

    ''' <summary>
    ''' The field is cleared even when Delete throws, so each copy gets only one deletion attempt.
    ''' </summary>
    Private Sub RemoveMovieFile()
        ' remove the swf file
        If fi_ToRemove Is Nothing Then
            Exit Sub
        End If

        Try
            fi_ToRemove.Delete()
        Catch ex As Exception

        End Try
        fi_ToRemove = Nothing
    End Sub

    Private Sub FormFLVConverter_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        player.Dispose()
        RemoveMovieFile()
    End Sub

    ''' <summary>
    ''' VideoBitrate 1304 matches quality index 2, which OnActivated selects by default.
    ''' </summary>
    Private Sub ResetVideoConverter()
        ' START
        enc = New Project1.VideoConverter
        enc.VideoBitrate = 1304
        enc.VideoSampleRate = 30
        enc.DoResizing = 0

    End Sub

    ''' <summary>
    ''' For example, "C:\v\clip.avi" proposes "C:\v\clip.flv" as the destination and enables
    ''' conversion.
    ''' </summary>
    Public Property SourceFilename() As String
        Get
            Return TextBox1.Text
        End Get
        Set(ByVal value As String)
            TextBox1.Text = value ' update the textbox
            ' An empty value, which Timer1_Tick assigns after a conversion, leaves the destination
            ' text as it is.
            If value.Length > 0 Then
                Dim x As String

                x = Path.ChangeExtension(TextBox1.Text, Nothing)
                TextBox3.Text = x + ".flv"
            End If

            ResetPlayer()
            ' update the converter
            ResetVideoConverter()

            ' UPDATE CONTROLS
            ProgressBar1.Value = 0

            ' check if we need to convert
            If value.ToLower.Contains(".flv") Then
                ConvertButton.Enabled = False
                PanelDest.Enabled = False

                SetFilenameInPlayer(TextBox1.Text)
            ElseIf value.ToLower.Contains(".mpg") Or value.ToLower.Contains(".mpeg") Or value.ToLower.Contains(".avi") Or value.ToLower.Contains(".mov") Or value.ToLower.Contains(".wmv") Or value.ToLower.Contains(".qt") Then
                ConvertButton.Enabled = True
                PanelDest.Enabled = True
            End If

            ' get the length of the source video
            Try
                ' An empty source gives len = 0. If the length call fails, its message is shown
                ' and len keeps its old value.
                len = If(value.Length > 0, enc.GetVideoTimeLength(value), 0)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Set
    End Property

    Public Property DestinationFilename() As String
        Get
            Return TextBox3.Text
        End Get
        Set(ByVal value As String)
            TextBox3.Text = value ' update the textbox
            ' This only enables the button and never disables it.
            If TextBox3.Text <> "" And TextBox1.Text <> "" Then
                ConvertButton.Enabled = True
            End If

            ProgressBar1.Value = 0

        End Set
    End Property


    ''' <summary>
    ''' The source is assigned before the destination, so an explicit p_dest replaces the
    ''' destination proposed from p_source.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        If m_blnInitDone = True Then
            Exit Sub
        End If

        ResetPlayer()
        ' update the converter
        ResetVideoConverter()

        ProgressBar1.Minimum = 0
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 100

        ComboQuality.SelectedIndex = 2

        Timer1.Start()

        If p_source <> "" Then
            SourceFilename = p_source
        End If
        If p_dest <> "" Then
            DestinationFilename = p_dest
        End If

        m_blnInitDone = True
    End Sub

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        OpenFileDialog1.FileName = SourceFilename
        OpenFileDialog1.Filter = "Video|*.mpg;*.mpeg;*.mov;*.qt;*.avi;*.wmv|MPEG|*.mpg;*.mpeg|QuickTime|*.mov;*.qt|AVI|*.avi|Windows Movie|*.wmv|(*.*)|*.*"

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' assign the filename
        SourceFilename = OpenFileDialog1.FileName
    End Sub


    Private Sub ConvertButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertButton.Click
        ' bail if there is no selected source or if the source is already FLV
        If SourceFilename.Contains(".flv") Then Exit Sub
        If SourceFilename.Length <= 0 Then Exit Sub

        ' wait until done
        While enc.IsBusy
            System.Threading.Thread.Sleep(1000)
        End While

        ' update video bitrate based on settings
        Select Case ComboQuality.SelectedIndex
            Case 0
                enc.VideoBitrate = 24
                enc.AudioBitrate = 24
                enc.AudioSampleRate = 11025
            Case 1
                enc.VideoBitrate = 400
                enc.AudioBitrate = 112
                enc.AudioSampleRate = 22050
            Case 2
                enc.VideoBitrate = 1304
                enc.AudioBitrate = 192
                enc.AudioSampleRate = 44100
        End Select

        ' The probe creates and deletes the destination, so an existing file at that path is
        ' removed. Access denial aborts, while other errors are shown and conversion continues.
        Try
            ' test destination file for errors
            Dim test As FileStream = File.Create(DestinationFilename)
            test.Close()
            File.Delete(DestinationFilename)
        Catch ex As UnauthorizedAccessException
            MsgBox(ex.Message) : Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' VIDEO FILE HAS BEEN CHOSEN - CONVERT IT
        PanelSource.Enabled = False
        PanelDest.Enabled = False
        PanelQuality1.Enabled = False
        PanelQuality2.Enabled = False
        ConvertButton.Enabled = False

        ProgressBar1.Visible = True

        ' convert the file
        Dim i As Integer = 0
        While True
            Try
                enc.ConvertFile(SourceFilename, DestinationFilename)
                Exit While
            Catch ex As Exception
                i = i + 1
                If i > 5 Then
                    MsgBox(ex.Message)
                    PanelSource.Enabled = True
                    PanelDest.Enabled = True
                    PanelQuality1.Enabled = True
                    PanelQuality2.Enabled = True
                    ConvertButton.Enabled = True
                    ProgressBar1.Value = 0
                    Exit While
                Else
                    System.Threading.Thread.Sleep(100)
                End If
            End Try
        End While

    End Sub

    ''' <summary>
    ''' With a conversion time of 30 and len of 120, pct is 25. Values above 100 are clamped.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim pct As Integer

        ' update the UI
        ' UPDATE PROGRESS BAR
        If len > 0 Then
            If enc.IsBusy() Then
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                pct = CInt((enc.GetConversionTime / len) * 100)

                If pct > 100 Then pct = 100
                ProgressBar1.Value = pct

            ElseIf Not enc.IsBusy And enc.GetConversionTime > 0 Then
                Me.Cursor = System.Windows.Forms.Cursors.Arrow
                ' STOP THE PROCESS - CLEAR THE BUSY FLAG
                enc.StopConversion()

                ' Clearing the source recreates enc and sets len to 0, so this branch cannot fire
                ' again for the same run.
                SourceFilename = ""

                SetFilenameInPlayer(DestinationFilename)

                ProgressBar1.Visible = False
            End If
        End If

        ' ConvertButton is never re-enabled here; only the setters and the failed-retry path
        ' enable it.
        If enc.IsBusy Then
            PanelSource.Enabled = False
            PanelDest.Enabled = False
            PanelQuality1.Enabled = False
            PanelQuality2.Enabled = False
            ConvertButton.Enabled = False
        Else
            PanelSource.Enabled = True
            PanelDest.Enabled = True
            PanelQuality1.Enabled = True
            PanelQuality2.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Each call disposes the old player and deletes the tracked swf copy before the new player
    ''' loads lmplayer.swf from the executable's folder.
    ''' </summary>
    Private Sub ResetPlayer()
        player.Dispose()
        RemoveMovieFile()

        player = New AxShockwaveFlashObjects.AxShockwaveFlash

        Panel1.Controls.Clear()
        player.Dock = DockStyle.Fill
        Panel1.Controls.Add(player)
        Panel1.Show()

        Dim fileinfo As New FileInfo(System.Windows.Forms.Application.ExecutablePath)

        player.EndInit()

        Try
            player.LoadMovie(0, fileinfo.Directory.FullName + "\lmplayer.swf")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The swf is copied into the movie's folder, and LoadMovie receives the movie's bare file name
    ''' with autostart=true.
    ''' </summary>
    Private Sub SetFilenameInPlayer(ByVal filename As String)
        ' does a complex trick to load the player

        ResetPlayer()

        Try
            ' An empty or missing file leaves the bare player loaded by ResetPlayer. Exceptions
            ' from these checks are ignored and the method continues.
            If filename = "" Then Exit Sub
            If Not File.Exists(filename) Then Exit Sub
        Catch
        End Try

        ' COPY THE SWF FILES
        Dim fileinfo As New FileInfo(System.Windows.Forms.Application.ExecutablePath)
        Dim exe_path As String

        Dim fi As New FileInfo(filename)
        Dim act_path As String
        Dim copied As Boolean = False

        exe_path = fileinfo.Directory.FullName + "\lmplayer.swf"
        act_path = fi.Directory.FullName + "\lmplayer.swf"

        Try
            ' File.Copy does not overwrite, so a copy that already exists makes it throw. copied
            ' then stays False, and the existing file is not tracked for deletion.
            File.Copy(exe_path, act_path)
            copied = True
        Catch
        End Try

        Try
            player.LoadMovie(0, act_path + "?file=" + fi.Name + "&autostart=true")
        Catch ex As Exception
        End Try

        ' The file at act_path is deleted by the next ResetPlayer or on close, only if
        ' this call copied it.
        If copied Then fi_ToRemove = New FileInfo(act_path)
    End Sub

    ''' <summary>
    ''' Polling and conversion stop before Close, and the Closed handler then removes the player and
    ''' the swf copy.
    ''' </summary>
    Private Sub ButClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButClose.Click
        Timer1.Stop()
        enc.StopConversion()
        Me.Close()
    End Sub

    ''' <summary>
    ''' These are read only by the first OnActivated, so callers must set them before the form is
    ''' activated.
    ''' </summary>
    Public p_source As String = ""
    Public p_dest As String = ""

    ''' <summary>
    ''' The second Input item of FlashVideo.ini, minus its first five characters, becomes the
    ''' culture name; any failure keeps "en-CA". The culture is set before InitializeComponent so
    ''' the designer's resources load under it.
    ''' </summary>
    Public Sub New()
        Try
            Dim fileno As Integer = FreeFile()
            FileOpen(fileno, Application.StartupPath + "\FlashVideo.ini", OpenMode.Input, OpenAccess.Read, OpenShare.Shared)
            Dim strInput As String
            Input(fileno, strInput)
            Input(fileno, strInput)
            FileClose(fileno)

            m_lang = Mid(strInput, 6)
        Catch

        End Try
        m_cultureInfo = New System.Globalization.CultureInfo(m_lang)
        System.Threading.Thread.CurrentThread.CurrentCulture = m_cultureInfo
        System.Threading.Thread.CurrentThread.CurrentUICulture = m_cultureInfo

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim args() As String = System.Environment.GetCommandLineArgs()
        ' Three arguments means the executable plus source and destination. The browse buttons are
        ' then disabled, so both paths stay fixed.
        If args.Length = 3 Then
            SourceFilename = args(1)
            DestinationFilename = args(2)
            ' assume all is well
            BrowseButton.Enabled = False
            Button2.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Turning off the existence checks allows a new path to be entered, and AddExtension appends
    ''' .flv. These settings stay on the shared OpenFileDialog1 for later use by BrowseButton.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OpenFileDialog1.FileName = DestinationFilename
        OpenFileDialog1.DefaultExt = "FLV"
        OpenFileDialog1.Filter = "(*.FLV)|*.flv|(*.*)|*.*"
        OpenFileDialog1.CheckFileExists = False
        OpenFileDialog1.CheckPathExists = False
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' assign the filename
        DestinationFilename = OpenFileDialog1.FileName
    End Sub

End Class
