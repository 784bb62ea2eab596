
'''<summary>
'''  Une classe de ressource fortement typée destinée, entre autres, à la consultation des chaînes localisées.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class strings
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Retourne l'instance ResourceManager mise en cache utilisée par cette classe.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LMSimpleForm.strings", GetType(strings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Remplace la propriété CurrentUICulture du thread actuel pour toutes
    '''  les recherches de ressources à l'aide de cette classe de ressource fortement typée.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ImageDraw() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ImageDraw", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Recherche une ressource localisée de type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ImageThumbnail() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ImageThumbnail", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ABRVNAMEFORM() As String
        Get
            Return ResourceManager.GetString("RES_ABRVNAMEFORM", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ACTION_RESET() As String
        Get
            Return ResourceManager.GetString("RES_ACTION_RESET", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ACTION_SUBMIT() As String
        Get
            Return ResourceManager.GetString("RES_ACTION_SUBMIT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_AGREE_RGPD() As String
        Get
            Return ResourceManager.GetString("RES_AGREE_RGPD", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_CHECKBOX() As String
        Get
            Return ResourceManager.GetString("RES_CHECKBOX", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_DATEPICKER() As String
        Get
            Return ResourceManager.GetString("RES_DATEPICKER", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ERROR() As String
        Get
            Return ResourceManager.GetString("RES_ERROR", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_EVENT_RESET() As String
        Get
            Return ResourceManager.GetString("RES_EVENT_RESET", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_EVENT_SUBMIT() As String
        Get
            Return ResourceManager.GetString("RES_EVENT_SUBMIT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_DATE() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_DATE", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_EMAIL() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_EMAIL", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_FILE_UPLOAD() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_FILE_UPLOAD", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_MESSAGE() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_MESSAGE", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_NAME() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_NAME", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_OPTION() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_OPTION", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_PHONE() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_PHONE", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_PRIVACY_POLICY() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_PRIVACY_POLICY", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_PRODUCT() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_PRODUCT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_RGDP() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_RGDP", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FFIELDNAME_SUBMIT() As String
        Get
            Return ResourceManager.GetString("RES_FFIELDNAME_SUBMIT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FILEUPLOAD() As String
        Get
            Return ResourceManager.GetString("RES_FILEUPLOAD", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FORMTYPE_CONTACT() As String
        Get
            Return ResourceManager.GetString("RES_FORMTYPE_CONTACT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FORMTYPE_CUSTOM() As String
        Get
            Return ResourceManager.GetString("RES_FORMTYPE_CUSTOM", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FORMTYPE_ORDER() As String
        Get
            Return ResourceManager.GetString("RES_FORMTYPE_ORDER", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_FORMTYPE_RESERVATION() As String
        Get
            Return ResourceManager.GetString("RES_FORMTYPE_RESERVATION", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_GENERAL_BAD_JAVASCRIPT_NAME() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_BAD_JAVASCRIPT_NAME", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_GENERAL_EMPTY_ACTION() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_EMPTY_ACTION", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_GENERAL_EMPTY_EMAIL() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_EMPTY_EMAIL", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_GENERAL_EMPTY_EMAIL_SECURITY() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_EMPTY_EMAIL_SECURITY", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_GENERAL_EMPTY_SERIAL_SECURITY() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_EMPTY_SERIAL_SECURITY", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_GENERAL_EMPTY_SUBJECT() As String
        Get
            Return ResourceManager.GetString("RES_GENERAL_EMPTY_SUBJECT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_HORIZONTAL() As String
        Get
            Return ResourceManager.GetString("RES_HORIZONTAL", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_AGREE_RGPD() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_AGREE_RGPD", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_AGREE_RGPD_PRIVACY_POLICY() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_AGREE_RGPD_PRIVACY_POLICY", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_LABEL_RGPD() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_LABEL_RGPD", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_VALIDATION_EMAIL() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_VALIDATION_EMAIL", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_VALIDATION_LETTERS() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_VALIDATION_LETTERS", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_VALIDATION_LETTERSNUMBERS() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_VALIDATION_LETTERSNUMBERS", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_VALIDATION_NOTEMPTY() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_VALIDATION_NOTEMPTY", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_VALIDATION_NOVALIDATION() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_VALIDATION_NOVALIDATION", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_VALIDATION_NUMBERS() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_VALIDATION_NUMBERS", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ITEM_VALIDATION_PHONE() As String
        Get
            Return ResourceManager.GetString("RES_ITEM_VALIDATION_PHONE", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_RADIOBUTTON() As String
        Get
            Return ResourceManager.GetString("RES_RADIOBUTTON", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_SELECTBOX() As String
        Get
            Return ResourceManager.GetString("RES_SELECTBOX", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_SEPARATOR() As String
        Get
            Return ResourceManager.GetString("RES_SEPARATOR", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_SLIDER() As String
        Get
            Return ResourceManager.GetString("RES_SLIDER", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_SUBMIT() As String
        Get
            Return ResourceManager.GetString("RES_SUBMIT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_SWITCH() As String
        Get
            Return ResourceManager.GetString("RES_SWITCH", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_TEXTBOX() As String
        Get
            Return ResourceManager.GetString("RES_TEXTBOX", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_VERTICAL() As String
        Get
            Return ResourceManager.GetString("RES_VERTICAL", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_WARNING_EMAIL() As String
        Get
            Return ResourceManager.GetString("RES_WARNING_EMAIL", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_WARNING_RGPD() As String
        Get
            Return ResourceManager.GetString("RES_WARNING_RGPD", resourceCulture)
        End Get
    End Property
End Class
