Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class strings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LMWebCreatorMenuRes11.strings", GetType(strings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Invalid Javascript function name, is only made of alphanumeric characters.
    '''</summary>
    Friend Shared ReadOnly Property RES_BAD_JAVASCRIPT_NAME() As String
        Get
            Return ResourceManager.GetString("RES_BAD_JAVASCRIPT_NAME", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Menu with supplied name already exists.
    '''</summary>
    Friend Shared ReadOnly Property RES_BAD_NAME_EXISTS() As String
        Get
            Return ResourceManager.GetString("RES_BAD_NAME_EXISTS", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to All child items will be deleted, are you sure?.
    '''</summary>
    Friend Shared ReadOnly Property RES_DELETE_ITEMS_CONFIRM() As String
        Get
            Return ResourceManager.GetString("RES_DELETE_ITEMS_CONFIRM", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must Supply Menu Caption.
    '''</summary>
    Friend Shared ReadOnly Property RES_EMPTY_CAPTION() As String
        Get
            Return ResourceManager.GetString("RES_EMPTY_CAPTION", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must Supply Menu Name.
    '''</summary>
    Friend Shared ReadOnly Property RES_EMPTY_NAME() As String
        Get
            Return ResourceManager.GetString("RES_EMPTY_NAME", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Error.
    '''</summary>
    Friend Shared ReadOnly Property RES_ERROR() As String
        Get
            Return ResourceManager.GetString("RES_ERROR", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Changing the menu model can still be undone after clicking OK, but once you save you will not be able to recover the data..
    '''</summary>
    Friend Shared ReadOnly Property RES_MODEL_CHANGE_WARN() As String
        Get
            Return ResourceManager.GetString("RES_MODEL_CHANGE_WARN", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must select a menu item to modify properties.
    '''</summary>
    Friend Shared ReadOnly Property RES_MUST_SELECT_ITEM() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SELECT_ITEM", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must set Javascript image function or supply menu item images.
    '''</summary>
    Friend Shared ReadOnly Property RES_MUST_SUPPLY_IMAGE() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SUPPLY_IMAGE", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to For custom images you must set Javascript image function or supply menu images.
    '''</summary>
    Friend Shared ReadOnly Property RES_MUST_SUPPLY_IMAGE_FOR_CUSTOM_ITEMS() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SUPPLY_IMAGE_FOR_CUSTOM_ITEMS", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must supply menu root height or set to Auto Size.
    '''</summary>
    Friend Shared ReadOnly Property RES_MUST_SUPPLY_ROOT_HEIGHT() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SUPPLY_ROOT_HEIGHT", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must supply menu root width or set to Auto Size.
    '''</summary>
    Friend Shared ReadOnly Property RES_MUST_SUPPLY_ROOT_WIDTH() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SUPPLY_ROOT_WIDTH", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must supply sub menu height or set to Auto Size.
    '''</summary>
    Friend Shared ReadOnly Property RES_MUST_SUPPLY_SUB_HEIGHT() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SUPPLY_SUB_HEIGHT", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must supply sub menu width or set to Auto Size.
    '''</summary>
    Friend Shared ReadOnly Property RES_MUST_SUPPLY_SUB_WIDTH() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SUPPLY_SUB_WIDTH", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to You must supply a template name for this menu to be saved.
    '''</summary>
    Friend Shared ReadOnly Property RES_MUST_SUPPLY_TEMPLATE_NAME() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SUPPLY_TEMPLATE_NAME", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Must Supply Separater Menu Item Text.
    '''</summary>
    Friend Shared ReadOnly Property RES_SEPARATOR_TEXT() As String
        Get
            Return ResourceManager.GetString("RES_SEPARATOR_TEXT", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Tab: Normal.
    '''</summary>
    Friend Shared ReadOnly Property RES_TABNORMAL() As String
        Get
            Return ResourceManager.GetString("RES_TABNORMAL", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Tab: Rollover.
    '''</summary>
    Friend Shared ReadOnly Property RES_TABROLLOVER() As String
        Get
            Return ResourceManager.GetString("RES_TABROLLOVER", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Template Name Already Exists.
    '''</summary>
    Friend Shared ReadOnly Property RES_TEMPLATE_ALREADY_EXISTS() As String
        Get
            Return ResourceManager.GetString("RES_TEMPLATE_ALREADY_EXISTS", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Template Name cannot be Empty.
    '''</summary>
    Friend Shared ReadOnly Property RES_TEMPLATE_NAME_EMPTY() As String
        Get
            Return ResourceManager.GetString("RES_TEMPLATE_NAME_EMPTY", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Warning.
    '''</summary>
    Friend Shared ReadOnly Property RES_WARNING() As String
        Get
            Return ResourceManager.GetString("RES_WARNING", resourceCulture)
        End Get
    End Property
End Class
