' Lets the user bind actions of scene objects to the events of one edited object, and writes those
' bindings back into script functions. Init loads the kernel's object names and thumbnails into
' lbElements and the event list into cbEAEvents. It then fills lbEventAction with "event :
' object.action" lines that the parser reads from functions named object name + subset + "_" +
' event. Checking elements fills lbEAActions with the actions all checked objects share, the add
' button turns a choice into a line, and SaveToObject groups the lines per event and rewrites each
' function. Init must run first, because it sets m_kernel and m_object, which every other method
' uses.
Imports System.ComponentModel
Imports LMScriptParserPrj11
Public Class UCEventAction2
    Dim m_kernel As LMHypKernelWrp11.CLMKernel 'Base object
    Dim m_object As LMHypKernelWrp11.CLMObject
    ''' <summary>
    ''' Used only as a name index through FindStringExact and item replacement, so names can be
    ''' looked up without touching the visible element list.
    ''' </summary>
    Dim m_names As New ListBox
    Dim m_subset As String
    ''' <summary>
    ''' Thumbnail handles at the same index as the names from GetListObjectNameFull; the edited
    ''' object's thumbnail is appended after them when the kernel list lacks it.
    ''' </summary>
    Dim m_hbitmaps() As Integer

    ''' <summary>
    ''' Parallel arrays: cbEAEvents shows the descriptions, and its SelectedIndex picks the matching
    ''' name that is used in lines and function names.
    ''' </summary>
    Public m_ListEventsName() As String
    Public m_ListEventsDescription() As String

    Dim m_scriptparser As New CLMScriptParser10
    Public Delegate Sub ActionsChangeEventHandler()
    Public Event ActionsChange As ActionsChangeEventHandler

    ''' <summary>
    ''' Collects every action line that belongs to one event, so each event function can be written
    ''' in a single call.
    ''' </summary>
    Class EventObjectAction
        Public EventName As String
        Public ListObjectAction() As String
    End Class
    ''' <summary>
    ''' True as soon as at least one event-action line exists, whether it was loaded or added.
    ''' </summary>
    Public ReadOnly Property IsDoingSomething
        Get
            Return lbEventAction.Items.Count > 0
        End Get
    End Property
    ''' <summary>
    ''' Commits a pending choice only when the add button is enabled, meaning an event, at least one
    ''' checked element and an action are all selected.
    ''' </summary>
    Public Sub NotifyOK()
        If ButAddAction.Enabled Then
            AddEventActionToList()
        End If
    End Sub
    ''' <summary>
    ''' Renames the object in the name index and the element list, then rewrites matching lines,
    ''' e.g. "Click : Box1.Show" with lastObjectName "Box1" and objname "Box2" becomes "Click :
    ''' Box2.Show"; only the part before the first dot after the colon is compared.
    ''' </summary>
    Public Sub ObjectRenamed(objname As String, lastObjectName As String)
        Dim lastind As Object
        lastind = m_names.FindStringExact(lastObjectName)
        If lastind >= 0 Then
            lbElements.Rename(m_names.Items(lastind), objname)
            m_names.Items.Item(lastind) = objname
            lbElements.Refresh()
        End If
        ' verify that function actions list doesn't contains old object name 
        ' if this is the case , we should change it to the new object name 
        Dim i As Integer

        Dim s As String
        Dim ind As Int32
        Dim objfct As String
        Dim fctaction As String
        Dim strnewact As String
        For i = 0 To lbEventAction.Items.Count - 1
            s = lbEventAction.Items.Item(i)
            ' InStr and Mid are 1-based, so ind - 1 characters is the text before the colon and
            ' Len(s) - ind characters is the text after it.
            ind = InStr(1, s, ":", CompareMethod.Text)
            If ind > 0 Then
                objfct = LTrim(RTrim(Mid(s, 1, ind - 1)))
                fctaction = LTrim(RTrim(Mid(s, ind + 1, Len(s) - ind)))
                ind = InStr(1, fctaction, ".", CompareMethod.Text)
                If ind > 0 Then
                    Dim _name As String
                    _name = LTrim(RTrim(Mid(fctaction, 1, ind - 1)))
                    fctaction = LTrim(RTrim(Mid(fctaction, ind + 1, Len(fctaction) - ind)))
                    If _name = lastObjectName Then
                        strnewact = objfct + " : " + objname + "." + fctaction
                        lbEventAction.Items.Item(i) = strnewact
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stores the object and event arrays, then builds the element list, the event combo and the
    ''' existing action lines, in that order.
    ''' </summary>
    Function Init(_object As Object, _subset As String, _ListEventsName() As String, _ListEventsDescription() As String)
        m_object = _object
        m_subset = _subset
        m_ListEventsName = _ListEventsName
        m_ListEventsDescription = _ListEventsDescription

        ' GetKernel fills m_kernel by reference, and the element list needs the same kernel before
        ' any item is added.
        m_object.GetKernel(m_kernel)
        lbElements.m_kernel = m_kernel

        'get objects name list
        Dim list_names() As String
        Dim listthumnail() As Integer
        Dim listaction() As Integer
        Dim h As Object

        ' Any failure is swallowed, leaving list_names Nothing, so the IsNothing guards below skip
        ' both name loops.
        Try
            ' Thumbnails are requested 2 pixels smaller than a list row, square.
            h = lbElements.ItemHeight - 2
            m_kernel.GetListObjectNameFull(list_names, listthumnail, listaction, m_hbitmaps, h, h)
        Catch ex As Exception

        End Try
        Dim i As Integer

        If Not IsNothing(list_names) Then
            For i = 0 To UBound(list_names)
                m_names.Items.Add(list_names(i))
            Next
        End If
        ' objects events
        cbEAEvents.BeginUpdate()
        cbEAEvents.Items.Clear()
        ' m_ListEventsDescription must not be Nothing here, since UBound on it would throw.
        For i = 0 To UBound(m_ListEventsDescription)
            cbEAEvents.Items.Add(m_ListEventsDescription(i))
        Next
        cbEAEvents.EndUpdate()
        If cbEAEvents.Items.Count > 0 Then
            cbEAEvents.SelectedIndex = 0
        End If

        lbElements.BeginUpdate()
        lbElements.ItemsClear()
        If Not IsNothing(list_names) Then
            For i = UBound(list_names) To 0 Step -1
                Dim lo As LMHypKernelWrp11.CLMObject
                ' Index i pairs each name with its thumbnail in m_hbitmaps, which is why the loop
                ' uses the original index.
                m_kernel.GetObjectFromName(list_names(i), lo)
                If Not IsNothing(lo) Then
                    Dim las() As String
                    lo.GetActionsName(las)
                    ' Objects with no actions never appear in the element list, because nothing
                    ' could be bound to them.
                    If las.Count <> 0 Then
                        Dim strinfo As String
                        Dim ele As Boolean
                        strinfo = lo.Info
                        ele = False
                        ' An element starts checked when it is selected in the kernel, unless it
                        ' is the edited object itself.
                        If lo.IsSelected And lo.objectname <> m_object.objectname Then
                            ele = True
                        End If
                        lbElements.Add(list_names(i), strinfo, ele, m_hbitmaps(i))
                    End If
                End If
            Next
            ' Rebuilds the shared-action list from the elements pre-checked above, since adding
            ' items may not raise the change event.
            lbElements_CheckedItemsChanged(0, 0)
        End If

        ' The edited object is added when the kernel list lacks it; its thumbnail goes one slot
        ' past the current end of m_hbitmaps, or slot 0 when that array is empty.
        If m_names.FindStringExact(m_object.objectname) < 0 Then
            m_names.Items.Add(m_object.objectname)
            Dim ind As Object
            ind = 0
            If Not IsNothing(m_hbitmaps) Then
                ind = UBound(m_hbitmaps) + 1
            End If
            ReDim Preserve m_hbitmaps(ind)
            Dim ww As Object
            ww = lbElements.ItemHeight - 2
            Try
                ' A thumbnail that cannot be produced is stored as 0 so the indices stay aligned.
                m_hbitmaps(ind) = m_object.GetThumnail(ww, ww)
            Catch
                m_hbitmaps(ind) = 0
            End Try
            Dim las() As String
            m_object.GetActionsName(las)
            If las.Count > 0 Then
                lbElements.Add(m_object.objectname, m_object.Info, False, m_hbitmaps(ind))
            End If
        End If
        lbElements.EndUpdate()

        ' list of object action 
        lbEventAction.Items.Clear()
        lbEventAction.BeginUpdate()
        For i = 0 To UBound(m_ListEventsName)
            Dim fctname
            Dim listact() As String
            ' For example, object "Btn", subset "Sub" and event "Click" give the function name
            ' "BtnSub_Click".
            fctname = m_object.objectname + m_subset + "_" + m_ListEventsName(i)
            m_scriptparser.GetEventActionInFunction(m_kernel.LMScript, fctname, listact)
            If Not IsNothing(listact) Then
                Dim lvv2 As Long
                Dim strtmp As String
                For lvv2 = 0 To UBound(listact)
                    ' Each parsed action is prefixed with its event name, matching the format that
                    ' AddEventActionToList builds and SaveToObject splits.
                    strtmp = m_ListEventsName(i) + " : " + listact(lvv2)
                    lbEventAction.Items.Add(strtmp)
                Next

            End If
        Next
        lbEventAction.EndUpdate()
    End Function
    ''' <summary>
    ''' Appends objectaction to the group whose EventName equals fctname, or creates that group;
    ''' passing Nothing only ensures that the group exists. ByRef is needed because ReDim Preserve
    ''' replaces the array.
    ''' </summary>
    Public Sub AddEventObjectAction(ByRef ListEventObjectAction() As EventObjectAction, ByRef fctname As String, ByRef objectaction As String)
        Dim i As Int32
        Dim ind As Int32
        If Not IsNothing(ListEventObjectAction) Then
            For i = 0 To UBound(ListEventObjectAction)
                If fctname = ListEventObjectAction(i).EventName Then
                    ind = 0
                    If Not IsNothing(ListEventObjectAction(i).ListObjectAction) Then
                        ind = UBound(ListEventObjectAction(i).ListObjectAction) + 1
                    End If
                    If Not IsNothing(objectaction) Then
                        ReDim Preserve ListEventObjectAction(i).ListObjectAction(ind)
                        ListEventObjectAction(i).ListObjectAction(ind) = objectaction
                    End If
                    Exit Sub
                End If
            Next
        End If
        ' not find , so add a new one 
        ind = 0
        If Not IsNothing(ListEventObjectAction) Then
            ind = UBound(ListEventObjectAction) + 1
        End If
        ReDim Preserve ListEventObjectAction(ind)
        ListEventObjectAction(ind) = New EventObjectAction
        ListEventObjectAction(ind).EventName = fctname
        If Not IsNothing(objectaction) Then
            ReDim Preserve ListEventObjectAction(ind).ListObjectAction(0)
            ListEventObjectAction(ind).ListObjectAction(0) = objectaction
        End If
    End Sub
    Private Sub cbEAEvents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbEAEvents.SelectedIndexChanged
        ' Same enabling rule as in the other two selection handlers: an event, a checked element
        ' and an action must all be chosen.
        If cbEAEvents.SelectedIndex >= 0 And lbElements.CheckedItemsCount() > 0 And lbEAActions.SelectedIndex >= 0 Then
            ButAddAction.Enabled = True
        Else
            ButAddAction.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps only the action descriptions present in every checked object: each description is
    ''' counted once per object and kept when its count equals n. With A {Show, Hide} and B {Show}
    ''' checked, Show counts 2 and is kept, while Hide counts 1 and is dropped.
    ''' </summary>
    Private Sub lbElements_CheckedItemsChanged(index As Integer, newval As Integer) Handles lbElements.CheckedItemsChanged
        Dim n As Integer
        n = lbElements.CheckedItemsCount() ' count checked elements 
        ' Clearing first leaves SelectedIndex at -1, so this handler always disables the add
        ' button until an action is picked again.
        lbEAActions.Items.Clear()
        If cbEAEvents.SelectedIndex >= 0 And n > 0 And lbEAActions.SelectedIndex >= 0 Then
            ButAddAction.Enabled = True
        Else
            ButAddAction.Enabled = False
        End If
        If n = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        Dim j As Integer
        Dim lo As LMHypKernelWrp11.CLMObject
        Dim actname() As String
        Dim listactionname() As String
        Dim as_action() As Int32
        For i = 0 To n - 1
            Dim strname As String
            strname = lbElements.GetCheckedItem(i)
            m_kernel.GetObjectFromName(strname, lo)
            ' A name the kernel cannot resolve is taken to be the edited object when the names
            ' match.
            If IsNothing(lo) Then ' this is the selected object 
                If strname = m_object.objectname Then
                    lo = m_object
                End If
            End If

            lo.GetActionsDescription(actname)
            For j = 0 To UBound(actname)
                Dim in_list As Boolean
                in_list = False
                If Not IsNothing(listactionname) Then
                    For k As Integer = 0 To UBound(listactionname)
                        If listactionname(k) = actname(j) Then
                            as_action(k) += 1
                            in_list = True
                            Exit For
                        End If
                    Next
                End If
                If Not in_list Then
                    If listactionname Is Nothing Then
                        ReDim listactionname(0)
                        ReDim as_action(0)
                    Else
                        ReDim Preserve listactionname(UBound(listactionname) + 1)
                        ReDim Preserve as_action(UBound(as_action) + 1)
                    End If
                    listactionname(UBound(listactionname)) = actname(j)
                    as_action(UBound(as_action)) = 1
                End If
            Next
        Next
        If Not IsNothing(listactionname) Then
            lbEAActions.BeginUpdate()
            For i = 0 To UBound(listactionname)
                If as_action(i) = n Then
                    lbEAActions.Items.Add(listactionname(i))
                End If
            Next
            lbEAActions.EndUpdate()
        End If
    End Sub
    Private Sub lbEAActions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbEAActions.SelectedIndexChanged
        If cbEAEvents.SelectedIndex >= 0 And lbElements.CheckedItemsCount() > 0 And lbEAActions.SelectedIndex >= 0 Then
            ButAddAction.Enabled = True
        Else
            ButAddAction.Enabled = False
        End If
    End Sub
    Private Sub lbEventAction_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbEventAction.SelectedIndexChanged
        If lbEventAction.SelectedIndex >= 0 Then
            ButRemoveAction.Enabled = True
        Else
            ButRemoveAction.Enabled = False
        End If
    End Sub
    Private Function CheckIsAlreadyInList(texte As String) As Boolean
        ' check if it's already in list 
        Dim j As Integer
        For j = 0 To lbEventAction.Items.Count - 1
            ' Lines are compared as exact strings, so the same binding is never added twice.
            If lbEventAction.Items(j) = texte Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' For each checked object, the chosen description is turned into an action name by its index
    ''' in the description array, and a line is built. Any lookup failure exits the whole method
    ''' without resetting the selections.
    ''' </summary>
    Private Sub AddEventActionToList()
        ' check if an event on selected elements is selected 
        Dim n As Integer
        Dim i As Integer
        Dim lo As LMHypKernelWrp11.CLMObject

        Dim actname() As String
        n = lbElements.CheckedItemsCount()
        For i = 0 To n - 1
            Dim strname As String
            strname = lbElements.GetCheckedItem(i)
            m_kernel.GetObjectFromName(strname, lo)
            If IsNothing(lo) Then ' this is the selected object 
                If strname = m_object.objectname Then
                    lo = m_object
                End If
            End If
            If IsNothing(lo) Then
                Exit Sub
            End If
            lo.GetActionsName(actname)
            If IsNothing(actname) Then Exit Sub
            Dim actdesc() As String
            lo.GetActionsDescription(actdesc)
            If IsNothing(actdesc) Then Exit Sub
            Dim actind As Integer
            actind = Array.IndexOf(actdesc, CStr(lbEAActions.SelectedItem))
            ' The index must also fit the name array, since the two arrays are only matched by
            ' position.
            If actind < 0 Or actind > UBound(actname) Then Exit Sub
            Dim strtmp As String
            ' For example, event "Click", object "Lamp" and action "TurnOn" give "Click :
            ' Lamp.TurnOn".
            strtmp = m_ListEventsName(cbEAEvents.SelectedIndex) + " : " + lo.objectname + "." + actname(actind)
            If Not CheckIsAlreadyInList(strtmp) Then
                lbEventAction.Items.Add(strtmp)
            End If
        Next
        lbElements.BeginUpdate()
        For i = 0 To lbElements.Items.Count - 1
            lbElements.SetItemChecked(i, False)
        Next
        ' Clears the event choice after adding; ButAddAction_Click then selects the first event
        ' again.
        cbEAEvents.SelectedIndex = -1
        lbElements.EndUpdate()
        lbEAActions.SelectedIndex = -1
    End Sub
    Private Sub ButRemoveAction_Click(sender As Object, e As EventArgs) Handles ButRemoveAction.Click
        Dim lvv As Int32
        Dim elt As Object
        ' Walking the selection from its end leaves the remaining selected indices valid while
        ' items are removed.
        For lvv = lbEventAction.SelectedIndices.Count - 1 To 0 Step -1
            elt = lbEventAction.Items(lbEventAction.SelectedIndices(lvv))
            lbEventAction.Items.Remove(elt)
        Next
        RaiseEvent ActionsChange()
    End Sub
    Private Sub ButAddAction_Click(sender As Object, e As EventArgs) Handles ButAddAction.Click
        AddEventActionToList()
        If cbEAEvents.Items.Count > 0 Then
            cbEAEvents.SelectedIndex = 0
        End If
        RaiseEvent ActionsChange()
    End Sub
    ''' <summary>
    ''' Seeds a group for every event, so events with no remaining lines are still written, with an
    ''' empty action list. It then splits each line at its first colon into event name and
    ''' "object.action" and writes one function per group.
    ''' </summary>
    Public Sub SaveToObject()
        Dim objectname As String
        Dim eventaction As String
        'EventObjectAction
        Dim ListEventObjectAction() As EventObjectAction
        Dim i As Object
        If IsNothing(m_ListEventsName) Then Exit Sub
        For i = 0 To UBound(m_ListEventsName)
            AddEventObjectAction(ListEventObjectAction, m_ListEventsName(i), Nothing)
        Next
        ' browse list box and get events and actions 
        Dim j As Object

        For j = 0 To lbEventAction.Items.Count - 1
            Dim s As String
            Dim ind As Int32
            s = lbEventAction.Items.Item(j)
            ind = InStr(1, s, ":", CompareMethod.Text)
            If ind > 0 Then
                objectname = LTrim(RTrim(Mid(s, 1, ind - 1)))
                eventaction = LTrim(RTrim(Mid(s, ind + 1, Len(s) - ind)))
                ' A line whose event is not in m_ListEventsName gets a new group of its own and is
                ' written to a function under that name.
                AddEventObjectAction(ListEventObjectAction, objectname, eventaction)
            End If
        Next
        If IsNothing(ListEventObjectAction) Then Exit Sub

        For i = 0 To UBound(ListEventObjectAction)
            Dim fctname
            fctname = m_object.objectname + m_subset + "_" + ListEventObjectAction(i).EventName
            ' The script is passed both as input and as output, so each call works on the result
            ' of the previous call.
            m_scriptparser.SetEventActionInFunction(m_kernel.LMScript, fctname, ListEventObjectAction(i).ListObjectAction, m_kernel.LMScript)

        Next
    End Sub


    ''' <summary>
    ''' Removes every line, then raises ActionsChange once, just as the add and remove buttons do.
    ''' </summary>
    Private Sub butDeleteAll_Click(sender As Object, e As EventArgs) Handles butDeleteAll.Click
        While lbEventAction.Items.Count > 0
            lbEventAction.Items.RemoveAt(0)
        End While
        RaiseEvent ActionsChange()
    End Sub
End Class
