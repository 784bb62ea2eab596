' Exposes a menu object to a Windows Forms PropertyGrid as a COM-visible class and opens a modal
' dialog to edit it. The container creates NETComClass with its parameterless constructor, which
' loads localized choice captions. It then calls SetObject and Init. When the grid asks for
' properties, DerivedClassGetProperties builds the descriptor collection once and caches it in
' globalizedProps, wrapping each descriptor in MenuPropPropertyDescriptor bound to m_object.
' SetObject must therefore run before the grid first asks for properties. Read-only state is
' evaluated on every query from the live menu, so the cached descriptors still follow later
' changes to frame or sizing settings.
Imports System.ComponentModel
Imports LanneTec
Imports LMHypKernelWrp11
Imports LMHyperlinksWrp11
Imports LMHYPMENUWRP11
Imports LMHypComponentsWrp11

#Region "NET Com Class"
'**********************************************************************************************
' By convention, standard/property page/userdoc UIs are instantiated by conainers using a
' parameterless constructor.  You can not pass paramters to the new operator in VB when 
' creating types by LCID
'
' Note the GUID settings below - they must be unique in the system 
'**********************************************************************************************
<ComClass("E72EEEF7-F9F0-4D8E-BF02-64844524F670", "20F42A68-16A4-4AC2-B90A-458003892B54", "2854F80B-8156-47BE-A7A6-C63A24ABA67F")> _
Partial Public Class NETComClass
    Inherits ClassBasePropertiesObject

    ''' <summary>
    ''' Fills the choice arrays from resources for the current UI culture, so the grid shows the
    ''' same wording as the dialog's radio-button captions. GetString returns Nothing for a missing
    ''' key, leaving that slot empty.
    ''' </summary>
    Sub New()
        'Localize attributes
        Dim rs As Resources.ResourceManager
        ' Reads strings from FormMenu's own resources, keyed by control name plus ".Text".
        rs = New Resources.ResourceManager(GetType(FormMenu))

        ' Index order matters: slot 0 is the horizontal caption and slot 1 the vertical one.
        m_OrientationChoice(0) = rs.GetString("radHorz.Text")
        m_OrientationChoice(1) = rs.GetString("radVert.Text")

        m_MenuStyleChoice(0) = rs.GetString("rad2D.Text")
        m_MenuStyleChoice(1) = rs.GetString("radImage.Text")

        m_FrameChoice(0) = rs.GetString("radNone.Text")
        m_FrameChoice(1) = rs.GetString("radSimple.Text")
        m_FrameChoice(2) = rs.GetString("rad3D.Text")

        ' Only two of the declared dimension arrays are filled here; m_DimensionSubItemsChoice
        ' gets the "largest" caption at index 0 and the "fixed" caption at index 1.
        m_DimensionSubItemsChoice(0) = rs.GetString("radSubLargest.Text")
        m_DimensionSubItemsChoice(1) = rs.GetString("radSubFixed.Text")

        '---- Item properties localization
        rs = New Resources.ResourceManager(GetType(UCLabelProps))
        ' The label style captions come from UCLabelProps resources, not FormMenu's, because the
        ' rs variable is reassigned just above.
        m_StyleChoice(0) = rs.GetString("radEngraved.Text")
        m_StyleChoice(1) = rs.GetString("radNone.Text")
        m_StyleChoice(2) = rs.GetString("radEmbossed.Text")
    End Sub

    <System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Partial Public Class CMenuProps
        Inherits GlobalizedObject

        ''' <summary>
        ''' Holds the owning wrapper, the menu and the kernel passed to the constructor, so
        ''' overriding classes can reach them.
        ''' </summary>
        Friend m_netclass As Object
        Friend m_menu As LMHYPMENUWRP11.CLMMenu
        Friend m_kernel As LMHypKernelWrp11.CLMKernel

        Public Sub New(ByVal netclass As Object, ByVal objet As Object, ByVal kernel As LMHypKernelWrp11.CLMKernel)
            m_netclass = netclass
            m_menu = objet
            m_kernel = kernel
        End Sub

        ''' <summary>
        ''' Each property here is Overridable and carries the converter or editor that the
        ''' PropertyGrid uses, so overriding classes keep that grid behaviour.
        ''' </summary>
        Public Overridable Property Texte() As String
            Get
                Return ""
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ''' <summary>
        ''' Browsable(False) keeps this out of the grid while leaving it callable from code.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public Overridable ReadOnly Property IsMouseOver() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.ComponentModel.Browsable(False)>
        Public Overridable ReadOnly Property GetTexteColor() As String
            Get
                Return Nothing
            End Get
        End Property

        ' Position property
        <System.ComponentModel.TypeConverter(GetType(CPositionConverter)), _
        System.ComponentModel.Editor(GetType(CPositionLabelEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Overridable Property Position() As Integer
            Get

            End Get
            Set(ByVal Value As Integer)

            End Set
        End Property

        ''' <summary>
        ''' StyleChoice converts the string for display in the grid; the matching localized captions
        ''' are the ones loaded into m_StyleChoice.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(StyleChoice))> _
        Public Overridable Property Style() As String
            Get
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ' Font property
        <System.ComponentModel.TypeConverter(GetType(CFontDisplayConverter)), _
        System.ComponentModel.Editor(GetType(CFontLabelEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Overridable Property Font() As String
            Get
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        <System.ComponentModel.Editor(GetType(MenuPropsBGColorEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Overridable Property BGColor() As String
            Get
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ''' <summary>
        ''' TrueFalseConverter controls how this Boolean appears in the grid.
        ''' </summary>
        <System.ComponentModel.TypeConverter(GetType(TrueFalseConverter))> _
        Public Overridable Property BGColorInvisible() As Boolean
            Get

            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        <System.ComponentModel.Editor(GetType(MenuPropsFrameColorEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        Public Overridable Property FrameColor() As String
            Get
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(TrueFalseConverter))> _
        Public Overridable Property FrameColorInvisible() As Boolean
            Get

            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        Public Overridable Property FrameThickness() As String
            Get
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(TrueFalseConverter))> _
        Public Overridable Property UseNormalStyle() As Boolean
            Get

            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        <System.ComponentModel.TypeConverter(GetType(TrueFalseConverter))> _
        Public Overridable Property UseNormalLook() As Boolean
            Get

            End Get
            Set(ByVal Value As Boolean)

            End Set
        End Property

        ' Localization
        Public Overrides Function DerivedClassGetPropertiesParam(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
            'return customized property collection
            If Me.globalizedProps Is Nothing Then
                ' Passing True as the last argument makes TypeDescriptor skip this object's custom
                ' type descriptor, which avoids calling back into this override without end.
                Dim baseprops As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True) ' Passing true instead of attributes to ignore attributes defined on the base class.
                Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
                Me.AddProp(Me.globalizedProps, baseprops)
            End If
            Return Me.globalizedProps
        End Function

        Public Overrides Function DerivedClassGetProperties() As System.ComponentModel.PropertyDescriptorCollection
            'return customized property collection
            If Me.globalizedProps Is Nothing Then
                Dim baseprops As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, True) ' Passing true instead of attributes to ignore attributes defined on the base class.
                Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
                Me.AddProp(Me.globalizedProps, baseprops)
            End If
            Return Me.globalizedProps
        End Function

    End Class

    ' Localize Property Grid
    'The custom PropertyGridComponent derived from GlobalizedPropertyDescriptor
    Public Class MenuPropPropertyDescriptor
        Inherits GlobalizedPropertyDescriptor

        ''' <summary>
        ''' The menu whose current frame and sizing settings decide, on each query, whether a
        ''' property can be edited.
        ''' </summary>
        Private m_menu As LMHYPMENUWRP11.CLMMenu

        Public Sub New(ByRef basePropertyDescriptor As System.ComponentModel.PropertyDescriptor, ByVal menu As LMHypMenuWrp11.CLMMenu)
            MyBase.New(basePropertyDescriptor)
            m_menu = menu
        End Sub

        ''' <summary>
        ''' Each Case returns True only when its condition holds; otherwise control falls through to
        ''' the base descriptor's answer. For example, FrameWidth is read-only for any frameStyle
        ''' value other than 1.
        ''' </summary>
        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get

                Select Case Me.basePropertyDescriptor.Name
                    Case "FrameColor" 'Add for BR ATE 18640
                        ' FrameColor locks only when the frame style is gc_FRAME_NONE.
                        If m_menu.frameStyle = LMHYPMENUWRP11.CLMMenuFrame.gc_FRAME_NONE Then Return True
                    Case "FrameWidth" 'Add for BR ATE 18640
                        If m_menu.frameStyle <> 1 Then Return True
                    Case "DimRootWidth", "DimRootHeight" 'BR ATE 18015
                        ' The root width and height stay editable only while sizingRoot equals
                        ' gc_FIXED_SIZE; the sub-item pair follows sizingSub the same way below.
                        If m_menu.sizingRoot <> LMHypMenuWrp11.CLMMenu.gc_FIXED_SIZE Then Return True
                    Case "DimSubWidth", "DimSubHeight" 'BR ATE 18015
                        If m_menu.sizingSub <> LMHypMenuWrp11.CLMMenu.gc_FIXED_SIZE Then Return True
                End Select
                Return MyBase.IsReadOnly
            End Get
        End Property
    End Class

    ''' <summary>
    ''' VB array bounds are upper indexes, so (1) gives two slots and (2) gives three. The sizes
    ''' match the number of captions the constructor assigns.
    ''' </summary>
    Friend m_OrientationChoice(1) As String
    Friend m_MenuStyleChoice(1) As String
    Friend m_FrameChoice(2) As String
    Friend m_DimensionItemsRootChoice(2) As String
    Friend m_DimensionSubItemsChoice(1) As String

    '---- Item properties declarations
    Friend m_StyleChoice(2) As String

    ''' <summary>
    ''' Hidden from the grid; the getter always yields Nothing and the setter stores nothing.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property Delai_App() As String
        Get

            Return Nothing

        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Property Delai_DisApp() As String
        Get

            Return Nothing

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ' Localization
    Public Overloads Overrides Function DerivedClassGetPropertiesParam(ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        'return customized property collection
        If Me.globalizedProps Is Nothing Then
            Dim baseprops As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, attributes, True) ' Passing true instead of attributes to ignore attributes defined on the base class.
            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
            Me.AddProp(Me.globalizedProps, baseprops)
        End If
        Return Me.globalizedProps
    End Function

    Public Overrides Function DerivedClassGetProperties() As System.ComponentModel.PropertyDescriptorCollection
        'return customized property collection
        If Me.globalizedProps Is Nothing Then
            Dim baseprops As PropertyDescriptorCollection = TypeDescriptor.GetProperties(Me, True) ' Passing true instead of attributes to ignore attributes defined on the base class.
            Me.globalizedProps = New PropertyDescriptorCollection(Nothing)
            Me.AddProp(Me.globalizedProps, baseprops)
        End If
        Return Me.globalizedProps
    End Function

    ''' <summary>
    ''' Wraps every base descriptor, without filtering, so that IsReadOnly can be decided per
    ''' property from menu state. The propertyName local is assigned but not read.
    ''' </summary>
    Private Sub AddProp(ByVal globalizedProps As PropertyDescriptorCollection, ByVal baseprops As PropertyDescriptorCollection)
        Dim pd As PropertyDescriptor
        For Each pd In baseprops
            'Modify Label properties
            Dim propertyName As String = pd.Name
            ' m_object is passed where a CLMMenu is expected, so it must hold a menu, or be
            ' Nothing, when the collection is first built.
            globalizedProps.Add(New MenuPropPropertyDescriptor(pd, m_object))
        Next
    End Sub

    '**********************************************************************************************
    ' There is no concept of constructor initialization for COM Visible objects.  You must use
    ' a specially named function with a parameter of type object for the initialization kernel/plugin
    ' value to be passed.  The method below is named SetObject() and should return a Boolean
    ' value.  If the method works, return true, otherwise return false.
    '**********************************************************************************************

    Public Shadows Function SetObject(ByRef obj As Object) As Boolean
        ' Returns True exactly when the base call left m_object non-Nothing, which tells the COM
        ' caller whether the object was taken.
        MyBase.SetObjectBase(obj)
        Return m_object IsNot Nothing
    End Function

    '**********************************************************************************************
    ' Called immediately after the control wrapper is initialized
    ' 
    '*
    Public Overrides Sub Init(ByVal _kernel As Object, ByVal _propertygrid As System.Windows.Forms.PropertyGrid)
        ' Delegates kernel and property-grid setup to the base class with no extra steps here.
        MyBase.Init(_kernel, _propertygrid)
    End Sub

    '**********************************************************************************************
    ' Plugin method.  This method is called from the UI container when it's time to show the
    ' default/primary interface to the control.  This can be anything your want - a modal dialog,
    ' modeless dialog, a wizard.  It never returns until the UI displayed to the user is gone.
    '
    ' When the function returns, return true if your action resulted in the object being
    ' modified in some way - otherwise return false
    '*
    Public Function ModifyDialog(ByRef menuparam As Object, ByVal lang As String) As Boolean

        ' Maps this language code to "zh-TW", the .NET culture name for Traditional Chinese,
        ' before it reaches FormMenu; other codes pass through unchanged.
        If lang = "cht-TW" Then
            lang = "zh-TW"
        End If

        Dim dlg As FormMenu

        Dim menu As CLMMenu
        ' CType throws InvalidCastException if the caller passes anything other than a CLMMenu.
        menu = CType(menuparam, CLMMenu)
        dlg = New FormMenu(menu, lang) 'Pass the menu parameter
        ' Because menuparam is ByRef, the caller gets back the reference cast to CLMMenu, the one
        ' handed to the dialog.
        menuparam = menu

        ' Only an OK result counts as a change; Cancel or closing the window leaves the return
        ' value False.
        ModifyDialog = False
        If dlg.ShowDialog() = DialogResult.OK Then
            ModifyDialog = True
        End If
        ' ShowDialog does not dispose a modal form on close, so it is released here once the
        ' result has been read.
        dlg.Dispose()

    End Function

    '**********************************************************************************************

    ' Properties
    '*
    <System.ComponentModel.Browsable(False)> _
    Public Shadows ReadOnly Property Maximize() As Boolean
        Get
            ' The Shadows read-only properties below replace the base members as the grid sees
            ' them. Each returns the base value but either hides it with Browsable(False) or files
            ' it under a localized category.
            Return MyBase.Maximize
        End Get
    End Property
    ''' <summary>
    ''' GlobalizedCategoryAttribute places Width under the category whose resource key is
    ''' CAT_DIMENSIONS; Height below uses the same one.
    ''' </summary>
    <GlobalizedCategoryAttribute("CAT_DIMENSIONS")> _
    Public Shadows ReadOnly Property Width() As Integer
        Get
            Return MyBase.Width
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Effect() As String
        Get

            Return Nothing

        End Get
    End Property

    <GlobalizedCategoryAttribute("CAT_DIMENSIONS")> _
    Public Shadows ReadOnly Property Height() As Integer
        Get
            Return MyBase.Height
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
     Public Shadows ReadOnly Property Link() As CLink
        Get
            Return MyBase.Link
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Shadows ReadOnly Property ToolTip() As String
        Get
            Return MyBase.ToolTip
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Shadows ReadOnly Property RollOver() As String
        Get
            Return MyBase.RollOver
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Shadows ReadOnly Property Event_Action() As String
        Get
            Return MyBase.Event_Action
        End Get
    End Property
End Class

''' <summary>
''' A menu-item descriptor that locks Event_Action when the grid has several objects selected,
''' leaving every other property to the base descriptor.
''' </summary>
Public Class CMenuItemPropertyDescriptor

    Inherits LanneTec.GlobalizedPropertyDescriptor

    Private m_netcommenuitem As NETComClassMenuItem

    Public Sub New(ByRef basePropertyDescriptor As System.ComponentModel.PropertyDescriptor, ByVal netcommenuitem As NETComClassMenuItem)
        MyBase.New(basePropertyDescriptor)
        m_netcommenuitem = netcommenuitem
    End Sub

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Select Case Me.basePropertyDescriptor.Name
                Case "Event_Action"
                    ' For example, with two menu items selected Length is 2, so Event_Action is
                    ' read-only; it is editable only when exactly one object is selected. This
                    ' reads m_propertygrid from the NETComClassMenuItem given to the constructor.
                    If m_netcommenuitem.m_propertygrid.SelectedObjects.Length <> 1 Then Return True
            End Select
            Return MyBase.IsReadOnly
        End Get
    End Property
End Class

Partial Public Class NETComClassMenuItem
    Inherits LanneTec.GlobalizedObject

    Partial Public Class CPropsOver
        Inherits NETComClassMenuItem.CMenuProps

        ''' <summary>
        ''' Decides whether a descriptor is read-only from the item's UseNormalStyle and
        ''' UseNormalLook flags and from the menu's Style value.
        ''' </summary>
        Public Class CPropsOverPropertyDescriptor
            Inherits LanneTec.GlobalizedPropertyDescriptor

            Private m_menu As LMHYPMENUWRP11.CLMMenu
            Private m_menuitem As LMHYPMENUWRP11.CLMMenuItem

            Public Sub New(ByRef basePropertyDescriptor As System.ComponentModel.PropertyDescriptor, ByVal menu As LMHYPMENUWRP11.CLMMenu, ByVal menuitem As LMHYPMENUWRP11.CLMMenuItem)
                MyBase.New(basePropertyDescriptor)
                m_menu = menu
                m_menuitem = menuitem
            End Sub

            Public Overrides ReadOnly Property IsReadOnly() As Boolean
                Get
                    ' Checks run in order and the first one that is True wins. For example, with
                    ' UseNormalLook False and m_menu.Style = 1, BGColor is locked but
                    ' ImageFilename stays open, subject to the base descriptor; with Style = 0 it
                    ' is the reverse.
                    Select Case Me.basePropertyDescriptor.Name
                        Case "Position", "Style", "Font"
                            ' Position, Style and Font depend only on UseNormalStyle; the menu's
                            ' Style value is not checked for them.
                            If m_menuitem.UseNormalStyle Then Return True
                        Case "BGColor", "BGColorInvisible", "FrameColor", "FrameColorInvisible", "FrameThickness"
                            If m_menuitem.UseNormalLook Then Return True
                            If m_menu.Style = 1 Then Return True
                        Case "ImageFilename"
                            If m_menuitem.UseNormalLook Then Return True
                            If m_menu.Style = 0 Then Return True
                    End Select
                    ' Properties not named above, and named ones whose conditions are all False,
                    ' take the base descriptor's read-only state.
                    Return MyBase.IsReadOnly
                End Get
            End Property
        End Class
    End Class
End Class

#End Region
