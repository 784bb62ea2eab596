' A user control that edits which object actions run on each of an object's events, and writes
' them into the kernel script. Init or SetTabActionOnlyData stores the object, the subset suffix
' and the event lists, and hands them to UcEventAction21. When that control raises ActionsChange,
' or when OK is called, its "event : action" list items are grouped per event by
' AddEventObjectAction. Each group is then written into a script function named from the object,
' the subset and the event. OK does nothing until ActivateForm has set m_blnInitDone, which Init
' or IsDoingSometing can cause.
Option Strict Off
Option Explicit On 

Imports LMHypKernelWrp11
Imports LMScriptParserPrj11
Imports LMHypPageWrp11
Imports System.Windows.Forms.ImageList

Public Class LMTabActionOnly
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Holds one event name and the actions to write into its function. ListObjectAction stays
    ''' Nothing when the event has no actions.
    ''' </summary>
    Public Class EventObjectAction
        Public EventName As String
        Public ListObjectAction() As String
    End Class


    ''' <summary>
    ''' The name under which the functions were last written. OK and ActionsChange compare it with
    ''' the object's current name before writing.
    ''' </summary>
    Private m_ObjectName As String
    ''' <summary>
    ''' The name last passed to UcEventAction21 as the old name in RenameObjectNameInTab.
    ''' </summary>
    Private m_LastObjectName As String
    ''' <summary>
    ''' Either empty or "_" followed by the subset, so object "Btn1", subset "Over" and event
    ''' "Click" give "Btn1_Over_Click", while an empty subset gives "Btn1_Click".
    ''' </summary>
    Private m_SubSet As String
    Private m_kernel As CLMKernel
    Private m_object As CLMObject
    Private m_ListEventsName() As String
    Private m_ListEventsDescription() As String
    Private m_lang As String
    Private m_slang As String
    Private m_names As New ListBox

    Private m_EnableRollOver As Boolean
    Private m_EnableEventAction As Boolean
    Public m_blnInitDone As Boolean = False
    Private m_textroolover As String
    Dim scriptparser As New CLMScriptParser10

    ''' <summary>
    ''' The handler added here makes every edit in UcEventAction21 rewrite the script at once
    ''' through ActionsChange.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler UcEventAction21.ActionsChange, AddressOf ActionsChange

        VBHelpers.LMInitControlsButton(Me.Controls)

    End Sub

    Public Sub SetKernel(ByVal k As CLMKernel)
        m_kernel = k
    End Sub

    ''' <summary>
    ''' Both name fields start at the current object name, so the first ActivateForm does not fire a
    ''' rename. newObject must be a CLMObject, or the cast fails.
    ''' </summary>
    Public Sub Init(ByVal newObject As Object, ByVal newSubSet As String, ByVal EnableRollOver As Boolean, ByVal EnableEventAction As Boolean, ByVal ListEventsName() As String, ByVal ListEventsDescription() As String)

        m_object = CType(newObject, CLMObject)
        m_ListEventsName = ListEventsName
        m_ListEventsDescription = ListEventsDescription
        m_EnableRollOver = EnableRollOver
        m_EnableEventAction = EnableEventAction

        m_ObjectName = m_object.objectname
        m_LastObjectName = m_object.objectname
        m_SubSet = ""
        If (newSubSet <> "") Then
            m_SubSet = "_" & newSubSet
        End If
        UcEventAction21.Init(m_object, m_SubSet, m_ListEventsName, m_ListEventsDescription)
        ' Clearing the flag makes ActivateForm skip the thumbnail refresh on this first
        ' activation, and then set the flag so that OK becomes active.
        m_blnInitDone = False
        ActivateForm()
    End Sub

    ''' <summary>
    ''' Also sets the languages and the kernel. Unlike Init, it neither resets m_blnInitDone nor
    ''' calls ActivateForm.
    ''' </summary>
    Public Sub SetTabActionOnlyData(ByVal lang As String, ByVal slang As String, ByVal newKernel As Object, ByVal newObject As Object, ByVal newSubSet As String, ByVal EnableRollOver As Boolean, ByVal EnableEventAction As Boolean, ByVal ListEventsName() As String, ByVal ListEventsDescription() As String)

        m_lang = lang
        m_slang = slang

        m_kernel = CType(newKernel, CLMKernel)
        m_object = CType(newObject, CLMObject)
        m_ListEventsName = ListEventsName
        m_ListEventsDescription = ListEventsDescription
        m_EnableRollOver = EnableRollOver
        m_EnableEventAction = EnableEventAction

        m_ObjectName = m_object.objectname
        m_LastObjectName = m_object.objectname
        m_SubSet = ""
        If (newSubSet <> "") Then
            m_SubSet = "_" & newSubSet
        End If
        UcEventAction21.Init(m_object, m_SubSet, m_ListEventsName, m_ListEventsDescription)

    End Sub


    ''' <summary>
    ''' Returns True only when the object's action names include both the exact strings "Show();"
    ''' and "Hide();". Either one alone gives False.
    ''' </summary>
    Public Function IsHaveShowHideActions(ByVal obj As CLMObject) As Boolean

        IsHaveShowHideActions = False
        Dim hasshow As Boolean = False
        Dim hashide As Boolean = False
        Dim listaction() As String
        obj.GetActionsName(listaction)
        Dim s As String
        For Each s In listaction
            If s = "Show();" Then
                hasshow = True
            ElseIf s = "Hide();" Then
                hashide = True
            End If
        Next s

        If hasshow And hashide Then
            IsHaveShowHideActions = True
        Else
            IsHaveShowHideActions = False
        End If

    End Function

    ''' <summary>
    ''' The thumbnail is refreshed only on activations after the first. A rename is passed on only
    ''' when the object name has changed since the last one was passed.
    ''' </summary>
    Public Sub ActivateForm()

        If m_blnInitDone Then
            Call m_object.RefreshThumnail()
        End If

        If (m_LastObjectName <> m_object.objectname) Then
            Call RenameObjectNameInTab(m_object.objectname)
            m_LastObjectName = m_object.objectname
        End If

        m_blnInitDone = True
    End Sub

    ''' <summary>
    ''' The array is ByRef because ReDim Preserve can replace it. For example, with Click:[A],
    ''' adding ("Click","B") gives Click:[A,B], while adding ("Over",Nothing) appends Over with a
    ''' Nothing action list.
    ''' </summary>
    Private Sub AddEventObjectAction(ByRef ListEventObjectAction() As EventObjectAction, ByRef fctname As String, ByRef objectaction As String)
        Dim i As Integer
        Dim L As Integer

        If (Not ListEventObjectAction Is Nothing) Then
            ' Only the first entry with the same event name gets the action, so each event name
            ' appears once.
            For i = 0 To UBound(ListEventObjectAction)
                If (fctname = ListEventObjectAction(i).EventName) Then


                    L = 0
                    If (Not ListEventObjectAction(i).ListObjectAction Is Nothing) Then
                        L = UBound(ListEventObjectAction(i).ListObjectAction) + 1
                    End If
                    If Not (objectaction Is Nothing) Then
                        ReDim Preserve ListEventObjectAction(i).ListObjectAction(L)
                        ListEventObjectAction(i).ListObjectAction(L) = objectaction
                    End If

                    Exit Sub
                End If

            Next


        End If


        ' When no entry matches, or the array is still Nothing, a new entry is appended at index
        ' L, which is the current count.
        L = 0
        If (Not ListEventObjectAction Is Nothing) Then
            L = UBound(ListEventObjectAction) + 1
        End If

        ReDim Preserve ListEventObjectAction(L)

        ListEventObjectAction(L) = New EventObjectAction
        ListEventObjectAction(L).EventName = fctname

        If Not (objectaction Is Nothing) Then
            ReDim Preserve ListEventObjectAction(L).ListObjectAction(0)
            ListEventObjectAction(L).ListObjectAction(0) = objectaction
        End If


    End Sub

    ''' <summary>
    ''' Activates the form first, so that a later OK is not skipped, and then reports what
    ''' UcEventAction21 says.
    ''' </summary>
    Public Function IsDoingSometing() As Boolean
        If (Not m_blnInitDone) Then
            ActivateForm()
        End If
        IsDoingSometing = False

        If UcEventAction21.IsDoingSomething Then
            IsDoingSometing = True
        End If
    End Function

    Public Sub OK()

        If Not m_blnInitDone Then
            Exit Sub
        End If

        If (m_ObjectName <> m_object.objectname) Then
            RenameObjectNameInTab(m_object.objectname)
            m_ObjectName = m_object.objectname
        End If

        ' UcEventAction21 is notified before its list is read and written into the script.
        UcEventAction21.NotifyOK()
        Dim v() As Object
        Dim i As Integer

        Dim cur() As EventObjectAction
        Dim fctname As String
        Dim objectaction As String




        If Not (m_ListEventsName Is Nothing) Then
            For i = 0 To UBound(m_ListEventsName)
                ' Every known event is seeded with no actions, so an event whose actions were all
                ' removed is still written, with a Nothing list.
                AddEventObjectAction(cur, m_ListEventsName(i), Nothing)
            Next
            ' An item with no colon gives a Split result with a UBound of 0, and is skipped.
            For i = 0 To UcEventAction21.lbEventAction.Items.Count - 1
                v = Split(UcEventAction21.lbEventAction.Items(i).ToString, ":")

                ' Items are "event : object.action" and need a colon. The event name is the text
                ' before the first colon, and the action is everything after it, trimmed, so
                ' "Click : A : B" gives "Click" and "A : B".
                If UBound(v) >= 1 Then
                    fctname = Trim$(RTrim$(Mid$(UcEventAction21.lbEventAction.Items(i).ToString, 1, InStr(1, UcEventAction21.lbEventAction.Items(i).ToString, ":", CompareMethod.Text) - 1)))
                    objectaction = Trim$(RTrim$(Mid$(UcEventAction21.lbEventAction.Items(i).ToString, InStr(1, UcEventAction21.lbEventAction.Items(i).ToString, ":", CompareMethod.Text) + 1, Len(UcEventAction21.lbEventAction.Items(i).ToString) - InStr(1, UcEventAction21.lbEventAction.Items(i).ToString, ":", CompareMethod.Text))))
                    ' An event name in the list box that is not in m_ListEventsName still gets its
                    ' own entry, and so its own function.
                    AddEventObjectAction(cur, fctname, objectaction)
                End If

            Next

            Dim fctnameinscript As String

            If (Not cur Is Nothing) Then
                For i = 0 To UBound(cur)

                    ' Uses m_ObjectName, which has just been synced to the current name, so the
                    ' functions follow a rename.
                    fctnameinscript = m_ObjectName & m_SubSet & "_" & cur(i).EventName
                    scriptparser.SetEventActionInFunction(m_kernel.LMScript, fctnameinscript, cur(i).ListObjectAction, m_kernel.LMScript)
                Next i
            End If


        End If


    End Sub


    ''' <summary>
    ''' Passes the new name together with m_LastObjectName as the old name, so UcEventAction21 can
    ''' update its entries.
    ''' </summary>
    Private Sub RenameObjectNameInTab(ByRef objname As String)
        UcEventAction21.ObjectRenamed(objname, m_LastObjectName)
    End Sub

    ''' <summary>
    ''' The panel is enabled only when EnableEventAction is set and both event lists exist.
    ''' </summary>
    Public Sub FillControls(ByVal EnableRollOver As Boolean, ByVal EnableEventAction As Boolean)


        PanelEventAction.Enabled = EnableEventAction

        If (m_ListEventsName Is Nothing Or m_ListEventsDescription Is Nothing) Then
            PanelEventAction.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Does the same grouping and writing as OK. It does not check m_blnInitDone or notify
    ''' UcEventAction21, and it brackets the writes in undo marks.
    ''' </summary>
    Public Sub ActionsChange()

        ' The functions are written under the current object name, as OK does.
        If (m_ObjectName <> m_object.objectname) Then
            RenameObjectNameInTab(m_object.objectname)
            m_ObjectName = m_object.objectname
        End If

        ' The mark opened here is closed by UndoPropertyMarkEnd only after every function has been
        ' written, so all of the rewrites fall between the two calls.
        m_kernel.UndoPropertyMarkBegin(False)
        m_kernel.PushUndoScript(False)


        Dim v() As Object
        Dim i As Integer

        Dim cur() As EventObjectAction
        Dim fctname As String
        Dim objectaction As String
        Dim fctnameinscript As String


        If Not (m_ListEventsName Is Nothing) Then
            For i = 0 To UBound(m_ListEventsName)
                AddEventObjectAction(cur, m_ListEventsName(i), Nothing)
            Next

            ' The items are parsed as in OK: the text before the first colon is the event name,
            ' and everything after it is the action.
            For i = 0 To UcEventAction21.lbEventAction.Items.Count - 1
                v = Split(UcEventAction21.lbEventAction.Items(i).ToString, ":")

                If UBound(v) >= 1 Then
                    fctname = Trim$(RTrim$(Mid$(UcEventAction21.lbEventAction.Items(i).ToString, 1, InStr(1, UcEventAction21.lbEventAction.Items(i).ToString, ":", CompareMethod.Text) - 1)))
                    objectaction = Trim$(RTrim$(Mid$(UcEventAction21.lbEventAction.Items(i).ToString, InStr(1, UcEventAction21.lbEventAction.Items(i).ToString, ":", CompareMethod.Text) + 1, Len(UcEventAction21.lbEventAction.Items(i).ToString) - InStr(1, UcEventAction21.lbEventAction.Items(i).ToString, ":", CompareMethod.Text))))
                    AddEventObjectAction(cur, fctname, objectaction)
                End If

            Next

            If (Not cur Is Nothing) Then
                For i = 0 To UBound(cur)
                    ' Same naming as OK, for example "Btn1_Over_Click".
                    fctnameinscript = m_ObjectName & m_SubSet & "_" & cur(i).EventName
                    scriptparser.SetEventActionInFunction(m_kernel.LMScript, fctnameinscript, cur(i).ListObjectAction, m_kernel.LMScript)
                Next i
            End If

        End If

        m_kernel.UndoPropertyMarkEnd(False)

    End Sub

End Class
