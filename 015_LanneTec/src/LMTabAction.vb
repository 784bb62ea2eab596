' Edits two parts of the project script for one kernel object: the rollover objects written into
' its OnMouseEnter and OnMouseLeave functions, and the actions run by its named events.
' SetTabActionData must run first to supply the kernel, the object, an optional subset and the
' event lists. ActivateForm then fills the rollover list from the script once; later calls only
' refresh a thumbnail and track renames. Script function names are built as object name + subset +
' "_" + event. Edits are written back live by RollOverCheckChanged and ActionsChange inside an
' undo mark, or all at once by OK.
Imports System.Resources

Public Class LMTabAction
    Inherits System.Windows.Forms.UserControl

    Private m_ObjectName As String
    ''' <summary>
    ''' Old name passed to UcEventAction21.ObjectRenamed, so callers must update it only after
    ''' RenameObjectNameInTab has run.
    ''' </summary>
    Private m_LastObjectName As String
    ''' <summary>
    ''' Either empty or "_" plus the subset name, so it can be inserted straight into function
    ''' names.
    ''' </summary>
    Private m_SubSet As String
    Private m_kernel As LMHypKernelWrp11.CLMKernel
    Private m_object As LMHypKernelWrp11.CLMObject
    Private m_ListEventsName() As String
    Private m_ListEventsDescription() As String
    Private m_lang As String
    Private m_slang As String
    Private m_names As New ListBox
    ''' <summary>
    ''' Thumbnail handles returned by the kernel, indexed like the object names from
    ''' GetListObjectNameFull.
    ''' </summary>
    Private m_hbitmaps() As Integer
    Private m_EnableRollOver As Boolean
    Private m_EnableEventAction As Boolean
    ''' <summary>
    ''' Set by the first full ActivateForm; until then OK does nothing and check changes are
    ''' ignored.
    ''' </summary>
    Public m_blnInitDone As Boolean = False
    Private m_textroolover As String

    ''' <summary>
    ''' One event with the action strings to write into its script function; ListObjectAction stays
    ''' Nothing when the event has no actions.
    ''' </summary>
    Public Class EventObjectAction
        Public EventName As String
        Public ListObjectAction() As String
    End Class

    Private ResMan As ResourceManager = New ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    Private OpenFile As New ClassOpenFile
    Private KernelUtil As New Util

    Dim scriptparser As New LMScriptParserPrj11.CLMScriptParser10

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Keeps the label's designer text so later updates can append the object name without
        ' repeating it.
        m_textroolover = Me.lblTitreRollOVer.Text

        AddHandler lbRollOver.CheckedItemsChanged, AddressOf RollOverCheckChanged
        AddHandler UcEventAction21.ActionsChange, AddressOf ActionsChange
        VBHelpers.LMInitControlsButton(Me.Controls)
    End Sub

    ''' <summary>
    ''' Must be called before ActivateForm, OK or the handlers, since they all read m_object and
    ''' m_kernel. A non-empty subset "Top" on object "Button1" gives the prefix "Button1_Top_"; an
    ''' empty subset gives "Button1_".
    ''' </summary>
    Public Sub SetTabActionData(ByVal lang As String, ByVal slang As String, ByVal newKernel As Object, ByVal newObject As Object, ByVal newSubSet As String, ByVal EnableRollOver As Boolean, ByVal EnableEventAction As Boolean, ByVal ListEventsName() As String, ByVal ListEventsDescription() As String)
        m_lang = lang
        m_slang = slang
        m_kernel = newKernel
        m_object = newObject
        m_ListEventsName = ListEventsName
        m_ListEventsDescription = ListEventsDescription
        m_EnableRollOver = EnableRollOver
        m_EnableEventAction = EnableEventAction
        m_ObjectName = m_object.objectname
        m_LastObjectName = m_object.objectname
        m_SubSet = ""
        If newSubSet <> "" Then m_SubSet = "_" + newSubSet
        UcEventAction21.Init(m_object, m_SubSet, m_ListEventsName, m_ListEventsDescription)
        lbRollOver.m_kernel = m_kernel
    End Sub

    ''' <summary>
    ''' True only when the action names include both the exact strings "Show();" and "Hide();", in
    ''' any order; only such objects are offered as rollover targets.
    ''' </summary>
    Function IsHaveShowHideActions(ByVal obj As LMHypKernelWrp11.CLMObject) As Boolean
        Dim ActionsNames() As String
        Dim Action As String

        Dim blnIsHaveShow As Boolean = False
        Dim blnIsHaveHide As Boolean = False

        '  Obtient la liste des nom d'actions, ainsi le nombre d'actions présentes pour cet objet
        obj.GetActionsName(ActionsNames)

        For Each Action In ActionsNames
            If Action = "Show();" Then
                blnIsHaveShow = True
            End If
            If Action = "Hide();" Then
                blnIsHaveHide = True
            End If
        Next
        If blnIsHaveShow And blnIsHaveHide Then Return True
        Return False
    End Function

    Public Sub ActivateForm()
        Dim ListOfObjectsNames() As String
        Dim ListOfObjectType() As Integer
        Dim ListOfIsVisible() As Integer
        Dim j As Integer
        Dim i As Integer

        ' After the first run, only the last bitmap is replaced with a fresh thumbnail of this
        ' object, and a rename is passed on to the event panel and the title.
        If m_blnInitDone = True Then
            m_object.RefreshThumnail()
            If Not (m_hbitmaps Is Nothing) Then
                Try
                    Dim LastIndice = UBound(m_hbitmaps)
                    ' Square thumbnail two pixels smaller than a list row, e.g. 32x32 for a row
                    ' height of 34.
                    Dim s = lbRollOver.ItemHeight - 2
                    Try
                        m_hbitmaps(LastIndice) = m_object.GetThumnail(s, s)
                    Catch ex As Exception
                        ' Falls back to handle 0 if the thumbnail call throws; the outer Try also
                        ' swallows a failure of this fallback, such as an empty array whose UBound
                        ' is -1.
                        m_hbitmaps(LastIndice) = 0
                    End Try
                Catch
                End Try
            End If
            If m_LastObjectName <> m_object.objectname Then
                RenameObjectNameInTab(m_object.objectname)
                m_LastObjectName = m_object.objectname
                Me.lblTitreRollOVer.Text = m_textroolover + " " + m_object.objectname
            End If
            Exit Sub
        End If

        Me.lblTitreRollOVer.Text = m_textroolover + " " + m_object.objectname

        FillControls(m_EnableRollOver, m_EnableEventAction)
        lbRollOver.ItemsClear()

        If Me.PanelRollOver.Enabled = True Then

            ' Fills the names, types, visibility flags and m_hbitmaps in one call, with thumbnails
            ' sized to the list rows.
            m_kernel.GetListObjectNameFull(ListOfObjectsNames, ListOfObjectType, ListOfIsVisible, m_hbitmaps, lbRollOver.ItemHeight - 2, lbRollOver.ItemHeight - 2)

            ' Get all objects using RollOver
            Dim ObjectUseRollOver() As String
            Dim oeventname As String

            oeventname = m_ObjectName + m_SubSet + "_" + "OnMouseEnter"
            ' Reads the objects already referenced by this object's OnMouseEnter function so their
            ' items start checked.
            scriptparser.GetRollOverObjectsInFunction(m_kernel.LMScript, oeventname, ObjectUseRollOver)
            If ListOfObjectsNames Is Nothing Then
                Me.PanelRollOver.Enabled = False
            Else
                Dim tobj As LMHypKernelWrp11.CLMObject

                lbRollOver.BeginUpdate()
                ' Walks the names backwards, so items appear in reverse order and index 0 is never
                ' listed; j also selects the matching bitmap.
                For j = UBound(ListOfObjectsNames) To 1 Step -1
                    If ListOfObjectsNames(j) <> m_object.objectname Then
                        Dim otext As String = ""
                        m_kernel.GetObjectFromName(ListOfObjectsNames(j), tobj)
                        If Not (tobj Is Nothing) Then
                            If (IsHaveShowHideActions(tobj) = True) Then
                                If tobj Is Nothing = False Then otext = tobj.Info
                                lbRollOver.Add(ListOfObjectsNames(j), otext, False, m_hbitmaps(j))
                            End If
                        End If
                    End If
                Next

                If ObjectUseRollOver Is Nothing = False Then
                    For i = 0 To UBound(ObjectUseRollOver)
                        ' Matches each scripted object against the list items by name; a name with
                        ' no item is left unchecked.
                        For j = 0 To lbRollOver.Items.Count - 1
                            ' The check goes to the listed item of that name: the selected object
                            ' and objects without Show/Hide have no item.
                            If ObjectUseRollOver(i) = lbRollOver.GetNameItem(j) Then
                                lbRollOver.SetItemChecked(j, True)
                            End If
                        Next
                    Next
                End If
                lbRollOver.EndUpdate()
            End If
        End If

        If m_LastObjectName <> m_object.objectname Then
            RenameObjectNameInTab(m_object.objectname)
            m_LastObjectName = m_object.objectname
        End If

        m_blnInitDone = True
    End Sub

    ''' <summary>
    ''' Groups actions by event name. If fctname is already present, a non-Nothing action is
    ''' appended to its list; otherwise a new entry is added, holding the action if one is given.
    ''' The array is ByRef because ReDim Preserve replaces it and the caller must see the larger
    ''' array.
    ''' </summary>
    Private Sub AddEventObjectAction(ByRef ListEventObjectAction() As LMTabAction.EventObjectAction, ByRef fctname As String, ByRef objectaction As String)
        Dim i As Integer, n As Integer

        If ListEventObjectAction Is Nothing = False Then
            For i = 0 To UBound(ListEventObjectAction)
                If fctname = ListEventObjectAction(i).EventName Then
                    n = 0
                    If ListEventObjectAction(i).ListObjectAction Is Nothing = False Then n = UBound(ListEventObjectAction(i).ListObjectAction) + 1
                    If objectaction Is Nothing = False Then
                        ReDim Preserve ListEventObjectAction(i).ListObjectAction(n)
                        ListEventObjectAction(i).ListObjectAction(n) = objectaction
                    End If
                    Exit Sub
                End If
            Next i
        End If
        n = 0
        If ListEventObjectAction Is Nothing = False Then n = UBound(ListEventObjectAction) + 1

        ReDim Preserve ListEventObjectAction(n)
        ListEventObjectAction(n) = New LMTabAction.EventObjectAction
        ListEventObjectAction(n).EventName = fctname
        If objectaction Is Nothing = False Then
            ReDim Preserve ListEventObjectAction(n).ListObjectAction(0)
            ListEventObjectAction(n).ListObjectAction(0) = objectaction
        End If
    End Sub

    Public Function IsDoingSometing() As Boolean
        ' Fills the list from the script first, so the counts below reflect existing rollovers
        ' even if the tab was never shown.
        If m_blnInitDone = False Then ActivateForm()
        IsDoingSometing = False
        If lbRollOver.CheckedItemsCount() <> 0 Then IsDoingSometing = True
        If UcEventAction21.IsDoingSomething Then IsDoingSometing = True
    End Function

    Public Sub OK()
        Dim i As Integer
        Dim fctname As String, stract As String
        Dim ListTabActions() As LMTabAction.EventObjectAction
        Dim eventname As String
        Dim ObjectUseRollOver() As String

        If m_blnInitDone = False Then Exit Sub
        If m_ObjectName <> m_object.objectname Then
            RenameObjectNameInTab(m_object.objectname)
            m_ObjectName = m_object.objectname
        End If

        ' Lets the event panel finish its own pending edits before its list box is read below.
        UcEventAction21.NotifyOK()

        If lbRollOver.Items.Count > 0 Then
            ' With no checked items the loop does not run and ObjectUseRollOver stays Nothing,
            ' which is still written to both functions.
            For i = 0 To lbRollOver.CheckedItemsCount() - 1
                ReDim Preserve ObjectUseRollOver(i)
                ObjectUseRollOver(i) = lbRollOver.GetCheckedItem(i)
            Next i
            eventname = m_ObjectName + m_SubSet + "_" + "OnMouseEnter"
            ' The same object list goes to the Enter and Leave functions; only the numeric
            ' argument differs, -1 for Enter and 0 for Leave.
            scriptparser.SetRollOverObjectsInFunction(m_kernel.LMScript, eventname, ObjectUseRollOver, -1, m_kernel.LMScript)
            eventname = m_ObjectName + m_SubSet + "_" + "OnMouseLeave"
            scriptparser.SetRollOverObjectsInFunction(m_kernel.LMScript, eventname, ObjectUseRollOver, 0, m_kernel.LMScript)
            m_kernel.HideVisibleStateToObjects(ObjectUseRollOver)
        End If

        ' Each known event is added first with no action, so every one of them is passed to
        ' SetEventActionInFunction even when the list box has no actions for it.
        If Not (m_ListEventsName Is Nothing) Then
            For i = 0 To UBound(m_ListEventsName)
                AddEventObjectAction(ListTabActions, m_ListEventsName(i), Nothing)
            Next
            For i = 0 To Me.UcEventAction21.lbEventAction.Items.Count - 1
                Dim str As String = Me.UcEventAction21.lbEventAction.Items.Item(i)
                Dim idx As Integer = InStr(1, str, ":", CompareMethod.Text)
                If idx > 0 Then
                    ' Splits a row at its first colon: "OnClick : Show();" gives event "OnClick"
                    ' and action "Show();". Rows with no colon are skipped, and later colons stay
                    ' in the action.
                    fctname = LTrim(RTrim(Mid(str, 1, idx - 1)))
                    stract = LTrim(RTrim(Mid(str, idx + 1, Len(str) - idx)))

                    AddEventObjectAction(ListTabActions, fctname, stract)

                End If
            Next
            If Not (ListTabActions Is Nothing) Then
                For i = 0 To UBound(ListTabActions)
                    eventname = m_ObjectName + m_SubSet + "_" + ListTabActions(i).EventName
                    scriptparser.SetEventActionInFunction(m_kernel.LMScript, eventname, ListTabActions(i).ListObjectAction, m_kernel.LMScript)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the event panel the new name together with m_LastObjectName as the old one.
    ''' </summary>
    Private Sub RenameObjectNameInTab(ByRef objname As String)
        UcEventAction21.ObjectRenamed(objname, m_LastObjectName)
    End Sub

    Public Sub FillControls(ByVal EnableRollOver As Boolean, ByVal EnableEventAction As Boolean)
        Me.PanelRollOver.Enabled = EnableRollOver
        Me.PanelEventAction.Enabled = EnableEventAction
        ' The event panel is disabled when either event list is missing, whatever the caller asked
        ' for.
        If m_ListEventsName Is Nothing Or m_ListEventsDescription Is Nothing Then
            Me.PanelEventAction.Enabled = False
        End If
    End Sub

    Private Sub RollOverCheckChanged()
        Dim ObjectUseRollOver() As String
        Dim i As Integer
        Dim eventname As String

        ' Check changes made while ActivateForm fills the list from the script are ignored.
        If Not m_blnInitDone Then Exit Sub
        ' Uses the current object name in case it was renamed after Init, as OK does.
        If m_ObjectName <> m_object.objectname Then
            RenameObjectNameInTab(m_object.objectname)
            m_ObjectName = m_object.objectname
        End If
        ' The script edits below are made between UndoPropertyMarkBegin and UndoPropertyMarkEnd,
        ' after the current script is pushed.
        m_kernel.UndoPropertyMarkBegin(False)
        m_kernel.PushUndoScript(False)

        If lbRollOver.Items.Count > 0 Then
            For i = 0 To lbRollOver.CheckedItemsCount() - 1
                ReDim Preserve ObjectUseRollOver(i)
                ObjectUseRollOver(i) = lbRollOver.GetCheckedItem(i)
            Next i
            eventname = m_ObjectName + m_SubSet + "_" + "OnMouseEnter"
            scriptparser.SetRollOverObjectsInFunction(m_kernel.LMScript, eventname, ObjectUseRollOver, -1, m_kernel.LMScript)
            eventname = m_ObjectName + m_SubSet + "_" + "OnMouseLeave"
            scriptparser.SetRollOverObjectsInFunction(m_kernel.LMScript, eventname, ObjectUseRollOver, 0, m_kernel.LMScript)
            m_kernel.HideVisibleStateToObjects(ObjectUseRollOver)
        End If

        m_kernel.UndoPropertyMarkEnd(False)
    End Sub

    ''' <summary>
    ''' Raised by the event panel; it rebuilds every event function from the panel's whole list, the
    ''' same way OK does, but inside an undo mark.
    ''' </summary>
    Public Sub ActionsChange()
        Dim i As Integer
        Dim fctname As String, stract As String
        Dim ListTabActions() As LMTabAction.EventObjectAction
        Dim eventname As String

        ' Uses the current object name in case it was renamed after Init, as OK does.
        If m_ObjectName <> m_object.objectname Then
            RenameObjectNameInTab(m_object.objectname)
            m_ObjectName = m_object.objectname
        End If
        m_kernel.UndoPropertyMarkBegin(False)
        m_kernel.PushUndoScript(False)

        If Not (m_ListEventsName Is Nothing) Then
            For i = 0 To UBound(m_ListEventsName)
                AddEventObjectAction(ListTabActions, m_ListEventsName(i), Nothing)
            Next
            For i = 0 To Me.UcEventAction21.lbEventAction.Items.Count - 1
                Dim str As String = Me.UcEventAction21.lbEventAction.Items.Item(i)
                Dim idx As Integer = InStr(1, str, ":", CompareMethod.Text)
                If idx > 0 Then
                    fctname = LTrim(RTrim(Mid(str, 1, idx - 1)))
                    stract = LTrim(RTrim(Mid(str, idx + 1, Len(str) - idx)))
                    AddEventObjectAction(ListTabActions, fctname, stract)
                End If
            Next
            If Not (ListTabActions Is Nothing) Then
                For i = 0 To UBound(ListTabActions)
                    eventname = m_ObjectName + m_SubSet + "_" + ListTabActions(i).EventName
                    scriptparser.SetEventActionInFunction(m_kernel.LMScript, eventname, ListTabActions(i).ListObjectAction, m_kernel.LMScript)
                Next
            End If
        End If
        m_kernel.UndoPropertyMarkEnd(False)
    End Sub

End Class
