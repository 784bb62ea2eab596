''' <summary>
''' A color dialog that shows a pipette tip form before opening, drops the caption's context-help
''' button, and keeps its screen position in the current user's registry. RunDialog runs the tip
''' form, then publishes the dialog in ColorPickerState for as long as the base modal loop runs.
''' HookProc captures the dialog handle on WM_INITDIALOG, restores the saved position on the first
''' activation, and saves it again on each later move. SetColor fills the dialog's red, green and
''' blue boxes and relies on the handle captured by HookProc. The registry location comes from
''' m_kernel, so m_kernel should be set before the dialog is shown.
''' </summary>
Public Class LMColorPicker
    Inherits System.Windows.Forms.ColorDialog
    Const GWL_EXSTYLE As Integer = (-20)
    ''' <summary>
    ''' The bit cleared from the extended style on WM_INITDIALOG, which removes the caption's help
    ''' button.
    ''' </summary>
    Const WS_EX_CONTEXTHELP As Long = &H400
    ''' <summary>
    ''' SetColor does nothing while this is Nothing; the position routines read the registry base
    ''' from it, and RunDialog passes it to the tip form.
    ''' </summary>
    Public m_kernel As LMHypKernelWrp11.CLMKernel = Nothing
    ''' <summary>
    ''' Zero until WM_INITDIALOG arrives, so SetColor and the position routines need the dialog to
    ''' be open.
    ''' </summary>
    Private m_hwnd As IntPtr

    'Windows Messages
    Const WM_INITDIALOG As Integer = &H110
    Const WM_MOVE As Integer = &H3
    Const WM_ACTIVATE As Integer = &H6
    Const WM_SHOWWINDOW As Integer = &H18
    Const WM_DESTROY As Integer = &H2
    Const WM_MOUSEMOVE As Integer = &H200
    Const WM_LBUTTONDOWN As Integer = &H201
    Const WM_LBUTTONUP As Integer = &H202

    ''' <summary>
    ''' Control IDs of the dialog's red, green and blue edit boxes that SetColor writes to.
    ''' </summary>
    Const ID_RED As Integer = &H2C2
    Const ID_GREEN As Integer = &H2C3
    Const ID_BLUE As Integer = &H2C4


    Private Declare Function SetDlgItemText Lib "user32" Alias "SetDlgItemTextA" (ByVal hDlg As IntPtr, ByVal nIDDlgItem As Integer, ByVal lpString As String) As Integer
    Private Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As IntPtr, ByVal lpString As String) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function SetCapture Lib "user32" Alias "SetCapture" (ByVal hwnd) As IntPtr
    Private Declare Function ReleaseCapture Lib "user32" Alias "ReleaseCapture" () As Boolean
    Declare Function GetLastError Lib "user32" Alias "GetLastErrorA" () As Integer
    Private Declare Function SetWindowPos Lib "user32" Alias "SetWindowPos" (ByVal hwnd As Integer, ByVal hwndInsAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal flags As Integer) As Integer
    Declare Function GetWindowRect Lib "user32" Alias "GetWindowRect" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Structure RECT
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
    End Structure
    Public Sub HideCustomColors()

    End Sub

    ''' <summary>
    ''' Writes each component in decimal, so Color.FromArgb(255, 128, 0) puts "255", "128" and "0"
    ''' in the boxes.
    ''' </summary>
    Public Sub SetColor(ByVal col As Color)
        If Not m_kernel Is Nothing Then
            SetDlgItemText(m_hwnd, ID_RED, CStr(col.R))
            SetDlgItemText(m_hwnd, ID_GREEN, CStr(col.G))
            SetDlgItemText(m_hwnd, ID_BLUE, CStr(col.B))
        End If
    End Sub

    Protected Overrides Function HookProc(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wparam As IntPtr, ByVal lparam As IntPtr) As IntPtr
        ' Static locals in an instance method belong to this object, so they are not reset when
        ' the same dialog is shown again.
        Static init As Boolean = False
        Static ignoreMove As Boolean = True

        Select Case msg
            Case WM_INITDIALOG
                m_hwnd = hWnd
                Dim iFlags As Integer = GetWindowLong(m_hwnd, GWL_EXSTYLE)
                iFlags = iFlags And Not WS_EX_CONTEXTHELP
                ' remove style
                SetWindowLong(m_hwnd, GWL_EXSTYLE, iFlags)
            Case WM_ACTIVATE
                If (Not init) Then
                    Me.LoadDialogPos()
                    init = True
                End If
            ' The first WM_MOVE is skipped; only moves after it are saved.
            Case WM_MOVE
                If Not ignoreMove Then
                    Me.SaveDialogPos()
                Else
                    ignoreMove = False
                End If
        End Select
        ' Every message, handled or not, also goes to the base hook.
        Return MyBase.HookProc(hWnd, msg, wparam, lparam)
    End Function

    Public Overrides Sub Reset()
        MyBase.Reset()

    End Sub

    ''' <summary>
    ''' The tip form is shown only when its DontShow flag is off, and it is disposed either way.
    ''' </summary>
    Protected Overrides Function RunDialog(ByVal hwndOwner As System.IntPtr) As Boolean
        Dim fdp As New FormDYK_Pipette(Me.m_kernel)
        If Not fdp.DontShow Then
            fdp.ShowDialog()
        End If
        fdp.Dispose()

        ' The shared state points at this dialog only while the base modal loop is running.
        ColorPickerState.ColorPickerDlg = Me
        ColorPickerState.Open = True
        RunDialog = MyBase.RunDialog(hwndOwner)
        ColorPickerState.Open = False
        ColorPickerState.ColorPickerDlg = Nothing
    End Function

    Sub SaveDialogPos()
        ' A missing m_kernel or registry key makes the failing statements be skipped, so nothing
        ' is saved.
        On Error Resume Next
        Dim regkey As String
        Me.m_kernel.GetRegKeyBase(regkey)

        ' "Environnement" is appended to the base with no separator added.
        regkey = regkey & "Environnement"
        Dim parentK As Microsoft.Win32.RegistryKey
        parentK = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regkey, True)
        Dim windowRect As RECT
        GetWindowRect(m_hwnd.ToInt32, windowRect)
        parentK.SetValue("ColorPickerX", windowRect.Left)
        parentK.SetValue("ColorPickerY", windowRect.Top)
        parentK.Close()
    End Sub

    Sub LoadDialogPos()
        On Error Resume Next
        Dim regkey As String
        Me.m_kernel.GetRegKeyBase(regkey)

        regkey = regkey & "Environnement"
        Dim parentK As Microsoft.Win32.RegistryKey
        parentK = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(regkey, False)
        Dim left As Integer
        Dim top As Integer
        ' A missing value comes back as Nothing, which converts to 0.
        left = parentK.GetValue("ColorPickerX")
        top = parentK.GetValue("ColorPickerY")
        parentK.Close()
        ' Both coordinates must be non-zero: a saved position of (0, 200) is treated as unsaved
        ' and not restored.
        If left <> 0 And top <> 0 Then
            Dim windowRect As RECT
            GetWindowRect(m_hwnd.ToInt32, windowRect)

            ' Flags &H5 combine SWP_NOSIZE and SWP_NOZORDER, so only the position changes and the
            ' zero width, height and insert-after handle are ignored.
            SetWindowPos(m_hwnd.ToInt32, 0, left, top, 0, 0, &H5)
        End If
    End Sub
End Class

''' <summary>
''' Shared by the whole program: while an LMColorPicker is modal, Open is True and ColorPickerDlg
''' refers to it.
''' </summary>
Public Module ColorPickerState
    Public ColorPickerDlg As LMColorPicker
    Public Open As Boolean = False
End Module
