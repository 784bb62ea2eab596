' Exposes one menu item to a PropertyGrid: the outer object's properties read and write the
' underlying CLMMenuItem, CLMMenu and kernel, and two nested objects forward each visual setting
' to the item's PropsNormal or PropsOver. The constructor only creates a link and loads the
' localized style names. Init must then supply the kernel, grid, menu, item and list box before
' any property is read, and it builds both nested objects sharing those references. Each object
' caches its property descriptors in globalizedProps. Setters that change which settings apply
' clear that cache and refresh the grid so the list is rebuilt, and caption edits repaint the
' selected list box entry.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms
Imports LMHYPMENUWRP11
Imports LanneTec
Imports LMHypKernelWrp11
Imports LMScriptParserPrj11

Partial Public Class NETComClassMenuItem
    Inherits GlobalizedObject

    ''' <summary>
    ''' Kernel, grid, menu and item references stay Nothing until Init stores them, and the
    ''' item-level getters and setters dereference them.
    ''' </summary>
    Public m_kernel As CLMKernel
    Public m_menu As CLMMenu
    Public m_menuItem As CLMMenuItem
    Public m_propertygrid As PropertyGrid
    ''' <summary>
    ''' Each instance builds its own script parser, which RollOver uses to read roll-over objects
    ''' from the kernel's script.
    ''' </summary>
    Public m_scriptparser As CLMScriptParser10 = New CLMScriptParser10Class()
    ''' <summary>
    ''' List box whose selected entry is repainted when a caption changes.
    ''' </summary>
    Public m_listbox As ListBox
    ''' <summary>
    ''' Three localized style names indexed by the TS_ constants below; the nested Style properties
    ''' translate between these strings and the numeric codes.
    ''' </summary>
    Public m_StyleChoice(2) As String

    Public m_PropsNormal As CPropsNormal
    Public m_PropsOver As CPropsOver
    ''' <summary>
    ''' Numeric style codes stored in PropsNormal.Style and PropsOver.Style; they also serve as
    ''' indexes into m_StyleChoice.
    ''' </summary>
    Public Const TS_ENGRAVED As Integer = 0
    Public Const TS_NONE As Integer = 1
    Public Const TS_EMBOSSED As Integer = 2

    ''' <summary>
    ''' Runs before Init, so it touches only the link and the style names, never the kernel or menu
    ''' item.
    ''' </summary>
    Public Sub New()

        Me.m_link = New CLink()

        ' Declared as Object, so GetString is bound at run time; the strings come from the
        ' resources of UCLabelProps under its radio button keys.
        Dim resources As Object = New System.Resources.ResourceManager(GetType(UCLabelProps))

        Me.m_StyleChoice(0) = resources.GetString("radEngraved.Text")
        Me.m_StyleChoice(1) = resources.GetString("radNone.Text")
        Me.m_StyleChoice(2) = resources.GetString("radEmbossed.Text")

    End Sub
    ''' <summary>
    ''' Must run after construction and before the grid reads any property; it creates PropsNormal
    ''' and PropsOver, which share the same menu, item and kernel.
    ''' </summary>
    Public Sub Init(ByVal _kernel As CLMKernel _
                    , _propertygrid As PropertyGrid _
                    , ByRef menu As CLMMenu _
                    , ByRef menuitem As CLMMenuItem _
                    , ByRef _listbox As ListBox)
        Dim branch As CLMBranch
        Me.m_kernel = _kernel
        Me.m_propertygrid = _propertygrid
        Me.m_menu = menu
        Me.m_menuItem = menuitem
        Me.m_listbox = _listbox

        ' GetBranch fills branch through its ByRef argument; the link is then pointed at that
        ' branch and given the same kernel and grid.
        Me.m_menuItem.GetBranch(branch)
        Me.m_link.branch = branch
        Link.Kernel = Me.m_kernel
        Me.m_link.m_propertygrid = Me.m_propertygrid

        ' Both nested objects get a back-reference to this object so they can reach m_StyleChoice
        ' and m_propertygrid.
        Me.m_PropsNormal = New CPropsNormal(Me, menu, Me.m_menuItem, Me.m_kernel)
        Me.m_PropsOver = New CPropsOver(Me, menu, Me.m_menuItem, Me.m_kernel)
    End Sub

    '------------------------------------------------------------------------------------------------
    'Comportement de la PROPERTY GRID
    '------------------------------------------------------------------------------------------------

    '------------------------------------------------------
    'GetProperties
    '-------------------------------------------------------

    Public Overrides Function DerivedClassGetPropertiesParam(ByVal attributes() As System.Attribute) As ComponentModel.PropertyDescriptorCollection

        'Get the collection of properties
        If (Me.globalizedProps Is Nothing) Then

            ' Built only while globalizedProps is Nothing; later calls return the cached
            ' collection whatever attributes they pass.
            Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True)

            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)

            ' Every reflected property is kept and wrapped in a CMenuItemPropertyDescriptor bound
            ' to this object, so the wrapper sits between the grid and each property.
            For Each oProp As PropertyDescriptor In baseProps

                'add a GlobalizationPropertyDescriptor in the properties list for each property

                Me.globalizedProps.Add(New CMenuItemPropertyDescriptor(oProp, Me))

            Next oProp
        End If
        Return Me.globalizedProps

    End Function
    Public Overrides Function DerivedClassGetProperties() As ComponentModel.PropertyDescriptorCollection

        'Get the collection of properties
        If (Me.globalizedProps Is Nothing) Then

            ' Same caching and wrapping without an attribute filter; whichever of the two builders
            ' runs first fills the shared cache.
            Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, True)

            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)

            For Each oProp As PropertyDescriptor In baseProps

                'add a GlobalizationPropertyDescriptor in the properties list for each property

                Me.globalizedProps.Add(New CMenuItemPropertyDescriptor(oProp, Me))

            Next oProp
        End If
        Return Me.globalizedProps

    End Function

    '****************************PROPRIETES**************************************
    Public ReadOnly Property Name As String
        Get
            ' Joins menu object name and item logical name with an underscore, e.g. "Menu1" and
            ' "Item2" give "Menu1_Item2"; RollOver builds its script function name from the same
            ' parts.
            Name = Me.m_menu.ObjectName & "_" & Me.m_menuItem.LogicalName
        End Get
    End Property

    Public Property TextNormal As String
        Get

            Return Me.m_menuItem.CaptionNormal

        End Get
        Set(ByVal value As String)

            Me.m_menuItem.CaptionNormal = value
            ' Repaints only the selected entry's rectangle so the new caption shows; an item must
            ' be selected, since SelectedIndex goes straight to GetItemRectangle.
            Me.m_listbox.Invalidate(Me.m_listbox.GetItemRectangle(Me.m_listbox.SelectedIndex))

        End Set
    End Property

    Public Property TextOver As String

        Get

            Return Me.m_menuItem.CaptionRollover

        End Get
        Set(ByVal value As String)

            Me.m_menuItem.CaptionRollover = value
            ' Same repaint as TextNormal, for the roll-over caption.
            Me.m_listbox.Invalidate(Me.m_listbox.GetItemRectangle(Me.m_listbox.SelectedIndex))

        End Set
    End Property

    <Editor(GetType(CMenuItemLinkEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , GlobalizedCategoryAttribute("CAT_LINKSACTIONS")> _
    Public Overloads Property Link As CLink
        Get
            ' Backed by the field that the constructor fills with a new CLink.
            Return Me.m_link
        End Get
        Set(ByVal value As CLink)
            ' Only the field changes; Init's branch, kernel and grid setup is not applied to the
            ' new link here.
            Me.m_link = value
        End Set
    End Property
    '-------------------------------------------------------------------------------------------
    ' TOOLTIP
    '-------------------------------------------------------------------------------------------
    <Editor(GetType(CMenuItemToolTipEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , GlobalizedCategoryAttribute("CAT_LINKSACTIONS")> _
    Public Property ToolTip() As String
        Get
            Dim menutooltip As CLMToolTip
            ' GetToolTip returns the item's tooltip object through its ByRef argument, and the
            ' getter reads its Message.
            Me.m_menuItem.GetToolTip(menutooltip)
            Return menutooltip.Message
        End Get

        Set(ByVal Value As String)
            Dim menutooltip As CLMToolTip
            ' The new text goes into the tooltip object GetToolTip hands back, with no separate
            ' store call afterwards.
            Me.m_menuItem.GetToolTip(menutooltip)
            menutooltip.Message = Value
        End Set
    End Property

    <TypeConverter(GetType(StringComboNoEditableConverter)) _
    , GlobalizedCategoryAttribute("CAT_LINKSACTIONS") _
    , Editor(GetType(CMenuItemRollOverEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property RollOver() As String
        Get
            Dim fonctionmouseenter As Object
            Dim objectsname() As String
            Dim i As Object
            Dim buffer As Object

            ' Builds the name of the item's mouse-enter script function, e.g.
            ' "Menu1_Item2_OnMouseEnter".
            fonctionmouseenter = Me.m_menu.ObjectName & "_" & Me.m_menuItem.LogicalName & "_OnMouseEnter"
            ' The parser scans that function in the kernel's script and fills objectsname by
            ' reference with the roll-over object names it finds; the array may come back Nothing.
            m_scriptparser.GetRollOverObjectsInFunction( _
                Me.m_kernel.LMScript, fonctionmouseenter, objectsname)

            buffer = ""
            If Not objectsname Is Nothing Then
                ' Joins names with commas and no spaces: {"imgA","imgB"} yields "imgA,imgB", and a
                ' Nothing array yields "".
                For i = 0 To UBound(objectsname, 1) Step 1
                    If i <> 0 Then
                        buffer = buffer + ","
                    End If
                    buffer = buffer + objectsname(i)
                Next
            End If

            RollOver = buffer

        End Get
        Set(ByVal Value As String)
            'connection geree dans l'editeur
        End Set
    End Property

    <TypeConverter(GetType(StringComboNoEditableConverter)) _
     , GlobalizedCategoryAttribute("CAT_LINKSACTIONS") _
     , Editor(GetType(CMenuItemEventActionEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Event_Action() As String

        Get
            ' The grid always shows an empty value in this row.
            Return ""

        End Get
        Set(ByVal value As String)
            'connection geree dans l'editeur

        End Set
    End Property

    <TypeConverter(GetType(TrueFalseConverter))> _
    Public Property Override As Boolean
        Get
            Return Me.m_menuItem.IsOverride
        End Get
        Set(ByVal value As Boolean)
            Me.m_menuItem.IsOverride = value
            ' Refreshes the whole grid so other rows show values consistent with the new flag.
            Me.m_propertygrid.Refresh()
        End Set
    End Property

    Public Property PropsNormal As CPropsNormal
        Get
            Return Me.m_PropsNormal

        End Get
        Set(ByVal value As CPropsNormal)
            Me.m_PropsNormal = value
        End Set
    End Property
    Public Property PropsOver As CPropsOver
        Get
            Return Me.m_PropsOver
        End Get

        Set(ByVal Value As CPropsOver)
            Me.m_PropsOver = Value
        End Set
    End Property

    <TypeConverter(GetType(CExpandableObjectConverter))> _
    Partial Public Class CMenuProps
        Inherits GlobalizedObject
        ''' <summary>
        ''' Back-reference to the owning item object, giving access to its grid and style names and,
        ''' through the editors, its kernel.
        ''' </summary>
        Public m_netclassmenuitem As NETComClassMenuItem
        Public m_menu As CLMMenu
        Public m_menuitem As CLMMenuItem
        Public m_kernel As CLMKernel
        ''' <summary>
        ''' Filled by each subclass constructor with the item's PropsNormal or PropsOver; a bare
        ''' CMenuProps leaves it Nothing.
        ''' </summary>
        Public m_props As CLMMenuProps


        ''' <summary>
        ''' Hidden from the grid; False here and in CPropsNormal, True in CPropsOver, so callers can
        ''' tell which state an object edits.
        ''' </summary>
        <Browsable(False)> _
        Public Overridable ReadOnly Property IsMouseOver() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides Function DerivedClassGetPropertiesParam(ByVal attributes() As System.Attribute) As ComponentModel.PropertyDescriptorCollection

            'Get the collection of properties
            If (Me.globalizedProps Is Nothing) Then

                ' Cached like the outer class's version, but AddProp decides which reflected
                ' properties enter the collection.
                Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True)


                Me.globalizedProps = New PropertyDescriptorCollection(Nothing)

                AddProp(globalizedProps, baseProps)

            End If

            Return Me.globalizedProps

        End Function

        Public Overrides Function DerivedClassGetProperties() As ComponentModel.PropertyDescriptorCollection

            'Get the collection of properties
            If (Me.globalizedProps Is Nothing) Then

                ' Shares the cache with the attribute-filtered builder; setters that set
                ' globalizedProps to Nothing force the next call here to rebuild.
                Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, True)

                Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
                AddProp(globalizedProps, baseProps)

            End If

            Return Me.globalizedProps

        End Function

        ''' <summary>
        ''' Base placeholder whose getter has no Return and so yields False; CPropsOver gives it
        ''' real behavior and CPropsNormal hides it.
        ''' </summary>
        <TypeConverter(GetType(TrueFalseConverter))> _
       Public Overridable Property UseNormalStyle() As Boolean
            Get

            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property
        <TypeConverter(GetType(TrueFalseConverter))> _
        Public Overridable Property UseNormalLook() As Boolean
            Get

            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property
        ''' <summary>
        ''' Stores the shared references only; m_props is left for the subclass constructor.
        ''' </summary>
        Public Sub New(ByVal netclassmenuitem As NETComClassMenuItem _
                        , ByVal menu As CLMMenu _
                        , ByVal menuitem As CLMMenuItem _
                        , ByVal kernel As CLMKernel)
            Me.m_netclassmenuitem = netclassmenuitem
            Me.m_menuitem = menuitem
            Me.m_menu = menu
            Me.m_kernel = kernel
        End Sub

        ''' <summary>
        ''' Base returns empty text and ignores writes; both subclasses also hide it from the grid.
        ''' </summary>
        Public Overridable Property Texte As String
            Get
                Return ""
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid; the base getter has no Return and yields Nothing, while subclasses
        ''' return their state's text color string.
        ''' </summary>
        <Browsable(False)> _
        Public Overridable ReadOnly Property GetTexteColor() As String
            Get

            End Get
        End Property

        ''' <summary>
        ''' Base placeholder returning 0 and ignoring writes; subclasses read and write the Position
        ''' of their state's props.
        ''' </summary>
        <Editor(GetType(CMenuItemPositionLabelEditor), GetType(System.Drawing.Design.UITypeEditor)), _
           TypeConverter(GetType(CPositionConverter))> _
        Public Overridable Property Position() As Integer
            Get

            End Get

            Set(ByVal Value As Integer)

            End Set
        End Property

        ''' <summary>
        ''' Subclasses map the chosen display string to a TS_ code and back.
        ''' </summary>
        <TypeConverter(GetType(CMenuItemStyleChoice))> _
        Public Overridable Property Style() As String

            Get


            End Get

            Set(ByVal value As String)


            End Set

        End Property

        ''' <summary>
        ''' This and the following overridable properties are placeholders whose getters, lacking a
        ''' Return, yield Nothing or False; each subclass forwards them to its own state's props.
        ''' </summary>
        <Editor(GetType(CMenuItemFontLabelEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , TypeConverter(GetType(CFontDisplayConverter))> _
        Public Overridable Property Font() As String

            Get


            End Get

            Set(ByVal value As String)


            End Set

        End Property

        <Editor((GetType(CMenuItemPropsBGColorEditor)), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Overridable Property BGColor() As String
            Get

            End Get
            Set(ByVal Value As String)


            End Set
        End Property

        <TypeConverter(GetType(TrueFalseConverter))> _
         Public Overridable Property BGColorInvisible() As Boolean
            Get

            End Get
            Set(ByVal Value As Boolean)


            End Set
        End Property

        <Editor((GetType(CMenuItemPropsFrameColorEditor)), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Overridable Property FrameColor() As String
            Get

            End Get
            Set(ByVal Value As String)


            End Set
        End Property
        <TypeConverter(GetType(TrueFalseConverter))> _
        Public Overridable Property FrameColorInvisible() As Boolean
            Get

            End Get
            Set(ByVal Value As Boolean)


            End Set
        End Property

        Public Overridable Property FrameThickness() As String
            Get

            End Get
            Set(ByVal Value As String)


            End Set
        End Property

        ''' <summary>
        ''' In the mouse-over panel this row is listed only when the menu's Style is 1.
        ''' </summary>
        <Editor(GetType(CMenuItemOpenFileEditor), GetType(System.Drawing.Design.UITypeEditor)) _
        , TypeConverter(GetType(FilenameNoEditableConverter))> _
        Public Overridable Property ImageFilename() As String
            Get

            End Get
            Set(ByVal Value As String)


            End Set
        End Property

    End Class

    ''' <summary>
    ''' Edits the item's normal-state settings by forwarding each property to
    ''' m_menuitem.PropsNormal.
    ''' </summary>
    Public Class CPropsNormal
        Inherits CMenuProps

        Public Sub New(ByVal netclassmenuitems As NETComClassMenuItem _
            , ByVal menu As CLMMenu _
            , ByVal menuitem As CLMMenuItem _
            , ByVal kernel As CLMKernel)
            MyBase.New(netclassmenuitems, menu, menuitem, kernel)
            ' m_props keeps the normal-state props, but the properties below read
            ' m_menuitem.PropsNormal directly.
            m_props = Me.m_menuitem.PropsNormal
        End Sub


        <Browsable(False)> _
        Public Overrides ReadOnly Property IsMouseOver() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property GetTexteColor() As String
            Get
                Return Me.m_menuitem.PropsNormal.TextColorStr

            End Get
        End Property

        ''' <summary>
        ''' Hidden in the normal panel and always empty.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property Texte As String
            Get
                Return ""

            End Get
            Set(ByVal Value As String)


            End Set
        End Property
        Public Overrides Property Position() As Integer
            Get
                Return Me.m_menuitem.PropsNormal.Position

            End Get
            Set(ByVal Value As Integer)
                Me.m_menuitem.PropsNormal.Position() = Value

            End Set
        End Property

        ''' <summary>
        ''' Both "use normal" flags are hidden here and can be edited only in the mouse-over panel.
        ''' </summary>
        <Browsable(False)> _
        Public Overrides Property UseNormalStyle() As Boolean
            Get

            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        <Browsable(False)> _
        Public Overrides Property UseNormalLook() As Boolean
            Get

            End Get
            Set(ByVal value As Boolean)

            End Set
        End Property

        Public Overrides Property Style() As String

            Get

                ' The stored code picks the display name, e.g. code 2 shows m_StyleChoice(2), the
                ' embossed text; the code must be 0, 1 or 2 to index the array.
                Return Me.m_netclassmenuitem.m_StyleChoice(CInt(Me.m_menuitem.PropsNormal.Style))

            End Get

            Set(ByVal value As String)

                ' Compares the chosen string with each localized name in order; the first match
                ' sets the code, and an unmatched string leaves the style unchanged.
                Select Case value
                    Case Me.m_netclassmenuitem.m_StyleChoice(TS_ENGRAVED)
                        Me.m_menuitem.PropsNormal.Style = TS_ENGRAVED
                    Case Me.m_netclassmenuitem.m_StyleChoice(TS_NONE)
                        Me.m_menuitem.PropsNormal.Style = TS_NONE
                    Case Me.m_netclassmenuitem.m_StyleChoice(TS_EMBOSSED)
                        Me.m_menuitem.PropsNormal.Style = TS_EMBOSSED

                End Select

            End Set

        End Property

        Public Overrides Property Font() As String

            Get

                ' Font travels as a string and is passed through unchanged in both directions.
                Return Me.m_menuitem.PropsNormal.FontStr()

            End Get

            Set(ByVal value As String)
                ' Normally this would do some validation on the value

                Me.m_menuitem.PropsNormal.FontStr() = value

            End Set
        End Property

        Public Overrides Property BGColor() As String
            Get

                Return Me.m_menuitem.PropsNormal.BgColorStr

            End Get
            Set(ByVal Value As String)

                Me.m_menuitem.PropsNormal.BgColorStr = Value
            End Set
        End Property

        Public Overrides Property BGColorInvisible() As Boolean
            Get

                Return Me.m_menuitem.PropsNormal.BgColorInvisible

            End Get
            Set(ByVal value As Boolean)

                Me.m_menuitem.PropsNormal.BgColorInvisible = value
                ' Clearing the cached descriptors and refreshing the grid makes the next property
                ' request rebuild the list, so rows that depend on this flag can appear or vanish.
                Me.globalizedProps = Nothing
                Me.m_netclassmenuitem.m_propertygrid.Refresh()

            End Set
        End Property

        Public Overrides Property FrameColor() As String
            Get

                Return Me.m_menuitem.PropsNormal.FrameColorStr

            End Get
            Set(ByVal Value As String)

                Me.m_menuitem.PropsNormal.FrameColorStr = Value
            End Set
        End Property

        Public Overrides Property FrameColorInvisible() As Boolean
            Get
                Return Me.m_menuitem.PropsNormal.FrameColorInvisible

            End Get
            Set(ByVal value As Boolean)
                Me.m_menuitem.PropsNormal.FrameColorInvisible = value
                Me.globalizedProps = Nothing
                Me.m_netclassmenuitem.m_propertygrid.Refresh()

            End Set
        End Property

        Public Overrides Property FrameThickness() As String
            Get

                ' FrameWidth is returned as a String for display.
                Return Me.m_menuitem.PropsNormal.FrameWidth

            End Get
            Set(ByVal Value As String)
                ' CInt parses the text: "-3" is stored as 0, "2.6" rounds to 3, and unconvertible
                ' text throws into the empty Catch, leaving the width unchanged.
                Try

                    Dim i As Object

                    i = CInt(Value)

                    If i < 0 Then
                        i = 0
                    End If

                    Me.m_menuitem.PropsNormal.FrameWidth = i

                Catch
                End Try
            End Set
        End Property

        Public Overrides Property ImageFilename() As String
            Get
                ' The stored bitmap path is passed through the kernel's FileToRelatifPath for
                ' display, while the setter stores the value as given.
                ImageFilename = Me.m_kernel.FileToRelatifPath(Me.m_menuitem.PropsNormal.BmpFilename)
            End Get
            Set(ByVal Value As String)
                Me.m_menuitem.PropsNormal.BmpFilename = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns empty text for any display that converts this object with ToString.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ""
        End Function

    End Class

    Partial Public Class CPropsOver
        Inherits CMenuProps


        Public Sub New(ByVal netclassmenuitems As NETComClassMenuItem _
                    , ByVal menu As CLMMenu _
                    , ByVal menuitem As CLMMenuItem _
                    , ByVal kernel As CLMKernel)
            MyBase.New(netclassmenuitems, menu, menuitem, kernel)
            ' Mouse-over counterpart of CPropsNormal; m_props holds the item's PropsOver.
            m_props = Me.m_menuitem.PropsOver
        End Sub


        <Browsable(False)> _
       Public Overrides ReadOnly Property IsMouseOver() As Boolean
            Get
                Return True
            End Get
        End Property


        ''' <summary>
        ''' Both collection builders are overridden so the call reaches this class's Private
        ''' AddProp, which code in the base class cannot call.
        ''' </summary>
        Public Overrides Function DerivedClassGetPropertiesParam(ByVal attributes() As System.Attribute) As ComponentModel.PropertyDescriptorCollection

            'Get the collection of properties
            If (Me.globalizedProps Is Nothing) Then

                Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True)

                Me.globalizedProps = New PropertyDescriptorCollection(Nothing)

                AddProp(globalizedProps, baseProps)

            End If

            Return Me.globalizedProps

        End Function

        Public Overrides Function DerivedClassGetProperties() As ComponentModel.PropertyDescriptorCollection

            'Get the collection of properties
            If (Me.globalizedProps Is Nothing) Then

                Dim baseProps As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, True)

                Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
                AddProp(globalizedProps, baseProps)

            End If

            Return Me.globalizedProps

        End Function

        ''' <summary>
        ''' Keeps or drops each reflected property according to the menu's Style and the over-state
        ''' invisible flags, wrapping kept ones in CPropsOverPropertyDescriptor.
        ''' </summary>
        Private Sub AddProp(ByVal globalizedProps As PropertyDescriptorCollection, ByVal baseprops As PropertyDescriptorCollection)
            '----------------------------------------------------------
            ' traitement des props, traitement generique de toutes les props onglets
            ' on enleve les props innexistantes comme erreurs de saisie
            '-----------------------------------------------------------
            For Each oProp As PropertyDescriptor In baseprops

                ' With menu Style 0, BGColorInvisible, FrameColorInvisible and FrameThickness are
                ' listed, and BGColor and FrameColor only while their invisible flag is False.
                ' With Style 1, ImageFilename is the only one of these six listed, and any other
                ' style lists none of them. Every other property is always listed.
                Select Case oProp.Name

                    Case "BGColor"
                        ' E.g. with Style 0 and PropsOver.BGColorInvisible True, BGColor is
                        ' dropped while BGColorInvisible stays listed.
                        If Me.m_menu.Style = 0 And Not Me.m_menuitem.PropsOver.BGColorInvisible Then
                            globalizedProps.Add(New CPropsOverPropertyDescriptor(oProp, Me.m_menu, Me.m_menuitem))
                        End If
                    Case "BGColorInvisible"
                        If Me.m_menu.Style = 0 Then
                            globalizedProps.Add(New CPropsOverPropertyDescriptor(oProp, Me.m_menu, Me.m_menuitem))
                        End If

                    Case "FrameColor"
                        If Me.m_menu.Style = 0 And Not Me.m_menuitem.PropsOver.FrameColorInvisible Then
                            globalizedProps.Add(New CPropsOverPropertyDescriptor(oProp, Me.m_menu, Me.m_menuitem))
                        End If
                    Case "FrameColorInvisible"
                        If Me.m_menu.Style = 0 Then
                            globalizedProps.Add(New CPropsOverPropertyDescriptor(oProp, Me.m_menu, Me.m_menuitem))
                        End If
                    Case "FrameThickness"
                        If Me.m_menu.Style = 0 Then
                            globalizedProps.Add(New CPropsOverPropertyDescriptor(oProp, Me.m_menu, Me.m_menuitem))
                        End If
                    Case "ImageFilename"
                        If Me.m_menu.Style = 1 Then
                            globalizedProps.Add(New CPropsOverPropertyDescriptor(oProp, Me.m_menu, Me.m_menuitem))
                        End If

                    Case Else
                        globalizedProps.Add(New CPropsOverPropertyDescriptor(oProp, Me.m_menu, Me.m_menuitem))

                End Select
            Next oProp


        End Sub

        Public Overrides ReadOnly Property GetTexteColor() As String
            Get
                Return Me.m_menuitem.PropsOver.TextColorStr

            End Get
        End Property
        <Browsable(False)> _
        Public Overrides Property Texte As String
            Get

                Return ""
            End Get
            Set(ByVal Value As String)


            End Set
        End Property

        Public Overrides Property Position() As Integer
            Get
                Return Me.m_menuitem.PropsOver.Position
            End Get
            Set(ByVal Value As Integer)
                Me.m_menuitem.PropsOver.Position() = Value

            End Set
        End Property

        <TypeConverter(GetType(TrueFalseConverter))> _
        Public Overrides Property UseNormalStyle() As Boolean
            Get

                ' Read from the item itself, not from PropsOver.
                Return Me.m_menuitem.UseNormalStyle

            End Get
            Set(ByVal Value As Boolean)

                If Value Then
                    Me.m_menuitem.UseNormalStyle = True

                Else

                    Me.m_menuitem.UseNormalStyle = False

                End If
                ' Clears the cache and refreshes, so the next request rebuilds the list through
                ' AddProp.
                Me.globalizedProps = Nothing
                Me.m_netclassmenuitem.m_propertygrid.Refresh()

            End Set
        End Property
        <TypeConverter(GetType(TrueFalseConverter))> _
        Public Overrides Property UseNormalLook() As Boolean
            Get

                Return Me.m_menuitem.UseNormalLook

            End Get
            Set(ByVal Value As Boolean)

                If Value Then
                    Me.m_menuitem.UseNormalLook = True
                Else

                    Me.m_menuitem.UseNormalLook = False

                End If
                ' Same rebuild as UseNormalStyle.
                Me.globalizedProps = Nothing
                Me.m_netclassmenuitem.m_propertygrid.Refresh()

            End Set
        End Property

        Public Overrides Property Style() As String

            Get

                ' Same mapping as the normal panel, applied to PropsOver.Style.
                Return Me.m_netclassmenuitem.m_StyleChoice(CInt(Me.m_menuitem.PropsOver.Style))

            End Get

            Set(ByVal value As String)

                ' The first matching localized name wins; unmatched text leaves PropsOver.Style
                ' unchanged.
                Select Case value
                    Case Me.m_netclassmenuitem.m_StyleChoice(TS_ENGRAVED)
                        Me.m_menuitem.PropsOver.Style = TS_ENGRAVED
                    Case Me.m_netclassmenuitem.m_StyleChoice(TS_NONE)
                        Me.m_menuitem.PropsOver.Style = TS_NONE
                    Case Me.m_netclassmenuitem.m_StyleChoice(TS_EMBOSSED)
                        Me.m_menuitem.PropsOver.Style = TS_EMBOSSED

                End Select

            End Set

        End Property
        Public Overrides Property Font() As String

            Get

                Return Me.m_menuitem.PropsOver.FontStr()

            End Get

            Set(ByVal value As String)
                ' Normally this would do some validation on the value

                Me.m_menuitem.PropsOver.FontStr() = value

            End Set
        End Property

        Public Overrides Property BGColor() As String
            Get

                Return Me.m_menuitem.PropsOver.BgColorStr

            End Get
            Set(ByVal Value As String)

                Me.m_menuitem.PropsOver.BgColorStr = Value
            End Set
        End Property

        Public Overrides Property BGColorInvisible() As Boolean
            Get

                Return Me.m_menuitem.PropsOver.BgColorInvisible

            End Get
            Set(ByVal value As Boolean)

                Me.m_menuitem.PropsOver.BgColorInvisible = value
                ' On the rebuild, AddProp lists BGColor only while the over-state background is
                ' not invisible, so this flag decides whether that row appears.
                Me.globalizedProps = Nothing
                Me.m_netclassmenuitem.m_propertygrid.Refresh()

            End Set
        End Property

        Public Overrides Property FrameColor() As String
            Get

                Return Me.m_menuitem.PropsOver.FrameColorStr

            End Get
            Set(ByVal Value As String)

                Me.m_menuitem.PropsOver.FrameColorStr = Value
            End Set
        End Property

        Public Overrides Property FrameColorInvisible() As Boolean
            Get
                Return Me.m_menuitem.PropsOver.FrameColorInvisible

            End Get
            Set(ByVal value As Boolean)
                Me.m_menuitem.PropsOver.FrameColorInvisible = value
                ' Same rebuild, deciding whether the FrameColor row appears.
                Me.globalizedProps = Nothing
                Me.m_netclassmenuitem.m_propertygrid.Refresh()

            End Set
        End Property

        Public Overrides Property FrameThickness() As String
            Get

                Return Me.m_menuitem.PropsOver.FrameWidth

            End Get
            Set(ByVal Value As String)
                ' Same clamp to zero and silent rejection of unconvertible text as in
                ' CPropsNormal.
                Try

                    Dim i As Object

                    i = CInt(Value)

                    If i < 0 Then
                        i = 0
                    End If

                    Me.m_menuitem.PropsOver.FrameWidth = i

                Catch
                End Try
            End Set
        End Property

        Public Overrides Property ImageFilename() As String
            Get
                ' Same relative path conversion for display as in the normal panel.
                ImageFilename = Me.m_kernel.FileToRelatifPath(Me.m_menuitem.PropsOver.BmpFilename)
            End Get
            Set(ByVal Value As String)
                Me.m_menuitem.PropsOver.BmpFilename = Value
            End Set
        End Property

        ''' <summary>
        ''' The offsets exist only for the mouse-over state.
        ''' </summary>
        Public Property OffsetX As String
            Get
                Return Me.m_menuitem.PropsOver.OffsetX()
            End Get

            Set(ByVal Value As String)

                ' "-5" becomes 0 and unconvertible text is ignored; OffsetY below follows the same
                ' rule.
                Try

                    Dim i As Object

                    i = CInt(Value)

                    If i < 0 Then
                        i = 0
                    End If

                    Me.m_menuitem.PropsOver.OffsetX() = i

                Catch
                End Try
            End Set
        End Property

        Public Property OffsetY As String
            Get
                Return Me.m_menuitem.PropsOver.OffsetY()
            End Get
            Set(ByVal Value As String)
                Try

                    Dim i As Object

                    i = CInt(Value)

                    If i < 0 Then
                        i = 0
                    End If

                    Me.m_menuitem.PropsOver.OffsetY() = i

                Catch
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Empty display text, as in CPropsNormal.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return ""
        End Function

    End Class

End Class
