Imports KernelManageObject
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon
Imports System.IO
Imports System.Drawing
Imports System.Globalization
Imports System.Windows.Forms

''' <summary>
''' The popup window page object. On the exported page it is a jQuery UI dialog whose content is
''' an element of the page ("OBJ:" and the element's name), another page of the project (a .pag
''' file) or a web address. TabPopup edits its fields; every field is kept by Save and Load, which
''' the kernel's undo also relies on.
''' </summary>
Public Class OBJPopup
    Inherits CLMManageObject

    Private m_kernel As CLMKernel
    Private ResMan As New System.Resources.ResourceManager("LMPopup.strings", GetType(OBJPopup).Assembly)

    Public m_popuptitle As String = ResMan.GetString("RES_ABRVNAME")
    ' "OBJ:" and an element name, a page file (.pag) or a web address; "" gives an empty window.
    Public m_src As String = ""
    Public m_modal As Boolean = True
    Public m_caption As Boolean = True
    Public m_moveable As Boolean = True
    Public m_sizeable As Boolean = True
    Public m_center As Boolean = True
    Public m_closeonescape As Boolean = True
    Public m_closeclickoutside As Boolean = False
    ' Opacity of the layer that covers the page behind a modal window, in percent.
    Public m_modalopacity As Int32 = 50
    ' Limits while the window is resized; a maximum of 0 sets no limit.
    Public m_popopMinSize As Size = New Size(150, 100)
    Public m_popopMaxSize As Size = New Size(0, 0)
    Public m_BackgroundColor As String = "GlobalColor1"
    ' jQuery UI effect names ("" for none) and their durations in milliseconds.
    Public m_EffectOpen As String = "fade"
    Public m_EffectOpenDuration As Int32 = 400
    Public m_EffectClose As String = "fade"
    Public m_EffectCloseDuration As Int32 = 400
    Public m_ListjQueryEffects As New ListjQueryEffects(ResMan.GetString("RES_EFFECT_NONE"))

    ' The scripts the dialog runs on, beside this plug-in, and the head stream of the export that
    ' last got their includes: several popups on one page include them once.
    Private Const SCRIPT_FOLDER As String = "LMPopup"
    Private Shared ReadOnly s_scripts As String() = {"jquery.min.js", "jquery-ui.min.js"}
    Private Shared s_includedIn As Object = Nothing

    ''' <summary>One entry of the open and close effect lists: m_effect is the jQuery UI name.</summary>
    Public Class jQueryEffect
        Public m_effect As String
        Public m_text As String

        Public Sub New(ByVal effect As String, ByVal text As String)
            m_effect = effect
            m_text = text
        End Sub

        Public Overrides Function ToString() As String
            Return m_text
        End Function
    End Class

    ''' <summary>The jQuery UI effects a window can open and close with, "" (none) first.</summary>
    Public Class ListjQueryEffects
        Inherits List(Of jQueryEffect)

        Public Sub New(ByVal noneText As String)
            Add(New jQueryEffect("", noneText))
            For Each effect As String In New String() {"blind", "bounce", "clip", "drop", "explode", "fade", "fold", "highlight", "puff", "pulsate", "scale", "shake", "size", "slide"}
                Add(New jQueryEffect(effect, Char.ToUpper(effect(0)) & effect.Substring(1)))
            Next
        End Sub

        ''' <summary>Refills the combo with the effects; nothing is selected afterwards.</summary>
        Public Sub FillCombo(ByVal combo As ComboBox)
            combo.Items.Clear()
            For Each effect As jQueryEffect In Me
                combo.Items.Add(effect)
            Next
        End Sub
    End Class

    Public Overrides Sub Init(ByVal objet As Object)
        m_privateobjectwrp = objet
        m_objectwrp.GetKernel(m_kernel)
    End Sub

    Public ReadOnly Property m_objectwrp() As CLMObject
        Get
            Return CType(Me.m_privateobjectwrp, CLMObject)
        End Get
    End Property

    Public Overrides ReadOnly Property ObjectName() As String
        Get
            If m_objectwrp Is Nothing Then Return ""
            Return m_objectwrp.objectname
        End Get
    End Property

    Public Overrides Function GetPresetName() As String
        Return ResMan.GetString("RES_ABRVNAME")
    End Function

    Public Overrides Sub GetDefaultWH(ByRef w As Int32, ByRef h As Int32)
        w = 400
        h = 300
    End Sub

    Public Overrides Function WantLink() As Integer
        Return 0
    End Function

    Public Overrides Function SetPageMarkerTag() As String
        Return "POPUP {"
    End Function

    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        fio.WriteString(m_popuptitle)
        fio.WriteString(m_src)
        ' The flags as 1 or 0, in the order Load reads them.
        fio.WriteString(-CInt(m_modal) & " " & -CInt(m_caption) & " " & -CInt(m_moveable) & " " & -CInt(m_sizeable) & " " & _
                        -CInt(m_center) & " " & -CInt(m_closeonescape) & " " & -CInt(m_closeclickoutside))
        fio.WriteString(CStr(m_modalopacity))
        fio.WriteString(m_popopMinSize.Width & " " & m_popopMinSize.Height & " " & m_popopMaxSize.Width & " " & m_popopMaxSize.Height)
        fio.WriteString(m_BackgroundColor)
        fio.WriteString(m_EffectOpen)
        fio.WriteString(CStr(m_EffectOpenDuration))
        fio.WriteString(m_EffectClose)
        fio.WriteString(CStr(m_EffectCloseDuration))
        Return True
    End Function

    ''' <summary>
    ''' Reads the records in the order Save writes them. A missing record or a bad number gives
    ''' False; the fields read before it keep their new values.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Try
            m_popuptitle = ReadRecord(fio)
            m_src = ReadRecord(fio)
            Dim flags() As String = ReadRecord(fio).Split(" "c)
            m_modal = CBool(flags(0))
            m_caption = CBool(flags(1))
            m_moveable = CBool(flags(2))
            m_sizeable = CBool(flags(3))
            m_center = CBool(flags(4))
            m_closeonescape = CBool(flags(5))
            m_closeclickoutside = CBool(flags(6))
            m_modalopacity = CInt(ReadRecord(fio))
            Dim sizes() As String = ReadRecord(fio).Split(" "c)
            m_popopMinSize = New Size(CInt(sizes(0)), CInt(sizes(1)))
            m_popopMaxSize = New Size(CInt(sizes(2)), CInt(sizes(3)))
            m_BackgroundColor = ReadRecord(fio)
            m_EffectOpen = ReadRecord(fio)
            m_EffectOpenDuration = CInt(ReadRecord(fio))
            m_EffectClose = ReadRecord(fio)
            m_EffectCloseDuration = CInt(ReadRecord(fio))
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Shared Function ReadRecord(ByVal fio As KernFileIO.KernFileIO) As String
        Dim s As String = Nothing
        If Not fio.LoadStringW(s) Then Throw New EndOfStreamException()
        Return s
    End Function

    Public Overrides Sub CopyFrom(ByVal obj As CLMManageObject)
        ' CType throws if obj is not an OBJPopup.
        Dim objsrc As OBJPopup = CType(obj, OBJPopup)
        m_popuptitle = objsrc.m_popuptitle
        m_src = objsrc.m_src
        m_modal = objsrc.m_modal
        m_caption = objsrc.m_caption
        m_moveable = objsrc.m_moveable
        m_sizeable = objsrc.m_sizeable
        m_center = objsrc.m_center
        m_closeonescape = objsrc.m_closeonescape
        m_closeclickoutside = objsrc.m_closeclickoutside
        m_modalopacity = objsrc.m_modalopacity
        m_popopMinSize = objsrc.m_popopMinSize
        m_popopMaxSize = objsrc.m_popopMaxSize
        m_BackgroundColor = objsrc.m_BackgroundColor
        m_EffectOpen = objsrc.m_EffectOpen
        m_EffectOpenDuration = objsrc.m_EffectOpenDuration
        m_EffectClose = objsrc.m_EffectClose
        m_EffectCloseDuration = objsrc.m_EffectCloseDuration
    End Sub

    ''' <summary>The background colour from the palette; white when the palette does not know it.</summary>
    Private Function GetBackColor() As Color
        Try
            Dim alpha As Double, r, g, b, lum As Int32
            m_kernel.FindColorInPalette(m_BackgroundColor, alpha, r, g, b, lum, -1)
            Return Color.FromArgb(CInt(alpha * 255), r, g, b)
        Catch ex As Exception
            Return Color.White
        End Try
    End Function

    ''' <summary>
    ''' The window as the editor shows it: its background, the title bar when it has one, and its
    ''' source. Only what ReflectPropertyChange follows (source, title, caption, background) is
    ''' drawn.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graf As Graphics, ByVal xi As Int32, ByVal yi As Int32, ByVal wi As Int32, ByVal hi As Int32)
        Using br As New SolidBrush(GetBackColor())
            graf.FillRectangle(br, xi, yi, wi, hi)
        End Using
        Dim top As Int32 = yi
        Using font As New Font("Arial", 9)
            If m_caption Then
                Dim barh As Int32 = Math.Min(20, hi)
                graf.FillRectangle(SystemBrushes.ActiveCaption, xi, yi, wi, barh)
                graf.DrawString(m_popuptitle, font, SystemBrushes.ActiveCaptionText, New RectangleF(xi + 4, yi + 3, Math.Max(0, wi - 24), barh - 3))
                graf.DrawString("x", font, SystemBrushes.ActiveCaptionText, xi + wi - 14, yi + 3)
                top += barh
            End If
            Dim text As String = m_src
            If text = "" Then text = ResMan.GetString("RES_NO_CONTENT")
            Dim fmt As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            graf.DrawString(text, font, Brushes.DimGray, New RectangleF(xi, top, wi, Math.Max(0, yi + hi - top)), fmt)
        End Using
        graf.DrawRectangle(Pens.DimGray, xi, yi, wi - 1, hi - 1)
    End Sub

    Public Overrides Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Int32, ByVal hi As Int32)
        Draw(graf, 0, 0, wi, hi)
    End Sub

    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        Dim tp As TabPopup
        ' One TabPopup per dllname is cached in the shared dictionary, then reused and reset for
        ' this popup.
        If Not m_tabelems.ContainsKey(m_objectwrp.dllname) Then
            tp = New TabPopup(Me, m_objectwrp)
            tp.BackColor = Color.FromKnownColor(KnownColor.Control)
            tp.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            tp.Init()
            m_tabelems.Add(m_objectwrp.dllname, tp)
        Else
            tp = CType(m_tabelems(m_objectwrp.dllname), TabPopup)
            tp.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(tp)
    End Sub

    Public Overrides Sub SetTabOptions(ByVal tab As Object)
        tab.Init(m_objectwrp, ResMan.GetString("RES_ABRVNAME"))
        tab.Visible = True
    End Sub

    ''' <summary>Size and place only: the window is laid over the page, never in its flow.</summary>
    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        tab.InitTP(m_objectwrp, False, False, False, False, False, False, True, True, True)
        tab.Visible = True
    End Sub

    ''' <summary>The window has no link and no roll-over of its own.</summary>
    Public Overrides Sub SetTabActions(ByVal tab As Object)
        tab.Visible = False
    End Sub

    Public Overrides Sub SetTabRollOver(ByVal tab As Object)
        tab.Visible = False
    End Sub

    ' ---- Export: the container, its CSS, and the dialog script built from the fields.

    Private Function CssColor(ByVal c As Color) As String
        Return "rgba(" & c.R & "," & c.G & "," & c.B & "," & (c.A / 255.0).ToString("0.###", CultureInfo.InvariantCulture) & ")"
    End Function

    Private Shared Function JsString(ByVal s As String) As String
        Return "'" & s.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("</", "<\/") & "'"
    End Function

    ''' <summary>The address an iframe shows for a page or web address source; "" for an element or no source.</summary>
    Public Function GetFrameSource() As String
        If m_src = "" Or m_src.StartsWith("OBJ:") Then Return ""
        If m_src.ToLower.EndsWith(".pag") Then
            ' The page is exported as its .html, relative to the project folder.
            Dim branch As New CLMBranch()
            branch.SetKernel(m_kernel)
            branch.LinkTo = m_src
            Return branch.GetLinkToForjQuery()
        End If
        Return m_src
    End Function

    ''' <summary>
    ''' The kernel's rule would place the container itself; the dialog places it, so only the
    ''' content's background and the window's own rules (scoped by the userid-dlg class) are
    ''' written.
    ''' </summary>
    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Int32, ByVal visible As Boolean, ByVal x As Int32, ByVal y As Int32, ByVal w As Int32, ByVal h As Int32) As Boolean
        Dim back As String = CssColor(GetBackColor())
        Dim dlg As String = "." & userid & "-dlg"
        fio.WriteString("#" & userid & " {background-color:" & back & ";position:relative;overflow:auto;padding:0;}")
        fio.WriteString(dlg & " {position:absolute;top:0;left:0;z-index:101;padding:0;outline:0;background-color:" & back & ";border:1px solid #666;box-shadow:0 4px 16px rgba(0,0,0,0.4);font-family:Arial,sans-serif;}")
        If m_caption Then
            fio.WriteString(dlg & " .ui-dialog-titlebar {position:relative;padding:6px 32px 6px 10px;background:#3c3c3c;color:#fff;font-weight:bold;font-size:14px;" & If(m_moveable, "cursor:move;", "") & "}")
        Else
            fio.WriteString(dlg & " .ui-dialog-titlebar {display:none;}")
        End If
        fio.WriteString(dlg & " .ui-dialog-title {display:block;white-space:nowrap;overflow:hidden;text-overflow:ellipsis;}")
        fio.WriteString(dlg & " .ui-dialog-titlebar-close {position:absolute;right:6px;top:50%;margin-top:-11px;width:22px;height:22px;padding:0;border:0;background:transparent;color:#fff;font-size:18px;line-height:18px;cursor:pointer;}")
        fio.WriteString(dlg & " .ui-resizable-handle {position:absolute;display:block;font-size:0.1px;}")
        fio.WriteString(dlg & " .ui-resizable-n {cursor:n-resize;height:7px;width:100%;top:-5px;left:0;}")
        fio.WriteString(dlg & " .ui-resizable-s {cursor:s-resize;height:7px;width:100%;bottom:-5px;left:0;}")
        fio.WriteString(dlg & " .ui-resizable-e {cursor:e-resize;width:7px;height:100%;right:-5px;top:0;}")
        fio.WriteString(dlg & " .ui-resizable-w {cursor:w-resize;width:7px;height:100%;left:-5px;top:0;}")
        fio.WriteString(dlg & " .ui-resizable-se {cursor:se-resize;width:12px;height:12px;right:1px;bottom:1px;}")
        fio.WriteString(".ui-widget-overlay {position:fixed;top:0;left:0;width:100%;height:100%;z-index:100;background:#000;opacity:0.5;}")
        Return True
    End Function

    ''' <summary>The hidden container: an iframe for a page or web address; an element is moved in by the script.</summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Int32) As Boolean
        fio.WriteString("<div id='" & userid & "' style='display:none'>")
        Dim frame As String = GetFrameSource()
        If frame <> "" Then
            fio.WriteString("  <iframe src='" & System.Net.WebUtility.HtmlEncode(frame) & "' style='display:block;border:0;width:100%;height:100%'></iframe>")
        End If
        fio.WriteString("</div>")
        Return True
    End Function

    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        fio.WriteString("LMObjects[objindex++] = LMDiv(" & strBaseParam & ");")
        Return True
    End Function

    ''' <summary>Includes jQuery and jQuery UI in the page's head, once per export, and copies them beside the page.</summary>
    Public Overrides Function ExportDHTMLOtherScriptPre(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Int32, ByVal fiojs As KernFileIO.KernFileIO) As Boolean
        If s_includedIn Is fio Then Return True
        s_includedIn = fio
        Dim htmlName As String = Nothing
        m_kernel.GetCurrentHTMLName(htmlName)
        Dim dest As String = Path.Combine(Path.GetDirectoryName(htmlName), SCRIPT_FOLDER)
        Dim src As String = Path.Combine(Path.GetDirectoryName(GetType(OBJPopup).Assembly.Location), SCRIPT_FOLDER)
        Directory.CreateDirectory(dest)
        For Each script As String In s_scripts
            File.Copy(Path.Combine(src, script), Path.Combine(dest, script), True)
            fio.WriteString("<script src='" & SCRIPT_FOLDER & "/" & script & "'></script>")
        Next
        Return True
    End Function

    ''' <summary>
    ''' The jQuery UI dialog, made when the page has loaded: it opens then when the object is
    ''' initially visible, and on the Show action of the page script.
    ''' </summary>
    Public Overrides Function ExportDHTMLOtherScriptNext(ByVal fio As KernFileIO.KernFileIO, ByVal zindex As Int32, ByVal fiojs As KernFileIO.KernFileIO) As Boolean
        Dim id As String = ObjectName
        Dim opts As New List(Of String)
        opts.Add("autoOpen: " & JsBool(m_objectwrp.IsInitialyVisible))
        opts.Add("modal: " & JsBool(m_modal))
        opts.Add("title: " & JsString(m_popuptitle))
        opts.Add("closeText: '\u00d7'")
        opts.Add("draggable: " & JsBool(m_moveable))
        opts.Add("resizable: " & JsBool(m_sizeable))
        opts.Add("closeOnEscape: " & JsBool(m_closeonescape))
        opts.Add("width: " & m_objectwrp.w)
        opts.Add("height: " & m_objectwrp.h)
        If m_sizeable Then
            opts.Add("minWidth: " & m_popopMinSize.Width)
            opts.Add("minHeight: " & m_popopMinSize.Height)
            If m_popopMaxSize.Width > 0 Then opts.Add("maxWidth: " & m_popopMaxSize.Width)
            If m_popopMaxSize.Height > 0 Then opts.Add("maxHeight: " & m_popopMaxSize.Height)
        End If
        opts.Add("show: " & JsEffect(m_EffectOpen, m_EffectOpenDuration))
        opts.Add("hide: " & JsEffect(m_EffectClose, m_EffectCloseDuration))
        If m_center Then
            opts.Add("position: { my: 'center', at: 'center', of: window }")
        Else
            opts.Add("position: { my: 'left top', at: 'left+" & m_objectwrp.x & " top+" & m_objectwrp.y & "', of: window }")
        End If
        opts.Add("classes: { 'ui-dialog': '" & id & "-dlg' }")
        If m_modal Then
            opts.Add("open: function () { $('.ui-widget-overlay').last().css('opacity', " & (m_modalopacity / 100.0).ToString("0.###", CultureInfo.InvariantCulture) & "); }")
        End If

        fio.WriteString("<script>")
        fio.WriteString("$(function () {")
        fio.WriteString("  var popup = $('#" & id & "');")
        If m_src.StartsWith("OBJ:") Then
            ' The element leaves its place on the page for the window.
            fio.WriteString("  popup.append($('#" & m_src.Substring(4) & "').css({ position: 'relative', left: 0, top: 0 }));")
        End If
        fio.WriteString("  popup.dialog({ " & String.Join(", ", opts) & " });")
        ' The page script's Show and Hide actions on the object open and close the window.
        fio.WriteString("  popup[0].Show = function () { popup.dialog('open'); };")
        fio.WriteString("  popup[0].Hide = function () { popup.dialog('close'); };")
        If m_closeclickoutside Then
            fio.WriteString("  $(document).on('mousedown', function (e) { if (popup.dialog('isOpen') && !$(e.target).closest('." & id & "-dlg').length) popup.dialog('close'); });")
        End If
        fio.WriteString("});")
        fio.WriteString("</script>")
        Return True
    End Function

    Private Shared Function JsBool(ByVal b As Boolean) As String
        Return If(b, "true", "false")
    End Function

    Private Shared Function JsEffect(ByVal effect As String, ByVal duration As Int32) As String
        If effect = "" Then Return "null"
        Return "{ effect: " & JsString(effect) & ", duration: " & duration & " }"
    End Function
End Class
