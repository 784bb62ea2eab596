Imports LanneTec
Imports LMWebCreatorCommon
Imports KernFileIO
Imports KernManage
Imports KernelManageObject
Imports System.Drawing
Imports LMUtilRes11
Imports LitJson
Imports LMHypKernelWrp11

''' <summary>
''' Editor object for a page form whose whole state lives in one JSON tree, m_content. The tree
''' holds "config" (delivery technology, addresses, colors, font strings, license values) and
''' "elements" (an ordered array of field descriptions). Init builds a default tree. Load and Save
''' move the tree to and from the project file as chunked JSON text. BuildHTMLString and
''' BuildCSSString render it for the editor and for export. The ExportDHTML methods emit the script
''' that registers fields and validation. They rely on the same id scheme as the HTML, so element
''' order ties the two outputs together.
''' </summary>
Public Class OBJSimpleForm
    Inherits CLMManageObjectSnap

    ''' <summary>
    ''' Builds only the resource manager and kernel helper. The content tree does not exist until
    ''' Init runs, so no rendering or saving method may be called before that.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' The string table is looked up by this fixed base name in the same assembly that defines
        ' the runtime type. Every caption, description and thumbnail below comes from it.
        m_ResMan = New System.Resources.ResourceManager("LMSimpleForm.strings", Me.GetType().Assembly)
        m_kernelmanage = New KernManage.CKernelManage()
    End Sub


    ''' <summary>
    ''' Extends the wrapper's existing event and action lists instead of replacing them. It reads
    ''' both name arrays and both description arrays, grows each by two slots, fills the new slots,
    ''' and writes the pairs back. Names and descriptions are matched by index, so each pair must be
    ''' grown and filled in step.
    ''' </summary>
    Private Sub AddEventsActions()
        Dim _events() As String = Nothing
        Dim _eventsDescription() As String = Nothing

        m_objectwrp.GetEventsName(_events)
        m_objectwrp.GetEventsDescription(_eventsDescription)
        ' Count is read before the arrays grow, so it is the index of the first new slot.
        Dim nCountEvents As Integer = _events.Count

        ' ReDim takes the upper bound, not the length. With 3 existing events the new bound is 4,
        ' giving five slots; OnSubmit lands at index 3 and OnReset at index 4.
        ReDim Preserve _events(nCountEvents + 1)
        ReDim Preserve _eventsDescription(nCountEvents + 1)

        _events(nCountEvents) = "OnSubmit"
        _eventsDescription(nCountEvents) = m_ResMan.GetString("RES_EVENT_SUBMIT")
        _events(nCountEvents + 1) = "OnReset"
        _eventsDescription(nCountEvents + 1) = m_ResMan.GetString("RES_EVENT_RESET")

        ' Names and descriptions are handed back together so the wrapper stores them as matching
        ' pairs.
        m_objectwrp.SetEventsNameDescription(_events, _eventsDescription)

        _events = Nothing
        _eventsDescription = Nothing

        Dim _actions() As String = Nothing
        Dim _actionsDescription() As String = Nothing

        m_objectwrp.GetActionsName(_actions)
        m_objectwrp.GetActionsDescription(_actionsDescription)
        Dim nCountActions As Integer = _actions.Count

        ' Same growth as for events: two extra slots after the existing actions, with their
        ' positions matching the description array.
        ReDim Preserve _actions(nCountActions + 1)
        ReDim Preserve _actionsDescription(nCountActions + 1)

        ' Action names are script calls. The submit button rendered in BuildFormElementsHTML also
        ' calls FSubmit on the form.
        _actions(nCountActions) = "FSubmit();"
        _actionsDescription(nCountActions) = m_ResMan.GetString("RES_ACTION_SUBMIT")
        _actions(nCountActions + 1) = "FReset();"
        _actionsDescription(nCountActions + 1) = m_ResMan.GetString("RES_ACTION_RESET")

        m_objectwrp.SetActionsNameDescription(_actions, _actionsDescription)

    End Sub

    ''' <summary>
    ''' Sets up the wrapper layout: zero margins and padding, not full width, no auto height,
    ''' floating off at the end. It then registers events and actions, loads the thumbnail, and last
    ''' builds the default content tree. Later methods index m_content("config") and
    ''' m_content("elements") directly, so InitializeContent must finish before any of them run.
    ''' </summary>
    Public Overrides Sub Init(ByVal objet As Object)
        MyBase.Init(objet) ' This call must be done before to set correctly the kernel pointer

        ' The property class gets both the wrapper and this object; GetPropertyClass returns this
        ' same instance to the host.
        m_netcomclass = New FormPropertyClass(m_objectwrp, Me)

        m_objectwrp.floating = 1
        m_objectwrp.margin_top = 0
        m_objectwrp.margin_bottom = 0
        m_objectwrp.margin_left = 0
        m_objectwrp.margin_right = 0

        m_objectwrp.padding_top = 0
        m_objectwrp.padding_bottom = 0
        m_objectwrp.padding_left = 0
        m_objectwrp.padding_right = 0

        ' Runs after the base Init so that m_objectwrp already exists when its lists are read and
        ' written back.
        AddEventsActions()
        IsVirtual = True
        m_objectwrp.IsFullWidth = 0
        m_objectwrp.autoheight = False
        ' floating is set to 1 at the top of Init and back to 0 here; the value left after Init is
        ' 0.
        m_objectwrp.floating = 0

        ' Magenta pixels of the resource bitmap are made transparent, so the thumbnail shows with
        ' a clear background.
        m_bitmapThumbnail = CType(m_ResMan.GetObject("ImageThumbnail"), Bitmap)
        m_bitmapThumbnail.MakeTransparent(Color.Magenta)

        ' Replaces any existing content with the contact-form defaults.
        InitializeContent()
    End Sub

    'Initialize content json-based object
    Public Sub InitializeContent()
        ' Rebuilds m_content from scratch. The config gets defaults for every key that the render
        ' and export methods read without checking. Then an empty elements array is created,
        ' license values are attached, and the contact-form field set is filled in. The elements
        ' array must exist before InitializeElements, and config must exist before
        ' SetSerialAndActivation, which writes under config.
        m_content = New JsonData

        m_content("config") = New JsonData()

        ' The type value is stored here, but the element set itself is chosen by the argument
        ' passed to InitializeElements below.
        m_content("config")("type") = "contactform" ' "contactform", "reservationform", "orderform"

        ' technologytype chooses which form tag BuildHTMLString writes and whether the hidden
        ' delivery fields are added.
        m_content("config")("technologytype") = TechnologyDataform
        m_content("config")("to") = ""
        m_content("config")("subject") = ""
        ' A palette color name rather than a literal color. BuildCSSString resolves it through
        ' FindColorInPalette when it styles the button.
        m_content("config")("color") = "GlobalColor1"
        ' Both font strings come from the same CLogFont settings. BuildCSSString parses them back
        ' to get color, weight, face, size, italic and underline.
        m_content("config")("textfontcolorStr") = New CLogFont("Arial", -11, 400).fontcolorStr
        m_content("config")("submitfontcolorStr") = New CLogFont("Arial", -11, 400).fontcolorStr
        m_content("config")("backgroundcolor") = "ARGB:88FFFFFF"
        m_content("config")("redirectTo") = ""
        m_content("config")("action") = ""
        m_content("config")("from") = "DATAFORM@formmail.example"

        ' SetJsonType forces array form, so Count works before anything is added and the
        ' empty-form branch in BuildHTMLString can test it.
        m_content("elements") = New JsonData
        m_content("elements").SetJsonType(JsonType.Array)

        ' Adds config.validation and fills the license fields.
        SetSerialAndActivation()

        InitializeElements("contactform")
    End Sub

    ''' <summary>
    ''' Appends one field of the given type to the end of elements and returns the generated
    ''' variable name. Each known type gets the keys its render branch reads, such as caption,
    ''' defaultValue, validation or choices. For an unrecognised type the Case Else adds nothing, so
    ''' only variableName is stored before the element is appended. Because elements are only
    ''' appended, callers that need to adjust the new field can reach it by its position in the
    ''' array.
    ''' </summary>
    Public Function AddFormElement(ByVal fieldtype As String) As String
        ' The name is chosen before the element is added, so it cannot collide with itself.
        Dim variableName As String = GetNewVariableNameFor(fieldtype)
        Dim element As New JsonData()

        ' Several types below overwrite this name or leave it as the generated one, depending on
        ' whether a resource caption is used.
        element("variableName") = variableName

        Select Case fieldtype
            Case TextType
                element("type") = TextType
                element("caption") = variableName
                element("defaultValue") = ""
                element("multiline") = "0"
                element("validation") = "0"
            Case DatepickerType
                element("type") = DatepickerType
                ' Datepicker takes its name and caption from the resource table, not from the
                ' generated name.
                element("variableName") = m_ResMan.GetString("RES_FFIELDNAME_DATE")
                element("caption") = m_ResMan.GetString("RES_FFIELDNAME_DATE")
                ' The default date is built as day/month/year with no zero padding, for example
                ' 5/3/2024 for the fifth of March.
                element("defaultValue") = Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString
                element("validation") = "0"
            Case SelectboxType
                element("type") = SelectboxType
                element("caption") = variableName
                element("defaultValue") = ""
                ' Select and radio fields get four placeholder choices and an empty default, so no
                ' option starts selected or checked.
                element("choices") = New JsonData
                element("choices").SetJsonType(JsonType.Array)
                element("choices").Add("Option 1")
                element("choices").Add("Option 2")
                element("choices").Add("Option 3")
                element("choices").Add("Option 4")
            Case RadiobuttonType
                element("type") = RadiobuttonType
                element("caption") = variableName
                element("defaultValue") = ""
                element("choices") = New JsonData
                element("choices").SetJsonType(JsonType.Array)
                element("choices").Add("Option 1")
                element("choices").Add("Option 2")
                element("choices").Add("Option 3")
                element("choices").Add("Option 4")
            Case CheckboxType
                element("type") = CheckboxType
                element("caption") = variableName
                ' Checkbox defaults are an array, not a string, because several boxes can be
                ' checked. BuildFormElementsHTML tests each choice against this array with
                ' ValueExistsInJsonData.
                element("defaultValue") = New JsonData
                element("defaultValue").SetJsonType(JsonType.Array)
                element("choices") = New JsonData
                element("choices").SetJsonType(JsonType.Array)
                element("choices").Add("Option 1")
                element("choices").Add("Option 2")
                element("choices").Add("Option 3")
                element("choices").Add("Option 4")
            Case PrivacyPolicyLinkType
                element("type") = PrivacyPolicyLinkType
                ' Privacy link elements get a caption and title from resources. The branch key it
                ' can also carry, privacy-policy-branch, is not set here. Without that branch,
                ' BuildFormElementsHTML shows only the marked title text.
                element("caption") = m_ResMan.GetString("RES_ITEM_AGREE_RGPD")
                element("privacy-policy-title") = m_ResMan.GetString("RES_ITEM_AGREE_RGPD_PRIVACY_POLICY")
            Case AgreeboxRGPDType
                element("type") = AgreeboxRGPDType
                element("choices") = New JsonData
                element("choices").SetJsonType(JsonType.Array)
                ' The agree box carries exactly one choice. BuildFormElementsHTML renders the
                ' checkbox only when the count is exactly 1.
                element("choices").Add(m_ResMan.GetString("RES_ITEM_LABEL_RGPD"))
            Case SwitchType
                element("type") = SwitchType
                element("caption") = variableName
                ' Switch values are strings. BuildFormElementsHTML tests for "0" and treats every
                ' other value alike.
                element("defaultValue") = "1"
                element("choice1Caption") = "Yes"
                element("choice2Caption") = "No"
            Case SliderType
                element("type") = SliderType
                element("caption") = variableName
                ' Slider bounds are stored as strings and written straight into the min and max
                ' attributes.
                element("defaultValue") = "50"
                element("min") = "0"
                element("max") = "100"
            Case SubmitType
                element("type") = SubmitType
                element("caption") = m_ResMan.GetString("RES_FFIELDNAME_SUBMIT")
            Case SeparatorType
                element("type") = SeparatorType
                element("caption") = m_ResMan.GetString("RES_SEPARATOR")
            Case FileUploadType
                element("type") = FileUploadType
                element("variableName") = m_ResMan.GetString("RES_FFIELDNAME_FILE_UPLOAD")
                element("caption") = m_ResMan.GetString("RES_FFIELDNAME_FILE_UPLOAD")
                element("validation") = "0"
            ' Unknown types fall through with only variableName set.
            Case Else

        End Select
        ' Appended last, so the new element's index is the old count.
        m_content("elements").[Add](element)
        Return variableName
    End Function

    ''' <summary>
    ''' Finds the first free name made of the type name with its first letter in upper case,
    ''' followed by a counter starting at 1. For example, "text" gives "Text1", or "Text2" if Text1
    ''' is taken. The fieldtype must be non-empty, since First() needs at least one character. The
    ''' loop always stops, because the element list is finite.
    ''' </summary>
    Public Function GetNewVariableNameFor(ByVal fieldtype As String) As String
        fieldtype = fieldtype.First().ToString().ToUpper() & fieldtype.Substring(1)
        Dim _i As Integer
        Dim _variableName As String = Nothing
        Dim bcontinue As Boolean = True
        _i = 1
        ' The counter is increased after the check as well, but the name returned is the one built
        ' before that increase.
        Do While bcontinue
            _variableName = fieldtype & _i.ToString
            If Not ContainsVariableName(_variableName) Then
                bcontinue = False
            End If
            _i += 1
        Loop
        Return _variableName
    End Function

    ''' <summary>
    ''' Linear scan over elements comparing variableName text; the match is exact and
    ''' case-sensitive.
    ''' </summary>
    Public Function ContainsVariableName(ByVal variableName As String) As Boolean
        Dim _innercount As Integer
        ' The catch reports zero elements whenever Count cannot be read, so the lookup then finds
        ' nothing. RemoveAllElements leaves elements as a fresh JsonData that has not been typed
        ' yet.
        Try
            _innercount = m_content("elements").Count()
        Catch ex As Exception
            _innercount = 0
        End Try

        If _innercount > 0 Then
            For _i As Integer = 0 To _innercount - 1
                ' Every element read here must carry a variableName key. All branches of
                ' AddFormElement set one.
                If m_content("elements")(_i)("variableName").ToString = variableName Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function


    'Initialize the visual "elements" that consist the form in m_contents("elements")
    'based on the object type. If the object is a contactform the json structured
    ' elements containes default values, etc...
    Public Sub InitializeElements(ByVal type As String)
        ' Clears elements first, so each AddFormElement below appends at a known index starting at
        ' 0. The fixed indices used in the overrides depend on this. Adding, removing or
        ' reordering a field in any branch means updating every index that follows it.
        RemoveAllElements()
        Select Case type
            Case "contactform"
                AddFormElement(TextType)
                ' Resource names replace the generated Text1, Text2 and so on. The validation
                ' codes follow GetValidationClassString: "1" is required and "5" is a required
                ' email.
                m_content("elements")(0)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                m_content("elements")(0)("caption") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                m_content("elements")(0)("validation") = "1"

                AddFormElement(TextType)
                m_content("elements")(1)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_EMAIL")
                m_content("elements")(1)("caption") = m_ResMan.GetString("RES_FFIELDNAME_EMAIL")
                m_content("elements")(1)("validation") = "5"

                AddFormElement(TextType)
                m_content("elements")(2)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_MESSAGE")
                m_content("elements")(2)("caption") = m_ResMan.GetString("RES_FFIELDNAME_MESSAGE")
                m_content("elements")(2)("multiline") = "1"

                ' The agree box is element 3 and the privacy link element 4 in all three named
                ' layouts. Only its variableName is overridden; its choice text comes from
                ' AddFormElement.
                AddFormElement(AgreeboxRGPDType)
                m_content("elements")(3)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_RGDP")

                AddFormElement(PrivacyPolicyLinkType)
                m_content("elements")(4)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRIVACY_POLICY")

                ' The submit element keeps its generated variableName and the resource caption.
                AddFormElement(SubmitType)

            ' Reservation layout: name and phone both required, then a required date whose default
            ' is today in day/month/year form.
            Case "reservationform"

                AddFormElement(TextType)
                m_content("elements")(0)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                m_content("elements")(0)("caption") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                m_content("elements")(0)("validation") = "1"

                AddFormElement(TextType)
                m_content("elements")(1)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PHONE")
                m_content("elements")(1)("caption") = m_ResMan.GetString("RES_FFIELDNAME_PHONE")
                m_content("elements")(1)("validation") = "1"

                AddFormElement(DatepickerType)
                m_content("elements")(2)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_DATE")
                m_content("elements")(2)("caption") = m_ResMan.GetString("RES_FFIELDNAME_DATE")
                m_content("elements")(2)("defaultValue") = Now.Day.ToString & "/" & Now.Month.ToString & "/" & Now.Year.ToString
                m_content("elements")(2)("validation") = "1"

                AddFormElement(AgreeboxRGPDType)
                m_content("elements")(3)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_RGDP")

                AddFormElement(PrivacyPolicyLinkType)
                m_content("elements")(4)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRIVACY_POLICY")

                AddFormElement(SubmitType)

            ' Order layout: name, required email, and a product select box whose four choices are
            ' built from the product resource text.
            Case "orderform"
                AddFormElement(TextType)
                m_content("elements")(0)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                m_content("elements")(0)("caption") = m_ResMan.GetString("RES_FFIELDNAME_NAME")
                m_content("elements")(0)("validation") = "1"

                AddFormElement(TextType)
                m_content("elements")(1)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_EMAIL")
                m_content("elements")(1)("caption") = m_ResMan.GetString("RES_FFIELDNAME_EMAIL")
                m_content("elements")(1)("validation") = "5"

                AddFormElement(SelectboxType)
                m_content("elements")(2)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRODUCT")
                m_content("elements")(2)("caption") = m_ResMan.GetString("RES_FFIELDNAME_PRODUCT")
                ' The placeholder choices from AddFormElement are replaced by a new JsonData. Its
                ' first Add gives it array form, so BuildFormElementsHTML can count and index it.
                m_content("elements")(2)("choices") = New JsonData
                m_content("elements")(2)("choices").Add(m_ResMan.GetString("RES_FFIELDNAME_PRODUCT") & " 1")
                m_content("elements")(2)("choices").Add(m_ResMan.GetString("RES_FFIELDNAME_PRODUCT") & " 2")
                m_content("elements")(2)("choices").Add(m_ResMan.GetString("RES_FFIELDNAME_PRODUCT") & " 3")
                m_content("elements")(2)("choices").Add(m_ResMan.GetString("RES_FFIELDNAME_PRODUCT") & " 4")

                AddFormElement(AgreeboxRGPDType)
                m_content("elements")(3)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_RGDP")

                AddFormElement(PrivacyPolicyLinkType)
                m_content("elements")(4)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRIVACY_POLICY")

                AddFormElement(SubmitType)

            ' Any other type string gets a minimal form: one generated text field, agree box,
            ' privacy link and submit, at indices 0 to 3.
            Case Else
                AddFormElement(TextType)
                AddFormElement(AgreeboxRGPDType)
                m_content("elements")(1)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_RGDP")
                AddFormElement(PrivacyPolicyLinkType)
                m_content("elements")(2)("variableName") = m_ResMan.GetString("RES_FFIELDNAME_PRIVACY_POLICY")
                AddFormElement(SubmitType)
        End Select
    End Sub

    ''' <summary>
    ''' Leaves elements as an untyped JsonData. The first Add through AddFormElement turns it into
    ''' an array; until then, ContainsVariableName's catch covers the count.
    ''' </summary>
    Public Sub RemoveAllElements()
        m_content("elements") = New JsonData
    End Sub

    ''' <summary>
    ''' Stores a possibly long string as a sequence of shorter strings, so the file writer never
    ''' gets more than 4095 characters at once. A value of exactly 4095 characters is written bare.
    ''' Any other length is wrapped between #begin# and #end# markers and split into chunks.
    ''' ReadString reverses this by checking the first string read for #begin#.
    ''' </summary>
    Protected Overloads Sub WriteString(ByRef fio As KernFileIO.KernFileIO, ByVal value As String)
        Dim strstring As String = ""

        ' Chunk size in characters. A 10000-character value is written as chunks of 4095, 4095 and
        ' 1810.
        Dim MAXCHUNCKSIZE As Integer = 4095
        ' Only an exact length of 4095 takes the bare path; shorter values still go through the
        ' markers.
        If value.Count = MAXCHUNCKSIZE Then
            fio.WriteString(value)
        Else
            fio.WriteString("#begin#")
            Dim _i As Integer = 0
            Dim _a As Integer
            Do While _i < value.Count
                ' The last chunk is shortened to whatever remains, so Substring never reads past
                ' the end.
                If _i + MAXCHUNCKSIZE > value.Count Then
                    _a = value.Count - _i
                Else
                    _a = MAXCHUNCKSIZE
                End If
                strstring = value.Substring(_i, _a)
                fio.WriteString(strstring)
                _i += MAXCHUNCKSIZE
            Loop
            fio.WriteString("#end#")
        End If
    End Sub

    ''' <summary>
    ''' Reads one string. If it is not the #begin# marker, it is returned as written, which covers
    ''' the bare path of WriteString. Otherwise chunks are appended in order until the #end# marker
    ''' is read; the markers themselves are left out of the result.
    ''' </summary>
    Protected Overloads Function ReadString(ByRef fio As KernFileIO.KernFileIO) As String
        Dim strstring As String = ""
        fio.LoadStringW(strstring)

        If strstring <> "#begin#" Then
            Return strstring
        Else
            Dim _result As String = ""
            fio.LoadStringW(strstring)
            ' The loop reads strings until #end# is found, so a marker-wrapped value must end with
            ' #end#.
            Do While strstring <> "#end#"
                strstring.Replace("\n", "")
                _result += strstring
                fio.LoadStringW(strstring)
            Loop
            Return _result
        End If
    End Function

    ''' <summary>
    ''' Restores m_content from the project file by parsing the JSON text written by Save. It then
    ''' refills license values and adds the two font color keys when an older file lacks them. A
    ''' read or parse failure returns False. A failure in the repair steps is swallowed, and the
    ''' parsed content is kept.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean   'Load from project file
        Try
            Dim _str As String = ""
            _str = ReadString(fio)

            ' The parsed tree replaces m_content entirely; nothing from Init's defaults survives
            ' except what the file contains.
            m_content = JsonMapper.ToObject(_str)

            Try
                ' Save strips the serial and activation key, so a loaded tree gets them from the
                ' current license state here.
                SetSerialAndActivation()

                ' Files without these keys get the same default font strings that
                ' InitializeContent uses. BuildCSSString reads both without checking that they
                ' exist.
                If (Not m_content("config").ContainsKey("textfontcolorStr")) Then
                    m_content("config")("textfontcolorStr") = New CLogFont("Arial", -11, 400).fontcolorStr
                End If
                If (Not m_content("config").ContainsKey("submitfontcolorStr")) Then
                    m_content("config")("submitfontcolorStr") = New CLogFont("Arial", -11, 400).fontcolorStr
                End If

            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Returning False tells the caller the object could not be restored; m_content may
            ' already have been replaced if parsing succeeded and a later step failed.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Fixed tag text used to mark this object type in the page output.
    ''' </summary>
    Public Overrides Function SetPageMarkerTag() As String
        Return "SIMPLEFORM {"
    End Function

    ''' <summary>
    ''' Writes m_content as JSON through WriteString, after taking the license fields out of
    ''' config.validation, and puts them back afterwards. config.validation must already exist; Init
    ''' and Load both create it through SetSerialAndActivation.
    ''' </summary>
    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean   'Save to project file
        ' REMOVE SERIAL AND Activation from project
        m_content("config")("validation").Remove("serialNumber")
        m_content("config")("validation").Remove("activationKey")

        ' Written through a writer of its own: LitJson's JsonMapper.ToJson gives the text cached
        ' before the elements or the config were edited.
        Dim _writer As New JsonWriter()
        m_content.ToJson(_writer)
        Dim _str As String = _writer.ToString()

        ' Chunked through the overload above, so long forms survive the per-string limit of the
        ' file writer.
        WriteString(fio, _str)

        ' Restores serialNumber and activationKey in memory, so ExportDHTMLOtherScriptPre can
        ' still read them after a save.
        SetSerialAndActivation()

        Return True
    End Function

    'Build HTML Code to display in the browser in edit mode
    Protected Overrides Function BuildHTMLString(Optional ByVal rgbString As String = "") As String
        ' Builds the form markup: an outer container, the form tag for the chosen technology,
        ' hidden delivery fields for the dataform technology, the field markup, and the closing
        ' tags. An empty element list returns only a placeholder paragraph, without the container
        ' or form tags. A non-empty rgbString wraps everything in an extra styled div.
        Dim text As String
        text = "<div id='" & ObjectName & "' class='element-container'><div class='subcontainer'>" & vbLf
        ' Checked before the rgbString wrapper is added, so the placeholder is returned without a
        ' wrapper.
        If m_content("elements").Count = 0 Then
            text = "<p>Your form will appear here after you have added some elements to it.</p>"
            Return text
        End If

        ' The wrapper div is put in front of the container and closed before the container's own
        ' closing tags. That closing order must mirror this opening.
        If rgbString <> "" Then
            text = "<div style='" & rgbString & ";'>" & text
        End If

        ' Only the four known technology values produce a form tag; any other value gives field
        ' markup and a closing form tag with no matching opening tag. Each form tag fires the
        ' _OnSubmit and _OnReset events under the id ObjectName_form, which ExportToDHTML also
        ' binds.
        Select Case m_content("config")("technologytype").ToString
            Case TechnologyDataform
                ' Dataform posts multipart data to the fixed service URL; the other technologies
                ' post to the user's config action instead.
                text += "<form technology='dataform' method='post' id='" & ObjectName & "_form' name='" & ObjectName & "_form' class='action-on-element-container' enctype='multipart/form-data' action='https://webservices.formmail.example/send-form/dataform' onsubmit=""FireEvent('" & ObjectName & "_form','_OnSubmit')"" onreset=""FireEvent('" & ObjectName & "_form','_OnReset')"">" & vbLf
            Case TechnologyEmail
                text += "<form technology='email' method='post' id='" & ObjectName & "_form' name='" & ObjectName & "_form' enctype='text/plain' action='" & EscapeHtml(m_content("config")("action").ToString) & "' onsubmit=""FireEvent('" & ObjectName & "_form','_OnSubmit')"" onreset=""FireEvent('" & ObjectName & "_form','_OnReset')"">" & vbLf
            Case TechnologyUrl
                text += "<form technology='url' method='post' id='" & ObjectName & "_form' name='" & ObjectName & "_form' enctype='multipart/form-data' action='" & EscapeHtml(m_content("config")("action").ToString) & "' onsubmit=""FireEvent('" & ObjectName & "_form','_OnSubmit')"" onreset=""FireEvent('" & ObjectName & "_form','_OnReset')"">" & vbLf
            Case TechnologyJS
                text += "<form jscode='" & EscapeHtml(m_content("config")("action").ToString) & "' technology='js' method=post id='" & ObjectName & "_form' name='_form" & ObjectName & "' enctype='multipart/form-data' action='" & EscapeHtml(m_content("config")("action").ToString) & "' onsubmit=""FireEvent('" & ObjectName & "_form','_OnSubmit')"" onreset=""FireEvent('" & ObjectName & "_form','_OnReset')"">" & vbLf
        End Select


        ' Hidden fields for the dataform service. from, subject and redirectTo come from config;
        ' the rest are written with empty values here.
        If m_content("config")("technologytype").ToString = TechnologyDataform Then
            text += "<input type='hidden' name='lmcheck' value='0' />" & vbLf
            text += "<input type='hidden' name='lmserialwc' value='' />" & vbLf
            text += "<input type='hidden' name='lmto' value='' />" & vbLf
            text += "<input type='hidden' name='lmfrom' value='" & EscapeHtml(m_content("config")("from").ToString) & "' />" & vbLf
            text += "<input type='hidden' name='lmsubject' value='" & EscapeHtml(m_content("config")("subject").ToString) & "' />" & vbLf
            text += "<input type='hidden' name='lmadr' value='" & EscapeHtml(m_content("config")("redirectTo").ToString) & "' />" & vbLf
            text += "<input type='hidden' name='lmserial' value='' />" & vbLf
            text += "<input type='hidden' name='lmactivationkey' value='' />" & vbLf
            text += "<input type='hidden' name='lmserialemail' value='' />" & vbLf
        End If

        ' Field markup comes from BuildFormElementsHTML, whose ids must match those ExportToDHTML
        ' uses.
        text += BuildFormElementsHTML()

        text += "</form>" & vbLf
        If rgbString <> "" Then
            text += "</div>"
        End If
        text += "</div></div>"

        Return text
    End Function

    ''' <summary>
    ''' Maps the stored validation code to the class string used by the front-end validator. "0" and
    ''' any unknown code give an empty class. "1" means required, and "2" to "6" add a required rule
    ''' plus a custom check: digits with spaces, letters with spaces, letters and numbers, email,
    ''' phone.
    ''' </summary>
    Public Function GetValidationClassString(ByVal validationNumber As String) As String
        Select Case validationNumber
            Case "0"
                Return ""
            Case "1"
                Return "validate[required]"
            Case "2"
                Return "validate[required,custom[onlyNumberSp]]"
            Case "3"
                Return "validate[required,custom[onlyLetterSp]]"
            Case "4"
                Return "validate[required,custom[onlyLetterNumber]]"
            Case "5"
                Return "validate[required,custom[email]]"
            Case "6"
                Return "validate[required,custom[phone]]"
        End Select
        Return ""
    End Function

    'Build html code to paste it to thebHTML string builtin the BuildHTMLString function
    Public Function BuildFormElementsHTML() As String
        ' Renders each element in array order, each wrapped in a div, with ids built from
        ' ObjectName. Text, date, select and upload fields use ObjectName_Label_ plus the index.
        ' Radio, checkbox, switch and agree controls use ObjectName_ plus the variable name.
        ' Privacy links use ObjectName_RGPD_ plus the index. ExportToDHTML rebuilds these same
        ' ids, so both methods must loop over elements in the same order.
        Dim text As String = ""
        ' Indexed label ids: with ObjectName "Form1", element 2 gets id Form1_Label_2.
        Dim name As String = ObjectName & "_Label_"
        Dim element As JsonData
        ' Each branch reads the keys AddFormElement sets for that type, such as multiline,
        ' validation or defaultValue. An element missing one of them cannot be rendered.
        For _i As Integer = 0 To m_content("elements").Count - 1
            element = m_content("elements")(_i)
            Dim extraClass As String = ""
            Select Case element("type").ToString
                Case TextType
                    ' Only the exact string "0" gives a single-line input; any other multiline
                    ' value gives a textarea.
                    If element("multiline").ToString = "0" Then
                        extraClass += " form-element text-singleline-element"
                        ' The class list combines the layout classes, a validation-N marker, and
                        ' the validator class. For code 1 the result is "form-element
                        ' text-singleline-element validation-1 validate[required]".
                        extraClass += " validation-" & element("validation").ToString
                        text += "<div><label class='form-text-label' for='" & name & _i.ToString & "'>" & EscapeHtml(element("caption").ToString) & "</label>" & _
                                "<input row='1' id='" & name & _i.ToString & _
                                "' class='" & extraClass.Trim & " " & GetValidationClassString(element("validation").ToString) & "' data-prompt-position='topLeft'  data-theme='" & ObjectName & "' type='text' name='" & EscapeHtml(element("variableName").ToString) & "' value='" & EscapeHtml(element("defaultValue").ToString) & "' /></div>"
                    Else
                        extraClass += " form-element text-multiline-element"
                        extraClass += " validation-" & element("validation").ToString
                        text += "<div><label class='form-text-label' for='" & name & _i.ToString & "'>" & EscapeHtml(element("caption").ToString) & "</label><textarea id='" & name & _i.ToString & "' class='" & extraClass.Trim & " " & GetValidationClassString(element("validation").ToString) & "' data-prompt-position='topLeft' data-theme='" & ObjectName & "' name='" & EscapeHtml(element("variableName").ToString) & "'>" & EscapeHtml(element("defaultValue").ToString) & "</textarea></div>"
                    End If
                Case DatepickerType
                    extraClass += " form-element"
                    ' Date fields carry the datepicker class; ExportDHTMLOtherScriptNext attaches
                    ' the picker to every element with that class inside this object.
                    text += "<div><label class='form-text-label' for='" & name & _i.ToString & "'>" & EscapeHtml(element("caption").ToString) & "</label>" & _
                            "<input id='" & name & _i.ToString & _
                            "' class=' datepicker " & extraClass.Trim & " " & GetValidationClassString(element("validation").ToString) & "' data-theme='" & ObjectName & "' type='text' name='" & EscapeHtml(element("variableName").ToString) & "' value='" & EscapeHtml(element("defaultValue").ToString) & "' /></div>"
                Case SelectboxType
                    extraClass += " form-element selectbox-element"
                    text += "<div><label class='form-text-label' for='" & name & _i.ToString & "'>" & EscapeHtml(element("caption").ToString) & "</label>" & _
                            "<select id='" & name & _i.ToString & _
                            "' class='" & extraClass.Trim & "' data-prompt-position='topLeft' data-theme='" & ObjectName & "' name='" & EscapeHtml(element("variableName").ToString) & "' id='" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "'>"
                    ' An empty choices array still produces one empty option, so the select is
                    ' never empty.
                    If element("choices").Count = 0 Then
                        text += "<option value=''></option>"
                    Else
                        For _i2 As Integer = 0 To element("choices").Count - 1
                            ' The defaultValue is compared as text against each choice; only an
                            ' exact match is selected.
                            If element("defaultValue").ToString = element("choices")(_i2).ToString Then
                                text += "<option data-theme='" & ObjectName & "' value='" & EscapeHtml(element("choices")(_i2).ToString) & "' selected=""selected"">" & EscapeHtml(element("choices")(_i2).ToString) & "</option>"
                            Else
                                text += "<option data-theme='" & ObjectName & "' value='" & EscapeHtml(element("choices")(_i2).ToString) & "'>" & EscapeHtml(element("choices")(_i2).ToString) & "</option>"
                            End If
                        Next
                    End If
                    text += "</select></div>"
                Case RadiobuttonType
                    extraClass += " form-element radio-element"
                    ' The min-height grows by 20px for each choice: four choices give 80px.
                    text += "<div style='min-height:" & (element("choices").Count * 20) & "px'><span class='form-text-label form-moveleft'>" & EscapeHtml(element("caption").ToString) & "</span>"
                    For _i2 As Integer = 0 To element("choices").Count - 1
                        text += "<div class='div-radio-element'>"
                        If element("defaultValue").ToString = element("choices")(_i2).ToString Then
                            text += "<input class='input-radio-element' data-theme='" & ObjectName & "' type=""radio"" name=""" & EscapeHtml(element("variableName").ToString) & """ id=""" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "-" & _i2.ToString & """ value=""" & EscapeHtml(element("choices")(_i2).ToString) & """ checked=""checked""/>" & vbLf
                        Else
                            text += "<input class='input-radio-element' data-theme='" & ObjectName & "' type=""radio"" name=""" & EscapeHtml(element("variableName").ToString) & """ id=""" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "-" & _i2.ToString & """ value=""" & EscapeHtml(element("choices")(_i2).ToString) & """/>" & vbLf
                        End If
                        text += "<label class='label-radio-element form-text-label' for=""" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "-" & _i2.ToString & """><span><span></span></span>" & EscapeHtml(element("choices")(_i2).ToString) & "</label>" & vbLf
                        text += "</div>" & vbLf
                    Next
                    text += "</div>" & vbLf
                Case CheckboxType
                    extraClass += " form-element checkbox-element"
                    text += "<div style='min-height:" & (element("choices").Count * 20) & "px'><span class='form-text-label form-moveleft'>" & EscapeHtml(element("caption").ToString) & "</span>"
                    For _i2 As Integer = 0 To element("choices").Count - 1
                        text += "<div  class='div-radio-element'>"
                        ' Checkboxes are checked when their choice text appears in the
                        ' defaultValue array.
                        If ValueExistsInJsonData(element("choices")(_i2).ToString, element("defaultValue")) Then
                            ' The name ends in "[]", so all checked boxes of one group post under
                            ' the same array-style key.
                            text += "<input class='input-radio-element' data-theme='" & ObjectName & "' type=""checkbox"" name=""" & EscapeHtml(element("variableName").ToString) & "[]"" id=""" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "-" & _i2.ToString & """ value=""" & EscapeHtml(element("choices")(_i2).ToString) & """ checked=""checked""/>" & vbLf
                        Else
                            text += "<input class='input-radio-element' data-theme='" & ObjectName & "' type=""checkbox"" name=""" & EscapeHtml(element("variableName").ToString) & "[]"" id=""" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "-" & _i2.ToString & """ value=""" & EscapeHtml(element("choices")(_i2).ToString) & """/>" & vbLf
                        End If
                        text += "<label class='label-radio-element form-text-label' for=""" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "-" & _i2.ToString & """><span></span>" & EscapeHtml(element("choices")(_i2).ToString) & "</label>" & vbLf
                        text += "</div>" & vbLf
                    Next
                    text += "</div>" & vbLf
                Case PrivacyPolicyLinkType
                    ' Privacy link: the caption label, then either a clickable link carrying the
                    ' exported branch, or the title marked in red when there is no link target. A
                    ' hidden input named after the variable is added only when a link target
                    ' exists.
                    Dim rgpdId As String = ObjectName & "_RGPD_" & _i.ToString
                    extraClass += " form-element text-multiline-element"
                    'RGPD + agreebox
                    text += "<div style='margin-left: 25%; overflow: auto;'><label class='form-other-text' style=''>" & EscapeHtml(element("caption").ToString)
                    ' Without a stored branch, a blank CLMBranch is used, so LinkTo is read safely
                    ' in the tests below.
                    Dim policybranch As JsonData = If(element.ContainsKey("privacy-policy-branch"), element("privacy-policy-branch"), Nothing)
                    Dim branch As CLMBranch = If(policybranch Is Nothing, New CLMBranch(), Helpers.JsonDataToCLMBranch(policybranch, m_kernel))
                    Dim policytitle As String = If(element.ContainsKey("privacy-policy-title"), element("privacy-policy-title").ToString(), "")

                    ' A clickable link needs both a link target and a title. The branch's DHTML
                    ' export goes into data-branch and its title into the tooltip.
                    If (branch.LinkTo.Length > 0 And policytitle.Length > 0) Then
                        Dim _branchAsDHTML As String = branch.ExportToDHTML()
                        text += String.Format(" <a id='{0}' class='agreebox-link' title='{3}' data-branch='{2}'>{1}</a>", rgpdId, policytitle, _branchAsDHTML, branch.Title) & vbLf
                    ElseIf (policytitle.Length > 0) Then
                        ' link alone does not work
                        text += String.Format(" <span style='color: red'>* {0}</span>", policytitle) & vbLf
                    End If
                    text += ".</label>" & vbLf

                    ' The hidden input id is the link id with "_input" added.
                    If (branch.LinkTo.Length > 0) Then
                        text += String.Format("<input type='hidden' id='{0}_input'  name='{1}' value='' />", rgpdId, EscapeHtml(element("variableName").ToString)) & vbLf
                    End If
                    text += "</div>" & vbLf

                Case AgreeboxRGPDType
                    extraClass += " form-element checkbox-element"
                    text += "<div style='margin-left: 25%;'>"
                    ' Rendered only when there is exactly one choice; any other count leaves just
                    ' an empty wrapper div.
                    If element("choices").Count = 1 Then
                        Dim variable As String = EscapeHtml(element("variableName").ToString)
                        text += "<div class='div-radio-element'>"
                        ' The required attribute makes the browser insist on the box.
                        ' ExportToDHTML also registers the id ending in "-0" as a required field.
                        text += "<input required data-theme='" & ObjectName & "' type=""checkbox"" name=""" & variable & "[]"" class='agreeRGPD' id=""" & ObjectName & "_" & variable & "-" & "0"" value=""" & EscapeHtml(element("choices")(0).ToString) & """/>" & vbLf
                        text += "<label class='form-other-text' for=""" & ObjectName & "_" & variable & "-" & "0"">" & EscapeHtml(element("choices")(0).ToString) & "</label></div>" & vbLf
                    End If
                    text += "</div>" & vbLf
                Case SwitchType
                    extraClass += " form-element switch-element"
                    ' "0" selects the first option; any other stored value selects the second. The
                    ' option values posted are 1 and 2.
                    If element("defaultValue").ToString = "0" Then
                        text += "<div><label for='" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "' class='form-text-label'>" & EscapeHtml(element("caption").ToString) & "</label><select class='" & extraClass.Trim & "' data-theme='" & ObjectName & "' name='" & EscapeHtml(element("variableName").ToString) & "' id='" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "' data-role='slider'><option value='1' selected='selected'>" & EscapeHtml(element("choice1Caption").ToString) & "</option><option value='2'>" & EscapeHtml(element("choice2Caption").ToString) & "</option></select></div>"
                    Else
                        text += "<div><label for='" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "' class='form-text-label'>" & EscapeHtml(element("caption").ToString) & "</label><select class='" & extraClass.Trim & "' data-theme='" & ObjectName & "' name='" & EscapeHtml(element("variableName").ToString) & "' id='" & ObjectName & "_" & EscapeHtml(element("variableName").ToString) & "' data-role='slider'><option value='1'>" & EscapeHtml(element("choice1Caption").ToString) & "</option><option value='2' selected='selected'>" & EscapeHtml(element("choice2Caption").ToString) & "</option></select></div>"
                    End If
                Case SliderType
                    extraClass += " form-element slider-element"
                    ' The range input takes min and max without escaping; they are stored as
                    ' numeric strings by AddFormElement.
                    text += "<div><p style='margin-top: 0px; padding-top: 0px;' class='form-text-label'>" & EscapeHtml(element("caption").ToString) & "</p><input class='" & extraClass.Trim & "' data-theme='" & ObjectName & "' type='range' value='" & EscapeHtml(element("defaultValue").ToString) & "' min='" & element("min").ToString & "' max='" & element("max").ToString & "' name='" & EscapeHtml(element("variableName").ToString) & "' /></div>"
                Case SubmitType
                    extraClass += " form-element submit-element"
                    ' The button is type 'button', not submit: clicking it calls the form's
                    ' FSubmit only when is.ns is true, and in no other case.
                    text += "<div><input class='btn " & extraClass.Trim & "' type='button' data-theme='" & ObjectName & "' value='" & EscapeHtml(element("caption").ToString) & "' onclick=""if(is.ns) " & ObjectName & "_form.FSubmit();""/></div>"
                Case SeparatorType
                    text += "<td colspan='2'><hr />"
                Case FileUploadType
                    extraClass += " form-element"
                    ' File inputs use the indexed label id and the validator class of their code;
                    ' the form's multipart enctype carries the upload.
                    text += "<div><label class='form-text-label' for='" & name & _i.ToString & "'>" & EscapeHtml(element("caption").ToString) & "</label><input id='" & name & _i.ToString & _
                            "' class=' " & extraClass.Trim & " " & GetValidationClassString(element("validation").ToString) & "' data-theme='" & ObjectName & "' type='file' name='" & EscapeHtml(element("variableName").ToString) & "' /></div>"
            End Select
        Next

        Return text
    End Function

    ''' <summary>
    ''' True when any item of the array, as text, equals value. An empty array gives False.
    ''' </summary>
    Private Function ValueExistsInJsonData(ByVal value As String, ByVal jsondata As JsonData) As Boolean
        If jsondata.Count > 0 Then
            For _i As Integer = 0 To jsondata.Count - 1
                If jsondata(_i).ToString = value Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the CSS for this form. First, legacy fontcolor or submitfontcolor keys are folded
    ''' into the font color strings and removed, which changes m_content during the export. Then the
    ''' button color and gradient, the optional background, the fixed layout and validator rules,
    ''' and the font rules come from the two font strings. The folding must come first, because the
    ''' font rules read textfontcolorStr and submitfontcolorStr afterwards.
    ''' </summary>
    Protected Overrides Function BuildCSSString(Optional strCSSObj As String = "") As String
        Dim result As String = ""
        Dim _a As Double
        Dim _r, _g, _b, _l As Integer
        ' The legacy palette name is resolved to RGB and written into the existing font string, so
        ' only the color changes. The old key is then removed, so this happens once per tree.
        If m_content("config").ContainsKey("fontcolor") AndAlso Not IsNothing(m_content("config")("fontcolor")) Then
            m_kernel.FindColorInPalette(m_content("config")("fontcolor").ToString, _a, _r, _g, _b, _l, -1)
            Dim textfontcolor As New LMUtilRes11.CLogFont("", 0, 0)
            textfontcolor.fontcolorStr = m_content("config")("textfontcolorStr").ToString
            textfontcolor.col = Color.FromArgb(_r, _g, _b)
            m_content("config")("textfontcolorStr") = textfontcolor.fontcolorStr
            m_content("config").Remove("fontcolor")
        End If

        If m_content("config").ContainsKey("submitfontcolor") AndAlso Not IsNothing(m_content("config")("submitfontcolor")) Then
            m_kernel.FindColorInPalette(m_content("config")("submitfontcolor").ToString, _a, _r, _g, _b, _l, -1)
            Dim submitfontcolor As New LMUtilRes11.CLogFont("", 0, 0)
            submitfontcolor.fontcolorStr = m_content("config")("submitfontcolorStr").ToString
            submitfontcolor.col = Color.FromArgb(_r, _g, _b)
            m_content("config")("submitfontcolorStr") = submitfontcolor.fontcolorStr
            m_content("config").Remove("submitfontcolor")
        End If

        ' Write element specific css

        Dim colorStr As String = m_content("config")("color").ToString
        ' FindColorInPalette fills alpha, red, green, blue and a lightness value that the clamps
        ' below treat as 0 to 100.
        m_kernel.FindColorInPalette(colorStr, _a, _r, _g, _b, _l, -1)
        colorStr = "rgb(" & _r & ", " & _g & ", " & _b & ")"
        ' The resolved config color becomes the button background.
        result += "#" & ObjectName & " input[type=button]{background: " & colorStr & ";}" & vbLf

        'Generate the bottom border color
        Dim col As Color = Color.FromArgb(_r, _g, _b)
        ' Lightness is shifted by 10 in both directions and clamped: _l = 95 gives 100 and 85,
        ' which become HSL lightness 1.0 and 0.85.
        Dim lightnessplus10 As Integer = Math.Min(_l + 10, 100)
        Dim lightnessminus10 As Integer = Math.Max(_l - 10, 0)
        ' Hue comes from GetHue in degrees and is divided by 360 to get the 0 to 1 range HSL.ToRGB
        ' is given here.
        Dim cRGBDay As Color = HSL.ToRGB(col.GetHue() / 360.0F, col.GetSaturation(), (lightnessplus10 / 100))
        Dim cRGBNight As Color = HSL.ToRGB(col.GetHue() / 360.0F, col.GetSaturation(), (lightnessminus10 / 100))

        ' Alpha is formatted with the invariant culture, so the decimal separator is always a dot:
        ' 0.5 becomes "0.500".
        Dim strcolor As String = "rgba(" & _r & ", " & _g & ", " & _b & "," & _a.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        Dim strcolorDay As String = "rgba(" & cRGBDay.R & ", " & cRGBDay.G & ", " & cRGBDay.B & ", " & _a.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        Dim strcolorNight As String = "rgba(" & cRGBNight.R & ", " & cRGBNight.G & ", " & cRGBNight.B & ", " & _a.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
        ' Alpha is scaled from 0 to 1 up to a byte: 0.5 × 255 = 127.5, and Convert.ToInt32 rounds
        ' to even, giving 128.
        Dim cargb_value As Color = Color.FromArgb(Convert.ToInt32(_a * 255), cRGBDay.R, cRGBDay.G, cRGBDay.B)
        Dim cargb_valueBottom As Color = Color.FromArgb(Convert.ToInt32(_a * 255), cRGBNight.R, cRGBNight.G, cRGBNight.B)
        ' Hex colors in #AARRGGBB order, with alpha first, as the gradient filter takes them.
        Dim strDay As String = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", cargb_value.A, cargb_value.R, cargb_value.G, cargb_value.B)
        Dim strNight As String = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", cargb_valueBottom.A, cargb_valueBottom.R, cargb_valueBottom.G, cargb_valueBottom.B)
        ' A flat rgba background plus a vertical gradient filter from the lighter to the darker
        ' shade.
        Dim strCustomRoundedCorners As String = "background-color: " & strcolor & "; background-image: none; filter:progid:DXImageTransform.Microsoft.gradient(startColorstr='" & strDay & "',endColorstr='" & strNight & "', GradientType=0); -ms-filter:progid:DXImageTransform.Microsoft.gradient(startColorstr='" & strDay & "',endColorstr='" & strNight & "', GradientType=0);"

        result += "p {margin:0px; padding:0px; line-height:100%}" & vbLf
        result += "body {-webkit-text-size-adjust:100%;}" & vbLf
        result += "div.ui-input-text.ui-body-" & ObjectName & "{background: #f9f9f9;} " & vbLf
        result += "textarea.ui-input-text.ui-body-" & ObjectName & "{background: #f9f9f9;} " & vbLf
        result += ".ui-btn-up-" & ObjectName & "{" & strCustomRoundedCorners & ";}" & vbLf
        result += "#" & ObjectName & "{text-align: left;}" & vbLf

        ' Write Background color
        colorStr = m_content("config")("backgroundcolor").ToString
        ' The same palette lookup and shade calculation are repeated for the background color.
        m_kernel.FindColorInPalette(colorStr, _a, _r, _g, _b, _l, -1)
        ' A fully transparent background (alpha 0) writes no background rule at all.
        If _a > 0 Then

            'Generate the rounded corners color
            col = Color.FromArgb(_r, _g, _b)
            lightnessplus10 = Math.Min(_l + 10, 100)
            lightnessminus10 = Math.Max(_l - 10, 0)
            cRGBDay = HSL.ToRGB(col.GetHue() / 360.0F, col.GetSaturation(), (lightnessplus10 / 100))
            cRGBNight = HSL.ToRGB(col.GetHue() / 360.0F, col.GetSaturation(), (lightnessminus10 / 100))
            strcolor = "rgba(" & _r & ", " & _g & ", " & _b & "," & _a.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
            strcolorDay = "rgba(" & cRGBDay.R & ", " & cRGBDay.G & ", " & cRGBDay.B & ", " & _a.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
            strcolorNight = "rgba(" & cRGBNight.R & ", " & cRGBNight.G & ", " & cRGBNight.B & ", " & _a.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
            cargb_value = Color.FromArgb(Convert.ToInt32(_a * 255), cRGBDay.R, cRGBDay.G, cRGBDay.B)
            cargb_valueBottom = Color.FromArgb(Convert.ToInt32(_a * 255), cRGBNight.R, cRGBNight.G, cRGBNight.B)
            strDay = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", cargb_value.A, cargb_value.R, cargb_value.G, cargb_value.B)
            strNight = String.Format("#{0:X2}{1:X2}{2:X2}{3:X2}", cargb_valueBottom.A, cargb_valueBottom.R, cargb_valueBottom.G, cargb_valueBottom.B)
            strCustomRoundedCorners = "background-color: " & strcolor & "; background-image: none; filter:progid:DXImageTransform.Microsoft.gradient(startColorstr='" & strDay & "',endColorstr='" & strNight & "', GradientType=0); -ms-filter:progid:DXImageTransform.Microsoft.gradient(startColorstr='" & strDay & "',endColorstr='" & strNight & "', GradientType=0);"
            strcolor = "rgba(" & _r & ", " & _g & ", " & _b & ", " & _a.ToString("N3", System.Globalization.CultureInfo.InvariantCulture) & ")"
            result += "#" & ObjectName & "{" & strCustomRoundedCorners & "}" & vbLf
        End If

        ' Fixed layout: labels take the left 25% and inputs the remaining 75%. Radio and checkbox
        ' rows use their own widths and margins.
        result += "#" & ObjectName & " .subcontainer{padding: 1%; position: relative; height: 100%; overflow: visible;}" & vbLf
        result += "#" & ObjectName & " input:focus, #" & ObjectName & " textarea:focus, #" & ObjectName & " select:focus{background: #F5F3C1;}" & vbLf
        result += "#" & ObjectName & " input:not([type=submit]), #" & ObjectName & " textarea, #" & ObjectName & " select{padding: 1%; border: 1px solid grey; border-radius: 5px;}" & vbLf
        result += "#" & ObjectName & " input, #" & ObjectName & " textarea, #" & ObjectName & " select{box-shadow: rgba(0,0,0,0.1) 0px 0px 8px; -moz-box-shadow: rgba(0,0,0,0.1) 0px 0px 8px; -webkit-box-shadow: rgba(0,0,0,0.1) 0px 0px 8px; box-sizing: border-box;}" & vbLf
        result += "#" & ObjectName & " input[type=text], #" & ObjectName & " textarea{width: 75%; float:left}" & vbLf
        result += "#" & ObjectName & " textarea{resize:none}" & vbLf
        result += "#" & ObjectName & " select{width: 75%;}" & vbLf
        result += "#" & ObjectName & " > div > form {height: 100%;}" & vbLf
        result += "#" & ObjectName & " > div > form > div {padding-top: 5px; padding-bottom: 5px; overflow: auto;}" & vbLf
        result += "#" & ObjectName & " {border-radius: 0; overflow: hidden;}" & vbLf
        result += "#" & ObjectName & " .form-moveleft { margin-right:-25% }" & vbLf
        result += "#" & ObjectName & " .label-radio-element { width:40%; float:left }" & vbLf
        result += "#" & ObjectName & " .input-radio-element { margin-left:30%; width:5%; float:left }" & vbLf
        result += "#" & ObjectName & " .div-radio-element { width:100%; float:left; }" & vbLf
        result += "#" & ObjectName & " .agreebox-link { cursor: pointer; color: #0000FF; }" & vbLf

        ' Fixed styling for the validator's error popups and arrows.
        result += ".formError{z-index:990}.formError .formErrorContent{z-index:991}.formError .formErrorArrow{z-index:996}.ui-dialog .formError{z-index:5000}.ui-dialog .formError .formErrorContent{z-index:5001}.ui-dialog .formError .formErrorArrow{z-index:5006}" & _
                  ".inputContainer{position:relative;float:left}" & _
                  ".formError{position:absolute;top:300px;left:300px;display:block;cursor:pointer;text-align:left}" & _
                  ".formError.inline{position:relative;top:0;left:0;display:inline-block}" & _
                  ".ajaxSubmit{padding:20px;background:#55ea55;border:1px solid #999;display:none}" & _
                  ".formError .formErrorContent{width:100%;background:#ee0101;position:relative;color:#fff;min-width:120px;font-size:11px;border:2px solid #ddd;box-shadow:0 0 6px #000;-moz-box-shadow:0 0 6px #000;-webkit-box-shadow:0 0 6px #000;-o-box-shadow:0 0 6px #000;padding:4px 10px;border-radius:6px;-moz-border-radius:6px;-webkit-border-radius:6px;-o-border-radius:6px}" & _
                  ".formError.inline .formErrorContent{box-shadow:none;-moz-box-shadow:none;-webkit-box-shadow:none;-o-box-shadow:none;border:none;border-radius:0;-moz-border-radius:0;-webkit-border-radius:0;-o-border-radius:0}" & _
                  ".greenPopup .formErrorContent{background:#33be40}" & _
                  ".blackPopup .formErrorContent{background:#393939;color:#FFF}" & _
                  ".formError .formErrorArrow{width:15px;margin:-2px 0 0 13px;position:relative}" & _
                  "body.rtl .formError .formErrorArrow,body[dir=rtl] .formError .formErrorArrow{margin:-2px 13px 0 0}" & _
                  ".formError .formErrorArrowBottom{box-shadow:none;-moz-box-shadow:none;-webkit-box-shadow:none;-o-box-shadow:none;margin:0 0 0 12px;top:2px}" & _
                  ".formError .formErrorArrow div{border-left:2px solid #ddd;border-right:2px solid #ddd;box-shadow:0 2px 3px #444;-moz-box-shadow:0 2px 3px #444;-webkit-box-shadow:0 2px 3px #444;-o-box-shadow:0 2px 3px #444;height:1px;background:#ee0101;margin:0 auto;line-height:0;font-size:0;display:block}" & _
                  ".formError .formErrorArrowBottom div{box-shadow:none;-moz-box-shadow:none;-webkit-box-shadow:none;-o-box-shadow:none}" & _
                  ".greenPopup .formErrorArrow div{background:#33be40}" & _
                  ".blackPopup .formErrorArrow div{background:#393939;color:#FFF}" & _
                  ".formError .formErrorArrow .line10{width:13px;border:none}" & _
                  ".formError .formErrorArrow .line9{width:11px;border:none}" & _
                  ".formError .formErrorArrow .line8{width:11px}.formError .formErrorArrow .line7{width:9px}" & _
                  ".formError .formErrorArrow .line6{width:7px}.formError .formErrorArrow .line5{width:5px}" & _
                  ".formError .formErrorArrow .line4{width:3px}.formError .formErrorArrow .line3{width:1px;border-left:2px solid #ddd;border-right:2px solid #ddd;border-bottom:0 solid #ddd}" & _
                  ".formError .formErrorArrow .line2{width:3px;border:none;background:#ddd}" & _
                  ".formError .formErrorArrow .line1{width:1px;border:none;background:#ddd}"

        ' Label font rules come from textfontcolorStr parsed into a CLogFont. A "~" in the face
        ' name is turned back into a space.
        result += "#" & ObjectName & " .form-text-label { " & vbLf
        Dim font As New LMUtilRes11.CLogFont("", 0, 0)
        ' This key must exist; InitializeContent and Load both make sure of it.
        font.fontcolorStr = m_content("config")("textfontcolorStr").ToString
        result += "color: rgb(" & font.col.R.ToString & ", " & font.col.G.ToString & ", " & font.col.B.ToString & ");"
        result += "font-weight: " & font.lfWeight & ";"
        result += "font-family: '" & font.lfFaceName.Replace("~", " ") & "';"
        result += "font-size: " & font.CreateFont.Size & "px;"
        result += If(font.lfItalic = 1, "font-style: italic;", "font-style: normal;")
        result += If(font.lfUnderline = 1, "text-decoration: underline;", "text-decoration: none;")
        result += " width:25%; float: left}" & vbLf

        ' File inputs share the label text color.
        result += "#" & ObjectName & " input[type='file'] {color: rgb(" & font.col.R.ToString & ", " & font.col.G.ToString & ", " & font.col.B.ToString & "); float:left; width:75% }"

        result += "#" & ObjectName & " .label-radio-element.form-text-label { " & vbLf
        result += " width:60%}" & vbLf

        result += "#" & ObjectName & " .form-other-text { " & vbLf
        result += "color: rgb(" & font.col.R.ToString & ", " & font.col.G.ToString & ", " & font.col.B.ToString & ");"
        result += "font-weight: " & font.lfWeight & ";"
        result += "font-family: '" & font.lfFaceName.Replace("~", " ") & "';"
        result += "font-size: " & font.CreateFont.Size & "px;"
        result += If(font.lfItalic = 1, "font-style: italic;", "font-style: normal;")
        result += If(font.lfUnderline = 1, "text-decoration: underline;", "text-decoration: none;")
        result += "}" & vbLf

        ' Button font rules use the separate submitfontcolorStr. The 25% left margin lines the
        ' button up under the inputs.
        result += "#" & ObjectName & " input[type=button] { " & vbLf
        Dim fontsubmit As New LMUtilRes11.CLogFont("", 0, 0)
        fontsubmit.fontcolorStr = m_content("config")("submitfontcolorStr").ToString
        result += "color: rgb(" & fontsubmit.col.R.ToString & ", " & fontsubmit.col.G.ToString & ", " & fontsubmit.col.B.ToString & ");"
        result += "font-weight: " & fontsubmit.lfWeight & ";"
        result += "font-family: '" & fontsubmit.lfFaceName.Replace("~", " ") & "';"
        result += "font-size: " & fontsubmit.CreateFont.Size & "px;"
        result += If(fontsubmit.lfItalic = 1, "font-style: italic;", "font-style: normal;")
        result += If(fontsubmit.lfUnderline = 1, "text-decoration: underline;", "text-decoration: none;")
        result += " margin-left:25%}" & vbLf

        result += "#" & ObjectName & " input[type=button]{width: 75%;}" & vbLf

        Return result
    End Function

    ''' <summary>
    ''' Encodes each UTF-16 code unit as four lowercase hex digits, padded with zeros. "A" (65)
    ''' gives "0041", so a string of n characters becomes 4n characters.
    ''' </summary>
    Public Function StrToHex(ByVal str As String) As String
        Dim _result As String = ""
        Dim _s As String
        For i As Integer = 1 To str.Length()
            _s = Mid(str, i, 1)
            ' AscW gives the code unit, from 0 to 65535, so Hex never yields more than four
            ' digits.
            _s = Hex(AscW(_s)).ToLower
            If _s.Length = 1 Then
                _s = "000" & _s
            ElseIf _s.Length = 2 Then
                _s = "00" & _s
            ElseIf _s.Length = 3 Then
                _s = "0" & _s
            End If
            _result += _s
        Next
        Return _result
    End Function

    ''' <summary>
    ''' XORs each character with the key character at the same position, cycling through the key.
    ''' Position i uses key character i Mod key length. Because XOR undoes itself, running the
    ''' result through again with the same key gives back the input.
    ''' </summary>
    Public Function EnDecrypStr(ByVal sSecret As String) As String
        Dim _result As String
        _result = sSecret
        Dim _key As String = "YOUR_FORM_ENCODING_KEY"
        Dim _result2 As String = ""
        Dim _nkeyl As Integer = _key.Length
        Dim _cur As Integer
        Dim _a As Integer
        Dim _b As Integer
        If _nkeyl = 0 Then Return _result
        For _i As Integer = 0 To _result.Length() - 1
            _cur = _i Mod _nkeyl
            _a = AscW(_key(_cur))
            _b = AscW(_result(_i))
            ' XOR of two values from 0 to 65535 stays in that range, so ChrW always gets a valid
            ' code unit.
            _b = _b Xor _a
            _result2 += ChrW(_b)
        Next
        Return _result2
    End Function

    ''' <summary>
    ''' Writes five script variables, ObjectName_formv1 to _formv5, to the JS file. Each holds a
    ''' stored value passed through hex, XOR and hex again. They come from, in order, the stored
    ''' serial, the stored email-technology validation value, the to address, and the current
    ''' license serial and activation key. The stored keys must exist, which SetSerialAndActivation
    ''' ensures.
    ''' </summary>
    Public Overrides Function ExportDHTMLOtherScriptPre(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Integer, ByVal fiojs As KernFileIO.KernFileIO) As Boolean
        Dim result As String

        ' Each value grows sixteen times: a 3-character input becomes 12 hex characters, stays 12
        ' after the XOR, and becomes 48 after the second hex step.
        result = m_content("config")("validation")("serialNumber").ToString
        result = StrToHex(result)
        result = EnDecrypStr(result)
        result = StrToHex(result)
        fiojs.WriteString("var " & ObjectName & "_formv1=""" & result & """")

        ' This key is created empty by SetSerialAndActivation when missing, so the lookup always
        ' finds it.
        result = m_content("config")("validation")(TechnologyEmail).ToString
        result = StrToHex(result)
        result = EnDecrypStr(result)
        result = StrToHex(result)
        fiojs.WriteString("var " & ObjectName & "_formv2=""" & result & """")

        result = m_content("config")("to").ToString
        result = StrToHex(result)
        result = EnDecrypStr(result)
        result = StrToHex(result)
        fiojs.WriteString("var " & ObjectName & "_formv3=""" & result & """")

        ' These two come from the live license context, not from the stored config.
        result = Context.CoreCtx.SerialNumber
        result = StrToHex(result)
        result = EnDecrypStr(result)
        result = StrToHex(result)
        fiojs.WriteString("var " & ObjectName & "_formv4=""" & result & """")

        result = Context.CoreCtx.ActivationKey
        result = StrToHex(result)
        result = EnDecrypStr(result)
        result = StrToHex(result)
        fiojs.WriteString("var " & ObjectName & "_formv5=""" & result & """")


        Return True
    End Function
    ''' <summary>
    ''' Object CSS from the base class, with an empty parameter set, followed directly by this
    ''' form's own rules.
    ''' </summary>
    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
        Dim cssParams As New System.Collections.Generic.Dictionary(Of String, String)

        ' BuildCSSString may rewrite m_content while folding legacy color keys, so exporting can
        ' change the saved state.
        strCSSObj = MyBase.updateStrCSSObj(strCSSObj, cssParams, Nothing)
        fio.WriteString(strCSSObj & BuildCSSString())
        Return True
    End Function

    ''' <summary>
    ''' Writes the same markup as the editor view, with no rgbString wrapper.
    ''' </summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
        fio.WriteString(BuildHTMLString())

        Return True
    End Function
    ''' <summary>
    ''' Emits the page script for this form: binding submit and reset on ObjectName_form, then
    ''' registering each field that needs script handling. The ids built here must match those in
    ''' BuildFormElementsHTML.
    ''' </summary>
    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        Dim formName As String = ObjectName & "_form"

        fio.WriteString("FormBindSubmitReset('" & formName & "');")

        For _i As Integer = 0 To m_content("elements").Count - 1
            Dim element As JsonData = m_content("elements")(_i)
            ' Same indexed id as BuildFormElementsHTML: ObjectName_Label_ plus the position in
            ' elements.
            Dim name As String = ObjectName & "_Label_" & _i.ToString
            ' Submit, radio, checkbox and separator elements produce no script.
            If element("type").ToString = SubmitType Or element("type").ToString = RadiobuttonType Or element("type").ToString = CheckboxType Or element("type").ToString = SeparatorType Then
                'We dont do anything for this elements at the moment. Eventually add some validations and other things here
            Else

                ' VB Case blocks do not fall through: the empty Datepicker and Selectbox cases
                ' emit nothing, and only FileUpload writes the plain registration line.
                Select Case element("type").ToString
                    Case TextType
                        ' The validation code is turned into four flags. "3" sets none, and both
                        ' "2" and "6" set digits. These flags differ from the classes
                        ' GetValidationClassString gives for the same codes.
                        Dim digits As String = "false", alphanumeric As String = "false", email As String = "false", required As String = "false"
                        Select Case element("validation").ToString
                            Case "0"

                            Case "1"
                                required = "true"
                            Case "2"
                                digits = "true"
                            Case "3"

                            Case "4"
                                alphanumeric = "true"
                            Case "5"
                                email = "true"
                            Case "6"
                                digits = "true"
                        End Select
                        fio.WriteString("LMObjects[objindex++] = LMInputSimpleField('" & name & "','" & formName & "',1,1,0,null,0,null," & digits & "," & alphanumeric & "," & email & "," & required & ");")
                    Case DatepickerType
                    Case SelectboxType
                    Case FileUploadType
                        fio.WriteString("LMObjects[objindex++] = LMInputSimpleField('" & name & "','" & formName & "',1,1,0,null,0,null,false,false,false,false);")
                    Case AgreeboxRGPDType
                        Dim sname As String = EscapeHtml(element("variableName").ToString)
                        ' Registers the agree checkbox by the same ObjectName_variable-0 id the
                        ' HTML uses, with the last flag set to true.
                        fio.WriteString("LMObjects[objindex++] = LMInputSimpleField('" & ObjectName & "_" & sname & "-0','" & formName & "',1,0,0,null,0,null,false,false,false,true);")
                    Case PrivacyPolicyLinkType
                        Dim rgpdId As String = ObjectName & "_RGPD_" & _i.ToString
                        Dim policybranch As JsonData = If(element.ContainsKey("privacy-policy-branch"), element("privacy-policy-branch"), Nothing)
                        Dim policytitle As String = If(element.ContainsKey("privacy-policy-title"), element("privacy-policy-title").ToString(), "")

                        ' The link script is emitted only when both a branch key and a title are
                        ' present.
                        If (policybranch IsNot Nothing) And (policytitle.Length > 0) Then
                            fio.WriteString("LMPrivacyPolicyLink('" & rgpdId & "');")
                        End If
                End Select
            End If
        Next

        Return True
    End Function


    ''' <summary>
    ''' Runs after the elements are registered: the validator resources are loaded for the page
    ''' language, validation is set up, and every datepicker in this object gets the regional
    ''' settings named by the html lang attribute.
    ''' </summary>
    Public Overrides Function ExportDHTMLOtherScriptNext(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Integer, ByVal fiojs As KernFileIO.KernFileIO) As Boolean
        fiojs.WriteString("InitFormValidationResources(language);")
        fiojs.WriteString("InitFormValidation();")
        fiojs.WriteString("$('#" & ObjectName & " .datepicker').datepicker($.datepicker.regional[ $('html').attr('lang') ]);")
        Return True
    End Function

    Public Overrides Function GetPresetName() As String
        Return "Form"
    End Function

    ''' <summary>
    ''' Returns the property object created in Init.
    ''' </summary>
    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    Public Overrides Function GetInfo() As String
        Return ObjectName
    End Function

    ''' <summary>
    ''' Makes sure config.validation exists with an email-technology key. When the license is valid,
    ''' it fills serialNumber and activationKey from the license only if no serial is stored yet.
    ''' When it is not, both are set to empty strings. In both cases both keys exist afterwards,
    ''' which the export code relies on.
    ''' </summary>
    Public Sub SetSerialAndActivation()
        If Not m_content("config").ContainsKey("validation") Then
            m_content("config")("validation") = New JsonData
        End If

        If Not m_content("config")("validation").ContainsKey(TechnologyEmail) Then
            m_content("config")("validation")(TechnologyEmail) = ""
        End If

        ' A stored non-empty serial is kept as it is while the license is valid; only a missing or
        ' empty one is replaced.
        If Context.CoreCtx.LicenseIsValid Then
            Dim _serialNumber As String = If(m_content("config")("validation").ContainsKey("serialNumber"), m_content("config")("validation")("serialNumber").ToString, "")
            'first time, set serial and activation
            If _serialNumber = "" Then
                m_content("config")("validation")("serialNumber") = Context.CoreCtx.SerialNumber
                m_content("config")("validation")("activationKey") = Context.CoreCtx.ActivationKey
            End If
        Else 'user is not registrered set empty values
            m_content("config")("validation")("serialNumber") = ""
            m_content("config")("validation")("activationKey") = ""
        End If
    End Sub
    ''' <summary>
    ''' Shows the settings tab for this object. One tab control per DLL name is kept in a shared
    ''' cache. The first call creates and initializes it; later calls reuse it and rebind it to this
    ''' object with Reset. The control is then added to the given page.
    ''' </summary>
    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        Dim azione As TabLMSimpleForm
        ' The cache is shared across instances, so two forms of the same DLL use one control,
        ' bound to whichever form was shown last.
        If Not CLMManageObject.m_tabelems.ContainsKey(m_objectwrp.dllname) Then
            azione = New TabLMSimpleForm(Me, m_objectwrp)

            azione.BackColor = Color.FromKnownColor(KnownColor.Control)
            azione.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            azione.Init()
            CLMManageObject.m_tabelems.Add(m_objectwrp.dllname, azione)
        Else
            azione = CType(CLMManageObject.m_tabelems.Item(m_objectwrp.dllname), TabLMSimpleForm)
            azione.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(azione)
    End Sub

    Public Overrides Sub SetTabOptions(ByVal tab As Object)

    End Sub


    ''' <summary>
    ''' Takes a full copy of another form's content by writing it to JSON and parsing it back, so
    ''' the two objects share no JsonData nodes. obj must be an OBJSimpleForm, or the cast throws.
    ''' </summary>
    Public Overrides Sub CopyFrom(obj As CLMManageObject)
        Dim objform As OBJSimpleForm = CType(obj, OBJSimpleForm)

        ' The same writer approach as Save.
        Dim writer As New JsonWriter()
        objform.m_content.ToJson(writer)
        Dim resultString As String = writer.ToString()
        m_content = JsonMapper.ToObject(resultString)
    End Sub

    ''' <summary>
    ''' Default size when the form is first placed: 500 by 345.
    ''' </summary>
    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        w = 500
        h = 345
    End Sub
    ''' <summary>
    ''' The object opts out of the default link, mouse event, visual action and control bar
    ''' handling.
    ''' </summary>
    Public Overrides Function WantLink() As System.Int32
        Return 0
    End Function
    Public Overrides Function WantDefaultMouseEvents() As Boolean
        Return False
    End Function
    Public Overrides Function WantDefaultVisualActions() As Boolean
        Return False
    End Function
    Public Overrides Function WantDefaultControlBarActions() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Moves freely. Top and bottom anchors are always on, and left and right anchors are on only
    ''' when the wrapper is not full width.
    ''' </summary>
    Public Overrides Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        bMove = True
        bForceProportional = False
        bLeft = m_objectwrp.IsFullWidth = 0
        bTop = True
        bRight = m_objectwrp.IsFullWidth = 0
        bBottom = True
    End Sub

    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True)
        tab.Visible = True
    End Sub

    ''' <summary>
    ''' Replaces double and single quotes with entities, so a value can sit inside attributes quoted
    ''' either way. Other characters such as &lt; and &amp; are left unchanged.
    ''' </summary>
    Private Function EscapeHtml(ByVal str As String) As String
        Return str.Replace("""", "&quot;").Replace("'", "&#39;")
    End Function

    ''' <summary>
    ''' Hides the actions tab for this object.
    ''' </summary>
    Public Overrides Sub SetTabActions(ByVal tab As Object)
        tab.Visible = False
    End Sub

    'Specifed changed behaviour when Apply CLM.ApplyPropertyBagToObject is called
    Protected Overrides Sub ApplyPropertyBagToObject(ByRef jsonDataContent As LitJson.JsonData)
        ' The base applies the bag first; afterwards, colors present in the bag make the form
        ' refer to the palette names PrimaryColor and BackgroundColor, not to copied values.
        MyBase.ApplyPropertyBagToObject(jsonDataContent)
        Try
            ' A key set to the literal text "NULL" is treated as absent. Any error while reading
            ' the bag is swallowed, and the content stays as the base left it.
            If jsonDataContent.ContainsKey("PrimaryColor") AndAlso CStr(jsonDataContent("PrimaryColor")) <> "NULL" Then
                m_content("config")("color") = "PrimaryColor"
            End If
            If jsonDataContent.ContainsKey("BackgroundColor") AndAlso CStr(jsonDataContent("BackgroundColor")) <> "NULL" Then
                m_content("config")("backgroundcolor") = "BackgroundColor"
            End If
        Catch
        End Try
    End Sub

End Class
