' Exposes one layout object from the page-editing kernel to a Windows Forms PropertyGrid. Each
' property read is forwarded to the wrapped object, and each write records an undo entry, changes
' the object and asks the kernel to refresh layout. Init and SetObjectBase connect the instance to
' the kernel and the object, load the localized choice labels and build one link per branch of the
' object; every accessor depends on m_kernel and m_object being set first. Grid descriptors are
' built once, filtered by a mobile or desktop exclusion list, and wrapped so they can reach the
' object. Choice properties show localized text and map it back, by position in the matching label
' array, to the integer code stored on the object.
Imports LMHypKernelWrp11
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Web
Imports System.Drawing.Design
Imports LMScriptParserPrj11
Imports LMWebCreatorCommon.Context

''' <summary>
''' Its Overridable members (Init, getExcludedProperties, getPropertyDescriptor and several
''' properties) let a subclass add, hide or reshape grid entries while keeping the undo and relayout
''' pattern used here.
''' </summary>
Public Class ClassBasePropertiesObject
    Inherits GlobalizedObject
    ''' <summary>
    ''' Keyed by this type, it supplies every choice label and error message below. When two labels
    ''' in one array resolve to the same text, the Select Case mappings always pick the first match,
    ''' so a later code can't be chosen from the grid.
    ''' </summary>
    Private m_ResMan As New System.Resources.ResourceManager(GetType(ClassBasePropertiesObject))

    ''' <summary>
    ''' These numbers are written to m_object.floating. The same numbers index m_ResFloating, whose
    ''' three entries hold the labels for NONE, LEFT and RIGHT.
    ''' </summary>
    Public Enum FLOAT
        NONE = 0
        LEFT = 1
        RIGHT = 2
        INHERIT = 3
    End Enum

    ''' <summary>
    ''' Used only by the Name setter to check whether a proposed name is accepted.
    ''' </summary>
    Dim vbhelper As VBHelpers = New VBHelpers()
    Public m_propertygrid As System.Windows.Forms.PropertyGrid

    ''' <summary>
    ''' Label arrays are indexed by the integer code stored on the object; here 0 is none, 1 is left
    ''' and 2 is right for m_object.floating. Init fills them.
    ''' </summary>
    Public m_ResFloating(2)  As String
    ''' <summary>
    ''' Indexed by m_object.IsChildsAlign: 0 none, 1 left, 2 center, 3 right.
    ''' </summary>
    Public m_ResAlign(3) As String
    ''' <summary>
    ''' Indexed by m_object.clear: 0 none, 1 left, 2 right, 3 both; LineBreak reads and writes the
    ''' same field.
    ''' </summary>
    Public m_ResClear(3) As String
    ''' <summary>
    ''' m_ListEffects and m_ListIDApp are parallel arrays: entry i is the display name for effect id
    ''' m_ListIDApp(i). Effect searches them in both directions.
    ''' </summary>
    Public m_ListEffects() As String = Nothing
    ''' <summary>
    ''' The four border-frame lists come back together from one kernel call. They are loaded once
    ''' per instance, the first time Init sees them still Nothing.
    ''' </summary>
    Public m_ListBorderPhysName() As String = Nothing
    Public m_ListBorderLogicName() As String = Nothing
    Public m_ListBorderExtention() As String = Nothing
    Public m_ListBorderPath() As String = Nothing
    Public m_ListIDApp() As Integer
    ''' <summary>
    ''' Holds one CLink per branch of the wrapped object, built by Init and SetObjectBase; Link and
    ''' Links hand it to the editors.
    ''' </summary>
    Public m_Links As New CLinkCollection
    ''' <summary>
    ''' Labels for image-sizing codes 0 to 3, filled by Init.
    ''' </summary>
    Public m_ResImageSizing(4) As String
    ''' <summary>
    ''' Indexed by m_object.DockInParent: 0 none, 1 top, 2 bottom.
    ''' </summary>
    Public m_ResDockInParent(3) As String

    ''' <summary>
    ''' Must run after m_object has been assigned, because the link loop reads m_object.NBranch. It
    ''' rebuilds Links from scratch, so calling it after SetObjectBase replaces those links with
    ''' ones that also carry the kernel.
    ''' </summary>
    Overridable Sub Init(ByVal kernel As Object, ByVal propertygrid As System.Windows.Forms.PropertyGrid)
        Dim branch As CLMBranch
        Dim link As CLink

        m_kernel = kernel

        m_propertygrid = propertygrid

        ' Both kernel lists are fetched only while still Nothing, so a second Init on the same
        ' instance reuses the first result. Effect reads m_ListIDApp together with m_ListEffects
        ' after this call.
        If m_ListEffects Is Nothing Then
            m_kernel.GetListEffectApp(m_ListIDApp, m_ListEffects)
        End If
        If m_ListBorderPhysName Is Nothing Then
            m_kernel.GetListBorderFrames(m_ListBorderPhysName, m_ListBorderLogicName, m_ListBorderPath, m_ListBorderExtention)
        End If

        ' Labels are reloaded on every Init through ResourceManager.GetString, so they follow the
        ' current UI culture at the time of the call.
        m_ResFloating(0) = m_ResMan.GetString("RES_NONE")
        m_ResFloating(1) = m_ResMan.GetString("RES_LEFT")
        m_ResFloating(2) = m_ResMan.GetString("RES_RIGHT")

        m_ResClear(0) = m_ResMan.GetString("RES_NONE")
        m_ResClear(1) = m_ResMan.GetString("RES_LEFT")
        m_ResClear(2) = m_ResMan.GetString("RES_RIGHT")
        m_ResClear(3) = m_ResMan.GetString("RES_BOTH")

        m_ResAlign(0) = m_ResMan.GetString("RES_NONE")
        m_ResAlign(1) = m_ResMan.GetString("RES_LEFT")
        m_ResAlign(2) = m_ResMan.GetString("RES_CENTER")
        m_ResAlign(3) = m_ResMan.GetString("RES_RIGHT")

        m_ResImageSizing(0) = m_ResMan.GetString("RES_IMG_SIZE_NONE")
        m_ResImageSizing(1) = m_ResMan.GetString("RES_IMG_SIZE_BESTFIT")
        m_ResImageSizing(2) = m_ResMan.GetString("RES_IMG_SIZE_FILL")
        m_ResImageSizing(3) = m_ResMan.GetString("RES_IMG_SIZE_ZOOM")

        m_ResDockInParent(0) = m_ResMan.GetString("RES_DOCK_IN_PARENT_NONE")
        m_ResDockInParent(1) = m_ResMan.GetString("RES_DOCK_IN_PARENT_TOP")
        m_ResDockInParent(2) = m_ResMan.GetString("RES_DOCK_IN_PARENT_BOTTOM")

        ' Clearing first keeps the link count equal to the branch count. For example, with 2
        ' branches, SetObjectBase followed by Init leaves 2 links, not 4.
        Links.Clear()
        For i = 0 To m_object.NBranch - 1
            m_object.GetBranch(i, branch)

            ' Each link gets back-references to this wrapper, its branch, the object and the
            ' kernel.
            link = New CLink

            link.m_netobject = Me

            link.branch = branch

            link.Objet = m_object

            link.Kernel = m_kernel

            m_Links.Add(link)
        Next

    End Sub

    ''' <summary>
    ''' Assigns the wrapped object and appends one link per branch without clearing m_Links. Calling
    ''' it twice therefore doubles the links unless Init clears and rebuilds them afterwards. Links
    ''' made here get no kernel reference; only Init's rebuild sets one.
    ''' </summary>
    Public Sub SetObjectBase(ByRef obj As Object)

        Dim branch As CLMBranch
        Dim link As CLink

        m_object = obj

        For i As Integer = 0 To m_object.NBranch - 1
            ' Reset before each call, so if GetBranch writes nothing the link gets Nothing rather
            ' than the branch from the previous pass.
            branch = Nothing
            m_object.GetBranch(i, branch)

            link = New CLink

            link.m_netobject = Me

            link.branch = branch

            link.Objet = obj

            m_Links.Add(link)
        Next
    End Sub

    ''' <summary>
    ''' Every property reads or writes through m_kernel and m_object; both are public and are
    ''' assigned by Init and SetObjectBase.
    ''' </summary>
    <CLSCompliant(False)>
    Public m_kernel As CLMKernel

    <CLSCompliant(False)>
    Public m_object As CLMObject

    ''' <summary>
    ''' Used by RollOver to read function contents out of the kernel's script text.
    ''' </summary>
    <CLSCompliant(False)>
    Public m_scriptparser As CLMScriptParser10 = New CLMScriptParser10()

    ''' <summary>
    ''' Builds the filtered, wrapped descriptor list on the first call and caches it in
    ''' globalizedProps; later calls return the cache unchanged. Attributes passed after the first
    ''' call therefore have no effect. DerivedClassGetProperties shares this cache, so whichever
    ''' method runs first decides its contents.
    ''' </summary>
    Public Overrides Function DerivedClassGetPropertiesParam(attributes() As Attribute) As System.ComponentModel.PropertyDescriptorCollection
        If Me.globalizedProps Is Nothing Then
            ' Passing True for noCustomTypeDesc makes TypeDescriptor ignore this object's custom
            ' type description and reflect the declared properties directly.
            Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True)

            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
            Dim excludedList As List(Of String) = Me.getExcludedProperties()
            For Each basePropertyDescriptor As PropertyDescriptor In baseProps
                ' Exclusion is an exact, case-sensitive name match against the list built for the
                ' current mode.
                If Not excludedList.Contains(basePropertyDescriptor.Name) Then
                    Me.globalizedProps.Add(Me.getPropertyDescriptor(basePropertyDescriptor, Me.m_object))
                End If
            Next
        End If

        Return Me.globalizedProps
    End Function

    ''' <summary>
    ''' Same build and cache as the attribute overload, but without an attribute filter.
    ''' CoreCtx.IsMobile is consulted only while the cache is empty, so a mode change after the
    ''' first build doesn't alter the list.
    ''' </summary>
    Public Overrides Function DerivedClassGetProperties() As System.ComponentModel.PropertyDescriptorCollection
        ' Only create the modified property descriptor collection once
        If Me.globalizedProps Is Nothing Then
            Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, True)

            ' Create a new collection and loop through all the original property descriptors
            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
            Dim excludedList As List(Of String) = Me.getExcludedProperties()
            For Each basePropertyDescriptor As PropertyDescriptor In baseProps
                If Not excludedList.Contains(basePropertyDescriptor.Name) Then
                    ' Create a globalized property using the existing property, and add to the new collection
                    Me.globalizedProps.Add(Me.getPropertyDescriptor(basePropertyDescriptor, Me.m_object))
                End If
            Next
        End If

        Return Me.globalizedProps
    End Function

    ''' <summary>
    ''' Maximize is hidden in both modes. Mobile mode hides free positioning, timing, effect, Clear,
    ''' Padding and Margin. Desktop mode hides the flow-layout entries, so desktop shows Clear while
    ''' mobile shows LineBreak, two views of the same clear field. An override can add names to the
    ''' returned list.
    ''' </summary>
    Public Overridable Function getExcludedProperties() As List(Of String)
        Dim excludedList As List(Of String) = New List(Of String)

        excludedList.Add("Maximize")

        If CoreCtx.IsMobile Then
            excludedList.Add("AspectRatio")

            excludedList.Add("Delai_DisApp")
            excludedList.Add("Delai_App")

            excludedList.Add("Effect")

            excludedList.Add("X")
            excludedList.Add("Y")

            excludedList.Add("Clear")

            excludedList.Add("Padding")
            excludedList.Add("Margin")
        Else
            excludedList.Add("IsFullWidth")
            excludedList.Add("IsChildsAlign")

            excludedList.Add("ImageSizing")
            excludedList.Add("DockInParent")

            excludedList.Add("LineBreak")
        End If

        Return excludedList
    End Function

    ''' <summary>
    ''' Pairs each reflected descriptor with the wrapped object so that reads and writes through the
    ''' grid can reach it. An override can return a different descriptor type; the ByRef parameter
    ''' is never reassigned.
    ''' </summary>
    Public Overridable Function getPropertyDescriptor(ByRef basePropertyDescriptor As PropertyDescriptor,
                                                      _object As CLMObject) As PropertyDescriptor
        Dim objectPD As GlobalizedBaseObjectPropertyDescriptor = New GlobalizedBaseObjectPropertyDescriptor(basePropertyDescriptor, _object)
        Return objectPD
    End Function


    ''' <summary>
    ''' The setter checks the new name in order: not empty, accepted by vbhelper, not already used
    ''' and not "Page". At the first failure it shows one message and leaves the object untouched.
    ''' </summary>
    <GlobalizedCategory("CAT_OPTIONS")>
    Public Overridable Property Name() As String
        Get
            Return m_object.objectname
        End Get

        Set(ByVal Value As String)
            Dim oldname As String

            If Value = "" Then
                MsgBox(m_ResMan.GetString("RES_GENERAL_EMPTY_NAME"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Property
            End If

            If vbhelper.IsObjectNameValid(m_kernel, Value) = False Then
                MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Property
            End If

            ' The code treats a result of -1 from IsObjectNameExist as meaning the name is taken.
            ' "Page" is refused no matter what the kernel reports.
            If m_kernel.IsObjectNameExist(Value) = -1 Or Value = "Page" Then
                MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_NAME_EXISTS"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Property
            End If

            oldname = m_object.objectname

            ' Unlike the other setters, the undo entry here is keyed by the new name Value, which
            ' the object carries after the rename, with oldname as the value to restore.
            m_kernel.PushUndoPropertyBSTR(Value, "ObjectName", oldname, True)
            ' The object is told of the change while it still holds the old name. It is then
            ' renamed, and only after that is the kernel notified with both names.
            Call m_object.ObjectNameChanged(oldname, Value)
            m_object.objectname = Value
            Call m_kernel.NotifyObjectNameChanged(oldname, Value)
        End Set
    End Property

    ''' <summary>
    ''' Always hidden by getExcludedProperties, but still usable from code.
    ''' </summary>
    <GlobalizedCategory("CAT_OPTIONS")>
    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property Maximize() As Boolean
        Get
            Return m_object.IsMaximize
        End Get

        Set(ByVal Value As Boolean)
            Dim oldname As String
            Dim x As Integer
            Dim y As Integer
            Dim w As Integer
            Dim h As Integer

            oldname = m_object.objectname

            ' A snapshot of the whole object is pushed so position and size undo together. The
            ' push happens before the Try, so if anything inside fails the undo entry stays
            ' recorded and the object may be partly changed.
            m_kernel.PushUndoModifyObject(m_object, True)

            Try
                ' True places the object at the origin with the kernel's width and height. False
                ' takes the object's default size and lets the kernel choose a default position
                ' for that size.
                If Value Then
                    x = 0
                    y = 0
                    m_kernel.GetWH(w, h)
                Else
                    m_object.GetDefaultWH(w, h)
                    m_kernel.GetDefaultPosition(x, y, w, h)
                End If

                m_object.IsMaximize = Value
                m_object.x = x
                m_object.y = y
                m_object.w = w
                m_object.h = h

                Call m_kernel.ReflectSizeChange(m_object.objectname)
                ' VB treats any nonzero floating code as True, so boxes are re-placed for left or
                ' right floating only.
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property

    <GlobalizedCategory("CAT_ALIGNMENT")>
    <TypeConverter(GetType(FloatingChoice))>
    Public Property Floating() As String
        Get
            ' The stored code selects the label; for example, floating 2 returns the RES_RIGHT
            ' text.
            Return (m_ResFloating(m_object.floating))
        End Get

        Set(ByVal Value As String)
            ' The mark begin/end pair groups this object's change and the possible parent change
            ' into one undo step.
            Call m_kernel.UndoPropertyMarkBegin(True)
            m_kernel.PushUndoModifyObject(m_object, True)

            ' Text that matches no label leaves floating unchanged, but the undo entry and the
            ' layout refresh still run.
            Select Case Value
                Case m_ResFloating(0)
                    m_object.floating = FLOAT.NONE
                Case m_ResFloating(1)
                    m_object.floating = FLOAT.LEFT
                Case m_ResFloating(2)
                    m_object.floating = FLOAT.RIGHT
            End Select

            ' Making an object float resets its parent's child alignment to 0 (none), inside the
            ' same undo group.
            If m_object.floating Then
                m_kernel.PushUndoModifyObject(m_object.GetParentObject(), True)
                m_object.GetParentObject().IsChildsAlign = 0
            End If
            Call m_kernel.UndoPropertyMarkEnd(True)
            Call m_kernel.ReflectSizeChange(m_object.objectname)
            ' Called unconditionally here, unlike setters that check floating first, so layout is
            ' also recomputed when the new value is NONE.
            Call m_kernel.PlaceFloatingBoxs()
        End Set
    End Property

    <GlobalizedCategory("CAT_ALIGNMENT")>
    <TypeConverter(GetType(ClearChoice))>
    Public Property Clear() As String
        Get
            Return (m_ResClear(m_object.clear))
        End Get

        Set(ByVal Value As String)
            m_kernel.PushUndoModifyObject(m_object, True)

            ' The position in m_ResClear equals the stored code. Unmatched text leaves clear as it
            ' was.
            Select Case Value
                Case m_ResClear(0)
                    m_object.clear = 0
                Case m_ResClear(1)
                    m_object.clear = 1
                Case m_ResClear(2)
                    m_object.clear = 2
                Case m_ResClear(3)
                    m_object.clear = 3
            End Select

            Call m_kernel.ReflectSizeChange(m_object.objectname)
            If m_object.floating Then
                Call m_kernel.PlaceFloatingBoxs()
            End If
        End Set
    End Property

    <GlobalizedCategory("CAT_ALIGNMENT")>
    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property LineBreak() As Boolean
        Get
            ' Any nonzero clear reads as True; for example, clear 1 (left) shows True. Writing
            ' True always stores 3 (both) and False stores 0, so a left or right clear becomes
            ' both once it is set here.
            Return (m_object.clear <> 0)
        End Get

        Set(ByVal Value As Boolean)
            Dim new_clear As Integer

            m_kernel.PushUndoModifyObject(m_object, True)

            new_clear = 0

            If Value Then
                new_clear = 3
            End If

            m_object.clear = new_clear

            Call m_kernel.ReflectSizeChange(m_object.objectname)
            If m_object.floating Then
                Call m_kernel.PlaceFloatingBoxs()
            End If
        End Set
    End Property

    <Browsable(False)>
    Public Property Display() As Boolean
        Get
            ' Only the code 1 counts as displayed; any other stored value, such as 2, reads as
            ' False.
            If m_object.display = 1 Then
                Display = True
            Else
                Display = False
            End If

        End Get
        Set(ByVal Value As Boolean)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyLong(oldname, "display", m_object.display, True)
            ' Exceptions from storing or relayout are swallowed, and the undo entry pushed just
            ' before stays in place.
            Try
                If Value Then
                    m_object.display = 1
                Else
                    m_object.display = 0
                End If

                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Margins pass through to the object as text. The old value is recorded under an upper-case
    ''' key named after the side, then size and, for floating objects, box placement are refreshed;
    ''' exceptions are swallowed. The four side properties below follow the same steps with their
    ''' own keys.
    ''' </summary>
    <GlobalizedCategory("CAT_ALIGNMENT")>
    Public Property Margin() As String
        Get
            Return m_object.margin
        End Get

        Set(ByVal Value As String)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyLong(oldname, "MARGIN", m_object.margin, True)
            Try
                m_object.margin = Value
                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property
    <GlobalizedCategory("CAT_ALIGNMENT")>
    Public Property Margin_Left() As String
        Get
            Return m_object.margin_left
        End Get

        Set(ByVal Value As String)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyLong(oldname, "MARGIN_LEFT", m_object.margin_left, True)
            Try
                m_object.margin_left = Value
                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property
    <GlobalizedCategory("CAT_ALIGNMENT")>
    Public Property Margin_Top() As String
        Get
            Return m_object.margin_top
        End Get

        Set(ByVal Value As String)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyLong(oldname, "MARGIN_TOP", m_object.margin_top, True)
            Try
                m_object.margin_top = Value
                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property
    <GlobalizedCategory("CAT_ALIGNMENT")>
    Public Property Margin_Right() As String
        Get
            Return m_object.margin_right
        End Get

        Set(ByVal Value As String)
            Dim oldname As String
            oldname = m_object.objectname

            m_kernel.PushUndoPropertyLong(oldname, "MARGIN_RIGHT", m_object.margin_right, True)
            Try
                m_object.margin_right = Value
                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property
    <GlobalizedCategory("CAT_ALIGNMENT")>
    Public Property Margin_Bottom() As String
        Get
            Return m_object.margin_bottom
        End Get

        Set(ByVal Value As String)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyLong(oldname, "MARGIN_BOTTOM", m_object.margin_bottom, True)
            Try
                m_object.margin_bottom = Value
                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property

    ''' <summary>
    ''' The padding setters call ReflectPropertyChange instead of ReflectSizeChange. They re-place
    ''' floating boxes when the object has children, rather than when the object itself floats.
    ''' </summary>
    <Browsable(False)>
    <GlobalizedCategory("CAT_CHILDREN_ALIGNMENT")>
    Public Overridable Property Padding() As Integer
        Get
            Return m_object.padding
        End Get

        Set(ByVal Value As Integer)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyBSTR(oldname, "padding", m_object.padding, True)
            Try
                m_object.padding = Value
                Call m_kernel.ReflectPropertyChange(m_object.objectname)
                If m_object.ChildCount() > 0 Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch e As Exception
            End Try
        End Set
    End Property

    <Browsable(False)>
    <GlobalizedCategory("CAT_CHILDREN_ALIGNMENT")>
    Public Overridable Property Padding_Left() As Integer
        Get
            Return m_object.padding_left
        End Get

        Set(ByVal Value As Integer)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyBSTR(oldname, "padding_left", m_object.padding_left, True)
            Try
                m_object.padding_left = Value
                Call m_kernel.ReflectPropertyChange(m_object.objectname)
                If m_object.ChildCount() > 0 Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch e As Exception
            End Try
        End Set
    End Property
    <Browsable(False)>
    <GlobalizedCategory("CAT_CHILDREN_ALIGNMENT")>
    Public Overridable Property Padding_Top() As Integer
        Get
            Return m_object.padding_top
        End Get

        Set(ByVal Value As Integer)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyBSTR(oldname, "padding_top", m_object.padding_top, True)
            Try
                m_object.padding_top = Value
                Call m_kernel.ReflectPropertyChange(m_object.objectname)
                If m_object.ChildCount() > 0 Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch e As Exception
            End Try
        End Set
    End Property
    <Browsable(False)>
    <GlobalizedCategory("CAT_CHILDREN_ALIGNMENT")>
    Public Overridable Property Padding_Right() As Integer
        Get
            Return m_object.padding_right
        End Get

        Set(ByVal Value As Integer)
            Dim oldname As String


            oldname = m_object.objectname

            m_kernel.PushUndoPropertyBSTR(oldname, "padding_right", m_object.padding_right, True)
            Try
                m_object.padding_right = Value
                Call m_kernel.ReflectPropertyChange(m_object.objectname)
                ' Of the padding sides, only the right side also reflects a size change after the
                ' property change.
                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.ChildCount() > 0 Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch e As Exception
            End Try
        End Set
    End Property

    <Browsable(False)>
    <GlobalizedCategory("CAT_CHILDREN_ALIGNMENT")>
    Public Overridable Property Padding_Bottom() As Integer
        Get
            Return m_object.padding_bottom
        End Get

        Set(ByVal Value As Integer)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyBSTR(oldname, "padding_bottom", m_object.padding_bottom, True)
            Try
                m_object.padding_bottom = Value
                Call m_kernel.ReflectPropertyChange(m_object.objectname)
                If m_object.ChildCount() > 0 Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch e As Exception
            End Try
        End Set

    End Property

    <GlobalizedCategory("CAT_DIMENSIONS")>
    Public Property X() As String
        Get
            Dim full_x As Integer
            Dim y As Integer
            Dim w As Integer
            Dim h As Integer

            ' The first four arguments are zero inputs, and the last four receive the full-size
            ' box. The getter returns x as text through VB's implicit conversion.
            m_object.CalculElementToFullSize(0, 0, 0, 0, full_x, y, w, h)

            Return full_x
        End Get

        Set(ByVal Value As String)
            Dim old_x As Integer
            Dim old_y As Integer
            Dim old_w As Integer
            Dim old_h As Integer

            Dim oldname As String

            ' While the object is maximized, position and size edits are ignored without any
            ' message.
            If m_object.IsMaximize = False Then

                oldname = m_object.objectname

                m_kernel.PushUndoModifyObject(m_object, True)
                Try
                    ' This is a round trip: the current full-size box is read, the new left value
                    ' replaces its x input, and CalculFullSizeToElement writes element coordinates
                    ' back into the old_ variables. Only x is stored afterwards.
                    m_object.CalculElementToFullSize(0, 0, 0, 0, old_x, old_y, old_w, old_h)
                    m_object.CalculFullSizeToElement(Value, old_y, old_w, old_h, old_x, old_y, old_w, old_h)

                    m_object.x = old_x

                    Call m_kernel.ReflectSizeChange(m_object.objectname)
                    If m_object.floating Then
                        Call m_kernel.PlaceFloatingBoxs()
                    End If
                Catch
                    ' Any exception from the conversion calls or the relayout shows the bad-left
                    ' message; the undo snapshot pushed before the Try remains.
                    MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_LEFT"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                End Try
            End If
        End Set
    End Property

    <GlobalizedCategory("CAT_DIMENSIONS")>
    Public Property Y() As String
        Get
            Dim x As Integer
            Dim full_y As Integer
            Dim w As Integer
            Dim h As Integer

            m_object.CalculElementToFullSize(0, 0, 0, 0, x, full_y, w, h)

            Return full_y
        End Get

        Set(ByVal Value As String)
            Dim old_x As Integer
            Dim old_y As Integer
            Dim old_w As Integer
            Dim old_h As Integer

            Dim oldname As String

            If m_object.IsMaximize = False Then

                oldname = m_object.objectname

                m_kernel.PushUndoModifyObject(m_object, True)
                Try
                    m_object.CalculElementToFullSize(0, 0, 0, 0, old_x, old_y, old_w, old_h)
                    ' Same round trip as X, with the new value in the y slot and only y stored.
                    m_object.CalculFullSizeToElement(old_x, Value, old_w, old_h, old_x, old_y, old_w, old_h)

                    m_object.y = old_y

                    Call m_kernel.ReflectSizeChange(m_object.objectname)
                    If m_object.floating Then
                        Call m_kernel.PlaceFloatingBoxs()
                    End If
                Catch
                    MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_TOP"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                End Try
            End If
        End Set
    End Property

    <GlobalizedCategory("CAT_DIMENSIONS")>
    Public Property Width() As String
        Get
            Dim x As Integer
            Dim y As Integer
            Dim w As Integer
            Dim h As Integer

            m_object.CalculElementToFullSize(0, 0, 0, 0, x, y, w, h)

            Width = w
        End Get

        Set(ByVal Value As String)
            Dim old_x As Integer
            Dim old_y As Integer
            Dim old_w As Integer
            Dim old_h As Integer

            Dim oldname As String

            If m_object.IsMaximize = False Then

                oldname = m_object.objectname

                ' When the edited object is the page itself, a page-level undo entry is pushed
                ' before the object snapshot.
                If (Me.Name = m_kernel.GetPageObjectName) Then
                    m_kernel.PushUndoPageChange()
                End If

                m_kernel.PushUndoModifyObject(m_object, True)

                Try
                    m_object.CalculElementToFullSize(0, 0, 0, 0, old_x, old_y, old_w, old_h)
                    ' The new value goes in the width slot; only w is written back.
                    m_object.CalculFullSizeToElement(old_x, old_y, Value, old_h, old_x, old_y, old_w, old_h)

                    m_object.w = old_w

                    Call m_kernel.ReflectSizeChange(m_object.objectname)
                    If m_object.floating Then
                        Call m_kernel.PlaceFloatingBoxs()
                    End If
                Catch
                    MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_WIDTH"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                End Try
            End If
        End Set
    End Property

    <GlobalizedCategory("CAT_DIMENSIONS")>
    Public Property Height() As String
        Get
            Dim x As Integer
            Dim y As Integer
            Dim w As Integer
            Dim h As Integer

            m_object.CalculElementToFullSize(0, 0, 0, 0, x, y, w, h)

            Height = h
        End Get

        Set(ByVal Value As String)
            Dim old_x As Integer
            Dim old_y As Integer
            Dim old_w As Integer
            Dim old_h As Integer

            Dim oldname As String

            If m_object.IsMaximize = False Then

                oldname = m_object.objectname

                m_kernel.PushUndoModifyObject(m_object, True)

                Try
                    m_object.CalculElementToFullSize(0, 0, 0, 0, old_x, old_y, old_w, old_h)
                    ' The new value goes in the height slot; only h is written back.
                    m_object.CalculFullSizeToElement(old_x, old_y, old_w, Value, old_x, old_y, old_w, old_h)

                    m_object.h = old_h

                    Call m_kernel.ReflectSizeChange(m_object.objectname)
                    If m_object.floating Then
                        Call m_kernel.PlaceFloatingBoxs()
                    End If
                Catch
                    MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_HEIGHT"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                End Try
            End If
        End Set
    End Property

    <Browsable(False)>
    <GlobalizedCategory("CAT_OPTIONS")>
    <TypeConverter(GetType(AlignChoice))>
    Public Overridable Property IsChildsAlign() As String
        Get
            Return (m_ResAlign(m_object.IsChildsAlign))
        End Get

        Set(ByVal Value As String)
            Call m_kernel.UndoPropertyMarkBegin(True)

            m_kernel.PushUndoModifyObject(m_object, True)
            ' Child names are collected before the mapping, because every child's floating is
            ' rewritten below.
            Dim aaa() As String
            m_object.GetChildsName(aaa)

            Dim newFloagting As FLOAT

            ' The alignment code also decides each child's floating: right (3) makes children
            ' float right, and none, left and center make them float left. For example, choosing
            ' center stores 2 and sets every child's floating to 1.
            Select Case Value
                Case m_ResAlign(0)
                    m_object.IsChildsAlign = 0
                    newFloagting = FLOAT.LEFT
                Case m_ResAlign(1)
                    m_object.IsChildsAlign = 1
                    newFloagting = FLOAT.LEFT
                Case m_ResAlign(2)
                    m_object.IsChildsAlign = 2
                    newFloagting = FLOAT.LEFT
                Case m_ResAlign(3)
                    m_object.IsChildsAlign = 3
                    newFloagting = FLOAT.RIGHT
            End Select


            ' Children are looked up by name, and names the kernel can't resolve are skipped. Each
            ' child change gets its own undo entry inside the same mark group.
            For i = 0 To UBound(aaa)
                Dim objch As CLMObject
                m_kernel.GetObjectFromName(aaa(i), objch)
                If objch IsNot Nothing Then
                    m_kernel.PushUndoModifyObject(objch, True)
                    objch.floating = newFloagting
                End If
            Next

            Call m_kernel.UndoPropertyMarkEnd(True)
            Call m_kernel.ReflectSizeChange(m_object.objectname)
            Call m_kernel.PlaceFloatingBoxs()
        End Set
    End Property

    <Browsable(False)>
    <GlobalizedCategory("CAT_ALIGNMENT")>
    <TypeConverter(GetType(DockInParentChoice))>
    Public Overridable Property DockInParent() As String
        Get
            Return (m_ResDockInParent(m_object.DockInParent))
        End Get

        Set(ByVal Value As String)
            Dim new_dip As Integer

            Call m_kernel.UndoPropertyMarkBegin(True)

            m_kernel.PushUndoModifyObject(m_object, True)

            ' Unmatched text counts as 0 (undocked), unlike the other choice setters, which leave
            ' the stored value unchanged.
            new_dip = 0
            Select Case Value
                Case m_ResDockInParent(0)
                    new_dip = 0
                Case m_ResDockInParent(1)
                    new_dip = 1
                Case m_ResDockInParent(2)
                    new_dip = 2
            End Select

            ' Docking to top or bottom forces float left, full width (-1, the COM True value) and
            ' zero margins. Undocking only writes 0 and keeps whatever docking had set.
            If new_dip <> 0 Then
                m_object.floating = 1
                m_object.IsFullWidth = -1
                m_object.margin = 0
                m_object.margin_bottom = 0
                m_object.margin_left = 0
                m_object.margin_right = 0
                m_object.margin_top = 0

                Dim aaa() As String
                ' Any sibling (the parent's children, including this object) already docked to the
                ' same edge is reset to 0, each with its own undo entry. For example, if A is
                ' docked top and B is set to top, A becomes 0 and B becomes 1.
                m_object.GetParentObject().GetChildsName(aaa)
                For i As Integer = 0 To UBound(aaa)
                    Dim Co As CLMObject
                    m_kernel.GetObjectFromName(aaa(i), Co)

                    If (Co IsNot Nothing) AndAlso (Co.DockInParent = new_dip) Then
                        m_kernel.PushUndoModifyObject(Co, True)
                        Co.DockInParent = 0
                    End If

                Next
            End If

            ' Written after the sibling loop, so this object ends up with new_dip even if the loop
            ' reset it.
            m_object.DockInParent = new_dip

            Call m_kernel.UndoPropertyMarkEnd(True)

            Call m_kernel.ReflectSizeChange(m_object.objectname)
            Call m_kernel.PlaceFloatingBoxs()
        End Set
    End Property

    <GlobalizedCategory("CAT_DIMENSIONS")>
    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property IsFullWidth() As Boolean
        Get
            Return (m_object.IsFullWidth)
        End Get

        Set(ByVal Value As Boolean)
            Dim oldname As String
            Dim x As Integer
            Dim y As Integer
            Dim w As Integer
            Dim h As Integer

            oldname = m_object.objectname

            m_kernel.PushUndoModifyObject(m_object, True)
            Try
                ' Turning full width on sets x to 0, keeps y, takes the kernel's width and keeps
                ' the height, after saving prev_w and prev_h. For example, a width of 300 is
                ' saved; turning the option off later restores w to 300 with x at 0.
                If Value Then
                    x = 0
                    y = m_object.y
                    m_kernel.GetWH(w, h)
                    h = m_object.h
                    m_object.prev_h = m_object.h
                    m_object.prev_w = m_object.w
                Else
                    ' In this branch x keeps its default 0 and y keeps the current position,
                    ' with the saved width.
                    y = m_object.y
                    w = m_object.prev_w
                End If

                m_object.IsFullWidth = Value
                ' IsBlockedX mirrors the full-width flag. Only x, y and w are written back; h
                ' isn't.
                m_object.IsBlockedX = Value
                m_object.x = x
                m_object.y = y
                m_object.w = w


                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property

    <GlobalizedCategory("CAT_APPEARDISAPPEAR")>
    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property Visible() As Boolean
        Get
            Return m_object.IsInitialyVisible
        End Get

        Set(ByVal Value As Boolean)
            Dim oldname As String

            oldname = m_object.objectname

            ' The previous initial-visibility flag is recorded under the object's name before it
            ' changes.
            m_kernel.PushUndoPropertyBoolean(oldname, "IsInitialyVisible", m_object.IsInitialyVisible, True)
            Try
                m_object.IsInitialyVisible = Value
                Call m_kernel.ReflectSizeChange(m_object.objectname)
                If m_object.floating Then
                    Call m_kernel.PlaceFloatingBoxs()
                End If
            Catch
            End Try
        End Set
    End Property


    <Browsable(False)>
    <GlobalizedCategory("CAT_APPEARDISAPPEAR")>
    <TypeConverter(GetType(TrueFalseConverter))> Public Property PublishOnInternet() As Boolean
        Get
            Return m_object.PublishOnInternet
        End Get
        Set(ByVal Value As Boolean)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyBoolean(oldname, "PublishOnInternet", m_object.PublishOnInternet, True)
            ' Only the undo entry and the stored flag change; no layout refresh follows.
            m_object.PublishOnInternet = Value
        End Set
    End Property
    <GlobalizedCategory("CAT_APPEARDISAPPEAR")>
    Public Property Delai_App() As String
        Get
            Return m_object.DelayApp
        End Get

        Set(ByVal Value As String)
            Dim oldname As String

            oldname = m_object.objectname

            ' The delay is recorded through the Double undo variant. Any exception while storing
            ' the text shows the bad-delay message, and no relayout follows; Delai_DisApp works
            ' the same way for DelayDisp.
            m_kernel.PushUndoPropertyDouble(oldname, "DelayApp", m_object.DelayApp, True)
            Try
                m_object.DelayApp = Value
            Catch
                MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_APP_DELAY"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            End Try
        End Set
    End Property

    <GlobalizedCategory("CAT_APPEARDISAPPEAR")>
    Public Property Delai_DisApp() As String
        Get
            Return m_object.DelayDisp
        End Get

        Set(ByVal Value As String)
            Dim oldname As String

            oldname = m_object.objectname

            m_kernel.PushUndoPropertyDouble(oldname, "DelayDisp", m_object.DelayDisp, True)
            Try
                m_object.DelayDisp = Value
            Catch
                MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_DISP_DELAY"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            End Try
        End Set
    End Property

    <GlobalizedCategory("CAT_APPEARDISAPPEAR")>
    <TypeConverter(GetType(EffectList))>
    Public Property Effect() As String
        Get
            ' Maps the stored effect id to its name by a linear search of the parallel arrays; an
            ' unknown id falls back to the first name. For example, with ids {0,5,9} and names
            ' {N0,N5,N9}, id 9 gives N9 and id 7 gives N0.
            For i = 0 To UBound(m_ListIDApp)
                If m_object.EffectAppId = m_ListIDApp(i) Then
                    Return m_ListEffects(i)
                End If
            Next
            Return m_ListEffects(0)
        End Get

        Set(ByVal Value As String)
            ' Maps a name to the id at the same index. A name not in the list leaves EffectAppId
            ' unchanged.
            For i = 0 To UBound(m_ListEffects)
                If Value = m_ListEffects(i) Then
                    m_object.EffectAppId = m_ListIDApp(i)
                    Exit Property
                End If
            Next
        End Set
    End Property

    <Browsable(False)>
    <GlobalizedCategory("CAT_LINKSACTIONS")>
    <Editor(GetType(CLinkEditor), GetType(UITypeEditor))>
    Public Property Link() As CLink
        Get
            ' Exposes only the first link, or Nothing when the object has no branches.
            If m_Links.Count = 0 Then
                Return Nothing
            Else
                Return m_Links(0)
            End If
        End Get

        Set(ByVal Value As CLink)
            ' Count is used as a Boolean, so the first slot is replaced only when the collection
            ' is non-empty.
            If m_Links.Count Then
                m_Links(0) = Value
            End If
        End Set
    End Property

    <Browsable(False)>
    <GlobalizedCategory("CAT_LINKSACTIONS")>
    <TypeConverter(GetType(CLinkCollectionConverter))>
    <Editor(GetType(CLinksEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Links() As CLinkCollection
        Get
            ' Returns the shared collection itself; callers can change its contents but can't
            ' replace the reference.
            Return m_Links
        End Get
    End Property

    <Browsable(False)>
    <GlobalizedCategory("CAT_LINKSACTIONS")>
    <Editor(GetType(CToolTipEditor), GetType(UITypeEditor))>
    Public Property ToolTip() As String
        Get
            Return m_object.TextToolTip
        End Get

        Set(ByVal Value As String)
            Dim oldname As String

            oldname = m_object.objectname

            ' The old tooltip text is recorded as a string undo entry; no layout refresh follows.
            m_kernel.PushUndoPropertyBSTR(oldname, "TextToolTip", m_object.TextToolTip, True)
            m_object.TextToolTip = Value
        End Set
    End Property


    <Browsable(False)>
    <GlobalizedCategory("CAT_LINKSACTIONS")>
    <TypeConverter(GetType(StringComboNoEditableConverter))>
    <Editor(GetType(CRollOverEditor), GetType(UITypeEditor))>
    Public Property RollOver() As String
        Get
            ' Looks in the kernel's script for the function named after the object plus
            ' "_OnMouseEnter" and joins the rollover object names found there with commas. For
            ' example, for object Btn1 with results {ImgA, ImgB}, the value is "ImgA,ImgB"; if
            ' nothing is found, it is the empty string.
            Dim ss As String = m_object.objectname & "_OnMouseEnter"
            Dim tabo() As String
            m_scriptparser.GetRollOverObjectsInFunction(Me.m_kernel.LMScript, ss, tabo)

            Dim res = ""
            If tabo IsNot Nothing Then
                For i = 0 To UBound(tabo)
                    If i <> 0 Then
                        res = res + ","
                    End If
                    res = res + tabo(i)
                Next
            End If

            Return res
        End Get

        Set(ByVal Value As String)
        End Set
    End Property

    <Browsable(False)>
    <GlobalizedCategory("CAT_LINKSACTIONS")>
    <TypeConverter(GetType(StringComboNoEditableConverter))>
    <Editor(GetType(CEventActionEditor), GetType(UITypeEditor))>
    Public Property Event_Action() As String
        Get
            Return ""
        End Get

        Set(ByVal Value As String)
        End Set
    End Property

End Class
