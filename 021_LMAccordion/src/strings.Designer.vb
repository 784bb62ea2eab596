Option Strict Off
Option Explicit On

Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")>  _
Friend Class strings
    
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
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LMAccordion.strings", GetType(strings).Assembly)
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
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    Friend Shared ReadOnly Property ImageDraw() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ImageDraw", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property ImageThumbnail() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ImageThumbnail", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ABRVNAME() As String
        Get
            Return ResourceManager.GetString("RES_ABRVNAME", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ENTER_TEXT() As String
        Get
            Return ResourceManager.GetString("RES_ENTER_TEXT", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_ENTER_TITLE() As String
        Get
            Return ResourceManager.GetString("RES_ENTER_TITLE", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_MUST_SEL() As String
        Get
            Return ResourceManager.GetString("RES_MUST_SEL", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_SEL_TAKEN() As String
        Get
            Return ResourceManager.GetString("RES_SEL_TAKEN", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property RES_SEL_TITLE() As String
        Get
            Return ResourceManager.GetString("RES_SEL_TITLE", resourceCulture)
        End Get
    End Property
End Class
