' Shows the delta dialog as a COM entry point and builds output paths from a scenario folder and a
' localized resource string. CheckFTP stores the caller's kernel, passes it and this object to the
' form along with the language split into two parts, and converts the dialog result into a number.
' SetScnPath should be called before the path getters so that their result has a folder prefix.
Option Explicit On
Imports System.Runtime.InteropServices
Imports System.IO

<ComClass(ComDelta.ClassId, ComDelta.InterfaceId, ComDelta.EventsId)>
Public Class ComDelta

    ''' <summary>
    ''' Looks up strings in the LanneTec.strings resources of this assembly; GetString returns
    ''' Nothing for a missing key.
    ''' </summary>
    Private m_ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    Private ScnPath As String = ""
    Public m_kernel As LMHypKernelWrp11.CLMKernel

    Public Const ClassId As String = "F7126CFE-232C-46E0-B3DA-D7BDF8C1FF5B"
    Public Const InterfaceId As String = "A811ACCB-67D5-41A9-833F-270B2484AE8B"
    Public Const EventsId As String = "AC5A3120-4ECE-4884-A528-F6D8BD42EB0D"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Function CheckFTP(lang As String, ByRef kern As LMHypKernelWrp11.CLMKernel) As Integer
        Dim frm As FormDelta
        ' The cht-TW code is replaced with zh-TW before the culture is split and passed to the
        ' form.
        If lang = "cht-TW" Then lang = "zh-TW"
        m_kernel = kern

        frm = New FormDelta(lang, Me, m_kernel)
        ' lang must contain a hyphen, or P(1) throws IndexOutOfRangeException; for example, zh-TW
        ' gives a lang of zh and an slang of TW.
        Dim P() As String = lang.Split("-"c)
        frm.lang = P(0)
        frm.slang = P(1)
        frm.ShowDialog()
        CheckFTP = 0
        ' OK maps to 1, Yes to 2, and No to 0; any other result, such as Cancel, keeps the default
        ' of 0.
        Select Case frm.DialogResult
            Case DialogResult.OK
                CheckFTP = 1
            Case DialogResult.Yes
                CheckFTP = 2
            Case DialogResult.No
                CheckFTP = 0
        End Select

        frm.Dispose()
        frm = Nothing
    End Function


    Public Function GetWebPathName() As Object
        GetWebPathName = m_ResMan.GetString("DIFFUSION_PATH")

    End Function

    Public Sub GetBaseOutputPath(ByRef path As String)
        ' Each of the four path getters returns the same value: the scenario folder followed by
        ' the DIFFUSION_PATH resource. For example, SetScnPath("C:\Scn") with a resource value of
        ' out gives C:\Scn\out.
        path = ScnPath & m_ResMan.GetString("DIFFUSION_PATH")
    End Sub

    Public Sub GetFullOutputPath(ByRef path As String)
        path = ScnPath & m_ResMan.GetString("DIFFUSION_PATH")
    End Sub

    Public Sub GetDeltaOutputPath(ByRef path As String)
        path = ScnPath & m_ResMan.GetString("DIFFUSION_PATH")
    End Sub

    Public Sub GetTempOutputPath(ByRef path As String)
        path = ScnPath & m_ResMan.GetString("DIFFUSION_PATH")
    End Sub

    Public Sub SetScnPath(path As String)
        ScnPath = path
        ' Adds a trailing backslash if it is missing, so the getters can append the resource text
        ' directly.
        If Not ScnPath.EndsWith("\") Then ScnPath &= "\"
    End Sub

    Public Sub DoDelta()

    End Sub



    Private Sub DrillDownPath(path As String, ByRef col As Collection)
        Dim di As New DirectoryInfo(path)

        For Each fi As FileInfo In di.GetFiles()
            col.Add(fi)
        Next
        For Each dinext As DirectoryInfo In di.GetDirectories()
            DrillDownPath(dinext.FullName, col)
        Next

    End Sub

End Class
