' Renders a page object as a bitmap by writing a standalone HTML page for it and, in snapshot
' mode, capturing that page to a PNG on a background task. Init must run first, since it binds the
' kernel and page builder and fixes the snapshot mode. Draw calls ReGenerate when no bitmap
' exists, and GenerateImage writes the page and starts the capture. SnapshotReady then loads the
' PNG and notifies the kernel. A lock shared by Destroy and SnapshotReady stops a late capture
' from touching a destroyed object, and a second class holds styling parameters for jQuery-styled
' controls.
Imports LMWebCreatorCommon.ProcessingHelper
Imports LMWebCreatorCommon.Context
Imports System.Threading.Tasks
Imports LanneTec.MiriLioRes

<CLSCompliant(False)>
Public Class CLMManageObjectSnap
    Inherits KernelManageObject.CLMManageObject
    Protected m_kernel As LMHypKernelWrp11.CLMKernel
    Protected m_CManagejQuery As CManagejQuery
    ''' <summary>
    ''' Cleared briefly while the kernel is told about changes, so any Draw or ReGenerate reached
    ''' from those calls does nothing; Destroy clears it for good.
    ''' </summary>
    Protected m_doDraw As Boolean = True

    Protected m_bitmap As Bitmap = Nothing
    Protected m_bitmapThumbnail As Bitmap = Nothing
    Protected m_draw_htmlfilename As String = ""
    ''' <summary>
    ''' Set only in snapshot mode while a capture is pending; ReGenerate reads it so a second
    ''' capture is not started on top of the first.
    ''' </summary>
    Protected m_bitmapBeingCreated As Boolean = False
    ''' <summary>
    ''' Fixed in Init and never changed afterwards.
    ''' </summary>
    Protected m_useCefSharpSnapshot As Boolean = False
    'multi threading
    Private m_canDestroyLock As New Object()
    Protected m_isDestroyed As Boolean = False

    Public ReadOnly Property m_objectwrp As LMHypKernelWrp11.CLMObject
        Get
            Return DirectCast(m_privateobjectwrp, LMHypKernelWrp11.CLMObject)
        End Get
    End Property
    Public Overrides Sub Init(ByVal objet As Object)
        m_privateobjectwrp = objet
        Dim ker = New Object()
        ' GetKernel fills ker by reference, and TryCast leaves m_kernel as Nothing if the result
        ' is not a CLMKernel.
        m_objectwrp.GetKernel(ker)
        m_kernel = TryCast(ker, LMHypKernelWrp11.CLMKernel)
        m_CManagejQuery = New CManagejQuery(m_kernel)
        Dim pv = LMWebCreatorCommon.Context.CoreCtx.ProductVersion
        Dim isbeta As Boolean = False
        If Not String.IsNullOrEmpty(pv) Then
            ' The check ignores case, so a version such as "2.1 Beta" counts as beta for the
            ' browser initialization.
            isbeta = pv.ToLower().Contains("beta")
        End If

        ' AndAlso skips browser initialization entirely when running headless.
        m_useCefSharpSnapshot = LMWebCreatorCommon.Context.CoreCtx.IsHeadLess = False AndAlso LanneTec.MiriLioRes.Application.CefManager.EnsureInitialized(System.Environment.GetCommandLineArgs(), LMWebCreatorCommon.Context.CoreCtx.ExecutablePath, isbeta) 'must be called before we create a browser.
    End Sub
    Public Overrides ReadOnly Property ObjectName() As String
        Get
            If m_objectwrp Is Nothing Then Return ""
            Return m_objectwrp.objectname
        End Get
    End Property
    Public Sub ZapBitmap()
        If Not m_bitmap Is Nothing Then
            m_bitmap.Dispose()
            m_bitmap = Nothing
        End If

    End Sub
    Public Overrides Sub Destroy()
        ' Under the lock, a SnapshotReady already in progress finishes before the kernel is
        ' released, and one that starts later sees m_isDestroyed and returns.
        SyncLock m_canDestroyLock
            MyBase.Destroy()
            m_isDestroyed = True
            m_doDraw = False
            m_kernel = Nothing
        End SyncLock
    End Sub

    Protected Overridable Sub SnapshotReady(ByVal imgDest As String)
        ' Only the PNG for the current page file name is accepted, so a capture started before the
        ' object or page name changed is ignored.
        If imgDest = m_draw_htmlfilename & ".png" Then
            SyncLock m_canDestroyLock
                If (Not m_doDraw) Or m_isDestroyed Then Return
                'now get the image
                Using fs = System.IO.File.OpenRead(m_draw_htmlfilename & ".png"), img = Drawing.Image.FromStream(fs)
                    ' A copy, as an image read from a stream needs the stream for as long as it lives.
                    m_bitmap = New Bitmap(img)
                    fs.Close()
                End Using
                ' In auto-height mode, the captured image's height decides the object's height.
                If AutoHeightCSS() Then CalculateSize()
                m_bitmapBeingCreated = False
                Dim save_doDraw = m_doDraw : m_doDraw = False
                m_kernel.ReflectPropertyChange(ObjectName)
                m_kernel.ReflectSizeChange(ObjectName)
                m_doDraw = save_doDraw
            End SyncLock
        End If
    End Sub


    Protected Overridable Function AutoHeightCSS() As Boolean
        Return False

    End Function
    Protected Overridable Function BuildCSSString(Optional ByVal strCSSObj As String = "") As String
        Return ""
    End Function
    Protected Overridable Function BuildHTMLString(Optional ByVal rgbString As String = "") As String
        Return ""
    End Function

    ''' <summary>
    ''' Assembles the page from the top builder, a style block with a transparent body, the subclass
    ''' CSS, and a size rule. For example, object "btn1" with w 120 and h 40 gets "#btn1{width:
    ''' 120px; height: 40px;}". The subclass body and the bottom builder follow.
    ''' </summary>
    Protected Overridable Sub GenerateImage()
        ZapBitmap()

        'BUILD DRAW_HTMLFILENAME FILE
        Dim BodyStyle = " "
        If m_useCefSharpSnapshot Then
            m_bitmapBeingCreated = True 'Means we'll get an event when it's ready.
        Else
            ' Outside snapshot mode, the body style carries this background image instead of a
            ' blank.
            BodyStyle = "background: url(""lmbodybg.png"") no-repeat;"
        End If

        Dim strHTML As String = ""

        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            strHTML += m_CManagejQuery.BuildTopHTMLPageString()
        Else
            strHTML += m_CManagejQuery.BuildTopHTMLPageStringWC()
        End If

        strHTML += "<style type=""text/css"">" & " " & vbCrLf

        strHTML += "body { background-color: transparent !important; background-image: none !important; }"


        Dim CSSString = Me.BuildCSSString()
        strHTML += CSSString & vbCrLf

        strHTML += "#" & ObjectName & "{width: " & m_objectwrp.w.ToString() & "px; "
        If Not AutoHeightCSS() Then
            strHTML += "height: " & m_objectwrp.h.ToString() & "px;"
        End If
        strHTML += "}" & vbCrLf

        strHTML += "</style>"

        strHTML += Me.BuildHTMLString(BodyStyle) & vbCrLf

        ' ScnPath must end with a separator for "temp\" to name a subfolder.
        Dim draw_dirname As String = m_kernel.ScnPath + "temp\"
        If System.IO.Directory.Exists(draw_dirname) = False Then System.IO.Directory.CreateDirectory(draw_dirname)
        Dim strCurrentHTMLName = "" : m_kernel.GetCurrentHTMLName(strCurrentHTMLName)
        Dim oFile As System.IO.FileInfo = New System.IO.FileInfo(strCurrentHTMLName)

        ' For a current page "index.html" and object "btn1", this gives
        ' "<ScnPath>temp\index_btn1_draw.html".
        m_draw_htmlfilename = draw_dirname & System.IO.Path.GetFileNameWithoutExtension(oFile.Name) & "_" & ObjectName & "_draw.html"
        If LMWebCreatorCommon.Context.CoreCtx.IsMobile Then
            strHTML += m_CManagejQuery.BuildBottomHTMLPageString()
        Else
            strHTML += m_CManagejQuery.BuildBottomHTMLPageStringWC()
        End If
        System.IO.File.WriteAllText(m_draw_htmlfilename, strHTML)
        ' Backslashes become slashes and the path is URL-encoded, so names with spaces still form
        ' a valid file URL.
        Dim urlit As String = "file:///" + System.Web.HttpUtility.UrlPathEncode(m_draw_htmlfilename.Replace("\", "/"))

        If m_useCefSharpSnapshot Then
            Dim snapDest As String = m_draw_htmlfilename & ".png"
            Dim height As Integer = m_objectwrp.h
            ' In auto-height mode, a height of 1 is passed along with the auto-height flag,
            ' leaving the final height to the capture.
            If AutoHeightCSS() Then height = 1
            ' The task is not awaited, so SnapshotReady runs on a pool thread. A false result or
            ' an exception clears m_bitmapBeingCreated so ReGenerate can try again.
            Task.Run(Async Function()
                         Try
                             If Await CefSharpSnapshotHelper.CaptureSnapshotAsync(urlit, snapDest, m_objectwrp.w, height, AutoHeightCSS()) Then
                                 SnapshotReady(snapDest)
                             Else
                                 m_bitmapBeingCreated = False
                             End If
                         Catch ex As Exception
                             ' A capture or snapshot read that throws is a failure too.
                             m_bitmapBeingCreated = False
                         End Try
                     End Function)
        End If
    End Sub
    ''' <summary>
    ''' A captured bitmap is drawn into the rectangle GetBestFitRect computes from the object's size
    ''' and the target size; otherwise the stored thumbnail is stretched over the whole area.
    ''' </summary>
    Public Overrides Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Integer, ByVal hi As Integer)
        If Not (m_bitmap Is Nothing) Then
            Dim xx, yy, ww, hh As Integer
            VBHelpers.GetBestFitRect(m_objectwrp.w, m_objectwrp.h, wi, hi, xx, yy, ww, hh)
            graf.DrawImage(m_bitmap, xx, yy, ww, hh)
            Return
        End If
        If Not m_bitmapThumbnail Is Nothing Then
            graf.DrawImage(m_bitmapThumbnail, 0, 0, wi, hi)
        End If
    End Sub
    Public Overrides Sub Draw(ByVal graf As Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        If m_doDraw Then
            ' With no bitmap, this call only starts generation and draws nothing; the picture
            ' appears on a later Draw once SnapshotReady has stored it.
            If m_bitmap Is Nothing Then
                ReGenerate()
            Else
                graf.DrawImage(m_bitmap, xi, yi, wi, hi)
            End If
        End If
    End Sub
    Public Overrides Sub ReGenerate()
        If m_doDraw = False Then Return
        ' Outside snapshot mode this regenerates on every call, while in snapshot mode it does so
        ' only when no capture is pending.
        If (m_useCefSharpSnapshot = False) OrElse (m_bitmapBeingCreated = False) Then
            GenerateImage()
        End If
    End Sub
    Public Overrides Function IsUsingWebBrowser() As Boolean
        'This will cause us to only respond when the web page is finished loading
        Return (m_useCefSharpSnapshot = False)
    End Function
    Public Overrides Function GetLinkToWebPage() As String
        Return m_draw_htmlfilename
    End Function

    ''' <summary>
    ''' Copies the captured height into the object, e.g. a 57-pixel capture for an object with h 40
    ''' sets h to 57. It then asks the kernel to reflect the size and place floating boxes, with
    ''' drawing suppressed meanwhile.
    ''' </summary>
    Private Sub CalculateSize()
        If Not m_bitmap Is Nothing Then
            If Not m_bitmap.Height = m_objectwrp.h Then
                m_objectwrp.h = m_bitmap.Height
                Dim save_dodraw = Me.m_doDraw : m_doDraw = False
                m_kernel.ReflectSizeChange(ObjectName)
                m_kernel.PlaceFloatingBoxs()
                m_doDraw = save_dodraw
            End If
        End If
    End Sub

End Class

''' <summary>
''' A plain bag of styling values for a jQuery-style control; defaults give a 12-pixel corner
''' radius, a shadow offset of 0 by 2 with blur 5, and a grey shadow at alpha 128.
''' </summary>
Public Class CjQueryDrawParameter
    Public m_type As String = ""
    Public m_label As String
    Public m_data_theme As String = "None"
    Public m_data_icon As String = "None"
    Public m_data_iconpos As String = "left"
    Public m_data_mini As Boolean = False
    Public m_data_iconshadow As Boolean = True
    Public m_data_shadow As Boolean = True
    Public m_data_roundedcorners As Boolean = True
    Public m_border_radius As Integer = 12
    Public m_shadow_hozizontal As Integer = 0 'could be negative
    Public m_shadow_vertical As Integer = 2 'could be negative
    Public m_shadow_blur As Integer = 5 '>=0
    Public m_shadowcolor As Color = Color.FromArgb(128, 150, 150, 150)
    Public m_margin_top As Integer
    Public m_margin_bottom As Integer
    Public m_margin_left As Integer
    Public m_margin_right As Integer
    Public m_Icon As Drawing.Bitmap

End Class
