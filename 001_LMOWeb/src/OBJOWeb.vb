Imports KernelManageObject
Imports LMHypKernelWrp11
Imports LMWebCreatorCommon
Imports BelreRio

''' <summary>
''' The "web code" page object: a block of HTML/JS code that the page export writes into the
''' object's div. With m_requireCookies the code is held back until the visitor accepts cookies.
''' </summary>
Public Class OBJOWeb
    Inherits CLMManageObject
    Private m_kernel As CLMKernel
    Private m_ResMan As New Resources.ResourceManager("LMOWeb.strings", Me.GetType().Assembly)
    Public m_bitmapThumbnail As Bitmap

    Public m_code As String = ""
    Public m_requireCookies As Boolean = False

    ''' <summary>
    ''' Name of the cookie that records the visitor's consent; every web code object of the site
    ''' waits for the same one.
    ''' </summary>
    Public Const COOKIE_CONSENT As String = "LMCookiesAccepted"

    Public Overrides Sub Init(ByVal objet As Object)
        m_privateobjectwrp = objet
        m_objectwrp.GetKernel(m_kernel)
        m_bitmapThumbnail = m_ResMan.GetObject("ImageThumbnail")
        SupportsApparition = True

        ' On mobile the block floats and spans the full width.
        If (Context.CoreCtx.IsMobile) Then
            m_objectwrp.floating = 1
            m_objectwrp.IsFullWidth = -1
            m_objectwrp.margin_top = 3
            m_objectwrp.margin_bottom = 3
            m_objectwrp.margin_left = 0
            m_objectwrp.margin_right = 0
        End If
    End Sub

    Public Overrides ReadOnly Property ObjectName() As String
        Get
            If m_objectwrp Is Nothing Then
                Return ""
            End If
            Return m_objectwrp.objectname
        End Get
    End Property

    Public ReadOnly Property m_objectwrp() As CLMObject
        Get
            Return CType(Me.m_privateobjectwrp, CLMObject)
        End Get
    End Property

    Public Overrides Function SetPageMarkerTag() As String
        Return Constants.STR_OBJWEB
    End Function

    ''' <summary>
    ''' Two records: the code, then "1" or "0" for the cookies requirement.
    ''' </summary>
    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        fio.WriteString(m_code)
        fio.WriteString(If(m_requireCookies, "1", "0"))
        Return True
    End Function

    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Dim code As String = Nothing
        Dim cookies As String = Nothing
        If Not fio.LoadStringW(code) Then Return False
        ' A page written before the cookies option holds the code alone: the code is then shown
        ' without waiting for consent.
        fio.LoadStringW(cookies)
        m_code = code
        m_requireCookies = (cookies = "1")
        Return True
    End Function

    ''' <summary>
    ''' The editor shows the code itself, or the object's name while the box is empty.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graf As Graphics, ByVal xi As Int32, ByVal yi As Int32, ByVal wi As Int32, ByVal hi As Int32)
        graf.FillRectangle(New SolidBrush(Color.FromArgb(255, 240, 240, 240)), xi, yi, wi, hi)
        graf.DrawRectangle(Pens.Gray, xi, yi, wi - 1, hi - 1)
        Dim text As String = If(m_code = "", GetPresetName(), m_code)
        If m_requireCookies Then text = "[cookies] " & text
        Using font As New Font(FontFamily.GenericMonospace, 8)
            graf.DrawString(text, font, Brushes.Black, New RectangleF(xi + 2, yi + 2, wi - 4, hi - 4))
        End Using
    End Sub

    Public Overrides Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Int32, ByVal hi As Int32)
        graf.DrawImage(m_bitmapThumbnail, 0, 0, wi, hi)
    End Sub

    ''' <summary>
    ''' Without the cookies requirement the code stands in the div as it is. With it the code waits
    ''' in a template beside a notice whose button records the consent; the script written by
    ''' ExportToDHTML moves it into the div once the consent cookie is there.
    ''' </summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Int32) As Boolean
        fio.WriteString("<div id='" & userid & "'>" & strFrameStart)
        If m_requireCookies Then
            fio.WriteString("<template id='" & userid & "Code'>" & m_code & "</template>")
            fio.WriteString("<div id='" & userid & "Cookies'>" & m_ResMan.GetString("RES_COOKIES_NOTICE") &
                            " <button type='button' id='" & userid & "Accept'>" & m_ResMan.GetString("RES_COOKIES_ACCEPT") & "</button></div>")
        Else
            fio.WriteString(m_code)
        End If
        fio.WriteString(strFrameEnd & "</div>")
        Return True
    End Function

    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        fio.WriteString("LMObjects[objindex++] = LMDiv(" & strBaseParam & ");")
        If m_requireCookies Then
            ' Scripts put in through the template's copy would not run, so each one is created anew.
            ' Accepting in one object releases the code of every object waiting on the page.
            fio.WriteString("(function(){var id='" & userid & "';" &
                "function show(){var t=document.getElementById(id+'Code'),d=document.getElementById(id+'Cookies');if(!t)return;" &
                "var f=t.content.cloneNode(true);f.querySelectorAll('script').forEach(function(o){var s=document.createElement('script');" &
                "for(var i=0;i<o.attributes.length;i++)s.setAttribute(o.attributes[i].name,o.attributes[i].value);s.text=o.text;o.parentNode.replaceChild(s,o);});" &
                "d.parentNode.removeChild(d);t.parentNode.replaceChild(f,t);}" &
                "window.LMCookieWaiters=window.LMCookieWaiters||[];" &
                "if(document.cookie.split('; ').indexOf('" & COOKIE_CONSENT & "=1')>=0){show();return;}" &
                "window.LMCookieWaiters.push(show);" &
                "document.getElementById(id+'Accept').onclick=function(){document.cookie='" & COOKIE_CONSENT & "=1; path=/; max-age=31536000';" &
                "var w=window.LMCookieWaiters;window.LMCookieWaiters=[];w.forEach(function(f){f();});};})();")
        End If
        Return True
    End Function

    Public Overrides Function GetPresetName() As String
        Return m_ResMan.GetString("RES_ABRVNAME")
    End Function

    Public Overrides Sub CopyFrom(ByVal obj As CLMManageObject)
        Dim objsrc As OBJOWeb = CType(obj, OBJOWeb)
        m_code = objsrc.m_code
        m_requireCookies = objsrc.m_requireCookies
    End Sub

    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        Dim tp As TabObjWeb
        ' One TabObjWeb per dllname is cached in the shared dictionary, then reset for this object.
        If Not CLMManageObject.m_tabelems.ContainsKey(m_objectwrp.dllname) Then
            tp = New TabObjWeb(Me, m_objectwrp)
            tp.BackColor = Color.FromKnownColor(KnownColor.Control)
            tp.ForeColor = Color.FromKnownColor(KnownColor.WindowText)
            tp.Dock = DockStyle.Fill
            tp.Init()
            CLMManageObject.m_tabelems.Add(m_objectwrp.dllname, tp)
        Else
            tp = CType(CLMManageObject.m_tabelems(m_objectwrp.dllname), TabObjWeb)
            tp.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(tp)
    End Sub

    Public Overrides Sub SetTabOptions(ByVal tab As Object)
        tab.Init(m_objectwrp, m_ResMan.GetString("RES_ABRVNAME"))
        tab.Visible = True
    End Sub

    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True, True, True, True)
        tab.Visible = True
    End Sub

    ' The code carries its own behaviour: no actions or roll-over of the host on it.
    Public Overrides Sub SetTabActions(ByVal tab As Object)
        tab.Visible = False
    End Sub

    Public Overrides Sub SetTabRollOver(ByVal tab As Object)
        tab.Visible = False
    End Sub

    Public Overrides Sub GetDefaultWH(ByRef w As Int32, ByRef h As Int32)
        If Not (Context.CoreCtx.IsMobile) Then
            w = 300
            h = 150
        Else
            Dim kw As Int32, kh As Int32
            ' On mobile the default width is the page width from the kernel.
            m_kernel.GetWH(kw, kh)
            w = kw
            h = 150
        End If
    End Sub

    ''' <summary>
    ''' TextText replaces the code and RequireCookies sets the requirement ("True"/"False" or
    ''' "1"/"0"); a value of "NULL" leaves the field unchanged.
    ''' </summary>
    Protected Overrides Sub ApplyPropertyBagToObject(ByRef jsonDataContent As LitJson.JsonData)
        MyBase.ApplyPropertyBagToObject(jsonDataContent)
        Try
            If jsonDataContent.ContainsKey(Constants.ProprietiesNames.LMObjWeb.TEXT_TEXT) AndAlso jsonDataContent(Constants.ProprietiesNames.LMObjWeb.TEXT_TEXT).ToString() <> "NULL" Then
                m_code = jsonDataContent(Constants.ProprietiesNames.LMObjWeb.TEXT_TEXT).ToString()
            End If
            If jsonDataContent.ContainsKey(Constants.ProprietiesNames.LMObjWeb.REQUIRE_COOKIES) AndAlso jsonDataContent(Constants.ProprietiesNames.LMObjWeb.REQUIRE_COOKIES).ToString() <> "NULL" Then
                m_requireCookies = CBool(jsonDataContent(Constants.ProprietiesNames.LMObjWeb.REQUIRE_COOKIES).ToString())
            End If
        Catch
        End Try
    End Sub
End Class
