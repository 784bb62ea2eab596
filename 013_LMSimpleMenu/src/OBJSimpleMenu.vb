' Places a hierarchical menu object on a page, draws it in the editor and exports it as HTML, CSS
' and script. The menu content comes from a MenuInstance (saved with the page) and a
' MenuConfiguration (elements, colours, size, orientation) coordinated through the kernel's
' MenuInstanceManager, which is told about loads, saves, changes and disposal. Init wires the
' kernel, property class and manager, then InitializeContent picks an instance name and builds the
' CSS builder. On export, ExportDHTMLOtherScriptPre writes a per-instance script holding the HTML
' and CSS templates, ExportHTMLLayoutObjectPre writes an empty placeholder div, and ExportToDHTML
' writes the call that fills that div at runtime. Property-bag JSON can overwrite colours,
' orientation and the element list.
Imports LMHypKernelWrp11
Imports LanneTec
Imports LMWebCreatorCommon
Imports LMUtilRes11
Imports KernFileIO
Imports KernelManageObject
Imports System.Reflection
Imports System.Resources
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports Newtonsoft.Json
Imports LMSimpleMenu.Model
Imports System.Linq
Imports LitJson

Partial Public Class OBJSimpleMenu
    Inherits CLMManageObjectSnap

    Private m_Web As Boolean
    ''' <summary>
    ''' Property object handed to the host by GetPropertyClass; created in Init once the wrapper and
    ''' kernel are known, and declared WithEvents so its events can be handled by this class.
    ''' </summary>
    Private WithEvents m_netcomclass As SimpleMenuPropertyClass
    ''' <summary>
    ''' Reads the "LMSimpleMenu.strings" resources of this assembly; supplies the thumbnail image
    ''' and the RES_ABRVNAME display name.
    ''' </summary>
    Private m_ResMan As New ResourceManager("LMSimpleMenu.strings", Me.GetType().Assembly)
    Private m_vbh As New VBHelpers


    ''' <summary>
    ''' Only runs the base constructor; kernel, wrapper and content are set up later in Init.
    ''' </summary>
    Public Sub New()
        MyBase.new()
    End Sub

    ''' <summary>
    ''' Assigned in Init from MenuInstanceManager.Instance(m_kernel); the private setter keeps
    ''' outside code from swapping the manager.
    ''' </summary>
    Public Property InstanceManager As MenuInstanceManager
        Get
            Return m_instanceManager
        End Get
        Private Set(value As MenuInstanceManager)
            m_instanceManager = value
        End Set
    End Property

    ''' <summary>
    ''' Picks the first name from GetAvailableInstance(True), or asks the manager for a fresh valid
    ''' name when that list is empty; for example, with {"Menu1","Menu2"} the object starts on
    ''' "Menu1". Needs InstanceManager and the kernel, so it must run after Init has set both.
    ''' </summary>
    Public Sub InitializeContent()
        ' Load a default version
        Dim availableInstances As IList(Of String) = InstanceManager.GetAvailableInstance(True)
        If availableInstances.Any Then
            MenuInstance = New MenuInstance(availableInstances.First())
        Else
            Dim newInstanceName As String = InstanceManager.FindValidInstanceName()

            MenuInstance = New MenuInstance(newInstanceName)
        End If

        m_cssBuilder = New MenuCSSBuilder(GetKernel)
    End Sub

    ''' <summary>
    ''' Asks the kernel to record an undo step for this object's wrapper before it is modified.
    ''' </summary>
    Public Sub PushUndo()
        m_kernel.PushUndoModifyObject(m_objectwrp, False)
    End Sub
    ''' <summary>
    ''' Kernel notifications come first, then ReGenerate refreshes the rendered bitmap, and only
    ''' then is the manager told; with the default True other objects sharing the instance are also
    ''' updated.
    ''' </summary>
    Public Sub HasChanged(Optional ByVal updateAllInstances As Boolean = True)
        m_kernel.ReflectPropertyChange(ObjectName)
        m_kernel.ReflectSizeChange(ObjectName)
        ReGenerate()
        InstanceManager.ChangedElement(Me, updateAllInstances)
    End Sub

    ''' <summary>
    ''' Callers check MenuConfiguration for Nothing first. Only "horizontal" and "vertical" are
    ''' recognised by BuildHTMLString and ExportToDHTML; any other value yields no list markup and
    ''' no behaviour call.
    ''' </summary>
    Public Function GetMenuType() As String
        Return MenuConfiguration.Type
    End Function

    ''' <summary>
    ''' Order matters: the kernel is read from the wrapper before the property class, jQuery manager
    ''' and instance manager are built, and InitializeContent runs last because it uses both
    ''' InstanceManager and GetKernel. Magenta in the thumbnail becomes transparent.
    ''' </summary>
    Public Overrides Sub Init(ByVal objet As Object)
        MyBase.Init(objet)
        Me.m_privateobjectwrp = objet
        m_objectwrp.GetKernel(m_kernel)
        m_netcomclass = New SimpleMenuPropertyClass(m_objectwrp, Me)
        m_objectwrp.padding = 0
        m_CManagejQuery = New CManagejQuery(m_kernel)
        InstanceManager = MenuInstanceManager.Instance(m_kernel)
        m_bitmapThumbnail = CType(m_ResMan.GetObject("ImageThumbnail"), System.Drawing.Bitmap)
        m_bitmapThumbnail.MakeTransparent(Color.Magenta)

        InitializeContent()
    End Sub

    Public Overrides ReadOnly Property ObjectName() As String
        Get
            Return If(MyBase.ObjectName <> String.Empty, MyBase.ObjectName, "SimpleMenu")
        End Get
    End Property

    ''' <summary>
    ''' Asks the manager to load the configuration when none is set, then checks again. An absent or
    ''' element-less configuration clears the bitmap instead of rendering. Or evaluates both sides,
    ''' so the inner If keeps the Elements access from running on Nothing.
    ''' </summary>
    Public Overrides Sub ReGenerate()
        If IsNothing(MenuConfiguration) Then
            InstanceManager.LoadedElement(Me, True)
        End If
        If IsNothing(MenuConfiguration) Or If(MenuConfiguration Is Nothing, False, MenuConfiguration.Elements.Count = 0) Then
            ZapBitmap()
        Else
            MyBase.ReGenerate()
        End If
    End Sub

    ''' <summary>
    ''' When m_doDraw is off, nothing is painted. An empty menu is shown as a grey box with a black
    ''' border drawn one pixel inside wi/hi, with the resource thumbnail centred using the wrapper's
    ''' w/h. Example: width 715 and a 64-pixel thumbnail give (715-64)/2+0.5 = 326, so the image
    ''' starts 326 pixels from xi.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graf As Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        If Not m_doDraw Then
            Exit Sub
        End If
        If IsNothing(MenuConfiguration) Or If(MenuConfiguration Is Nothing, False, MenuConfiguration.Elements.Count = 0) Then
            Dim thumbnail = m_ResMan.GetObject("ImageThumbnail")

            graf.FillRectangle(New SolidBrush(Color.FromArgb(255, 200, 200, 200)), xi, yi, wi, hi)
            graf.DrawRectangle(Pens.Black, xi, yi, wi - 1, hi - 1)
            Dim xx As Integer = (m_objectwrp.w - thumbnail.Width) / 2 + 0.5
            Dim yy As Integer = (m_objectwrp.h - thumbnail.Height) / 2 + 0.5
            graf.DrawImage(thumbnail, xi + xx, yi + yy)
        Else
            MyBase.Draw(graf, xi, yi, wi, hi)
        End If
    End Sub

    ''' <summary>
    ''' Reads back exactly what Save writes: the instance JSON first, then, only for undo snapshots,
    ''' the configuration JSON, a begin marker, the branch data and the end marker. Outside undo,
    ''' the configuration is requested from the manager instead. Any exception makes the load report
    ''' False.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Try
            Dim data As String = ""
            fio.LoadStringW(data)
            MenuInstance = JsonConvert.DeserializeObject(Of MenuInstance)(data)
            If m_kernel.UndoFlag() Then
                Dim jsonConfiguration = Me.ReadString(fio)

                MenuConfiguration = JsonConvert.DeserializeObject(Of Model.MenuConfiguration)(jsonConfiguration)

                If Me.ReadString(fio) = "### BEGIN SIMPLE_MENU_BRANCHES ###" Then
                    InstanceManager.GetMenuConfigurationManager().RecursiveLoadBranches(Me, MenuConfiguration.Elements, fio, False)
                    ' Consumes the END marker line so the stream is positioned after this object's
                    ' data.
                    Dim dummy As String = Me.ReadString(fio)
                End If
            Else
                InstanceManager.LoadedElement(Me, True)
            End If
        Catch
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Normal saves write only the instance JSON and then tell the manager; undo saves write a
    ''' name-only instance followed by the full configuration and its branches between the same
    ''' marker lines Load looks for.
    ''' </summary>
    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        If m_kernel.UndoFlag Then
            ' We are saving an Undo, Dont save content with their actual values to avoid exessive memory consuption, just push on undo stack
            Dim objectToSave As New MenuInstance(MenuInstance.Name)

            fio.WriteString(JsonConvert.SerializeObject(objectToSave))

            Me.WriteString(fio, JsonConvert.SerializeObject(MenuConfiguration))
            fio.WriteString("### BEGIN SIMPLE_MENU_BRANCHES ###")
            InstanceManager.GetMenuConfigurationManager().RecursiveSaveBranches(MenuConfiguration.Elements, fio)
            fio.WriteString("### END SIMPLE_MENU_BRANCHES ###")
        Else
            Dim objectToSave = JsonConvert.SerializeObject(MenuInstance)

            fio.WriteString(objectToSave)
            InstanceManager.SavedElement(Me)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Deep-copies through a JSON round trip so the two objects share no instance or configuration
    ''' objects. Branch objects are then rebuilt with CLMBranch.CopyTo. When the source has no
    ''' configuration, only the instance is copied and the current configuration is kept. The cast
    ''' throws if obj is not an OBJSimpleMenu.
    ''' </summary>
    Public Overrides Sub CopyFrom(ByVal obj As CLMManageObject)
        Dim source As OBJSimpleMenu = CType(obj, OBJSimpleMenu)
        Dim serializedObject = JsonConvert.SerializeObject(source.MenuInstance)

        MenuInstance = JsonConvert.DeserializeObject(Of MenuInstance)(serializedObject)

        If source.MenuConfiguration IsNot Nothing Then
            serializedObject = JsonConvert.SerializeObject(source.MenuConfiguration)

            MenuConfiguration = JsonConvert.DeserializeObject(Of MenuConfiguration)(serializedObject)


            RecursiveBranchCopy(MenuConfiguration.Elements, source.MenuConfiguration.Elements)
            InstanceManager.LoadedElementFromUndo(Me)
        End If
    End Sub
    ''' <summary>
    ''' Walks the copied tree and the source tree in parallel by index, relying on the JSON copy to
    ''' give both the same shape. Each copied element gets a fresh CLMBranch that the source branch
    ''' is copied into; an empty source list ends that branch of the recursion.
    ''' </summary>
    Private Sub RecursiveBranchCopy(ByRef elements As List(Of MenuElement), ByRef elementsToCopy As List(Of MenuElement))
        If Not elementsToCopy.Any Then
            Exit Sub
        End If

        For i = 0 To elements.Count - 1
            elements(i).Branch = New LMHypKernelWrp11.CLMBranch
            elementsToCopy(i).Branch.CopyTo(elements(i).Branch)
            RecursiveBranchCopy(elements(i).Children, elementsToCopy(i).Children)
        Next
    End Sub

    ''' <summary>
    ''' Stores the new size only when it differs from the configuration; for example, resizing
    ''' 715x40 to 715x60 sets Height to 60. With KeepSameSizeInAllInstances, every object sharing
    ''' the instance is then updated.
    ''' </summary>
    Public Overrides Sub SizeChange(ByRef xi As Integer, ByRef yi As Integer, ByRef wi As Integer, ByRef hi As Integer)
        If MenuConfiguration IsNot Nothing AndAlso (MenuConfiguration.Width <> wi Or MenuConfiguration.Height <> hi) Then
            MenuConfiguration.Width = wi
            MenuConfiguration.Height = hi

            If MenuConfiguration.KeepSameSizeInAllInstances Then
                ' trigger change on all instance
                InstanceManager.ChangedElement(Me, True)
            End If
        End If
    End Sub

    Public Overrides Function SetPageMarkerTag() As String
        Return "SimpleMenu {"
    End Function

    ''' <summary>
    ''' The size CSS has its double quotes escaped as \" so it can sit inside a double-quoted
    ''' string; the template part is only given the object name.
    ''' </summary>
    Protected Overrides Function BuildCSSString(Optional strCSSObj As String = "") As String
        Dim result As String = m_cssBuilder.BuildCssTemplate(Me)

        result = result.Replace("@ObjectName@", ObjectName)

        result &= m_cssBuilder.GetSizeCssString(Me).Replace("@ObjectName@", ObjectName).Replace("""", "\""")

        Return result
    End Function

    ''' <summary>
    ''' Replace inserts the padding CSS before every closing brace in strCSSObj, not just the last.
    ''' The size CSS is then written with the object name and escaped quotes, as in BuildCSSString.
    ''' </summary>
    Public Overrides Function ExportCSSObject(fio As KernFileIO.KernFileIO, strCSSObj As String, strCSSFrame As String, userid As String, zindex As Integer, visible As Boolean, x As Integer, y As Integer, w As Integer, h As Integer) As Boolean
        MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
        strCSSObj = strCSSObj.Replace("}", GetPaddingCSSString() & "}")
        fio.WriteString(strCSSObj)

        fio.WriteString(CStr(m_cssBuilder.GetSizeCssString(Me)).Replace("@ObjectName@", ObjectName).Replace("""", "\"""))

        Return True
    End Function

    ''' <summary>
    ''' Created in InitializeContent; every CSS and export method depends on it being set.
    ''' </summary>
    Private m_cssBuilder As MenuCSSBuilder

    Public Function BreadthFirstBuild(ByVal elements As List(Of MenuElement), Optional ByVal level As Integer = 0, Optional ByVal parentsIndexs As List(Of Integer) = Nothing) As String
        parentsIndexs = If(IsNothing(parentsIndexs), New List(Of Integer), parentsIndexs)
        level = If(level = 0, 0, level)
        Dim strLevel As String = level.ToString()
        Dim html As String = String.Format("<ul data-list-level='{0}' data-hover='0' class='level{0} @ObjectName@' ", level)
        html &= If(parentsIndexs.Any, " data-listitem-parent='" & String.Join("-", parentsIndexs) & "' ", "")
        html &= "data-ul-id='" & level.ToString() & If(parentsIndexs.Any, "-" & String.Join("-", parentsIndexs), "") & "' "
        html &= ">"
        For i = 0 To elements.Count - 1
            Dim el As MenuElement = elements(i)
            Dim indexes As List(Of Integer) = New List(Of Integer)(parentsIndexs)

            indexes.Add(i)

            Dim strIndex = String.Join("-", indexes)
            ' Font Awesome caret: pointing down on the top level and right below it, and only on
            ' items that have children.
            Dim arrowDireciton = If(level = 0, "fa-caret-down", "fa-caret-right")
            Dim caret = If(el.Children.Any, $"<i class='fa {arrowDireciton}'></i>", "")
            ' An element without a branch gets empty data-branch and title attributes.
            Dim htmlBranch = If(el.Branch IsNot Nothing, el.Branch.ExportToDHTML(), "")
            Dim htmlBranchTitle = If(el.Branch IsNot Nothing, el.Branch.Title, "")

            html &= $"<li data-level='{level}' class='level{level}' data-index='{strIndex}' ><a id='{el.ID}' title='{htmlBranchTitle}' data-branch='{htmlBranch}'><span>{el.Name}{caret}</span></a></li>"
        Next

        html &= "</ul>"

        ' Child lists are appended after this list's closing tag, so every level ends up as a
        ' sibling ul and the runtime relates them through data-ul-id and data-listitem-parent.
        For i = 0 To elements.Count - 1
            Dim el As MenuElement = elements(i)

            If el.Children.Any() Then
                Dim listLvl = level + 1
                Dim indexes As List(Of Integer) = New List(Of Integer)(parentsIndexs)

                indexes.Add(i)

                html &= BreadthFirstBuild(el.Children, listLvl, indexes)
            End If

        Next

        Return html
    End Function

    ''' <summary>
    ''' Escapes double quotes so the markup can be placed inside a double-quoted script string, as
    ''' ExportDHTMLOtherScriptPre does.
    ''' </summary>
    Public Function BuildUnNestedHTMLTemplate(ByVal elements As List(Of MenuElement)) As String
        Return BreadthFirstBuild(elements).Replace("""", "\""")
    End Function

    ''' <summary>
    ''' Example: rgbString "background:#fff" wraps the output as &lt;div
    ''' style='background:#fff;'&gt;&lt;div id='SimpleMenu'&gt;…&lt;/div&gt;&lt;/div&gt;. Both
    ''' recognised orientations build the same flat list and add an IE-below-10 conditional style
    ''' that removes border radius; other types leave the div empty.
    ''' </summary>
    Protected Overrides Function BuildHTMLString(Optional rgbString As String = "") As String
        Dim retour As String = ""

        If (rgbString <> "") Then
            retour = "<div style='" & rgbString & ";'>" & retour
        End If
        retour = retour & "<div id='" & ObjectName & "'>"

        Dim html As String = ""

        If Not IsNothing(MenuConfiguration) Then
            Select Case GetMenuType()
                Case "horizontal"
                    html = BuildUnNestedHTMLTemplate(MenuConfiguration.Elements).Replace("@ObjectName@", ObjectName)
                    html &= "<!--[if lt IE 10]><style type='text/css'>." & ObjectName & " li, ." & ObjectName & " li.level0, ." & ObjectName & " li:not(level0){border-radius: 0px;}</style><![endif]-->"

                Case "vertical"
                    html = BuildUnNestedHTMLTemplate(MenuConfiguration.Elements).Replace("@ObjectName@", ObjectName)
                    html &= "<!--[if lt IE 10]><style type='text/css'>." & ObjectName & " li, ." & ObjectName & " li.level0, ." & ObjectName & " li:not(level0){border-radius: 0px;}</style><![endif]-->"

            End Select
        End If

        retour &= html.Replace("""", "\""")

        retour &= "</div>"
        If (rgbString <> "") Then
            retour &= "</div>"
        End If
        Return retour

    End Function

    ''' <summary>
    ''' Writes &lt;WebPath&gt;&lt;instance name&gt;.simplemnu.js, which stores the escaped HTML and
    ''' the CSS under the instance name, e.g. LMSimpleMenuConfigTemplate['Menu1'] = { html: "…",
    ''' css: "…" }. The "|| {}" keeps entries already added by other instance scripts on the same
    ''' page. The runtime script tag is written before the instance script tag. MenuConfiguration
    ''' must be set here.
    ''' </summary>
    Public Overrides Function ExportDHTMLOtherScriptPre(fio As KernFileIO.KernFileIO, zindex As Integer, fiojs As KernFileIO.KernFileIO) As Boolean
        Dim jsContent As String = "var LMSimpleMenuConfigTemplate = LMSimpleMenuConfigTemplate || {};"
        Dim strHTML As String = BuildUnNestedHTMLTemplate(MenuConfiguration.Elements)
        Dim strCSS As String = "<style type='text/css'>" & m_cssBuilder.BuildCssTemplate(Me) & "</style>"

        jsContent &= $"LMSimpleMenuConfigTemplate['{MenuInstance.Name}'] = {{ html: ""{strHTML}"", css: ""{strCSS}"" }}"

        File.WriteAllText(String.Concat(m_kernel.WebPath, MenuInstance.Name, ".simplemnu.js"), jsContent)

        ' The menu runtime that the script calls ships beside this plug-in and goes into the site.
        File.Copy(Path.Combine(Path.GetDirectoryName(Me.GetType().Assembly.Location), "LMSimpleMenu", "lmsimplemenu.js"), String.Concat(m_kernel.WebPath, "lmsimplemenu.js"), True)
        fio.WriteString("<script type='text/javascript' src='lmsimplemenu.js'></script>")

        Dim relativePath = m_kernel.FileToRelatifPathWeb(String.Concat(m_kernel.WebPath, MenuInstance.Name, ".simplemnu.js"))
        fio.WriteString("<script type='text/javascript' src='" & relativePath & "'></script>")

        Return True
    End Function

    ''' <summary>
    ''' Writes only an empty div with the object's id; the content is filled in at runtime by the
    ''' command ExportToDHTML writes.
    ''' </summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean

        Dim html As String = "<div id='" & ObjectName & "'></div>"

        fio.WriteString(html)

        Return True
    End Function

    ''' <summary>
    ''' Builds the menu from the template stored under the instance name, then, for a recognised
    ''' orientation, attaches behaviour. AutoDocking becomes a JavaScript boolean through
    ''' CStr(...).ToLower(), so True gives true. Example for a vertical menu: var menu_SimpleMenu =
    ''' LMSimpleMenuCool('SimpleMenu', {orientation: 'vertical', animation: '&lt;AnimationType&gt;',
    ''' autodocked: false});
    ''' </summary>
    Public Overrides Function ExportToDHTML(fio As KernFileIO.KernFileIO, userid As String, strBaseParam As String) As Boolean
        Dim strCmd As String = String.Format("LMSimpleMenuBuilder('{0}', LMSimpleMenuConfigTemplate['{1}'].html, LMSimpleMenuConfigTemplate['{1}'].css); ", ObjectName, MenuInstance.Name)

        If Not IsNothing(MenuConfiguration) Then
            Select Case GetMenuType()
                Case "vertical"
                    strCmd &= "var menu_" & ObjectName & " = LMSimpleMenuCool('" & ObjectName & "', {orientation: 'vertical', animation: '" & MenuConfiguration.AnimationType & "', autodocked: " & CStr(MenuConfiguration.AutoDocking).ToLower() & "});"
                Case "horizontal"
                    strCmd &= "var menu_" & ObjectName & " = LMSimpleMenuCool('" & ObjectName & "', {orientation: 'horizontal', animation: '" & MenuConfiguration.AnimationType & "', autodocked: " & CStr(MenuConfiguration.AutoDocking).ToLower() & "});"
            End Select
        End If

        fio.WriteString(strCmd)

        Return True
    End Function

    ''' <summary>
    ''' Returns the RES_ABRVNAME resource string.
    ''' </summary>
    Public Overrides Function GetPresetName() As String
        Return m_ResMan.GetString("RES_ABRVNAME")
    End Function

    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    ''' <summary>
    ''' One TabSimpleMenu is cached per dllname in m_tabelems. The first call creates, styles and
    ''' initialises it, and later calls rebind it to this object with Reset. The configuration is
    ''' loaded first so the tab has data to show.
    ''' </summary>
    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        If IsNothing(MenuConfiguration) Then
            InstanceManager.LoadedElement(Me, True)
        End If

        Dim m_tabElement As TabSimpleMenu

        If Not m_tabelems.ContainsKey(m_objectwrp.dllname) Then
            m_tabElement = New TabSimpleMenu(Me, m_objectwrp)

            m_tabElement.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.Control)
            m_tabElement.ForeColor = System.Drawing.Color.FromKnownColor(KnownColor.WindowText)
            m_tabElement.Dock = DockStyle.Fill
            m_tabElement.Init()
            m_tabelems.Add(m_objectwrp.dllname, m_tabElement)
        Else
            m_tabElement = CType(m_tabelems(m_objectwrp.dllname), TabSimpleMenu)
            m_tabElement.Reset(Me, m_objectwrp)
        End If

        tab.Controls.Add(m_tabElement)
    End Sub

    ''' <summary>
    ''' tab is typed Object, so Init and Visible are bound late; the options tab is shown.
    ''' </summary>
    Public Overrides Sub SetTabOptions(ByVal tab As Object)
        tab.Init(m_objectwrp, m_Resman.GetString("RES_ABRVNAME"))
        tab.Visible = True
    End Sub

    ''' <summary>
    ''' Same Init call as SetTabOptions, but the roll-over tab stays hidden.
    ''' </summary>
    Public Overrides Sub SetTabRollOver(ByVal tab As Object)
        tab.Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"))
        tab.Visible = False
    End Sub

    ''' <summary>
    ''' Mobile pages get 250x100. Otherwise the shared configuration size is used when
    ''' KeepSameSizeInAllInstances is on, and 715x40 when it is off or no configuration is loaded.
    ''' </summary>
    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        If Not Context.CoreCtx.IsMobile Then
            If MenuConfiguration IsNot Nothing AndAlso MenuConfiguration.KeepSameSizeInAllInstances Then
                w = MenuConfiguration.Width
                h = MenuConfiguration.Height
            Else
                w = 715
                h = 40
            End If
        Else
            w = 250
            h = 100
        End If
    End Sub

    ''' <summary>
    ''' The object itself takes no link; each menu element carries its own branch.
    ''' </summary>
    Public Overrides Function WantLink() As Integer
        Return Enums.LINK_STATUS.NO_LINK

    End Function

    ''' <summary>
    ''' Default mouse events and control-bar actions are turned off, while default visual actions
    ''' stay on.
    ''' </summary>
    Public Overrides Function WantDefaultMouseEvents() As Boolean
        Return False
    End Function

    Public Overrides Function WantDefaultVisualActions() As Boolean
        Return True
    End Function

    Public Overrides Function WantDefaultControlBarActions() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Hides the actions tab for this object.
    ''' </summary>
    Public Overrides Sub SetTabActions(ByVal tab As Object)
        tab.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the position tab; the six flags go to InitTP as they stand.
    ''' </summary>
    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True)
        tab.Visible = True
    End Sub

    ''' <summary>
    ''' Used by InitializeContent to give MenuCSSBuilder the kernel.
    ''' </summary>
    Public Function GetKernel() As CLMKernel
        Return m_kernel
    End Function

    ''' <summary>
    ''' Replaces "&amp;" first so the ampersands of the later entities are not encoded again; for
    ''' example, "a&lt;b" becomes "a&amp;lt;b". Single quotes are left as they are.
    ''' </summary>
    Private Function HTMLEncode(ByVal Text As String) As String
        Text = Text.Replace("&", "&amp;")
        Text = Text.Replace("<", "&lt;")
        Text = Text.Replace(">", "&gt;")
        Text = Text.Replace("""", "&quot;")
        Return Text
    End Function

    ''' <summary>
    ''' The base object is destroyed first, then the manager is told this object is gone.
    ''' </summary>
    Public Overrides Sub Destroy()
        MyBase.Destroy()
        InstanceManager.DisposedElement(Me)
    End Sub

    ''' <summary>
    ''' Each key is applied only when present and not the literal "NULL"; Orientation maps to Type.
    ''' Any exception, including a missing configuration, ends the method silently, keeping whatever
    ''' was already applied.
    ''' </summary>
    Protected Overrides Sub ApplyPropertyBagToObject(ByRef jsonDataContent As JsonData)
        MyBase.ApplyPropertyBagToObject(jsonDataContent)
        Try
            Dim iNumElements As String
            If (jsonDataContent.ContainsKey("PrimaryColor") = True AndAlso CStr(jsonDataContent("PrimaryColor")) <> "NULL") Then
                MenuConfiguration.PrimaryColor = CStr(jsonDataContent("PrimaryColor"))
            End If

            If (jsonDataContent.ContainsKey("SecondaryColor") = True AndAlso CStr(jsonDataContent("SecondaryColor")) <> "NULL") Then
                MenuConfiguration.SecondaryColor = CStr(jsonDataContent("SecondaryColor"))
            End If

            If (jsonDataContent.ContainsKey("PrimaryBorderColor") = True AndAlso CStr(jsonDataContent("PrimaryBorderColor")) <> "NULL") Then
                MenuConfiguration.PrimaryBorderColor = CStr(jsonDataContent("PrimaryBorderColor"))
            End If

            If (jsonDataContent.ContainsKey("SecondaryBorderColor") = True AndAlso CStr(jsonDataContent("SecondaryBorderColor")) <> "NULL") Then
                MenuConfiguration.SecondaryBorderColor = CStr(jsonDataContent("SecondaryBorderColor"))
            End If

            If (jsonDataContent.ContainsKey("PrimaryGradientColor") = True AndAlso CStr(jsonDataContent("PrimaryGradientColor")) <> "NULL") Then
                MenuConfiguration.PrimaryGradientColor = CStr(jsonDataContent("PrimaryGradientColor"))
            End If

            If (jsonDataContent.ContainsKey("SecondaryGradientColor") = True AndAlso CStr(jsonDataContent("SecondaryGradientColor")) <> "NULL") Then
                MenuConfiguration.SecondaryGradientColor = CStr(jsonDataContent("SecondaryGradientColor"))
            End If

            If (jsonDataContent.ContainsKey("PrimaryHoverColor") = True AndAlso CStr(jsonDataContent("PrimaryHoverColor")) <> "NULL") Then
                MenuConfiguration.PrimaryHoverColor = CStr(jsonDataContent("PrimaryHoverColor"))
            End If

            If (jsonDataContent.ContainsKey("SecondaryHoverColor") = True AndAlso CStr(jsonDataContent("SecondaryHoverColor")) <> "NULL") Then
                MenuConfiguration.SecondaryHoverColor = CStr(jsonDataContent("SecondaryHoverColor"))
            End If

            If (jsonDataContent.ContainsKey("PrimaryHoverGradientColor") = True AndAlso CStr(jsonDataContent("PrimaryHoverGradientColor")) <> "NULL") Then
                MenuConfiguration.PrimaryHoverGradientColor = CStr(jsonDataContent("PrimaryHoverGradientColor"))
            End If

            If (jsonDataContent.ContainsKey("SecondaryHoverGradientColor") = True AndAlso CStr(jsonDataContent("SecondaryHoverGradientColor")) <> "NULL") Then
                MenuConfiguration.SecondaryHoverGradientColor = CStr(jsonDataContent("SecondaryHoverGradientColor"))
            End If

            If (jsonDataContent.ContainsKey("Orientation") = True AndAlso CStr(jsonDataContent("Orientation")) <> "NULL") Then
                MenuConfiguration.Type = CStr(jsonDataContent("Orientation"))
            End If

            If (jsonDataContent.ContainsKey("PrimarySpacing") = True AndAlso CStr(jsonDataContent("PrimarySpacing")) <> "NULL") Then
                MenuConfiguration.PrimarySpacing = CStr(jsonDataContent("PrimarySpacing"))
            End If

            ' Example: NumElements "2" with Element0Name "Home", Element0URL "index.html" and
            ' Element0OpenNewPage "false" gives "Home" linked to the kernel's absolute path for
            ' index.html in "_self", and an "Element 1" with an empty branch.
            If (jsonDataContent.ContainsKey("NumElements") = True AndAlso CStr(jsonDataContent("NumElements")) <> "NULL") Then
                iNumElements = CStr(jsonDataContent("NumElements"))
                ' The count string is converted to the array upper bound, so "2" gives three
                ' slots, indexes 0 to 2.
                Dim strName(iNumElements) As String
                Dim strUrl(iNumElements) As String
                Dim iInNewPage(iNumElements) As String
                Dim iNumInfosTab(iNumElements) As String
                For i As Integer = 0 To CInt(iNumElements) - 1 Step 1
                    If jsonDataContent.ContainsKey("Element" & CStr(i) & "Name") = True AndAlso CStr(jsonDataContent("Element" & CStr(i) & "Name")) <> "NULL" Then
                        strName(i) = CStr(jsonDataContent("Element" & CStr(i) & "Name"))
                    End If
                    If jsonDataContent.ContainsKey("Element" & CStr(i) & "URL") = True AndAlso CStr(jsonDataContent("Element" & CStr(i) & "URL")) <> "NULL" Then
                        strUrl(i) = CStr(jsonDataContent("Element" & CStr(i) & "URL"))
                    End If
                    If jsonDataContent.ContainsKey("Element" & CStr(i) & "OpenNewPage") = True AndAlso CStr(jsonDataContent("Element" & CStr(i) & "OpenNewPage")) <> "NULL" Then
                        iInNewPage(i) = CStr(jsonDataContent("Element" & CStr(i) & "OpenNewPage"))
                    End If
                Next i
                If iNumElements <> "" Then
                    ' The existing element list is replaced entirely, not merged.
                    MenuConfiguration.Elements.Clear()
                    For i As Integer = 0 To CInt(iNumElements) - 1 Step 1
                        Dim element As New MenuElement()
                        If strName(i) <> "" Then
                            element.Name = strName(i)
                        Else
                            element.Name = "Element " & CStr(i)
                        End If

                        ' A link is set only when both the URL and the OpenNewPage flag are
                        ' present; CBool of that flag chooses "_blank" or "_self". Every element
                        ' gets a branch bound to the kernel with forced root either way.
                        If strUrl(i) <> "" AndAlso iInNewPage(i) <> "" Then
                            element.Branch = New LMHypKernelWrp11.CLMBranch
                            element.Branch.LinkTo = m_kernel.FileToAbsolutePath(strUrl(i))
                            element.Branch.BrowserWindowName = If(CBool(iInNewPage(i)), "_blank", "_self")
                            element.Branch.SetKernel(m_kernel)
                            element.Branch.SetForceRoot(True)
                        Else
                            element.Branch = New LMHypKernelWrp11.CLMBranch
                            element.Branch.SetKernel(m_kernel)
                            element.Branch.SetForceRoot(True)
                        End If

                        MenuConfiguration.Elements.Add(element)

                    Next i
                End If
            End If
        Catch
        End Try
    End Sub

End Class
