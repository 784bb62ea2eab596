'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Public Class strings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LanneTec.strings", GetType(strings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Public Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property

    Public Shared ReadOnly Property COLBLACK() As String
        Get
            Return ResourceManager.GetString("COLBLACK", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLBLUE() As String
        Get
            Return ResourceManager.GetString("COLBLUE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLCUSTOM() As String
        Get
            Return ResourceManager.GetString("COLCUSTOM", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLCYAN() As String
        Get
            Return ResourceManager.GetString("COLCYAN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLDARKBLUE() As String
        Get
            Return ResourceManager.GetString("COLDARKBLUE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLDARKCYAN() As String
        Get
            Return ResourceManager.GetString("COLDARKCYAN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLDARKGREEN() As String
        Get
            Return ResourceManager.GetString("COLDARKGREEN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLDARKGREY() As String
        Get
            Return ResourceManager.GetString("COLDARKGREY", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLDARKRED() As String
        Get
            Return ResourceManager.GetString("COLDARKRED", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLGREEN() As String
        Get
            Return ResourceManager.GetString("COLGREEN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLGREY() As String
        Get
            Return ResourceManager.GetString("COLGREY", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLKAKI() As String
        Get
            Return ResourceManager.GetString("COLKAKI", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLMAGENTA() As String
        Get
            Return ResourceManager.GetString("COLMAGENTA", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLPURPLE() As String
        Get
            Return ResourceManager.GetString("COLPURPLE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLRED() As String
        Get
            Return ResourceManager.GetString("COLRED", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLWHITE() As String
        Get
            Return ResourceManager.GetString("COLWHITE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property COLYELLOW() As String
        Get
            Return ResourceManager.GetString("COLYELLOW", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property DIFFUSION_PATH() As String
        Get
            Return ResourceManager.GetString("DIFFUSION_PATH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ACTION_BAD_DELAY() As String
        Get
            Return ResourceManager.GetString("RES_ACTION_BAD_DELAY", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ADD_MENU_TITLE() As String
        Get
            Return ResourceManager.GetString("RES_ADD_MENU_TITLE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ADD_PALETTE_TITLE() As String
        Get
            Return ResourceManager.GetString("RES_ADD_PALETTE_TITLE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_AUTHENTICATE_INVALID_CREDENTIAL() As String
        Get
            Return ResourceManager.GetString("RES_AUTHENTICATE_INVALID_CREDENTIAL", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_BAD_GREY_VALUE() As String
        Get
            Return ResourceManager.GetString("RES_BAD_GREY_VALUE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_BRANCH_BYDEFAULT() As String
        Get
            Return ResourceManager.GetString("RES_BRANCH_BYDEFAULT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_BRANCH_CONFIRM_DELETE() As String
        Get
            Return ResourceManager.GetString("RES_BRANCH_CONFIRM_DELETE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_BUTTON_BACK() As String
        Get
            Return ResourceManager.GetString("RES_BUTTON_BACK", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_BUTTON_CANCEL() As String
        Get
            Return ResourceManager.GetString("RES_BUTTON_CANCEL", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_BUTTON_FINISH() As String
        Get
            Return ResourceManager.GetString("RES_BUTTON_FINISH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_BUTTON_NEXT() As String
        Get
            Return ResourceManager.GetString("RES_BUTTON_NEXT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_COLOR_10() As String
        Get
            Return ResourceManager.GetString("RES_COLOR_10", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_COLOR_5() As String
        Get
            Return ResourceManager.GetString("RES_COLOR_5", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_COLOR_6() As String
        Get
            Return ResourceManager.GetString("RES_COLOR_6", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_COLOR_7() As String
        Get
            Return ResourceManager.GetString("RES_COLOR_7", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_COLOR_8() As String
        Get
            Return ResourceManager.GetString("RES_COLOR_8", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_COLOR_9() As String
        Get
            Return ResourceManager.GetString("RES_COLOR_9", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_CUSTOM_COLOR() As String
        Get
            Return ResourceManager.GetString("RES_CUSTOM_COLOR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_CUSTOM_STYLE() As String
        Get
            Return ResourceManager.GetString("RES_CUSTOM_STYLE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_DEFINED_COLOR() As String
        Get
            Return ResourceManager.GetString("RES_DEFINED_COLOR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_DELETE_MENU() As String
        Get
            Return ResourceManager.GetString("RES_DELETE_MENU", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_DELETE_PALETTE() As String
        Get
            Return ResourceManager.GetString("RES_DELETE_PALETTE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_DONT_LINK_TO_PAGE() As String
        Get
            Return ResourceManager.GetString("RES_DONT_LINK_TO_PAGE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_DOWNLOAD_ERROR() As String
        Get
            Return ResourceManager.GetString("RES_DOWNLOAD_ERROR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_DOWNLOAD_IN_PROGRESS() As String
        Get
            Return ResourceManager.GetString("RES_DOWNLOAD_IN_PROGRESS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_DUTCH() As String
        Get
            Return ResourceManager.GetString("RES_DUTCH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_EFF_SND_ACT() As String
        Get
            Return ResourceManager.GetString("RES_EFF_SND_ACT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_EFF_SND_CHK() As String
        Get
            Return ResourceManager.GetString("RES_EFF_SND_CHK", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_EFF_SND_DEACT() As String
        Get
            Return ResourceManager.GetString("RES_EFF_SND_DEACT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_EFF_SND_TITLE() As String
        Get
            Return ResourceManager.GetString("RES_EFF_SND_TITLE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_EmailText() As String
        Get
            Return ResourceManager.GetString("RES_EmailText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_EmailTitle() As String
        Get
            Return ResourceManager.GetString("RES_EmailTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ENGLISH() As String
        Get
            Return ResourceManager.GetString("RES_ENGLISH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ERROR() As String
        Get
            Return ResourceManager.GetString("RES_ERROR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ERROR_CREATE_FOLDER() As String
        Get
            Return ResourceManager.GetString("RES_ERROR_CREATE_FOLDER", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_EXTRACT_IN_PROGRESS() As String
        Get
            Return ResourceManager.GetString("RES_EXTRACT_IN_PROGRESS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_FILE_NOT_FOUND_IN_LIB() As String
        Get
            Return ResourceManager.GetString("RES_FILE_NOT_FOUND_IN_LIB", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_FOLDER_ALREADY_EXISTS() As String
        Get
            Return ResourceManager.GetString("RES_FOLDER_ALREADY_EXISTS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_FRENCH() As String
        Get
            Return ResourceManager.GetString("RES_FRENCH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GADGET_MUST_CHOOSE() As String
        Get
            Return ResourceManager.GetString("RES_GADGET_MUST_CHOOSE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_BAD_APP_DELAY() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_APP_DELAY", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_BAD_DISP_DELAY() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_DISP_DELAY", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_BAD_HEIGHT() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_HEIGHT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_BAD_JAVASCRIPT_NAME() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_JAVASCRIPT_NAME", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_BAD_LEFT() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_LEFT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_BAD_NAME_EXISTS() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_NAME_EXISTS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_BAD_TOP() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_TOP", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_BAD_WIDTH() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_WIDTH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_EMPTY_NAME() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_EMPTY_NAME", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GENERAL_MAXIMIZED() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_MAXIMIZED", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GERMAN() As String
        Get
            Return ResourceManager.GetString("RES_GERMAN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GLOBAL_COLOR_1() As String
        Get
            Return ResourceManager.GetString("RES_GLOBAL_COLOR_1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GLOBAL_COLOR_2() As String
        Get
            Return ResourceManager.GetString("RES_GLOBAL_COLOR_2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GLOBAL_ROLLOVER() As String
        Get
            Return ResourceManager.GetString("RES_GLOBAL_ROLLOVER", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GLOBAL_SELECT() As String
        Get
            Return ResourceManager.GetString("RES_GLOBAL_SELECT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_GREY_SCALE_VALUE() As String
        Get
            Return ResourceManager.GetString("RES_GREY_SCALE_VALUE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ICON_POS_BOTTOM() As String
        Get
            Return ResourceManager.GetString("RES_ICON_POS_BOTTOM", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ICON_POS_LEFT() As String
        Get
            Return ResourceManager.GetString("RES_ICON_POS_LEFT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ICON_POS_NO_TEXT() As String
        Get
            Return ResourceManager.GetString("RES_ICON_POS_NO_TEXT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ICON_POS_RIGHT() As String
        Get
            Return ResourceManager.GetString("RES_ICON_POS_RIGHT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_ICON_POS_TOP() As String
        Get
            Return ResourceManager.GetString("RES_ICON_POS_TOP", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_IMG_ALT() As String
        Get
            Return ResourceManager.GetString("RES_IMG_ALT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_IMPORT_FILE() As String
        Get
            Return ResourceManager.GetString("RES_IMPORT_FILE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_IMPORT_FILTER() As String
        Get
            Return ResourceManager.GetString("RES_IMPORT_FILTER", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_IMPORT_MENU_FILE() As String
        Get
            Return ResourceManager.GetString("RES_IMPORT_MENU_FILE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_IMPORT_MENU_FILTER() As String
        Get
            Return ResourceManager.GetString("RES_IMPORT_MENU_FILTER", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_IMPORT_MENU_SAME_DIR() As String
        Get
            Return ResourceManager.GetString("RES_IMPORT_MENU_SAME_DIR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_IMPORT_SAME_DIR() As String
        Get
            Return ResourceManager.GetString("RES_IMPORT_SAME_DIR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_KBSTRING() As String
        Get
            Return ResourceManager.GetString("RES_KBSTRING", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LABELSTEP1() As String
        Get
            Return ResourceManager.GetString("RES_LABELSTEP1", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LABELSTEP1b() As String
        Get
            Return ResourceManager.GetString("RES_LABELSTEP1b", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LABELSTEP2() As String
        Get
            Return ResourceManager.GetString("RES_LABELSTEP2", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LABELSTEP2b() As String
        Get
            Return ResourceManager.GetString("RES_LABELSTEP2b", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LABELSTEP3() As String
        Get
            Return ResourceManager.GetString("RES_LABELSTEP3", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LABELSTEP3b() As String
        Get
            Return ResourceManager.GetString("RES_LABELSTEP3b", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LABELSTEP4() As String
        Get
            Return ResourceManager.GetString("RES_LABELSTEP4", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LABELSTEP4b() As String
        Get
            Return ResourceManager.GetString("RES_LABELSTEP4b", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_LWC_INPATH() As String
        Get
            Return ResourceManager.GetString("RES_LWC_INPATH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MENU_ALREADY_EXISTS() As String
        Get
            Return ResourceManager.GetString("RES_MENU_ALREADY_EXISTS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MENU_CHANGE_WARN() As String
        Get
            Return ResourceManager.GetString("RES_MENU_CHANGE_WARN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MENU_DELETED() As String
        Get
            Return ResourceManager.GetString("RES_MENU_DELETED", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MENU_NAME() As String
        Get
            Return ResourceManager.GetString("RES_MENU_NAME", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MENU_NAME_EMPTY() As String
        Get
            Return ResourceManager.GetString("RES_MENU_NAME_EMPTY", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MUST_CHOOSE_OBJECT() As String
        Get
            Return ResourceManager.GetString("RES_MUST_CHOOSE_OBJECT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MUST_SELECT_MASK_COLOR() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SELECT_MASK_COLOR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MUST_SELECT_MASK_FILE() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SELECT_MASK_FILE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MUST_SELECT_MASK_FILE_COLOR() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SELECT_MASK_FILE_COLOR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MUST_SELECT_SOURCE_FILE() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SELECT_SOURCE_FILE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_MUST_SINGLE_SEL() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SINGLE_SEL", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PAGE_ALREADY_EXISTS() As String
        Get
            Return ResourceManager.GetString("RES_PAGE_ALREADY_EXISTS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PAGE_EXISTS() As String
        Get
            Return ResourceManager.GetString("RES_PAGE_EXISTS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PAGE_NAME_EMPTY() As String
        Get
            Return ResourceManager.GetString("RES_PAGE_NAME_EMPTY", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PALETTE_ALREADY_EXISTS() As String
        Get
            Return ResourceManager.GetString("RES_PALETTE_ALREADY_EXISTS", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PALETTE_CHANGE_WARN() As String
        Get
            Return ResourceManager.GetString("RES_PALETTE_CHANGE_WARN", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PALETTE_DELETED() As String
        Get
            Return ResourceManager.GetString("RES_PALETTE_DELETED", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PALETTE_NAME() As String
        Get
            Return ResourceManager.GetString("RES_PALETTE_NAME", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PALETTE_NAME_EMPTY() As String
        Get
            Return ResourceManager.GetString("RES_PALETTE_NAME_EMPTY", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PhoneText() As String
        Get
            Return ResourceManager.GetString("RES_PhoneText", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PhoneTitle() As String
        Get
            Return ResourceManager.GetString("RES_PhoneTitle", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PROJECT_ALREADY_EXIST() As String
        Get
            Return ResourceManager.GetString("RES_PROJECT_ALREADY_EXIST", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PROJECT_SRC_NOTFOUND() As String
        Get
            Return ResourceManager.GetString("RES_PROJECT_SRC_NOTFOUND", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_PROJECTSTR() As String
        Get
            Return ResourceManager.GetString("RES_PROJECTSTR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_REACHING_TEMPLATECREATOR() As String
        Get
            Return ResourceManager.GetString("RES_REACHING_TEMPLATECREATOR", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_REPLACE_MENU() As String
        Get
            Return ResourceManager.GetString("RES_REPLACE_MENU", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_REPLACE_PALETTE() As String
        Get
            Return ResourceManager.GetString("RES_REPLACE_PALETTE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_SPANISH() As String
        Get
            Return ResourceManager.GetString("RES_SPANISH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_TO_MUCH_PROJECT() As String
        Get
            Return ResourceManager.GetString("RES_TO_MUCH_PROJECT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_TRANSP_0_TO_100() As String
        Get
            Return ResourceManager.GetString("RES_TRANSP_0_TO_100", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_URL_BAD_FORMAT() As String
        Get
            Return ResourceManager.GetString("RES_URL_BAD_FORMAT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_URL_BAD_HEIGHT() As String
        Get
            Return ResourceManager.GetString("RES_URL_BAD_HEIGHT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_URL_BAD_WIDTH() As String
        Get
            Return ResourceManager.GetString("RES_URL_BAD_WIDTH", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_URLTEXT() As String
        Get
            Return ResourceManager.GetString("RES_URLTEXT", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_URLTITLE() As String
        Get
            Return ResourceManager.GetString("RES_URLTITLE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_VIETNAMESE() As String
        Get
            Return ResourceManager.GetString("RES_VIETNAMESE", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property RES_WARNING() As String
        Get
            Return ResourceManager.GetString("RES_WARNING", resourceCulture)
        End Get
    End Property
End Class
