Imports LitJson

' The members OBJSimpleForm uses that its base does not hold, and the element-type and technology
' values its tab and its stored forms use.
Partial Public Class OBJSimpleForm

    Public Const TechnologyDataform As String = "dataform"
    Public Const TechnologyEmail As String = "email"
    Public Const TechnologyUrl As String = "url"
    Public Const TechnologyJS As String = "js"

    Public Const TextType As String = "text"
    Public Const SelectboxType As String = "selectbox"
    Public Const RadiobuttonType As String = "radiobutton"
    Public Const CheckboxType As String = "checkbox"
    Public Const SubmitType As String = "submit"
    Public Const SeparatorType As String = "separator"
    Public Const DatepickerType As String = "datepicker"
    Public Const FileUploadType As String = "fileupload"
    Public Const AgreeboxRGPDType As String = "agreeboxRGPD"
    Public Const PrivacyPolicyLinkType As String = "privacyPolicyLinkType"
    Public Const SwitchType As String = "switch"
    Public Const SliderType As String = "slider"

    Private m_ResMan As System.Resources.ResourceManager
    Private m_kernelmanage As KernManage.CKernelManage
    Public m_netcomclass As FormPropertyClass
    ''' <summary>The form as JSON: "config" (type, technology, addresses, colours, fonts) and "elements".</summary>
    Public m_content As JsonData

End Class
