' Lets the user choose which other objects react while the mouse is over the active object. It
' lists the kernel's other objects that have both Show and Hide actions, ticks those already named
' in the active object's OnMouseEnter script function, and writes the ticked set back into both
' its OnMouseEnter and OnMouseLeave functions. The kernel must be set, through SetKernel or
' SetTabRollOverData, before Init or ActivateForm run, since both read it. ActivateForm builds the
' list once, guarded by m_blnInitDone. Ticking an item fires RollOverCheckChanged, which rewrites
' the script between undo marks, while OK does the same write without them.
Imports LMHypKernelWrp11
Imports KernManage
Imports System.Drawing.Imaging
Imports LMWebCreatorCommon
Imports VALNORO.Kernel.UserControls.Base

Public Class LMTabRollOver

    'local variable(s) to hold property value(s)
    Private m_ObjectName As String
    ''' <summary>
    ''' Name last shown in the title; ActivateForm compares it with the object's current name to
    ''' retitle the tab after a rename.
    ''' </summary>
    Private m_LastObjectName As String
    ''' <summary>
    ''' Either empty or an underscore followed by the subset, so it slots between the object name
    ''' and the event suffix.
    ''' </summary>
    Private m_SubSet As String
    Private m_kernel As CLMKernel
    Private m_object As CLMObject

    Private m_lang As String
    Private m_slang As String

    Private m_names As New ListBox

    ''' <summary>
    ''' Thumbnail handles filled by GetListObjectNameFull, indexed in step with the names array so
    ''' that name i pairs with bitmap i.
    ''' </summary>
    Private m_hbitmaps() As Int32
    ''' <summary>
    ''' While False, the next ActivateForm call rebuilds the whole list; once True, later calls only
    ''' refresh the thumbnail and title.
    ''' </summary>
    Public m_blnInitDone As Boolean = False
    Private m_textroolover As String
    Private ResMan As New Resources.ResourceManager("LanneTec.strings", Me.GetType().Assembly)
    'Création de l'instance OpenFile
    Dim OpenFile As New ClassOpenFile

    'Création de l'instance des Util du kernel pour les transformation de legende
    Dim KernelUtil As New Util

    Dim scriptparser As LMScriptParserPrj11.CLMScriptParser10 = New LMScriptParserPrj11.CLMScriptParser10()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Keeps the designer text of the title label as a fixed prefix, with the object name
        ' appended on each retitle.
        m_textroolover = lblTitreRollOVer.Text

        ' Each tick or untick rewrites the script at once, through RollOverCheckChanged.
        AddHandler lbRollOver.CheckedItemsChanged, AddressOf RollOverCheckChanged

        LMInitControlsButton(Me.Controls)
    End Sub

    Public Sub SetKernel(ByVal k As CLMKernel)
        m_kernel = k
    End Sub

    Public Sub Init(ByVal newObject As Object, ByVal newSubSet As String)

        ' Clearing m_blnInitDone below forces ActivateForm to rebuild the list for this object; a
        ' subset of "Over" gives m_SubSet "_Over".
        m_object = newObject

        'Nom de l'objet actif
        m_ObjectName = m_object.objectname

        m_LastObjectName = m_object.objectname

        m_SubSet = ""

        'si subset <> "" alors subset = "_"+subset
        If newSubSet <> "" Then
            m_SubSet = "_" + newSubSet
        End If

        lbRollOver.m_kernel = m_kernel


        m_blnInitDone = False

        ActivateForm()

    End Sub

    ''' <summary>
    ''' Stores the languages, kernel and object like Init does, but neither clears m_blnInitDone nor
    ''' builds the list; IsDoingSometing builds it lazily.
    ''' </summary>
    Public Sub SetTabRollOverData(ByVal lang As String, ByVal slang As String, ByVal newKernel As Object, ByVal newObject As Object, ByVal newSubSet As String)
        'Langue standard
        m_lang = lang
        'Langue en cours
        m_slang = slang

        m_kernel = newKernel

        m_object = newObject

        'Nom de l'objet actif
        m_ObjectName = m_object.objectname

        m_LastObjectName = m_object.objectname

        m_SubSet = ""

        'si subset <> "" alors subset = "_"+subset
        If newSubSet <> "" Then
            m_SubSet = "_" + newSubSet
        End If

        lbRollOver.m_kernel = m_kernel

    End Sub

    ' MOD 1.6.7
    ' Check que si l'objet relancer contient un Show et un Hide.
    Public Function IsHaveShowHideActions(obj As CLMObject) As Boolean
        Dim haveShow As Boolean = False
        Dim haveHide As Boolean = False
        Dim s As CLMObject
        Dim actions() As String
        s = obj
        ' Action names are compared exactly, so "Show();" and "Hide();" must match including
        ' parentheses and semicolon, and both must be present for True.
        s.GetActionsName(actions)
        For i As Integer = 0 To actions.Length - 1
            If (actions(i) = "Show();") Then
                haveShow = True
            End If
            If (actions(i) = "Hide();") Then
                haveHide = True
            End If
        Next i
        If (haveShow = True) And (haveHide = True) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Two modes: after initialisation it refreshes the active object's thumbnail and title; before
    ''' it, it rebuilds the list and its ticks from the kernel and script.
    ''' </summary>
    Public Sub ActivateForm()
        Dim texte As String
        Dim i As Integer
        Dim LMValues() As String
        Dim LMTypes() As Integer
        Dim LMStates() As Integer
        Dim RollOverObjects() As String


        If m_blnInitDone = True Then
            'Mise à jour de l'apercu de l'objet
            m_object.RefreshThumnail()

            If Not (m_hbitmaps Is Nothing) Then
                Try
                    ' Replaces only the last thumbnail slot with a fresh image of the active
                    ' object, falling back to 0 when GetThumnail throws.
                    Dim index As Integer = UBound(m_hbitmaps)
                    Dim size As Integer = lbRollOver.ItemHeight - 2
                    Try
                        m_hbitmaps(index) = m_object.GetThumnail(size, size)
                    Catch
                        m_hbitmaps(index) = 0
                    End Try
                Catch
                End Try
            End If
            ' Both branches leave here, so the list is never rebuilt once initialised.
            If m_LastObjectName = m_object.objectname Then
                Exit Sub
            Else
                m_LastObjectName = m_object.objectname
                Me.lblTitreRollOVer.Text = m_textroolover + " " + m_object.objectname
                Exit Sub
            End If

        Else

            Me.lblTitreRollOVer.Text = m_textroolover + " " + m_object.objectname

            lbRollOver.ItemsClear()
            lbRollOver.Enabled = True

            'Si des objects possibles
            If lbRollOver.Enabled = True Then

                'Obtention de la liste des objets

                m_kernel.GetListObjectNameFull(LMValues, LMTypes, LMStates, m_hbitmaps, lbRollOver.ItemHeight - 2, lbRollOver.ItemHeight - 2)

                ' Names the event function, e.g. object Button1 with subset Over gives
                ' "Button1_Over_OnMouseEnter", and without a subset "Button1_OnMouseEnter"; the
                ' parser returns the objects it references.
                texte = m_ObjectName + m_SubSet + "_OnMouseEnter"

                scriptparser.GetRollOverObjectsInFunction(m_kernel.LMScript, texte, RollOverObjects)

                ' If the kernel returns no names, the list stays empty and disabled.
                If IsNothing(LMValues) Then
                    'Pas d'objet à prendre en compte, donc désactive les boutons avancés
                    lbRollOver.Enabled = False
                Else

                    ' The fill loop runs from the last index down to 1, so entry 0 is never listed
                    ' and items appear in reverse kernel order.
                    lbRollOver.BeginUpdate()

                    'Remplissage des objets possibles
                    For i = UBound(LMValues) To 1 Step -1

                        'Si ils sont différents de l'objet actif et si le type d'objet est pris en compte
                        If LMValues(i) <> m_object.objectname Then

                            Dim info As String = ""

                            'Si ils sont différents de l'objet actif et si le type d'objet est pris en compte
                            ' MOD 1.6.7
                            ' Test que si l'objet contient un Hide et un Show
                            Dim shape As CLMObject
                            m_kernel.GetObjectFromName(LMValues(i), shape)

                            ' The active object, missing objects and objects lacking either action
                            ' are left out.
                            If Not shape Is Nothing AndAlso IsHaveShowHideActions(shape) Then
                                If Not (shape Is Nothing) Then
                                    info = CType(shape, CLMObject).Info
                                End If
                                lbRollOver.Add(LMValues(i), info, False, m_hbitmaps(i))
                            End If
                        End If
                    Next i


                    'L'objet qui sont dans la fonction Onmouse over
                    If RollOverObjects IsNot Nothing Then
                        ' Each name referenced in OnMouseEnter is matched against every list item;
                        ' names absent from the list are ignored.
                        Dim nbrRollOverObjects As Integer = RollOverObjects.Count - 1

                        'pour tous ces objets la on coche l'objet cible dans la liste
                        For i = 0 To nbrRollOverObjects
                            For j As Integer = 0 To lbRollOver.Items.Count - 1
                                If RollOverObjects(i) = lbRollOver.GetNameItem(j) Then
                                    lbRollOver.SetItemChecked(j, 1 = 1)
                                End If
                            Next
                        Next
                    End If

                    lbRollOver.EndUpdate()

                End If

            End If
        End If

        If m_LastObjectName <> m_object.objectname Then
            m_LastObjectName = m_object.objectname
        End If

        ' Reached only after a full build, since the other branch exits earlier.
        m_blnInitDone = True

    End Sub

    ''' <summary>
    ''' Builds the list on first use, then returns True only when at least one item is ticked.
    ''' </summary>
    Public Function IsDoingSometing() As Boolean
        If m_blnInitDone = False Then
            ActivateForm()
        End If

        IsDoingSometing = False

        If lbRollOver.CheckedItemsCount() <> 0 Then
            IsDoingSometing = True
        End If
    End Function


    Public Sub OK()
        Dim i As Integer
        Dim str As String
        Dim RollOverObjects() As String

        If m_blnInitDone = True Then

            ' Resynchronises the name used in the function names, in case the object was renamed
            ' after the list was built.
            If m_ObjectName <> m_object.objectname Then
                m_ObjectName = m_object.objectname
            End If

            If lbRollOver.Items.Count > 0 Then

                ' Copies ticked names into an array grown one slot at a time; with nothing ticked
                ' it stays Nothing.
                For i = 0 To lbRollOver.CheckedItemsCount() - 1
                    ReDim Preserve RollOverObjects(i)
                    RollOverObjects(i) = lbRollOver.GetCheckedItem(i)
                Next i

                str = m_ObjectName + m_SubSet + "_OnMouseEnter"
                ' OnMouseEnter and OnMouseLeave receive the same list and differ only in the
                ' fourth argument, -1 against 0; the script is read from LMScript and written back
                ' to it.
                scriptparser.SetRollOverObjectsInFunction(m_kernel.LMScript, str, RollOverObjects, -1, m_kernel.LMScript)

                str = m_ObjectName + m_SubSet + "_OnMouseLeave"
                scriptparser.SetRollOverObjectsInFunction(m_kernel.LMScript, str, RollOverObjects, 0, m_kernel.LMScript)

                ' The same ticked names then go to the kernel's HideVisibleStateToObjects.
                m_kernel.HideVisibleStateToObjects(RollOverObjects)

            End If
        End If
    End Sub

    Private Sub RollOverCheckChanged()
        Dim i As Integer
        Dim str As String
        Dim RollOverObjects() As String

        If m_blnInitDone Then

            If m_ObjectName <> m_object.objectname Then
                m_ObjectName = m_object.objectname
            End If

            ' The undo marks and script push bracket the whole rewrite, and the end mark below
            ' runs even when the list is empty.
            m_kernel.UndoPropertyMarkBegin(False)
            m_kernel.PushUndoScript(False)

            If lbRollOver.Items.Count > 0 Then

                For i = 0 To lbRollOver.CheckedItemsCount() - 1
                    ReDim Preserve RollOverObjects(i)
                    RollOverObjects(i) = lbRollOver.GetCheckedItem(i)
                Next i

                str = m_ObjectName + m_SubSet + "_OnMouseEnter"
                ' Same write sequence as OK, so a change to one should be mirrored in the other.
                scriptparser.SetRollOverObjectsInFunction(m_kernel.LMScript, str, RollOverObjects, -1, m_kernel.LMScript)

                str = m_ObjectName + m_SubSet + "_OnMouseLeave"
                scriptparser.SetRollOverObjectsInFunction(m_kernel.LMScript, str, RollOverObjects, 0, m_kernel.LMScript)

                m_kernel.HideVisibleStateToObjects(RollOverObjects)

            End If


            m_kernel.UndoPropertyMarkEnd(False)
        End If
    End Sub
End Class
