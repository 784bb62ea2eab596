' Starts the process-wide CefSharp browser runtime and stops it again. EnsureInitialized may first
' wait for an earlier process named on the command line to exit. Then, under a shared lock, it
' sets logging, the subprocess path and a per-process cache folder before calling Cef.Initialize.
' The shared flag makes later calls return at once until Shutdown clears it.
Imports DALSATIXLib
Imports ObserverPattern
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports CefSharp

Namespace MiriLioRes.Application
Public Class CefManager
    Private Shared m_cacheDir As String
    Private Shared m_initialized As Boolean = False
    Private Shared ReadOnly m_lock As New Object()

    Public Shared Function EnsureInitialized(args As String(), exePath As String, isBeta As Boolean) As Boolean
        ' The expected form is --wait-for-process-id=<pid>. Split and Parse sit outside the Try,
        ' so a value without a number after '=' throws to the caller.
        Dim waitForId = args.FirstOrDefault(Function(arg) arg.StartsWith("--wait-for-process-id"))
        If Not String.IsNullOrEmpty(waitForId) Then
            Dim arrId = waitForId.Split("="c)
            Dim pid As Integer = Integer.Parse(arrId(1))
            Try
                ' GetProcessById throws when no such process is running, and the empty Catch
                ' treats that as already exited. A timed-out wait also just continues.
                Dim waitProcess = Process.GetProcessById(pid)
                waitProcess.WaitForExit(5000) ' attende massimo 5s
            Catch
                ' se il processo è già terminato, prosegui
            End Try
        End If

        ' Start Thread safe block 
        SyncLock (m_lock)
            ' Checked inside the lock so that concurrent callers cannot both reach Cef.Initialize.
            If m_initialized Then Return True

            Try
                Dim currentProcessId As Integer = Process.GetCurrentProcess().Id
                Dim settings As New CefSharp.WinForms.CefSettings()
                settings.DisableGpuAcceleration()
                settings.CefCommandLineArgs.Add("wait-for-process-id", currentProcessId.ToString())

                Dim fiExe As New FileInfo(exePath)
                settings.BrowserSubprocessPath = Path.Combine(fiExe.DirectoryName, "CefSharp.BrowserSubprocess.exe")
                Dim logFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DALSATIX", fiExe.Name, "cef_debug.log")

                settings.LogSeverity = CefSharp.LogSeverity.Info
                settings.LogFile = logFile
                If isBeta Then
                    settings.LogSeverity = CefSharp.LogSeverity.Verbose
                End If

                ' The process id in the folder name gives each running instance its own cache
                ' folder.
                Dim cacheFolder As String = "webservices-browser-" & Process.GetCurrentProcess().Id
                m_cacheDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DALSATIX", fiExe.Name, cacheFolder)
                Directory.CreateDirectory(m_cacheDir)
                settings.CachePath = m_cacheDir

                VBHelpers.WriteInitLogMessage("Initializing Cef once, cachedir = " & settings.CachePath, False)
                VBHelpers.WriteInitLogMessage($"BrowserSubprocessPath = {settings.BrowserSubprocessPath}", False)
                VBHelpers.WriteInitLogMessage($"CefSharp LogFile = {logFile}", False)

                ' Exit code 38 returns False quietly. Other failures throw into the Catch, which
                ' logs, shows a dialog and also returns False, so callers only ever see True or
                ' False.
                If Not CefSharp.Cef.Initialize(settings) Then
                    ' se 38 -> Exiting early with code -38.  Is there already a sub process running for the provided path and command line arguments?"
                    If CefSharp.Cef.GetExitCode = CType(38, CefSharp.Enums.ResultCode) Then
                        Return False
                    End If
                    Throw New Exception($"Cef.Initialize returned False. ExitCode {CefSharp.Cef.GetExitCode()} Check log file at: {logFile}")
                End If

                m_initialized = True
                VBHelpers.WriteInitLogMessage("Cef initialized successfully", False)
                Return True

            Catch ex As Exception
                Dim msg As String = $"CEF Initialization Error: {ex.Message}{vbCrLf}{vbCrLf}StackTrace:{vbCrLf}{ex.StackTrace}"
                VBHelpers.WriteInitLogMessage(msg, False)
                MessageBox.Show(msg, $"{Process.GetCurrentProcess().Id} CefSharp Initialization Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
        End SyncLock
        ' End Thread safe block 
    End Function
    ''' <summary>
    ''' The flag is not read under the lock. Resetting it lets a later EnsureInitialized call
    ''' initialize again.
    ''' </summary>
    Public Shared Sub Shutdown()
        If m_initialized Then
            CefSharp.Cef.Shutdown()
            m_initialized = False
        End If
    End Sub
End Class
End Namespace
