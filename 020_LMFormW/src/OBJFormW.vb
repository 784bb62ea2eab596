Imports KernFileIO
Imports KernelManageObject
Imports LanneTec
Imports System.Drawing
Imports LitJson

''' <summary>
''' Each string below names a way of submitting the form. The chosen one is stored under config
''' "technologytype", and BuildHTMLString switches on it to pick the form's enctype and action and
''' to decide whether hidden fields are written.
''' </summary>
Public Class OBJFormW
    Inherits CLMManageObjectSnap

    Public Const TechnologyDataform As String = "dataform"
    Public Const TechnologyEmail As String = "email"
    Public Const TechnologyUrl As String = "url"
    Public Const TechnologyJS As String = "js"

    ''' <summary>
    ''' Element type strings are stored as each element's "type". AddFormElement uses them to build
    ''' defaults, and BuildFormElementsHTML uses them to pick markup, so both Select blocks must
    ''' cover the same set.
    ''' </summary>
    Public Const TextType As String = "text"

    Public Const SelectboxType As String = "selectbox"
    Public Const RadiobuttonType As String = "radiobutton"
    Public Const CheckboxType As String = "checkbox"
    Public Const SwitchType As String = "switch"
    Public Const SliderType As String = "slider"
    Public Const SubmitType As String = "submit"
    Public Const AgreeboxRGPDType As String = "agreebox_RGPD"
    Public Const PrivacyPolicyLinkType As String = "privacy_policy_link"
    Public Const FileUploadType As String = "file_upload"

    ''' <summary>
    ''' An element with this value renders the class "validation-0". Other validation codes are set
    ''' directly as strings in InitializeElements.
    ''' </summary>
    Public Const VALIDATION_UNDEFINED As String = "0"

    ''' <summary>
    ''' Form model shared by every method here: a "config" object holding submission settings and
    ''' palette color names, and an "elements" array with one object per field. InitializeContent
    ''' builds it, Load replaces it, CopyFrom deep-copies it, and the Build and Export methods read
    ''' it.
    ''' </summary>
    Public m_content As JsonData
    Dim m_bitmap As Bitmap = Nothing

    ''' <summary>
    ''' Localized strings come from the "LMFormW.strings" resources of this assembly. The manager is
    ''' created in the constructor so it already exists when Init reaches InitializeElements.
    ''' </summary>
    Dim m_ResMan As System.Resources.ResourceManager

    Public Sub New()
        m_ResMan = New System.Resources.ResourceManager("LMFormW.strings", Me.GetType.Assembly)
    End Sub

    ''' <summary>
    ''' Adds two events and two actions after whatever the wrapper already reports. The action names
    ''' "FSubmit();" and "FReset();" match the functions ExportToDHTML attaches to the exported form
    ''' element.
    ''' </summary>
    Private Sub AddEventsActions()
        Dim evname As String(), evdesc As String(), i As Integer

        m_objectwrp.GetEventsName(evname)
        m_objectwrp.GetEventsDescription(evdesc)

        i = evname.Count

        ' ReDim to upper bound i + 1 grows the array by two slots at indices i and i + 1. For
        ' example, 3 existing events give Count 3, so the new entries land at 3 and 4.
        ReDim Preserve evname(i + 1)
        ReDim Preserve evdesc(i + 1)

        evname(i) = "OnSubmit"
        evdesc(i) = m_ResMan.GetString("RES_EVENT_ONSUBMIT")
        evname(i + 1) = "OnReset"
        evdesc(i + 1) = m_ResMan.GetString("RES_EVENT_ONRESET")

        m_objectwrp.SetEventsNameDescription(evname, evdesc)

        ' The same two arrays are reused for actions. They are cleared first so the action getters
        ' fill fresh arrays instead of the event lists.
        evname = Nothing : evdesc = Nothing
        m_objectwrp.GetActionsName(evname)
        m_objectwrp.GetActionsDescription(evdesc)
        i = evname.Count
        ReDim Preserve evname(i + 1)
        ReDim Preserve evdesc(i + 1)

        evname(i) = "FSubmit();"
        evdesc(i) = m_ResMan.GetString("RES_ACTION_SUBMIT")
        evname(i + 1) = "FReset();"
        evdesc(i + 1) = m_ResMan.GetString("RES_ACTION_RESET")
        m_objectwrp.SetActionsNameDescription(evname, evdesc)
    End Sub

    ''' <summary>
    ''' Base initialization comes first. The rest configures the wrapper (floating, vertical margins
    ''' and padding of 3, full width), registers events and actions, and only then builds the
    ''' default content, which needs the resource manager and the wrapper in place.
    ''' </summary>
    Public Overrides Sub Init(ByVal objet As Object)
        MyBase.Init(objet)

        m_kernelmanage = New KernManage.CKernelManage
        m_netcomclass = New FormPropertyClass(m_objectwrp, Me)

        m_objectwrp.floating = 1

        m_objectwrp.margin_top = 3 : m_objectwrp.margin_bottom = 3 : m_objectwrp.margin_left = 0 : m_objectwrp.margin_right = 0
        m_objectwrp.padding_top = 3 : m_objectwrp.padding_bottom = 3 : m_objectwrp.padding_left = 0 : m_objectwrp.padding_right = 0

        AddEventsActions()

        Me.IsVirtual = True

        'Force a full width widget
        m_objectwrp.IsFullWidth = True

        InitializeContent()
    End Sub

    ''' <summary>
    ''' Replaces any existing model with the default contact form. Colors are stored as palette
    ''' names, resolved later by BuildCSSString. The serial number is filled only when the license
    ''' is valid; otherwise it stays empty. The call ends with InitializeElements, which builds the
    ''' field list.
    ''' </summary>
    Public Sub InitializeContent()
        m_content = New JsonData()

        m_content("config") = New JsonData()
        m_content("config")("type") = "contactform"
        m_content("config")("technologytype") = TechnologyDataform
        m_content("config")("to") = ""
        m_content("config")("subject") = ""
        m_content("config")("color") = "GlobalColor2"
        m_content("config")("fontcolor") = "GlobalRollover"
        m_content("config")("submitfontcolor") = "GlobalRollover"
        m_content("config")("backgroundcolor") = "GlobalColor1"
        m_content("config")("redirectTo") = ""
        m_content("config")("validation") = New JsonData()
        m_content("config")("validation")("serialNumber") = ""
        m_content("config")("validation")(TechnologyEmail) = ""
        m_content("config")("action") = ""
        m_content("config")("from") = "DATAFORM@forms.example"

        m_content("elements") = New JsonData()
        ' Typing the array up front makes Count return 0 instead of throwing before the first
        ' element is added.
        m_content("elements").SetJsonType(JsonType.Array)

        If LMWebCreatorCommon.Context.CoreCtx.LicenseIsValid Then
            m_content("config")("validation")("serialNumber") = LMWebCreatorCommon.Context.CoreCtx.SerialNumber
        End If

        InitializeElements("contactform")
    End Sub

    ''' <summary>
    ''' Appends one element with defaults for its type and returns the generated variable name.
    ''' Callers such as InitializeElements then rename it by index. For an unrecognized type, only
    ''' "variableName" is stored, and BuildFormElementsHTML skips it. For the file upload type, the
    ''' stored name is overwritten with a resource string, so the returned name differs from the
    ''' stored one.
    ''' </summary>
    Public Function AddFormElement(ByVal fieldtype As String) As String
        Dim variablename As String = GetNewVariableNameFor(fieldtype)
        Dim newelement As New JsonData()

        newelement("variableName") = variablename

        Select Case fieldtype
            Case TextType
                newelement("type") = TextType
                newelement("caption") = variablename
                newelement("defaultValue") = ""
                newelement("multiline") = "0"
                newelement("validation") = VALIDATION_UNDEFINED

            Case SelectboxType
                newelement("type") = SelectboxType
                newelement("caption") = variablename
                newelement("defaultValue") = ""
                newelement("choices") = New JsonData()
                newelement("choices").SetJsonType(JsonType.Array)
                newelement("choices").Add("Option 1")
                newelement("choices").Add("Option 2")
                newelement("choices").Add("Option 3")
                newelement("choices").Add("Option 4")

            Case RadiobuttonType
                newelement("type") = RadiobuttonType
                newelement("caption") = variablename
                newelement("defaultValue") = ""
                newelement("choices") = New JsonData()
                newelement("choices").SetJsonType(JsonType.Array)
                newelement("choices").Add("Option 1")
                newelement("choices").Add("Option 2")
                newelement("choices").Add("Option 3")
                newelement("choices").Add("Option 4")

            Case CheckboxType
                newelement("type") = CheckboxType
                newelement("caption") = variablename
                ' Checkbox default values are an array, so several choices can start checked.
                ' ValueExistsInJsonData tests membership in it.
                newelement("defaultValue") = New JsonData()
                newelement("defaultValue").SetJsonType(JsonType.Array)
                newelement("choices") = New JsonData()
                newelement("choices").SetJsonType(JsonType.Array)
                newelement("choices").Add("Option 1")
                newelement("choices").Add("Option 2")
                newelement("choices").Add("Option 3")
                newelement("choices").Add("Option 4")

            Case PrivacyPolicyLinkType
                newelement("type") = PrivacyPolicyLinkType
                newelement("caption") = m_ResMan.GetString("RES_ITEM_AGREE_RGPD")
                newelement("privacy-policy-title") = m_ResMan.GetString("RES_ITEM_AGREE_RGPD_PRIVACY_POLICY")

            ' The agreebox gets no caption. Its single choice text is rendered as the checkbox
            ' label, and the renderer outputs the checkbox only when exactly one choice exists.
            Case AgreeboxRGPDType
                newelement("type") = AgreeboxRGPDType
                newelement("choices") = New JsonData()
                newelement("choices").SetJsonType(JsonType.Array)
                newelement("choices").Add(m_ResMan.GetString("RES_ITEM_LABEL_RGPD"))

            Case SwitchType
                newelement("type") = SwitchType
                newelement("caption") = variablename
                ' When BuildFormElementsHTML renders a switch, "0" selects the first option and
                ' any other value selects the second. This default of "1" therefore starts on the
                ' "No" caption.
                newelement("defaultValue") = "1"
                newelement("choice1Caption") = "Yes"
                newelement("choice2Caption") = "No"

            Case SliderType
                newelement("type") = SliderType
                newelement("caption") = variablename
                newelement("defaultValue") = "50"
                newelement("min") = "0"
                newelement("max") = "100"

            Case SubmitType
                newelement("type") = SubmitType
                newelement("caption") = m_ResMan.GetString("RES_FFIELDNAME_SUBMIT")

            Case FileUploadType
                newelement("type") = FileUploadType
                newelement("variableName") = m_ResMan.GetString("RES_FFIELDNAME_FILE_UPLOAD")
                newelement("caption") = m_ResMan.GetString("RES_FFIELDNAME_FILE_UPLOAD")
                newelement("validation") = VALIDATION_UNDEFINED

        End Select

        m_content("elements").Add(newelement)

        Return variablename
    End Function

    ''' <summary>
    ''' Capitalizes the first character of the type and appends the lowest counter, starting at 1,
    ''' that no element uses yet. For example, "text" gives "Text1", or "Text2" if "Text1" exists.
    ''' "agreebox_RGPD" gives "Agreebox_RGPD1". An empty type string throws at First.
    ''' </summary>
    Public Function GetNewVariableNameFor(ByVal fieldtype As String) As String
        fieldtype = fieldtype.First.ToString.ToUpper + fieldtype.Substring(1)
        Dim k As Integer = 1
        Dim variablename As String
        Dim firstloop As Boolean = True
        Do While firstloop
            variablename = fieldtype + k.ToString()
            If Not ContainsVariableName(variablename) Then
                firstloop = False
            End If
            ' The counter grows even on the last pass, but the returned name was built before the
            ' increment.
            k = k + 1
        Loop
        Return variablename
    End Function


    ''' <summary>
    ''' Linear search comparing each element's "variableName" text exactly, case included.
    ''' </summary>
    Public Function ContainsVariableName(ByVal variableName As String) As Boolean
        Dim nbelems As Integer

        ' Count throws on a JsonData with no type yet, as left by RemoveAllElements. The catch
        ' treats that as no elements, so the first AddFormElement after a reset still finds a
        ' name.
        Try
            nbelems = Me.m_content("elements").Count
        Catch ex As Exception
            nbelems = 0
        End Try

        If nbelems > 0 Then
            For i As Integer = 0 To nbelems - 1
                If Me.m_content("elements")(i)("variableName").ToString() = variableName Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the field list from a template name. Because RemoveAllElements runs first, each
    ''' AddFormElement appends at the next index, so fixed indices 0 to 5 address the new elements.
    ''' The generated names such as "Text1" are overwritten with resource names right after each
    ''' add, which lets the next text field reuse "Text1" as its temporary name.
    ''' </summary>
    Public Sub InitializeElements(ByVal type As String)
        Me.RemoveAllElements()

        Select Case type
            Case "contactform"
                Me.AddFormElement(TextType)
                Me.m_content("elements")(0)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                Me.m_content("elements")(0)("caption") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                Me.m_content("elements")(0)("validation") = "1"

                Me.AddFormElement(TextType)
                Me.m_content("elements")(1)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_EMAIL")
                Me.m_content("elements")(1)("caption") = m_ResMan.GetString("RES_FFIELDNAME_EMAIL")
                Me.m_content("elements")(1)("validation") = "5"

                Me.AddFormElement(TextType)
                Me.m_content("elements")(2)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_MESSAGE")
                Me.m_content("elements")(2)("caption") = m_ResMan.GetString("RES_FFIELDNAME_MESSAGE")
                ' Any value other than "0" makes the renderer emit a textarea instead of a
                ' single-line input.
                Me.m_content("elements")(2)("multiline") = "1"

                Me.AddFormElement(AgreeboxRGPDType)
                Me.m_content("elements")(3)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_RGDP")

                Me.AddFormElement(PrivacyPolicyLinkType)
                Me.m_content("elements")(4)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRIVACY_POLICY")

                Me.AddFormElement(SubmitType)

            Case "reservationform"
                Me.AddFormElement(TextType)
                Me.m_content("elements")(0)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                Me.m_content("elements")(0)("caption") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                Me.m_content("elements")(0)("validation") = "1"

                Me.AddFormElement(TextType)
                Me.m_content("elements")(1)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PHONE")
                Me.m_content("elements")(1)("caption") = m_ResMan.GetString("RES_FFIELDNAME_PHONE")
                Me.m_content("elements")(1)("validation") = "1"

                Me.AddFormElement(TextType)
                Me.m_content("elements")(2)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_DATE")
                Me.m_content("elements")(2)("caption") = m_ResMan.GetString("RES_FFIELDNAME_DATE")
                Me.m_content("elements")(2)("validation") = "1"

                Me.AddFormElement(AgreeboxRGPDType)
                Me.m_content("elements")(3)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_RGDP")

                Me.AddFormElement(PrivacyPolicyLinkType)
                Me.m_content("elements")(4)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRIVACY_POLICY")

                Me.AddFormElement(SubmitType)

            Case "orderform"
                Me.AddFormElement(TextType)
                Me.m_content("elements")(0)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                Me.m_content("elements")(0)("caption") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                Me.m_content("elements")(0)("validation") = "1"

                Me.AddFormElement(TextType)
                Me.m_content("elements")(1)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_EMAIL")
                Me.m_content("elements")(1)("caption") = m_ResMan.GetString("RES_FFIELDNAME_EMAIL")
                Me.m_content("elements")(1)("validation") = "5"

                Me.AddFormElement(SelectboxType)
                Me.m_content("elements")(2)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRODUCT")
                Me.m_content("elements")(2)("caption") = m_ResMan.GetString("RES_FFIELDNAME_PRODUCT")
                ' The choices are replaced with an untyped JsonData. LitJson's Add turns it into
                ' an array on first use, so the four product entries replace the generic options.
                Me.m_content("elements")(2)("choices") = New JsonData()
                Me.m_content("elements")(2)("choices").Add(m_ResMan.GetString("RES_FFIELDNAME_PRODUCT") + " 1")
                Me.m_content("elements")(2)("choices").Add(m_ResMan.GetString("RES_FFIELDNAME_PRODUCT") + " 2")
                Me.m_content("elements")(2)("choices").Add(m_ResMan.GetString("RES_FFIELDNAME_PRODUCT") + " 3")
                Me.m_content("elements")(2)("choices").Add(m_ResMan.GetString("RES_FFIELDNAME_PRODUCT") + " 4")

                Me.AddFormElement(AgreeboxRGPDType)
                Me.m_content("elements")(3)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_RGDP")

                Me.AddFormElement(PrivacyPolicyLinkType)
                Me.m_content("elements")(4)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRIVACY_POLICY")

                Me.AddFormElement(SubmitType)

            ' Unknown template names keep a generic text field with its generated name and
            ' caption, then the RGPD agreebox, the privacy link and submit at indices 1 to 3.
            Case Else
                Me.AddFormElement(TextType)
                Me.AddFormElement(AgreeboxRGPDType)
                Me.m_content("elements")(1)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_RGDP")

                Me.AddFormElement(PrivacyPolicyLinkType)
                Me.m_content("elements")(2)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRIVACY_POLICY")
                Me.AddFormElement(SubmitType)

        End Select
    End Sub
    ''' <summary>
    ''' Leaves "elements" untyped rather than as an empty array. ContainsVariableName handles that
    ''' state, and the next Add makes it an array again.
    ''' </summary>
    Public Sub RemoveAllElements()
        Me.m_content("elements") = New JsonData()
    End Sub

    ''' <summary>
    ''' Returns an empty string when no wrapper is attached. This value is used as the form id, the
    ''' CSS selector prefix and the data-theme value in all exported code.
    ''' </summary>
    Public Overrides ReadOnly Property ObjectName() As String
        Get
            If m_objectwrp Is Nothing Then
                Return ""
            End If
            Return m_objectwrp.objectname
        End Get
    End Property

    ''' <summary>
    ''' Exposes the base class's private wrapper under this name so the rest of the class can use
    ''' m_objectwrp.
    ''' </summary>
    Public Overloads ReadOnly Property m_objectwrp() As LMHypKernelWrp11.CLMObject
        Get
            Return MyBase.m_privateobjectwrp
        End Get
    End Property

    ''' <summary>
    ''' Reads one string written by Save and parses it as the whole model. Any failure in reading or
    ''' parsing returns False and leaves the previous model in place, because m_content is assigned
    ''' only after ToObject succeeds.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean

        Try
            ' Captured before the old model is replaced, so there is a fallback if the loaded JSON
            ' has no "submitfontcolor".
            Dim currentSubmitFontColor As String = Me.m_content("config")("submitfontcolor").ToString()

            Dim buffer As String = ""
            fio.LoadStringW(buffer)
            m_content = JsonMapper.ToObject(buffer)

            Try
                ' A missing key throws on the read. The catch then restores the color that was
                ' current before loading, so BuildCSSString can always read this key.
                Me.m_content("config")("submitfontcolor") = Me.m_content("config")("submitfontcolor").ToString()
            Catch ex As Exception
                Me.m_content("config")("submitfontcolor") = currentSubmitFontColor
            End Try

        Catch
            Return False
        End Try

        Return True
    End Function

    Public Overrides Function SetPageMarkerTag() As String
        Return "FORMW {"
    End Function

    ''' <summary>
    ''' Pairs with Load: the whole model goes out as one string via WriteString and comes back via
    ''' LoadStringW. Always returns True.
    ''' </summary>
    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean

        ' Written through a writer of its own: JsonMapper.ToJson gives the text LitJson cached at
        ' the last call, which misses the changes made since inside the elements or the config.
        Dim writer As New JsonWriter()
        Me.m_content.ToJson(writer)
        Dim buffer As String = writer.ToString()
        fio.WriteString(buffer)

        Return True
    End Function

    ''' <summary>
    ''' Builds the form markup. An optional outer div carries rgbString as its style, then a
    ''' container whose id is ObjectName plus "_Container", which the background rule in
    ''' BuildCSSString targets. With no elements, it returns only a placeholder paragraph instead of
    ''' the wrappers built so far.
    ''' </summary>
    Protected Overrides Function BuildHTMLString(Optional ByVal rgbString As String = "") As String

        Dim RetStr As String = ""
        If rgbString <> "" Then
            RetStr = RetStr & "<div style='" & rgbString & "'>"
        End If
        RetStr = RetStr & "<div id='" & Me.ObjectName & "_Container' class='element-container'><div class='subcontainer'>"
        If Me.m_content("elements").Count = 0 Then
            RetStr = "<p>Your form will appear here after you have added some elements to it.</p>"
            Return RetStr
        End If

        ' Only these four technology values write an opening form tag. Email posts as text/plain
        ' to the configured action. The url and js types post multipart; js also copies the
        ' escaped action into a jscode attribute.
        Select Case Me.m_content("config")("technologytype").ToString
            Case TechnologyDataform
                Dim strSubmit As String = "https://forms.example/send-form/dataformMC"
                RetStr &= "<form technology='dataform' method=post id='" + Me.ObjectName & "' name='" + Me.ObjectName & "' class='action-on-element-container' enctype='multipart/form-data' action='" + strSubmit + "' >" & vbLf
            Case TechnologyEmail
                RetStr &= "<form technology='email' method=post id='" & Me.ObjectName & "' name='" & Me.ObjectName & "' enctype='text/plain' action='" & Me.m_content("config")("action").ToString() & "' >" & vbLf
            Case TechnologyUrl
                RetStr &= "<form technology='url' method=post id='" & Me.ObjectName & "' name='" & Me.ObjectName & "' enctype='multipart/form-data' action='" & Me.m_content("config")("action").ToString() & "' >" & vbLf
            Case TechnologyJS
                RetStr &= "<form jscode='" & EscapeHtml(Me.m_content("config")("action").ToString()) & "' technology='js' method=post id='" & Me.ObjectName & "' name='" & Me.ObjectName & "' enctype='multipart/form-data' action='" & EscapeHtml(Me.m_content("config")("action").ToString()) & "' >" & vbLf
        End Select

        ' Only dataform output carries hidden fields. Sender, escaped subject and redirect address
        ' come from config; the other hidden values are written empty.
        If Me.m_content("config")("technologytype").ToString = TechnologyDataform Then
            RetStr = RetStr & "<input type='hidden' name='lmcheck' value='0'>" & vbLf
            RetStr = RetStr & "<input type='hidden' name='lmserialwc' value=''>" & vbLf
            RetStr = RetStr & "<input type='hidden' name='lmto' value=''>" & vbLf
            RetStr = RetStr & "<input type='hidden' name='lmfrom' value='" + Me.m_content("config")("from").ToString() + "'>" & vbLf
            RetStr = RetStr & "<input type='hidden' name='lmsubject' value='" + EscapeHtml(Me.m_content("config")("subject").ToString()) + "'>" & vbLf
            RetStr = RetStr & "<input type='hidden' name='lmadr' value='" + Me.m_content("config")("redirectTo").ToString() + "'>" & vbLf
            RetStr = RetStr & "<input type='hidden' name='lmserial' value=''>" & vbLf
            RetStr = RetStr & "<input type='hidden' name='lmserialemail' value=''>" & vbLf
        End If

        RetStr = RetStr & Me.BuildFormElementsHTML()
        RetStr = RetStr & "</form>" & vbLf

        If rgbString <> "" Then
            RetStr = RetStr & "</div>"
        End If

        RetStr = RetStr & "</div></div>"

        Return RetStr
    End Function

    ''' <summary>
    ''' Renders each element in array order, choosing markup by its "type". objclasses is built with
    ''' a leading space and trimmed when written. For example, a single-line text with validation
    ''' "5" gets the class "form-element text-singleline-element validation-5". Every control's
    ''' data-theme is ObjectName, which ties it to the ".ui-...-ObjectName" rules in BuildCSSString.
    ''' </summary>
    Public Function BuildFormElementsHTML() As String
        Dim RetStr As String = ""
        Dim i As Integer
        Dim currentobject As JsonData
        For i = 0 To Me.m_content("elements").Count - 1
            currentobject = Me.m_content("elements")(i)
            Dim objclasses As String = ""
            Select Case currentobject("type").ToString
                Case TextType
                    If currentobject("multiline").ToString = "0" Then
                        objclasses &= " form-element text-singleline-element"
                        objclasses = objclasses & " validation-" & currentobject("validation").ToString
                        RetStr = RetStr & "<p style='margin-top: 0px; padding-top: 0px;' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString()) + "</p>"
                        RetStr = RetStr & "<input class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' type='text' name='" & EscapeHtml(currentobject("variableName").ToString()) & "' value='" & EscapeHtml(currentobject("defaultValue").ToString()) & "' />"
                    Else
                        objclasses &= " form-element text-multiline-element"
                        objclasses = objclasses & " validation-" & currentobject("validation").ToString
                        RetStr = RetStr & "<p style='margin-top: 0px; padding-top: 0px;' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString()) + "</p>"
                        RetStr = RetStr & "<textarea class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' name='" & EscapeHtml(currentobject("variableName").ToString()) & "'>" + EscapeHtml(currentobject("defaultValue").ToString()) + "</textarea>"
                    End If

                Case SelectboxType
                    objclasses &= " form-element selectbox-element"
                    RetStr = RetStr & "<label for='" & EscapeHtml(currentobject("variableName").ToString()) & "' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString) + "</label>"
                    RetStr = RetStr & "<select class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' name='" & EscapeHtml(currentobject("variableName").ToString()) & "' id='" & EscapeHtml(currentobject("variableName").ToString()) & "'>"
                    ' An empty choice list still produces one blank option so the select is never
                    ' empty.
                    If currentobject("choices").Count = 0 Then
                        RetStr = RetStr & "<option value=''></option>"
                    Else
                        For j As Integer = 0 To currentobject("choices").Count - 1
                            ' Preselection is an exact text match between defaultValue and a
                            ' choice, so at most the matching entries get selected.
                            If currentobject("defaultValue").ToString() = currentobject("choices")(j).ToString() Then
                                RetStr = RetStr & "<option data-theme='" & Me.ObjectName & "' value='" & EscapeHtml(currentobject("choices")(j).ToString()) & "' selected=""selected"">" + EscapeHtml(currentobject("choices")(j).ToString()) + "</option>"
                            Else
                                RetStr = RetStr & "<option data-theme='" & Me.ObjectName & "' value='" & EscapeHtml(currentobject("choices")(j).ToString()) & "'>" + EscapeHtml(currentobject("choices")(j).ToString()) + "</option>"
                            End If
                        Next
                    End If
                    RetStr = RetStr & "</select>"

                Case RadiobuttonType
                    objclasses &= " form-element radio-element"
                    RetStr = RetStr & "<p data-theme='" & Me.ObjectName & "' style='margin-top: 0px; padding-top: 0px;' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString()) + "</p>"
                    RetStr = RetStr & "<div data-theme='" & Me.ObjectName & "' data-role=""fieldcontain"">" & vbLf
                    RetStr = RetStr & "<fieldset class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' data-role=""controlgroup"">" & vbLf
                    For j As Integer = 0 To currentobject("choices").Count - 1
                        If currentobject("defaultValue").ToString() = currentobject("choices")(j).ToString() Then
                            ' Radio ids are the variable name plus "-" plus the index, such as
                            ' "Color-2". The label written just after uses the same id in its for
                            ' attribute.
                            RetStr = RetStr & "<input data-theme='" & Me.ObjectName & "' type=""radio"" name=""" & EscapeHtml(currentobject("variableName").ToString()) & """ id=""" & EscapeHtml(currentobject("variableName").ToString()) & "-" & j.ToString() & """ value=""" & EscapeHtml(currentobject("choices")(j).ToString()) & """ checked=""checked""/>" & vbLf
                        Else
                            RetStr = RetStr & "<input data-theme='" & Me.ObjectName & "' type=""radio"" name=""" & EscapeHtml(currentobject("variableName").ToString()) & """ id=""" & EscapeHtml(currentobject("variableName").ToString()) & "-" & j.ToString() & """ value=""" & EscapeHtml(currentobject("choices")(j).ToString()) & """/>" & vbLf
                        End If
                        RetStr = RetStr & "<label for=""" & EscapeHtml(currentobject("variableName").ToString()) & "-" & j.ToString() & """>" & EscapeHtml(currentobject("choices")(j).ToString()) & "</label>" & vbLf
                    Next
                    RetStr = RetStr & "</fieldset>" & vbLf
                    RetStr = RetStr & "</div>" & vbLf

                Case CheckboxType
                    objclasses &= " form-element checkbox-element"
                    RetStr = RetStr & "<p style='margin-top: 0px; padding-top: 0px;' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString()) + "</p>"
                    RetStr = RetStr & "<div data-theme='" & Me.ObjectName & "' data-role=""fieldcontain"">" & vbLf
                    RetStr = RetStr & "<fieldset class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' data-role=""controlgroup"">" & vbLf
                    For j As Integer = 0 To currentobject("choices").Count - 1
                        ' The "[]" suffix makes all checked boxes submit under one array-style
                        ' name. A box starts checked when its text appears in the defaultValue
                        ' array.
                        If ValueExistsInJsonData(currentobject("choices")(j).ToString(), currentobject("defaultValue")) Then
                            RetStr = RetStr & "<input data-theme='" & Me.ObjectName & "' type=""checkbox"" name=""" & EscapeHtml(currentobject("variableName").ToString()) & "[]"" id=""" & EscapeHtml(currentobject("variableName").ToString()) & "-" & j.ToString() & """ value=""" & EscapeHtml(currentobject("choices")(j).ToString()) & """ checked=""checked""/>" & vbLf
                        Else
                            RetStr = RetStr & "<input data-theme='" & Me.ObjectName & "' type=""checkbox"" name=""" & EscapeHtml(currentobject("variableName").ToString()) & "[]"" id=""" & EscapeHtml(currentobject("variableName").ToString()) & "-" & j.ToString() & """ value=""" & EscapeHtml(currentobject("choices")(j).ToString()) & """/>" & vbLf
                        End If
                        RetStr = RetStr & "<label for=""" & EscapeHtml(currentobject("variableName").ToString()) & "-" & j.ToString() & """>" & EscapeHtml(currentobject("choices")(j).ToString()) & "</label>" & vbLf
                    Next
                    RetStr = RetStr & "</fieldset>" & vbLf
                    RetStr = RetStr & "</div>" & vbLf

                Case PrivacyPolicyLinkType
                    ' The id is built from ObjectName and the element's index, the same formula
                    ' ExportToDHTML uses, so the script call there targets this anchor. Reordering
                    ' elements changes both together.
                    Dim showRGPDId As String = ObjectName & "_RGPD_" & i.ToString()

                    objclasses &= " form-element text-multiline-element"
                    RetStr = RetStr & "<div style='overflow: auto;'>" &
                        "<label class='form-other-text' style=''>" + EscapeHtml(currentobject("caption").ToString())
                    Dim linkToAsJsonData As JsonData = If(currentobject.ContainsKey("privacy-policy-branch"), currentobject("privacy-policy-branch"), Nothing)
                    ' Without a stored branch, an empty CLMBranch is used, so LinkTo has length 0
                    ' and no anchor or hidden input is written.
                    Dim linkto As LMHypKernelWrp11.CLMBranch = If(linkToAsJsonData Is Nothing, New LMHypKernelWrp11.CLMBranch(), Helpers.JsonDataToCLMBranch(linkToAsJsonData, m_kernel))
                    Dim privacyPolicyTitle As String = If(currentobject.ContainsKey("privacy-policy-title"), currentobject("privacy-policy-title").ToString(), "")
                    ' With both a link target and a title, an anchor opening in a new tab is
                    ' written. With only a title, the title appears in red after an asterisk. With
                    ' neither, the caption is followed only by the period.
                    If linkto.LinkTo.Length > 0 And privacyPolicyTitle.Length > 0 Then
                        RetStr &= String.Format(" <a id='{0}' class='agreebox-link' title='{3}' href='{2}' target='_blank'>{1}</a>", showRGPDId, privacyPolicyTitle, linkto.GetLinkToForjQuery(), linkto.Title) & vbLf
                    ElseIf privacyPolicyTitle.Length > 0 Then
                        RetStr &= String.Format(" <span style='color: red'>* {0}</span>", privacyPolicyTitle) & vbLf
                    End If
                    RetStr &= ".</label>" & vbLf
                    If linkto.LinkTo.Length > 0 Then
                        RetStr &= String.Format("<input type='hidden' id='{0}_input'  name='{1}' value='' />", showRGPDId, EscapeHtml(currentobject("variableName").ToString())) & vbLf
                    End If
                    RetStr &= "</div>" & vbLf

                Case AgreeboxRGPDType
                    objclasses &= " form-element checkbox-element"
                    RetStr = RetStr & "<div>"
                    ' Only a single-choice agreebox renders its required checkbox, using the fixed
                    ' index "-0" in its id. Any other choice count leaves an empty div.
                    If currentobject("choices").Count = 1 Then
                        Dim variableName As String = EscapeHtml(currentobject("variableName").ToString())
                        RetStr = RetStr & "<div class='div-radio-element'>"
                        RetStr = RetStr & "<input required data-theme='" & Me.ObjectName & "' type=""checkbox"" name=""" & variableName & "[]"" class='agreeRGPD' id=""" & variableName & "-" & "0" & """ value=""" & EscapeHtml(currentobject("choices")(0).ToString()) & """/>" & vbLf
                        RetStr = RetStr & "<label for=""" & variableName & "-" & "0" & """>" & EscapeHtml(currentobject("choices")(0).ToString()) & "</label></div>" & vbLf
                    End If
                    RetStr = RetStr & "</div>" & vbLf

                Case SwitchType
                    objclasses &= " form-element switch-element"
                    ' Option values are "1" and "2", whatever the captions say. Only a stored "0"
                    ' preselects the first option.
                    If currentobject("defaultValue").ToString() = "0" Then
                        RetStr = RetStr & "<label for='" & EscapeHtml(currentobject("variableName").ToString()) & "' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString) + "</label>"
                        RetStr = RetStr & "<select class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' name='" & EscapeHtml(currentobject("variableName").ToString()) & "' id='" & EscapeHtml(currentobject("variableName").ToString()) & "' data-role='slider'><option value='1' selected='selected'>" + EscapeHtml(currentobject("choice1Caption").ToString) + "</option><option value='2'>" + EscapeHtml(currentobject("choice2Caption").ToString) + "</option></select>"
                    Else
                        RetStr = RetStr & "<label for='" & EscapeHtml(currentobject("variableName").ToString()) & "' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString) + "</label>"
                        RetStr = RetStr & "<select class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' name='" & EscapeHtml(currentobject("variableName").ToString()) & "' id='" & EscapeHtml(currentobject("variableName").ToString()) & "' data-role='slider'><option value='1'>" + EscapeHtml(currentobject("choice1Caption").ToString) + "</option><option value='2' selected='selected'>" + EscapeHtml(currentobject("choice2Caption").ToString) + "</option></select>"
                    End If

                Case SliderType
                    objclasses &= " form-element slider-element"
                    RetStr = RetStr & "<p style='margin-top: 0px; padding-top: 0px;' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString()) + "</p>"
                    ' The stored default, min and max strings go straight into the range input.
                    ' AddFormElement sets "50", "0" and "100".
                    RetStr = RetStr & "<input class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' type='range' value='" & EscapeHtml(currentobject("defaultValue").ToString) & "' min='" & currentobject("min").ToString() & "' max='" & currentobject("max").ToString() & "' name='" & EscapeHtml(currentobject("variableName").ToString()) & "' />"

                Case SubmitType
                    objclasses &= " form-element submit-element"
                    RetStr = RetStr & "<input class='" & objclasses.Trim & "' type='submit' data-theme='" & Me.ObjectName & "' value='" + EscapeHtml(currentobject("caption").ToString) + "' />"

                Case FileUploadType
                    objclasses &= " form-element"
                    RetStr = RetStr & "<p style='margin-top: 0px; padding-top: 0px;' class='form-text-label'>" + EscapeHtml(currentobject("caption").ToString()) + "</p>"
                    RetStr = RetStr & "<input class='" & objclasses.Trim & "' data-theme='" & Me.ObjectName & "' type='file' name='" & EscapeHtml(currentobject("variableName").ToString()) & "' />"
                Case Else
            End Select
        Next

        Return RetStr
    End Function

    ''' <summary>
    ''' Returns True when any entry's text equals value exactly. An empty array gives False, so no
    ''' checkbox starts checked.
    ''' </summary>
    Private Function ValueExistsInJsonData(ByVal value As String, ByVal jsondata As JsonData) As Boolean
        If jsondata.Count > 0 Then
            For i As Integer = 0 To jsondata.Count - 1
                If jsondata(i).ToString() = value Then Return True
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Produces the form's CSS from four palette color names in config. FindColorInPalette fills
    ''' the opacity, r, g, b and lightness l. Hover and pressed shades keep the hue and saturation
    ''' and move l by 10 within 0 to 100, so l = 95 gives 1.0 and 0.85. The "/" operator divides as
    ''' floating point, so the result is never truncated to 0.
    ''' </summary>
    Protected Overrides Function BuildCSSString(Optional ByVal str As String = "") As String
        Dim intens As Double
        Dim r, g, b As Integer
        Dim l As Integer

        Dim currentColor = Me.m_content("config")("color").ToString()
        Dim rgbString As String

        'Background color
        Me.m_kernel.FindColorInPalette(currentColor, intens, r, g, b, l, -1)
        Dim bg_color As Color = Color.FromArgb(r, g, b)
        Dim on_rgb As Color = HSL.ToRGB(bg_color.GetHue / 360, bg_color.GetSaturation, Math.Min(l + 10, 100) / 100)
        Dim down_rgb As Color = HSL.ToRGB(bg_color.GetHue / 360, bg_color.GetSaturation, Math.Max(l - 10, 0) / 100)
        ' N3 with the invariant culture always prints a dot decimal, so an opacity of 0.5 becomes
        ' "0.500" on any system locale.
        rgbString = "rgba(" & r & ", " & g & ", " & b & "," & intens.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        Dim on_rgbString As String = "rgba(" & on_rgb.R & ", " & on_rgb.G & ", " & on_rgb.B & ", " & intens.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        Dim down_rgbString As String = "rgba(" & down_rgb.R & ", " & down_rgb.G & ", " & down_rgb.B & ", " & intens.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"

        ' The filter syntax wants alpha in hex. CInt rounds half to even, so an opacity of 0.5
        ' becomes 127.5, then 128, then "80" in "#AARRGGBB".
        Dim opaqueOnColor As Color = Color.FromArgb(CInt(intens * 255), on_rgb.R, on_rgb.G, on_rgb.B)
        Dim opaqueDownColor As Color = Color.FromArgb(CInt(intens * 255), down_rgb.R, down_rgb.G, down_rgb.B)

        Dim ie9Color1Str As String = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", opaqueOnColor.A, opaqueOnColor.R, opaqueOnColor.G, opaqueOnColor.B)
        Dim ie9Color2Str As String = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", opaqueDownColor.A, opaqueDownColor.R, opaqueDownColor.G, opaqueDownColor.B)

        Dim ie9GradientCssCode As String = "background-color: " & rgbString & "; background-image: none; filter:progid:DXImageTransform.Microsoft.gradient(startColorstr='" & ie9Color1Str & "',endColorstr='" & ie9Color2Str & "', GradientType=0); -ms-filter:progid:DXImageTransform.Microsoft.gradient(startColorstr='" & ie9Color1Str & "',endColorstr='" & ie9Color2Str & "', GradientType=0);"

        Dim ressourcecss As String = ""
        ressourcecss = ressourcecss & "p {margin:0px; padding:0px; line-height:100%}" & vbLf
        ressourcecss = ressourcecss & "body {-webkit-text-size-adjust:100%;}" & vbLf

        ressourcecss = ressourcecss & "div.ui-input-text.ui-body-" & Me.ObjectName & "{background: #f9f9f9;} " & vbLf
        ressourcecss = ressourcecss & "textarea.ui-input-text.ui-body-" & Me.ObjectName & "{background: #f9f9f9;} " & vbLf

        ' The button rule is keyed on ObjectName because data-theme on each control uses the same
        ' name.
        ressourcecss = ressourcecss & ".ui-btn-up-" & Me.ObjectName & "{" & ie9GradientCssCode & ";}" & vbLf

        ' Align text
        ressourcecss = ressourcecss & "#" + Me.ObjectName + "{text-align: left;}" & vbLf

        ressourcecss = ressourcecss & "#" & Me.ObjectName & " .agreebox-link { cursor: pointer; color: #0000FF; }" & vbLf

        ' Labels color
        currentColor = Me.m_content("config")("fontcolor").ToString()
        m_kernel.FindColorInPalette(currentColor, intens, r, g, b, l, -1)
        bg_color = Color.FromArgb(r, g, b)
        on_rgb = HSL.ToRGB(bg_color.GetHue / 360, bg_color.GetSaturation, Math.Min(l + 10, 100) / 100)
        down_rgb = HSL.ToRGB(bg_color.GetHue / 360, bg_color.GetSaturation, Math.Max(l - 10, 0) / 100)
        ' Label colors are written as plain rgb, without the palette opacity.
        rgbString = "rgb(" & r & ", " & g & ", " & b & ")"
        ressourcecss = ressourcecss & "#" & Me.ObjectName & " .form-text-label{color: " & rgbString & "; font-weight: bold;}" & vbLf
        ressourcecss = ressourcecss & "#" & Me.ObjectName & " .form-other-text{color: " & rgbString & "; font-weight: bold;}" & vbLf

        'Submit button font color
        Dim submitFontColor As String = Me.m_content("config")("submitfontcolor").ToString()
        m_kernel.FindColorInPalette(submitFontColor, intens, r, g, b, l, -1)
        submitFontColor = "rgb(" & r & ", " & g & ", " & b & ")"
        ressourcecss &= ".ui-btn-up-" & Me.ObjectName & "{color: " & submitFontColor & "; font-weight: bold;}" & vbLf

        ' Background color
        currentColor = Me.m_content("config")("backgroundcolor").ToString()
        m_kernel.FindColorInPalette(currentColor, intens, r, g, b, l, -1)
        ' No background rule is written when the palette opacity is zero, leaving the container
        ' transparent.
        If intens > 0 Then
            bg_color = Color.FromArgb(r, g, b)
            on_rgb = HSL.ToRGB(bg_color.GetHue / 360, bg_color.GetSaturation, Math.Min(l + 10, 100) / 100)
            down_rgb = HSL.ToRGB(bg_color.GetHue / 360, bg_color.GetSaturation, Math.Max(l - 10, 0) / 100)
            rgbString = "rgba(" & r & ", " & g & ", " & b & ", " & intens.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
            ressourcecss = ressourcecss & "#" & Me.ObjectName & "_Container{background: " & rgbString & ";}" & vbLf
        End If

        Return ressourcecss
    End Function

    ''' <summary>
    ''' Turns each UTF-16 code unit into four lowercase hex digits, padding shorter results with
    ''' zeros. For example, "A" becomes "0041" and a code of 0 becomes "0000". An n-character string
    ''' always yields 4n characters, and AscW never exceeds four hex digits.
    ''' </summary>
    Public Function StrToHex(ByVal str As String) As String
        Dim aChar As String
        Dim st As String = ""
        Dim ch As String
        Dim lgt As Integer

        lgt = str.Length()

        For i As Integer = 1 To lgt
            aChar = Mid(str, i, 1)
            ch = Hex(AscW(aChar)).ToLower
            If ch.Length = 1 Then
                ch = "000" & ch
            ElseIf ch.Length = 2 Then
                ch = "00" & ch
            ElseIf ch.Length = 3 Then
                ch = "0" & ch
            End If
            st = st + ch
        Next

        StrToHex = st

    End Function

    ' Encrypt/Decrypt string
    Public Function EnDecrypStr(ByVal sSecret As String) As String
        Dim i As Integer, j As Integer, k As Integer

        Dim sClear As String
        Dim sKey As String
        Dim sResult As String
        Dim bKey As Integer
        Dim bClear As Integer
        Dim bResult As Integer

        sClear = sSecret
        sKey = "<XOR_KEY_PLACEHOLDER>"
        sResult = ""

        j = sKey.Length
        If j = 0 Then
            EnDecrypStr = sClear
            Exit Function
        End If
        k = sClear.Length - 1

        For i = 0 To k
            bKey = AscW(sKey(i Mod j))
            bClear = AscW(sClear(i))
            bResult = bClear Xor bKey
            sResult = sResult & ChrW(bResult)
        Next

        EnDecrypStr = sResult

    End Function

    ''' <summary>
    ''' Writes four script variables named ObjectName plus v1 to v4, from the stored serial number,
    ''' the stored email validation value, the "to" address and the current serial number. Each
    ''' passes through hex, XOR, then hex again, so one source character becomes 16 hex digits; a
    ''' 10-character value becomes 160.
    ''' </summary>
    Public Overrides Function ExportDHTMLOtherScriptPre(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Integer, ByVal fiojs As KernFileIO.KernFileIO) As Boolean

        Dim st As String

        st = StrToHex(Me.m_content("config")("validation")("serialNumber").ToString())
        st = EnDecrypStr(st)
        st = StrToHex(st)

        fiojs.WriteString("var " & Me.ObjectName & "v1=""" & st & """")

        st = StrToHex(Me.m_content("config")("validation")(TechnologyEmail).ToString())
        st = EnDecrypStr(st)
        st = StrToHex(st)

        fiojs.WriteString("var " & Me.ObjectName & "v2=""" & st & """")

        st = StrToHex(Me.m_content("config")("to").ToString())
        st = EnDecrypStr(st)
        st = StrToHex(st)

        fiojs.WriteString("var " & Me.ObjectName & "v3=""" & st & """")

        st = StrToHex(LMWebCreatorCommon.Context.CoreCtx.SerialNumber)
        st = EnDecrypStr(st)
        st = StrToHex(st)

        fiojs.WriteString("var " & Me.ObjectName & "v4=""" & st & """")

        Return True

    End Function

    ''' <summary>
    ''' Forces the object's CSS height to auto, matching AutoHeightCSS, then appends the generated
    ''' form CSS and the subcontainer's side margins.
    ''' </summary>
    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean

        Dim dicoCSS As New Dictionary(Of String, String)
        dicoCSS.Add("height", "auto")
        strCSSObj = MyBase.updateStrCSSObj(strCSSObj, dicoCSS, Nothing)

        fio.WriteString(strCSSObj & Me.BuildCSSString() & "#" + Me.ObjectName + "_Container .subcontainer{margin-right: 2%; margin-left: 2%; position: relative;}" & vbLf)

        Return True
    End Function

    ''' <summary>
    ''' Calls BuildHTMLString without a style, so no outer div wraps the container.
    ''' </summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
        fio.WriteString(Me.BuildHTMLString())

        Return True
    End Function

    ''' <summary>
    ''' Runs validation setup on the form, then attaches FSubmit and FReset to it; these are the
    ''' action names added in AddEventsActions. Both trigger the jQuery submit and reset events.
    ''' </summary>
    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        fio.WriteString("validatejQueryMobileForm('#" + Me.ObjectName + "');")
        fio.WriteString("document.getElementById('" + Me.ObjectName + "').FSubmit = function(){$(this).trigger('submit');};")
        fio.WriteString("document.getElementById('" + Me.ObjectName + "').FReset = function(){$(this).trigger('reset');};")

        'Setup the link for the privacy policy
        For i As Integer = 0 To Me.m_content("elements").Count - 1
            Dim currentobject As JsonData = Me.m_content("elements")(i)
            Dim currentId As String = ObjectName & "_Label_" & i.ToString()

            Select Case currentobject("type").ToString
                Case PrivacyPolicyLinkType
                    Dim showRGPDId As String = ObjectName & "_RGPD_" & i.ToString()
                    Dim linkToAsJsonData As JsonData = If(currentobject.ContainsKey("privacy-policy-branch"), currentobject("privacy-policy-branch"), Nothing)
                    Dim privacyPolicyTitle As String = If(currentobject.ContainsKey("privacy-policy-title"), currentobject("privacy-policy-title").ToString(), "")
                    ' Unlike the HTML renderer, this checks only that a branch entry exists, not
                    ' that its link target is non-empty, before emitting the script call.
                    If linkToAsJsonData IsNot Nothing And privacyPolicyTitle.Length > 0 Then
                        fio.WriteString("LMPrivacyPolicyLink('" & showRGPDId & "');")
                    End If

            End Select

        Next

        Return True
    End Function

    Public Overrides Function ExportDHTMLOtherScriptNext(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Integer, ByVal fiojs As KernFileIO.KernFileIO) As Boolean

        Return True

    End Function

    Public Overrides Function GetPresetName() As String
        GetPresetName = "Form"
    End Function

    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    Public Overrides Function GetInfo() As String
        Return Me.ObjectName
    End Function

    ''' <summary>
    ''' Keeps one tab page per DLL name in m_tabelems. The first request creates and initializes it;
    ''' later requests call Reset to rebind it to this object and wrapper before adding it to the
    ''' page.
    ''' </summary>
    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        Dim TabLM As TabLMFormW
        If Not m_tabelems.ContainsKey(m_objectwrp.dllname) Then
            TabLM = New TabLMFormW(Me, m_objectwrp)
            TabLM.BackColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.Control)
            TabLM.ForeColor = System.Drawing.Color.FromKnownColor(Drawing.KnownColor.WindowText)
            TabLM.Init()
            m_tabelems.Add(m_objectwrp.dllname, TabLM)
        Else
            TabLM = m_tabelems(m_objectwrp.dllname)
            TabLM.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(TabLM)
    End Sub

    Public Overrides Sub SetTabOptions(ByVal tab As Object)
    End Sub

    ''' <summary>
    ''' Copies by serializing the source model and parsing it back, so the two objects share no
    ''' JsonData nodes. The cast fails if obj is not an OBJFormW. A fresh writer is used for the
    ''' same reason given in Save.
    ''' </summary>
    Public Overrides Sub CopyFrom(ByVal obj As KernelManageObject.CLMManageObject)
        Dim j As OBJFormW = obj
        Dim jsonString As String

        Dim writer As New JsonWriter()
        j.m_content.ToJson(writer)
        jsonString = writer.ToString()
        Me.m_content = JsonMapper.ToObject(jsonString)
    End Sub

    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        w = 0 : h = 0
    End Sub

    Public Overrides Function WantLink() As Integer
        Return 0
    End Function

    Public Overrides Function WantDefaultMouseEvents() As Boolean
        WantDefaultMouseEvents = False
    End Function

    Public Overrides Function WantDefaultVisualActions() As Boolean
        WantDefaultVisualActions = False
    End Function

    Public Overrides Function WantDefaultControlBarActions() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' The object always moves with its container and never anchors top or bottom. Left and right
    ''' anchoring apply only when IsFullWidth equals 0.
    ''' </summary>
    Public Overrides Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        bMove = True
        bForceProportional = False
        bLeft = (m_objectwrp.IsFullWidth = 0)
        bTop = False
        bRight = (m_objectwrp.IsFullWidth = 0)
        bBottom = False
    End Sub

    Public Overrides Sub SetTabPosition(ByVal tab As Object)

    End Sub

    ''' <summary>
    ''' Replaces only double and single quotes with entities. This is enough for values placed
    ''' inside quoted attributes, but "&lt;" and "&amp;" pass through unchanged.
    ''' </summary>
    Private Function EscapeHtml(ByVal str As String) As String
        Return str.Replace(ControlChars.Quote, "&quot;").Replace("'", "&#39;")
    End Function

    Protected Overrides Function AutoHeightCSS() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The tab argument is late bound; Visible is set on whatever object is passed.
    ''' </summary>
    Public Overrides Sub SetTabActions(tab As Object)
        tab.Visible = False
    End Sub
End Class
