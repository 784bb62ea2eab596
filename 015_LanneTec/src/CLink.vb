' Exposes a link branch from the kernel to a Windows Forms PropertyGrid. CLink wraps a branch, an
' object and the kernel. CBrowserWindow shows the new-window options as an expandable sub-object,
' and it works on the same branch and kernel because CLink's Kernel and branch setters hand both
' to it. Each setter that writes a branch value first calls the kernel's PushUndoLink on that
' branch. The window options are hidden whenever the link cannot, or is set not to, open in a new
' window. CLinkCollection presents its links as one grid row per index, and CLinkEditor edits a
' copy of a branch in a modal dialog and copies it back to every selected link on OK.
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' With this converter the grid expands the object under CLink.BrowserWindowProperties, but only
''' while the owning link's BrowserOpenInNewWindow is set.
''' </summary>
<TypeConverter(GetType(CBrowserWindowExpandableObjectConverter))>
Public Class CBrowserWindow
    Inherits GlobalizedObject
    ''' <summary>
    ''' Supplies the localized error texts and caption shown when width, height or window name input
    ''' is rejected.
    ''' </summary>
    Dim m_ResMan As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CBrowserWindow))

    ''' <summary>
    ''' Set only through CLink's Kernel and branch setters; every property below reads or writes
    ''' them directly, so both must be assigned before the grid reads this object.
    ''' </summary>
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    Public m_branch As LMHypKernelWrp11.CLMBranch
    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property BrowserStatus() As Boolean
        Get
            BrowserStatus = m_branch.BrowserStatus
        End Get
        Set(ByVal Value As Boolean)
            ' PushUndoLink gets the branch while it still holds the old value; every Boolean
            ' option below keeps this call-then-write order.
            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserStatus = Value
        End Set
    End Property

    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property BrowserMenuBar() As Boolean
        Get
            BrowserMenuBar = m_branch.BrowserMenuBar
        End Get
        Set(ByVal Value As Boolean)

            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserMenuBar = Value
        End Set
    End Property

    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property BrowserToolBar() As Boolean
        Get
            BrowserToolBar = m_branch.BrowserToolBar
        End Get
        Set(ByVal Value As Boolean)

            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserToolBar = Value
        End Set
    End Property

    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property BrowserScrollBar() As Boolean
        Get
            BrowserScrollBar = m_branch.BrowserScrollBar
        End Get
        Set(ByVal Value As Boolean)

            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserScrollBar = Value
        End Set
    End Property

    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property BrowserResizeEnable() As Boolean
        Get
            BrowserResizeEnable = m_branch.BrowserResizeEnable
        End Get
        Set(ByVal Value As Boolean)

            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserResizeEnable = Value
        End Set
    End Property

    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property BrowserSetDefaultWH() As Boolean
        Get
            BrowserSetDefaultWH = m_branch.BrowserSetDefaultWH
        End Get
        Set(ByVal Value As Boolean)

            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserSetDefaultWH = Value
        End Set
    End Property

    ''' <summary>
    ''' Typed as String so text typed in the grid can be checked here before it reaches the branch,
    ''' which stores an integer.
    ''' </summary>
    Public Property BrowserW() As String
        Get
            BrowserW = m_branch.BrowserW
        End Get
        Set(ByVal Value As String)
            Dim l_ival As Integer
            Try
                ' Non-numeric text makes CInt throw, and an out-of-range number throws explicitly,
                ' so both end in the same Catch; for example "12000" converts but fails the range
                ' test.
                l_ival = CInt(Value)
                ' Both bounds are accepted: 0 and 10000 pass, -1 and 10001 do not.
                If (l_ival < 0 Or l_ival > 10000) Then
                    Throw New Exception("badwidth")
                End If
            Catch
                MsgBox(m_ResMan.GetString("RES_URL_BAD_WIDTH"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                ' Leaves before PushUndoLink and before the write, so a rejected value changes
                ' neither the branch nor the undo history.
                Exit Property
            End Try
            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserW = l_ival
        End Set
    End Property

    Public Property BrowserH() As String
        Get
            BrowserH = m_branch.BrowserH
        End Get
        Set(ByVal Value As String)
            Dim l_ival As Integer
            Try
                ' Same rule as the width: integer text from 0 to 10000 inclusive, anything else
                ' shows the height message and keeps the old value.
                l_ival = CInt(Value)
                If (l_ival < 0 Or l_ival > 10000) Then
                    Throw New Exception("badheight")
                End If
            Catch
                MsgBox(m_ResMan.GetString("RES_URL_BAD_HEIGHT"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Property
            End Try
            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserH = l_ival
        End Set
    End Property

    Public Property BrowserWindowName() As String
        Get
            BrowserWindowName = m_branch.BrowserWindowName
        End Get
        Set(ByVal Value As String)

            ' The name is checked against the kernel by IsObjectNameValid; on rejection nothing is
            ' pushed or written.
            If (Not (New VBHelpers).IsObjectNameValid(m_kernel, Value)) Then
                MsgBox(m_ResMan.GetString("RES_GENERAL_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
                Exit Property
            End If


            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserWindowName = Value
        End Set
    End Property

    Public Overrides Function ToString() As String

        ' Empty text keeps the collapsed row of this sub-object blank beside its expand button.
        ToString = ""

    End Function
End Class

Public Class CBrowserWindowExpandableObjectConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' For a multiple selection the grid passes an array as Instance; if any selected link has
    ''' BrowserOpenInNewWindow off, Nothing is returned and no window options are listed.
    ''' </summary>
    Public Overloads Overrides Function GetProperties(ByVal tdesc As System.ComponentModel.ITypeDescriptorContext, ByVal obj As Object, ByVal attr() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        If (TypeOf tdesc.Instance Is System.Array) Then

            Dim l_i As Object
            Dim l_aNames As System.Array = tdesc.Instance

            For l_i = 0 To l_aNames.Length - 1
                If (CType(l_aNames(l_i), CLink).branch.BrowserOpenInNewWindow = False) Then
                    GetProperties = Nothing
                    Exit Function
                End If
            Next l_i

        Else

            ' Single selection: the instance is cast to CLink, so this converter assumes it is
            ' only reached through a CLink.
            If (CType(tdesc.Instance, CLink).branch.BrowserOpenInNewWindow = False) Then
                GetProperties = Nothing
                Exit Function
            End If

        End If

        ' Reached only when every selected link opens in a new window; the base converter then
        ' lists CBrowserWindow's public properties.
        GetProperties = MyBase.GetProperties(tdesc, obj, attr)
    End Function


    ''' <summary>
    ''' Tells the grid whether to show the expand button at all; it follows the same
    ''' BrowserOpenInNewWindow flag as GetProperties.
    ''' </summary>
    Overrides Overloads Function GetPropertiesSupported(ByVal tdesc As System.ComponentModel.ITypeDescriptorContext) As Boolean

        If (TypeOf tdesc.Instance Is System.Array) Then

            Dim l_i As Object
            Dim l_aNames As System.Array = tdesc.Instance

            For l_i = 0 To l_aNames.Length - 1
                ' The loop exits on its first pass, so for a selection only the first link's flag
                ' decides; the assignment after the loop runs only for an empty array and yields
                ' True.
                GetPropertiesSupported = CType(l_aNames(l_i), CLink).branch.BrowserOpenInNewWindow
                Exit Function
            Next l_i

            GetPropertiesSupported = 1

        Else

            GetPropertiesSupported = CType(tdesc.Instance, CLink).branch.BrowserOpenInNewWindow
            Exit Function

        End If
    End Function
End Class


''' <summary>
''' Expands in the grid through ExpandableObjectConverter and opens CLinkEditor from its row's
''' button.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter)), Editor(GetType(CLinkEditor), GetType(System.Drawing.Design.UITypeEditor))> _
Public Class CLink
    Inherits GlobalizedObject

    Protected m_branch As LMHypKernelWrp11.CLMBranch
    Protected m_object As LMHypKernelWrp11.CLMObject
    Protected m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' Created with the link and kept pointing at this link's kernel and branch by the Kernel and
    ''' branch setters.
    ''' </summary>
    Protected m_browserwindow As CBrowserWindow = New CBrowserWindow
    ''' <summary>
    ''' Optional; when set, BrowserOpenInNewWindow refreshes it so rows appear or vanish at once.
    ''' </summary>
    Public m_propertygrid As PropertyGrid
    Public m_netobject As ClassBasePropertiesObject

    'OVERRIDE fro translate property grid
    Private Sub AddProp(ByVal globalizedProps As PropertyDescriptorCollection, ByVal baseprops As PropertyDescriptorCollection)
        ' Adds every base property wrapped with m_object, except the two window entries, which are
        ' added only while IsCanOpenInNewWindow accepts the current link.
        For Each basepropdesc As PropertyDescriptor In baseprops
            Select Case basepropdesc.Name
                Case "BrowserOpenInNewWindow"
                    If (IsCanOpenInNewWindow(m_branch.LinkTo) = True) Then
                        globalizedProps.Add(New GlobalizedBaseObjectPropertyDescriptor(basepropdesc, Me.m_object))
                    End If
                Case "BrowserWindowProperties"
                    If (IsCanOpenInNewWindow(m_branch.LinkTo) = True) Then
                        globalizedProps.Add(New GlobalizedBaseObjectPropertyDescriptor(basepropdesc, Me.m_object))
                    End If
                Case Else
                    globalizedProps.Add(New GlobalizedBaseObjectPropertyDescriptor(basepropdesc, Me.m_object))
            End Select

        Next
    End Sub

    Public Overrides Function DerivedClassGetPropertiesParam(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection

        ' The collection is built once and cached in globalizedProps, so the window entries
        ' reflect the link as it was at the first call; later calls return the same collection
        ' whatever attributes they pass.
        If (Me.globalizedProps Is Nothing) Then
            Dim baseProps As PropertyDescriptorCollection
            ' Passing True reads the type's own properties without going through a custom type
            ' descriptor on this object.
            baseProps = TypeDescriptor.GetProperties(Me, attributes, True)
            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
            AddProp(Me.globalizedProps, baseProps)
        End If
        Return (Me.globalizedProps)
    End Function

    Public Overrides Function DerivedClassGetProperties() As System.ComponentModel.PropertyDescriptorCollection

        ' Shares the cache with the attribute overload, so whichever of the two runs first fixes
        ' the property set.
        If (Me.globalizedProps Is Nothing) Then
            Dim baseProps As PropertyDescriptorCollection
            baseProps = TypeDescriptor.GetProperties(Me, True)
            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
            AddProp(Me.globalizedProps, baseProps)
        End If
        Return (Me.globalizedProps)

    End Function

    Public Overridable Sub GetEventsName(ByRef EventsName() As String)

        ' A plain link has no events; callers get Nothing rather than an empty array and must test
        ' for it.
        EventsName = Nothing

    End Sub

    Public Overridable Sub GetEventsDescription(ByRef EventsName() As String)

        EventsName = Nothing

    End Sub

    'to override
    Public Overridable Function GetBranchName() As String

        GetBranchName = m_branch.BranchName


    End Function

    ''' <summary>
    ''' Hidden from the grid; the setter also hands the kernel to the shared CBrowserWindow.
    ''' </summary>
    <Browsable(False)> _
    Public Property Kernel() As LMHypKernelWrp11.CLMKernel
        Get
            Kernel = m_kernel
        End Get
        Set(ByVal Value As LMHypKernelWrp11.CLMKernel)
            m_kernel = Value
            m_browserwindow.m_kernel = m_kernel
        End Set
    End Property
    <Browsable(False)> _
    Public Property Objet() As LMHypKernelWrp11.CLMObject
        Get
            Objet = m_object
        End Get
        Set(ByVal Value As LMHypKernelWrp11.CLMObject)
            m_object = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid; must be assigned before any other property is read, since nearly all
    ''' of them go through m_branch, and the setter keeps the CBrowserWindow on the same branch.
    ''' </summary>
    <Browsable(False)> _
    Public Property branch() As LMHypKernelWrp11.CLMBranch
        Get
            branch = m_branch
        End Get
        Set(ByVal Value As LMHypKernelWrp11.CLMBranch)
            m_branch = Value
            m_browserwindow.m_branch = m_branch
        End Set
    End Property

    ''' <summary>
    ''' Read-only text, but the editor button still opens CLinkEditor, which writes to the branch
    ''' itself rather than through this property.
    ''' </summary>
    <Editor(GetType(CLinkEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public ReadOnly Property LinkTo() As String
        Get
            LinkTo = SetTextLink()
        End Get
    End Property

    Public Property Delay() As String
        Get
            Delay = m_branch.delay
        End Get
        Set(ByVal Value As String)
            m_kernel.PushUndoLink(m_branch, True)
            Try
                ' Text that CSng cannot parse is dropped by the empty Catch and the delay stays as
                ' it was; a negative number is clamped, so "-2.5" stores 0.
                m_branch.delay = CSng(Value)
                If (m_branch.delay < 0) Then
                    m_branch.delay = 0
                End If
            Catch
            End Try
        End Set
    End Property

    <TypeConverter(GetType(TrueFalseConverter))>
    Public Property BrowserOpenInNewWindow() As Boolean
        Get
            BrowserOpenInNewWindow = m_branch.BrowserOpenInNewWindow
        End Get
        Set(ByVal Value As Boolean)
            ' Gadget, mailto and empty links are forced to False, so the flag can never be turned
            ' on for them from the grid.
            If (IsCanOpenInNewWindow(m_branch.LinkTo) = False) Then
                Value = False
            End If
            m_kernel.PushUndoLink(m_branch, True)
            m_branch.BrowserOpenInNewWindow = Value

            ' Refreshing makes the grid query the converters again, so the window options show or
            ' hide right after the flag changes.
            If (Not (m_propertygrid Is Nothing)) Then
                m_propertygrid.Refresh()
            End If
        End Set
    End Property

    Public Property BrowserWindowProperties() As CBrowserWindow
        Get
            ' Returns the shared CBrowserWindow whose properties edit this link's branch directly.
            BrowserWindowProperties = m_browserwindow
        End Get
        Set(ByVal Value As CBrowserWindow)
            m_kernel.PushUndoLink(m_branch, True)
            m_browserwindow = Value
        End Set
    End Property


    Public Overrides Function ToString() As String
        ' The collapsed grid row of a link shows the same text as LinkTo.
        Return LinkTo
    End Function

    ''' <summary>
    ''' Only builds display text from the branch; nothing is written back.
    ''' </summary>
    Public Function SetTextLink() As String

        Dim l_sLinkTo As String = m_branch.LinkTo
        Dim l_IdGadget As Integer = m_branch.GadgetID
        ' An empty link gives empty text.
        If (Len(l_sLinkTo) = 0) Then
            SetTextLink = ""
        Else
            ' The first six characters are compared in upper case, so "gadget" also matches, but
            ' only when GadgetID is positive.
            If (UCase(Mid(l_sLinkTo, 1, 6)) = "GADGET" And l_IdGadget > 0) Then

                Dim l_IDgadgets() As Integer
                Dim l_sLabelGadget() As String
                Dim l_i As Integer

                ' Fills parallel arrays of gadget ids and labels; the loop keeps the last label
                ' whose id matches, and with no match the result is just "GADGET : ".
                m_kernel.GetListGadget(l_IDgadgets, l_sLabelGadget)
                Dim l_sTextGadget As String
                For l_i = 0 To UBound(l_IDgadgets)
                    If (l_IDgadgets(l_i) = l_IdGadget) Then

                        l_sTextGadget = l_sLabelGadget(l_i)
                    End If
                Next l_i
                SetTextLink = "GADGET : " & l_sTextGadget
            Else
                ' Other links show RelatifLinkTo directly followed by Parameter, with no separator
                ' added.
                SetTextLink = m_branch.RelatifLinkTo & m_branch.Parameter
            End If
        End If

    End Function

    Public Function IsCanOpenInNewWindow(ByVal LinkTo As String) As Boolean
        ' The decision reads m_branch: a gadget link with positive GadgetID, an empty link, or a
        ' link starting with MAILTO in any case gives False. For example "GADGET" with GadgetID 0
        ' gives True, because the gadget test needs both conditions.
        If (UCase(Mid(m_branch.LinkTo, 1, 6)) = "GADGET" And m_branch.GadgetID > 0) Then
            IsCanOpenInNewWindow = False
        ElseIf (Len(m_branch.LinkTo) = 0) Then
            IsCanOpenInNewWindow = False
        ElseIf (UCase(Mid(m_branch.LinkTo, 1, 6)) = "MAILTO") Then
            IsCanOpenInNewWindow = False
        Else
            IsCanOpenInNewWindow = True
        End If
    End Function
End Class

''' <summary>
''' A typed list of CLink that describes itself to the grid, so each stored link shows as its own
''' expandable row.
''' </summary>
Public Class CLinkCollection
    Inherits CollectionBase
    Implements ICustomTypeDescriptor

    Public Sub Add(ByVal emp As CLink)
        List.Add(emp)
    End Sub

    Public Sub Remove(ByVal emp As CLink)
        List.Remove(emp)
    End Sub

    Default Public Property Items(ByVal index As Integer) As CLink
        Get
            ' The cast expects every stored item to be a CLink; an index outside the list throws
            ' from CollectionBase.
            Items = CType(List(index), CLink)
        End Get
        Set(ByVal Value As CLink)
            List(index) = Value
        End Set
    End Property

    Public Function GetClassName() As String _
        Implements ICustomTypeDescriptor.GetClassName
        ' These members pass True so TypeDescriptor uses default metadata instead of calling back
        ' into this ICustomTypeDescriptor implementation.
        GetClassName = TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetAttributes() As AttributeCollection _
        Implements ICustomTypeDescriptor.GetAttributes
        GetAttributes = TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetComponentName() As String _
        Implements ICustomTypeDescriptor.GetComponentName
        GetComponentName = TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter _
        Implements ICustomTypeDescriptor.GetConverter
        GetConverter = TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor _
        Implements ICustomTypeDescriptor.GetDefaultEvent
        GetDefaultEvent = TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor _
        Implements ICustomTypeDescriptor.GetDefaultProperty
        GetDefaultProperty = TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor( _
        ByVal editorBaseType As Type) As Object _
            Implements ICustomTypeDescriptor.GetEditor
        GetEditor = TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents(ByVal attributes() As Attribute) As _
        EventDescriptorCollection Implements _
            ICustomTypeDescriptor.GetEvents
        GetEvents = TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection _
        Implements ICustomTypeDescriptor.GetEvents
        GetEvents = TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetPropertyOwner( _
        ByVal pd As PropertyDescriptor) As Object _
            Implements ICustomTypeDescriptor.GetPropertyOwner
        ' The collection itself owns every row, and each row descriptor reads its link from it by
        ' index.
        GetPropertyOwner = Me
    End Function

    Public Function GetProperties(ByVal attributes() As Attribute) As _
        PropertyDescriptorCollection Implements _
            ICustomTypeDescriptor.GetProperties
        ' Attribute filters are ignored; the same index-based rows are returned.
        Return GetProperties()
    End Function

    Public Function GetProperties() As PropertyDescriptorCollection _
        Implements ICustomTypeDescriptor.GetProperties
        ' Rebuilt on every call, so after an Add or Remove the rows match the current list; three
        ' links give rows "#0", "#1" and "#2".
        Dim pds As Object = New PropertyDescriptorCollection(Nothing)

        Dim i As Object
        For i = 0 To List.Count - 1
            Dim pd As Object = New CLinkCollectionPropertyDescriptor(Me, i)
            pds.Add(pd)
        Next i

        Return pds

    End Function

End Class

''' <summary>
''' Wraps a base descriptor and keeps a reference to the link it belongs to; read-only state is left
''' to the wrapped descriptor.
''' </summary>
Public Class CLinkPropertyDescriptor
    Inherits GlobalizedPropertyDescriptor

    Public m_link As CLink

    Public Sub New(ByRef basePropertyDescriptor As PropertyDescriptor, ByVal _link As CLink)

        MyBase.New(basePropertyDescriptor)
        m_link = _link

    End Sub

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            IsReadOnly = MyBase.IsReadOnly
        End Get
    End Property
End Class


''' <summary>
''' Stands for one slot of a CLinkCollection, found by the index fixed at construction.
''' </summary>
Public Class CLinkCollectionPropertyDescriptor
    Inherits PropertyDescriptor

    Private collection As CLinkCollection = Nothing
    Private index As Integer = -1

    Public Sub New(ByVal coll As CLinkCollection, ByVal idx As Integer)
        ' The name "#" plus index keeps each row unique even when two links show the same display
        ' name.
        MyBase.New("#" + idx.ToString(), Nothing)
        Me.collection = coll
        Me.index = idx
    End Sub

    Public Overrides ReadOnly Property Attributes() As AttributeCollection
        Get
            Return New AttributeCollection(Nothing)
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return True
    End Function

    Public Overrides ReadOnly Property ComponentType() As Type
        Get
            Return Me.collection.GetType()
        End Get
    End Property


    Public Overrides ReadOnly Property DisplayName() As String
        Get
            ' The row label joins the object's name and the branch name with an underscore, for
            ' example "Button1" and "OnClick" give "Button1_OnClick".
            Dim l_link As CLink = Me.collection(index)
            DisplayName = l_link.Objet.objectname & "_" & l_link.GetBranchName
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        ' The component argument is ignored; the value always comes from the captured collection
        ' and index.
        Return Me.collection(index)
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "#" + index.ToString()
        End Get
    End Property


    Public Overrides ReadOnly Property PropertyType() As Type
        Get
            ' Uses the runtime type of the stored link, so a class derived from CLink shows its
            ' own properties.
            Return Me.collection(index).GetType()
        End Get
    End Property


    Public Overrides Sub ResetValue(ByVal component As Object)
    End Sub


    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Left empty: a row's link cannot be replaced from the grid, only edited through its own
    ''' properties and editor.
    ''' </summary>
    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
    End Sub

End Class

Public Class CLinkCollectionConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destType As System.Type) As Object

        ' Keeps the collapsed row of a link collection blank; other conversions go to the base
        ' converter.
        If (destType Is GetType(String)) And (TypeOf value Is CLinkCollection) Then
            ConvertTo = ""
        Else
            ConvertTo = MyBase.ConvertTo(context, culture, value, destType)
        End If

    End Function
End Class

Public Class CLinkEditor
    Inherits System.Drawing.Design.UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        ' Modal style gives the row an ellipsis button that opens EditValue.
        GetEditStyle = System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        Dim l_branch As LMHypKernelWrp11.CLMBranch
        Dim l_link As CLink
        Dim l_aNames As System.Array

        ' The source link is the first selected item: either a CLink, or the first entry of a
        ' ClassBasePropertiesObject's m_Links.
        If (TypeOf context.Instance Is System.Array) Then

            l_aNames = CType(context.Instance, System.Array)
            If (TypeOf l_aNames(0) Is CLink) Then
                l_link = CType(l_aNames(0), CLink)
            Else
                l_link = CType(CType(l_aNames(0), ClassBasePropertiesObject).m_Links(0), CLink)
            End If
        Else

            If (TypeOf context.Instance Is CLink) Then
                l_link = context.Instance
            Else
                l_link = CType(value, CLink)
            End If
        End If

        ' The dialog edits a fresh copy, so Cancel leaves every original branch untouched.
        l_branch = New LMHypKernelWrp11.CLMBranchClass
        l_link.branch.CopyTo(l_branch)

        Dim l_kernel As LMHypKernelWrp11.CLMKernel
        l_kernel = l_link.Kernel

        Dim l_CofeeLang As String
        ' The application language is read from the kernel and passed to FormBranch.
        l_kernel.GetAppliactionLanguage(l_CofeeLang)

        Dim browform As FormBranch = New FormBranch(l_CofeeLang, l_kernel)
        browform.LmTabBranch1.SetKernel(l_kernel)
        browform.LmTabBranch1.SetBranch(l_branch)

        If browform.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Applies the link rule to the edited copy, so gadget, mailto or empty links never keep
            ' the new-window flag after the dialog closes.
            Dim l_editedlink As CLink = New CLink
            ' Setting branch also sets the throwaway link's CBrowserWindow branch; its kernel
            ' stays unset, which IsCanOpenInNewWindow does not need.
            l_editedlink.branch = l_branch
            If (l_editedlink.IsCanOpenInNewWindow(l_branch.LinkTo) = False) Then
                l_branch.BrowserOpenInNewWindow = False
            End If

            If (TypeOf context.Instance Is System.Array) Then

                Dim l_i As Object
                Dim l_BranchToModify As LMHypKernelWrp11.CLMBranch
                Dim l_aSelection As System.Array = context.Instance

                ' Each selected item gets the edited values: a CLink gives its own branch, any
                ' other item gives branch 0 of its object, and PushUndoLink is called on that
                ' branch before CopyTo overwrites it.
                For l_i = 0 To l_aSelection.Length - 1
                    If (TypeOf l_aSelection(l_i) Is CLink) Then
                        l_BranchToModify = CType(l_aSelection(l_i), CLink).branch
                    Else
                        Dim l_currentobject As LMHypKernelWrp11.CLMObject = CType(l_aSelection(l_i), ClassBasePropertiesObject).m_object
                        l_currentobject.GetBranch(0, l_BranchToModify)
                    End If
                    l_kernel.PushUndoLink(l_BranchToModify, True)
                    l_branch.CopyTo(l_BranchToModify)
                Next l_i

            Else

                If (TypeOf context.Instance Is CLink) Then
                    l_link = context.Instance
                Else
                    l_link = CType(value, CLink)
                End If

                ' Single selection: the target link is picked again the same way as above, then
                ' its branch gets PushUndoLink and the copy.
                l_kernel.PushUndoLink(l_link.branch, True)
                l_branch.CopyTo(l_link.branch)

            End If

            ' Called once, after every target has been pushed and copied, and only when the dialog
            ' returns OK.
            l_kernel.UndoPropertyMarkEnd(True)
            l_kernel.ForceEventObjectModified()

        End If

        ' The dialog is disposed whether or not it returned OK.
        browform.Dispose()
        browform = Nothing

        ' The edits have already been copied into the branches, so the same value object goes back
        ' to the grid.
        EditValue = value

    End Function

End Class
