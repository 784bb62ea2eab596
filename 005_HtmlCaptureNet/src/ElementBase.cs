/*
 * Hosts a COM web browser control off-screen and turns its rendered page into a bitmap, while also
 * acting as a drawable shape whose outline is a GraphicsPath. ApplySettings must run first: it
 * creates the control, attaches this object as its client site and event sink, and applies proxy
 * and cookie settings. Until then NavigateTo, LoadHtml, Reset and CaptureImage throw
 * InvalidOperationException. NavigateTo and LoadHtml set a busy flag that stays set until the
 * browser reports its top-level DocumentComplete or Reset is called, and CaptureImage draws the
 * current document at the viewport size scaled by the zoom factor. Most COM site and UI-handler
 * methods answer the control's callbacks with S_OK and null outputs, and Dispose undoes the setup.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Security.Permissions;
using System.Windows.Forms;
using System.Xml;

internal class ElementBase : Element2, System.IDisposable, IBrowser, Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2, Syteren.HtmlCaptureNet.IE.IDocHostShowUI, Syteren.HtmlCaptureNet.IE.IDocHostUIHandler, Syteren.HtmlCaptureNet.IE.IOleClientSite, Syteren.HtmlCaptureNet.IE.IOleCommandTarget, Syteren.HtmlCaptureNet.IE.IOleInPlaceSite, Syteren.HtmlCaptureNet.IE.IServiceProvider, Syteren.HtmlCaptureNet.IE.IWindowForBindingUI
{
    /// <summary>
    /// HRESULT values handed back from the COM callback methods below; S_FALSE is used only by
    /// IWindowForBindingUI.GetWindow.
    /// </summary>
    private const int S_OK = 0;
    private const int S_FALSE = 1;
    /// <summary>
    /// Returned by QueryService when no requested interface id matches.
    /// </summary>
    private const int E_NOINTERFACE = unchecked((int)0x80004002);
    /// <summary>
    /// QueryStatus returns this code for every command, and Exec returns the next one for every
    /// command.
    /// </summary>
    private const int OLECMDERR_E_NOTSUPPORTED = unchecked((int)0x80040100);
    private const int OLECMDERR_E_UNKNOWNGROUP = unchecked((int)0x80040104);

    /// <summary>
    /// The hosted control, set by ApplySettings and released and cleared by Dispose; the browser
    /// methods dereference it, so it is only valid while initialized is true.
    /// </summary>
    private Syteren.HtmlCaptureNet.IE.IWebBrowser2 webBrowser;
    /// <summary>
    /// Stored by ApplySettings and read later by NavigateTo for body and headers and by
    /// CaptureImage for viewport size and zoom.
    /// </summary>
    private CaptureSettings settings;

    /// <summary>
    /// True from a successful NavigateTo or LoadHtml until OnComplete (top-level DocumentComplete)
    /// or Reset clears it; while true, NavigateTo and LoadHtml refuse to start another load.
    /// </summary>
    private bool busy;
    /// <summary>
    /// Set only at the end of ApplySettings and cleared by Dispose; it gates the browser methods
    /// and turns a second ApplySettings into a no-op.
    /// </summary>
    private bool initialized;

    // used only with DWebBrowserEvents2 and IConnectionPoint
    private int cookie;

    /// <summary>
    /// Created only when the OS check reports a system earlier than Vista; Dispose uninstalls it
    /// and resets it to null.
    /// </summary>
    private KeyboardHook keyboardHook;

    /// <summary>
    /// Outline geometry in local coordinates; Paint, GetBounds and GetClip each apply
    /// GetWorldMatrix to it rather than changing it.
    /// </summary>
    protected GraphicsPath path = new GraphicsPath();

    public ElementBase()
    {
    }

    // Return a graphics path of the target element.
    public GraphicsPath GetPath()
    {
        return path;
    }

    public override void Paint(PaintEventArgs e)
    {
        // Setting the transform on the Graphics makes both FillPath and DrawPath render the path
        // in world coordinates without modifying the path itself.
        Graphics g = e.Graphics;

        g.Transform = GetWorldMatrix();

        SolidBrush brush = new SolidBrush(style.Fill.Color);

        e.Graphics.FillPath(brush, path);

        Pen pen = new Pen(style.Stroke.Color,
            (float)style.StrokeWidth);
        e.Graphics.DrawPath(pen, path);
    }

    /// <summary>
    /// Renders the browser's own window into a new 32-bit ARGB bitmap via PrintWindow; the window
    /// handle comes from the control's IOleWindow interface, so the control must already exist.
    /// </summary>
    private Bitmap CaptureWindowImage(Size size)
    {
        Syteren.HtmlCaptureNet.IE.IOleWindow oleWindow = webBrowser as Syteren.HtmlCaptureNet.IE.IOleWindow;
        IntPtr hwnd;
        oleWindow.GetWindow(out hwnd);

        Bitmap bitmap = new Bitmap(size.Width, size.Height, PixelFormat.Format32bppArgb);

        Graphics graphics = Graphics.FromImage(bitmap);

        // A white background means any area the window does not paint comes out white rather than
        // transparent.
        graphics.Clear(Color.White);

        IntPtr hdc = graphics.GetHdc();

        NativeMethods.PrintWindow(hwnd, hdc, 0);
        // The HDC is released before the Graphics is disposed, because GDI+ calls on a Graphics
        // fail while its device context is held.
        graphics.ReleaseHdc(hdc);

        graphics.Dispose();

        return bitmap;
    }

    /// <summary>
    /// Hook for subclasses, called after children are read from XML and before each change
    /// notification is raised; empty here.
    /// </summary>
    protected virtual void OnLoaded()
    {
    }

    protected override void ReadChildren(XmlNode e)
    {
        // Base reading comes first so OnLoaded sees the fully read children.
        base.ReadChildren(e);

        OnLoaded();
    }

    protected override void ResetTreeCore()
    {
        // The null check lets this run more than once; the disposed path is not recreated here.
        if (path != null)
        {
            path.Dispose();
            path = null;
        }

        base.ResetTreeCore();
    }

    protected override void RaiseChanged()
    {
        // OnLoaded runs before the base raises the change, so overrides can update their state
        // before listeners react.
        OnLoaded();

        base.RaiseChanged();
    }

    public override RectangleF GetBounds()
    {
        // GetBounds with a matrix returns the bounds of the transformed path without altering
        // path.
        GraphicsPath graphicsPath = path;
        return graphicsPath.GetBounds(GetWorldMatrix());
    }

    public override Region GetClip()
    {
        // A clone is transformed because GraphicsPath.Transform changes the path in place;
        // transforming path directly would stack the world matrix on every later call.
        GraphicsPath clone = (GraphicsPath)path.Clone();
        clone.Transform(GetWorldMatrix());

        return new Region(clone);
    }

    /// <summary>
    /// One-time setup; once it has succeeded, later calls return at once and any new settings
    /// passed are ignored.
    /// </summary>
    public void ApplySettings(CaptureSettings value)
    {
        if (initialized)
        {
            return;
        }

        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993293), new object[0]);

        settings = value;

        // Create WebBrowser instance.
        System.Type browserType = System.Type.GetTypeFromCLSID(GuidRegistry.ClassGuid01, true);

        object instance = Activator.CreateInstance(browserType);

        Syteren.HtmlCaptureNet.IE.IOleObject oleObject = instance as Syteren.HtmlCaptureNet.IE.IOleObject;

        // Establish a connection between the container and the control.
        oleObject.SetClientSite(this);

        oleObject.SetHostNames(StringTable.ResolveString(-1508993386), string.Empty);

        NativeMethods.NativeMsg msg = default(NativeMethods.NativeMsg);

        NativeMethods.NativeRect rect = new NativeMethods.NativeRect(0, 0, 0, 0);

        // The client site is set before DoVerb so the control can call back into this object's
        // IOleClientSite and IOleInPlaceSite members during activation; the empty message and zero
        // rectangle supply no input and no size.
        oleObject.DoVerb(
            -5, ref msg,
            this, 0, IntPtr.Zero, ref rect);

        // The same instance is used through IWebBrowser2 for navigation and through
        // IConnectionPointContainer for events.
        webBrowser = instance as Syteren.HtmlCaptureNet.IE.IWebBrowser2;

        IConnectionPointContainer container = (IConnectionPointContainer)instance;

        Guid eventsGuid = typeof(Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2).GUID;

        IConnectionPoint connectionPoint = null;

        container.FindConnectionPoint(
            ref eventsGuid, out connectionPoint);

        // Registers this object as the DWebBrowserEvents2 sink; the cookie is kept so Dispose can
        // unregister the same connection.
        connectionPoint.Advise(this, out cookie);

        // The control is given a 1×1 size, and Silent suppresses its dialog boxes.
        webBrowser.Width = 1;
        webBrowser.Height = 1;
        webBrowser.Silent = true;

        if (!OsVersionCheck.IsVistaOrLater())
        {
            keyboardHook = new KeyboardHook();
            keyboardHook.Install();
        }

        // Specify proxy server information
        if (!value.GetProxy().IsEmpty)
        {
            // A proxy is applied when one is set, otherwise a direct connection is selected, so
            // every completed setup sets one or the other.
            InternetSession3.ApplyProxy(
                value.GetProxy().HostName,
                value.GetProxy().Port);
        }
        else
        {
            InternetSession3.ApplyDirectConnection();
        }

        // Specify cookie value
        foreach (string name
            in value.GetCookies().GetAllKeys())
        {
            // Each cookie key is pushed with its value; an empty collection pushes nothing.
            InternetSession3.SyncCookies(
                name,
                value.GetCookies()[name]);
        }

        // Set last, so if any step above throws, the object stays uninitialized and the browser
        // methods keep throwing.
        initialized = true;
    }

    /// <summary>
    /// Starts an asynchronous navigation with the stored body as POST data and the composed
    /// headers; completion arrives only through DocumentComplete, which clears busy.
    /// </summary>
    public void NavigateTo(string value)
    {
        if (!initialized)
        {
            throw new InvalidOperationException(
                StringTable.ResolveString(-1508993396));
        }

        // Initialized is checked before busy, so an uninitialized object always reports that error
        // first.
        if (busy)
        {
            throw new InvalidOperationException(
                StringTable.ResolveString(-1508993367));
        }

        // A request header is added only when a body is present; the extra headers are always
        // appended after it.
        string headers = string.Empty;

        if (settings.GetBody() != null
            && settings.GetBody().Length != 0)
        {
            headers += StringTable.ResolveString(-1508993471);
        }

        headers += settings.GetHeaders();

        // Navigate takes its optional arguments as ref object, so each value is boxed into a
        // local; the flags value and empty target frame are passed as they stand.
        object flags = 2;
        object targetFrameName = string.Empty;
        object postData = settings.GetBody();
        object headerData = headers;

        webBrowser.Navigate(value, ref flags, ref targetFrameName, ref postData, ref headerData);

        // busy is set only after Navigate returns, so a call that throws leaves the object free
        // for another attempt.
        busy = true;
    }

    /// <summary>
    /// Replaces the current document with the given HTML instead of navigating; webBrowser.Document
    /// must already be an HTML document.
    /// </summary>
    public void LoadHtml(string value)
    {
        if (!initialized)
        {
            throw new InvalidOperationException(
                StringTable.ResolveString(-1508993396));
        }

        if (busy)
        {
            throw new InvalidOperationException(
                StringTable.ResolveString(-1508993367));
        }
        // After this log line, Reset stops any pending load and clears busy before the document is
        // rewritten.
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993511), new object[0]);

        ((IBrowser)this).Reset();

        // write html content

        Syteren.HtmlCaptureNet.IE.IHTMLDocument2 document =
            webBrowser.Document as Syteren.HtmlCaptureNet.IE.IHTMLDocument2;

        if (document == null)
        {
            throw new Syteren.HtmlCaptureNet.HtmlCaptureException
                    (StringTable.ResolveString(-1508993500));
        }
        else
        {
            Syteren.HtmlCaptureNet.IE.IHTMLDocument2 target = document;

            // write takes an object array, so the HTML string becomes its single element; close
            // ends the write stream so the document can finish loading.
            object[] content = { value };
            target.write(content);
            target.close();
        }

        // busy stays set until the written document raises DocumentComplete.
        busy = true;
    }

    /// <summary>
    /// Unlike the other browser methods, this logs before checking initialized; busy is cleared
    /// before Stop, so a pending load's completion is no longer waited for.
    /// </summary>
    public void Reset()
    {
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993083), new object[0]);

        if (!initialized)
        {
            throw new InvalidOperationException(
                StringTable.ResolveString(-1508993396));
        }

        busy = false;
        webBrowser.Stop();
    }

    public bool IsBusy()
    {
        return busy;
    }

    /// <summary>
    /// Draws the current document into a bitmap sized from the viewport and zoom; it does not check
    /// busy.
    /// </summary>
    public Bitmap CaptureImage()
    {
        if (!initialized)
        {
            throw new InvalidOperationException(
                StringTable.ResolveString(-1508993396));
        }

        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993028), new object[0]);

        // Get the body element.

        Syteren.HtmlCaptureNet.IE.IHTMLDocument2 document =
            webBrowser.Document as Syteren.HtmlCaptureNet.IE.IHTMLDocument2;

        if (document == null)
        {
            throw new Syteren.HtmlCaptureNet.HtmlCaptureException
                    (StringTable.ResolveString(-1508993500));
        }

        Syteren.HtmlCaptureNet.IE.IHTMLWindow2 window = document.parentWindow;

        if (window == null)
        {
            throw new Syteren.HtmlCaptureNet.HtmlCaptureException
                    (StringTable.ResolveString(-1508993128));
        }

        Syteren.HtmlCaptureNet.IE.IHTMLElement2 body = document.body as Syteren.HtmlCaptureNet.IE.IHTMLElement2;
        if (body == null)
        {
            // Without a body a blank bitmap of the zoomed viewport is returned; for example
            // 800×600 at zoom 1.25 gives 1000×750.
            int width = (int)Math.Round(settings.GetViewportSize().Width * settings.GetZoomFactor());
            int height = (int)Math.Round(settings.GetViewportSize().Height * settings.GetZoomFactor());
            return new Bitmap(width, height);
        }
        else
        {
            // scroll is set only when the body also exposes IHTMLBodyElement.
            if (body is Syteren.HtmlCaptureNet.IE.IHTMLBodyElement)
                (body as Syteren.HtmlCaptureNet.IE.IHTMLBodyElement).scroll = StringTable.ResolveString(-1508993089);

            // Negative viewport sizes clamp to 0 before scaling. Math.Round rounds halves to even,
            // so 801 × 0.5 = 400.5 becomes 400; a result of 0 makes the Bitmap constructor throw
            // ArgumentException.
            int width = (int)Math.Round(Math.Max(0, settings.GetViewportSize().Width) * settings.GetZoomFactor());
            int height = (int)Math.Round(Math.Max(0, settings.GetViewportSize().Height) * settings.GetZoomFactor());

            // The document's IViewObject draws it straight into the bitmap's device context
            // through DrawViewObject.
            Syteren.HtmlCaptureNet.IE.IViewObject viewObject = document as Syteren.HtmlCaptureNet.IE.IViewObject;
            Bitmap bitmap = DrawViewObject(viewObject, new Size(width, height));

            // When Licensing.IsValid returns false, the overlay is drawn onto the bitmap before it
            // is returned.
            if (!Licensing.IsValid())
                ImageOverlay.ApplyOverlay(bitmap);

            return bitmap;
        }
    }

    string IBrowser.RunReadyScript(
        string script)
    {
        return string.Empty;
    }

    IntPtr IBrowser.GetDocumentHandle()
    {
        return IntPtr.Zero;
    }

    void IBrowser.AddCompleteHandler(
        Syteren.HtmlCaptureNet.CompleteEventHandler handler)
    {
    }

    void IBrowser.RemoveCompleteHandler(
        Syteren.HtmlCaptureNet.CompleteEventHandler handler)
    {
    }

    void IBrowser.AddNavigateErrorHandler(NavigateErrorCallback handler)
    {
    }

    void IBrowser.RemoveNavigateErrorHandler(NavigateErrorCallback handler)
    {
    }

    void IBrowser.AddFrameEventHandler(FrameEventCallback handler)
    {
    }

    void IBrowser.RemoveFrameEventHandler(FrameEventCallback handler)
    {
    }

    void IBrowser.AddRedirectHandler(RedirectCallback handler)
    {
    }

    void IBrowser.RemoveRedirectHandler
        (RedirectCallback handler)
    {
    }

    void IBrowser.AddDownloadHandler(DownloadCallback handler)
    {
    }

    void IBrowser.RemoveDownloadHandler
        (DownloadCallback handler)
    {
    }

    /// <summary>
    /// Does nothing unless initialized; the connection point is looked up again because only the
    /// cookie was kept from Advise.
    /// </summary>
    void System.IDisposable.Dispose()
    {
        if (!initialized)
        {
            return;
        }

        IConnectionPointContainer container =
            webBrowser as IConnectionPointContainer;
        Guid eventsGuid = typeof(Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2).GUID;
        IConnectionPoint connectionPoint = null;

        container.FindConnectionPoint(
            ref eventsGuid, out connectionPoint);

        // Unadvise runs while webBrowser is still a live COM reference, before ReleaseComObject
        // below.
        connectionPoint.Unadvise(cookie);

        Syteren.HtmlCaptureNet.IE.IOleObject oleObject = webBrowser as Syteren.HtmlCaptureNet.IE.IOleObject;
        if (oleObject != null)
        {
            // Clearing the client site drops the control's reference back to this object.
            oleObject.SetClientSite(null);
        }
        // Releases the runtime wrapper's reference; webBrowser is nulled further down so no later
        // call reuses the released wrapper.
        Marshal.ReleaseComObject(webBrowser);

        if (keyboardHook != null)
        {
            keyboardHook.Uninstall();
            keyboardHook = null;
        }

        webBrowser = null;
        // With initialized false again, a later ApplySettings builds a new control.
        initialized = false;
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.StatusTextChange(string text)
    {
        OnStatusTextChange(new TextEventArgs(text));
    }

    /// <summary>
    /// OnProgressChange receives pr1 modulo 100, so 250 becomes 50.
    /// </summary>
    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.ProgressChange(int pr1, int pr2)
    {
        OnProgressChange(new IndexEventArgs(pr1 % 100));
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.CommandStateChange(long Command, bool Enable)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.DownloadBegin()
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.DownloadComplete()
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.TitleChange(string Text)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.PropertyChange(string szProperty)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.BeforeNavigate2(object pDisp,
        ref object URL, ref object Flags, ref object TargetFrameName, ref object PostData,
        ref object Headers, ref bool Cancel)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.NewWindow2(ref object ppDisp, ref bool Cancel)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.NavigateComplete2(object pDisp, ref object URL)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.DocumentComplete(object pDisp, ref object URL)
    {
        // Only the main top level document completes the capture,
        // not a sub frame.

        Syteren.HtmlCaptureNet.IE.IWebBrowser2 browser = webBrowser;

        // A frame's DocumentComplete carries a different pDisp, so it leaves busy set.
        if
            (browser.Equals(pDisp))
        {
            OnComplete(new Syteren.HtmlCaptureNet.CompleteEventArgs(Syteren.HtmlCaptureNet.Status.Ok));
        }
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.OnQuit()
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.OnVisible(bool Visible)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.OnToolBar(bool ToolBar)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.OnMenuBar(bool MenuBar)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.OnStatusBar(bool StatusBar)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.OnFullScreen(bool FullScreen)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.OnTheaterMode(bool TheaterMode)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.WindowSetResizable(bool Resizable)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.WindowSetLeft(int Left)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.WindowSetTop(int Top)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.WindowSetWidth(int Width)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.WindowSetHeight(int Height)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.WindowClosing(bool IsChildWindow, ref bool Cancel)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.ClientToHostWindow(ref long CX, ref long CY)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.SetSecureLockIcon(int SecureLockIcon)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.FileDownload(ref bool Cancel)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.NavigateError(object pDisp,
        ref object URL, ref object Frame, ref object StatusCode, ref bool Cancel)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.PrintTemplateInstantiation(object pDisp)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.PrintTemplateTeardown(object pDisp)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.UpdatePageStatus(object pDisp,
        ref object nPage, ref object fDone)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.PrivacyImpactedStateChange(bool bImpacted)
    {
    }

    void Syteren.HtmlCaptureNet.IE.DWebBrowserEvents2.NewWindow3(ref object ppDisp,
        ref bool Cancel, uint dwFlags, string bstrUrlContext, string bstrUrl)
    {
    }

    /// <summary>
    /// The client site methods all report success, handing back no moniker and no container.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IOleClientSite.SaveObject()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleClientSite.GetMoniker(
        uint dwAssign, uint dwWhichMoniker, out IMoniker ppmk)
    {
        ppmk = null;

        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleClientSite.GetContainer(
        out Syteren.HtmlCaptureNet.IE.IOleContainer ppContainer)
    {
        ppContainer = null;

        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleClientSite.ShowObject()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleClientSite.OnShowWindow(bool fShow)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleClientSite.RequestNewObjectLayout()
    {
        return S_OK;
    }

    /// <summary>
    /// Returns S_OK without assigning phwnd, leaving the handle the caller passed in.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.GetWindow(ref IntPtr phwnd)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.ContextSensitiveHelp(bool fEnterMode)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.CanInPlaceActivate()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.OnInPlaceActivate()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.OnUIActivate()
    {
        return S_OK;
    }

    /// <summary>
    /// No frame or document window is supplied, and the position and clip rectangles are left as
    /// received.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.GetWindowContext(
        out Syteren.HtmlCaptureNet.IE.IOleInPlaceFrame ppFrame,
        out Syteren.HtmlCaptureNet.IE.IOleInPlaceUIWindow ppDoc,
        ref NativeMethods.NativeRect lprcPosRect,
        ref NativeMethods.NativeRect lprcClipRect,
        IntPtr lpFrameInfo)
    {
        ppFrame = null;
        ppDoc = null;
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.Scroll(ref NativeMethods.NativeScrollInfo
        scrollExtent)
    {
        return S_OK;

    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.OnUIDeactivate(bool fUndoable)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.OnInPlaceDeactivate()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.DiscardUndoState()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.DeactivateAndUndo()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleInPlaceSite.OnPosRectChange(
        ref NativeMethods.NativeRect lprcPosRect)
    {
        return S_OK;
    }

    /// <summary>
    /// Returning S_OK from ShowMessage and ShowHelp tells the control the host handled them, so it
    /// shows no message box or help itself.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IDocHostShowUI.ShowMessage(
        IntPtr hwnd, string text, string title, int style, string helpfile,
        int helpid, ref int result)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostShowUI.ShowHelp(
        IntPtr hwnd, string helpFile, int helpcommand, int dwData,
        NativeMethods.NativeContextPoint ptMouse, object pDispatchObjectHit)
    {
        return S_OK;
    }

    /// <summary>
    /// S_OK tells the control the host handled the context menu, so the default menu is not shown.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.ShowContextMenu(
        int dwID, ref NativeMethods.NativeContextPoint pt, object pcmdtReserved,
        object pdispReserved)
    {
        return S_OK;
    }

    /// <summary>
    /// cbSize is taken from the marshaled size of the struct, and dwFlags is set to a fixed value.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.GetHostInfo(
        ref NativeMethods.HostUiInfo pInfo)
    {
        pInfo.cbSize = Marshal.SizeOf(pInfo);
        pInfo.dwFlags = 262156;

        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.ShowUI(int dwID,
        Syteren.HtmlCaptureNet.IE.IOleInPlaceActiveObject activeObject,
        Syteren.HtmlCaptureNet.IE.IOleCommandTarget commandTarget,
        Syteren.HtmlCaptureNet.IE.IOleInPlaceFrame frame,
        Syteren.HtmlCaptureNet.IE.IOleInPlaceUIWindow doc)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.HideUI()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.UpdateUI()
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.EnableModeless(bool fEnable)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.OnDocWindowActivate(bool fActivate)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.OnFrameWindowActivate(bool fActivate)
    {
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.ResizeBorder(
        ref NativeMethods.NativeRect prcBorder, Syteren.HtmlCaptureNet.IE.IOleInPlaceUIWindow activeObject,
        bool fRameWindow)
    {
        return S_OK;
    }

    /// <summary>
    /// S_OK here reports every accelerator key as handled by the host.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.TranslateAccelerator(
        ref NativeMethods.NativeMsg lpMsg, ref Guid pguidCmdGroup, uint nCmdID)
    {
        return S_OK;
    }

    /// <summary>
    /// This and the handlers below (GetDropTarget, GetExternal, TranslateUrl, FilterDataObject)
    /// return S_OK with null outputs.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.GetOptionKeyPath(
        out string pchKey, uint dw)
    {
        pchKey = null;

        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.GetDropTarget(
        System.Windows.Forms.IDropTarget pDropTarget, out System.Windows.Forms.IDropTarget ppDropTarget)
    {
        ppDropTarget = null;

        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.GetExternal(out object ppDispatch)
    {
        ppDispatch = null;

        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.TranslateUrl(uint dwTranslate,
        string strURLIn, out string pstrURLOut)
    {
        pstrURLOut = null;
        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IDocHostUIHandler.FilterDataObject(
        System.Runtime.InteropServices.ComTypes.IDataObject pDO, out System.Runtime.InteropServices.ComTypes.IDataObject ppDORet)
    {
        ppDORet = null;

        return S_OK;
    }

    int Syteren.HtmlCaptureNet.IE.IOleCommandTarget.QueryStatus(IntPtr
        pguidCmdGroup, uint cCmds, System.IntPtr prgCmds, IntPtr pCmdText)
    {
        return OLECMDERR_E_NOTSUPPORTED;
    }

    int Syteren.HtmlCaptureNet.IE.IOleCommandTarget.Exec(IntPtr
        pguidCmdGroup, uint nCmdID, uint nCmdexecopt, IntPtr pvaIn, IntPtr pvaOut)
    {
        return OLECMDERR_E_UNKNOWNGROUP;
    }

    /// <summary>
    /// Hands out this object as a COM interface chosen by riid; the first branch also requires
    /// guidService to match, the others look at riid only. Unmatched requests get E_NOINTERFACE
    /// with a zero pointer. Each pointer from GetComInterfaceForObject carries a reference the
    /// caller must release.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IServiceProvider.QueryService(ref Guid guidService,
        ref Guid riid, out IntPtr ppvObject)
    {
        ppvObject = IntPtr.Zero;
        int hResult = E_NOINTERFACE;

        if (guidService == GuidRegistry.ClassGuid07
            && riid == GuidRegistry.ClassGuid07)
        {
            ppvObject = System.Runtime.InteropServices.Marshal.GetComInterfaceForObject((object)this, typeof(Syteren.HtmlCaptureNet.IE.IAuthenticate));

            hResult = S_OK;
        }
        else if (riid == GuidRegistry.ClassGuid18)
        {
            ppvObject = System.Runtime.InteropServices.Marshal.GetComInterfaceForObject((object)this, typeof(Syteren.HtmlCaptureNet.IE.IInternetSecurityManager));

            hResult = S_OK;
        }
        else if (riid == GuidRegistry.ClassGuid09)
        {
            ppvObject = System.Runtime.InteropServices.Marshal.GetComInterfaceForObject((object)this, typeof(Syteren.HtmlCaptureNet.IE.IHttpSecurity));

            hResult = S_OK;
        }
        else if (riid == GuidRegistry.ClassGuid10)
        {
            ppvObject = System.Runtime.InteropServices.Marshal.GetComInterfaceForObject((object)this, typeof(Syteren.HtmlCaptureNet.IE.INewWindowManager));

            hResult = S_OK;
        }
        else if (riid == GuidRegistry.ClassGuid08)
        {
            ppvObject = System.Runtime.InteropServices.Marshal.GetComInterfaceForObject((object)this, typeof(Syteren.HtmlCaptureNet.IE.IWindowForBindingUI));
            hResult = S_OK;
        }

        return hResult;
    }

    /// <summary>
    /// Returns S_FALSE with a zero handle, so no window is supplied for binding UI.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IWindowForBindingUI.GetWindow(ref Guid rguidReason,
        ref System.IntPtr phwnd)
    {
        phwnd = IntPtr.Zero;

        return S_FALSE;
    }

    /// <summary>
    /// Draws the view object into a new bitmap cleared to white, with the target rectangle covering
    /// the whole bitmap.
    /// </summary>
    private Bitmap DrawViewObject(Syteren.HtmlCaptureNet.IE.IViewObject e, Size size)
    {
        Bitmap bitmap = new Bitmap(size.Width, size.Height);

        using (Graphics g = Graphics.FromImage(bitmap))
        {
            g.Clear(Color.White);

            IntPtr hdc = g.GetHdc();

            NativeMethods.NativeRect bounds = new NativeMethods.NativeRect(0, 0, size.Width, size.Height);

            int hResult = e.Draw(1, -1, IntPtr.Zero, IntPtr.Zero,
                IntPtr.Zero, hdc, ref bounds, IntPtr.Zero, IntPtr.Zero, 0);

            // The HDC is released before the result is checked, so the Graphics is usable again
            // when the using block disposes it on success or failure.
            g.ReleaseHdc(hdc);

            // On failure the bitmap is disposed and an exception for the failure code is thrown.
            if (hResult < 0)
            {
                bitmap.Dispose();
                Marshal.ThrowExceptionForHR(hResult);
            }
        }

        return bitmap;
    }

    /// <summary>
    /// Runs script in the current document's window; a null or empty script is a no-op, and a
    /// missing document or window throws HtmlCaptureException.
    /// </summary>
    private void RunScript(string script)
    {
        if (string.IsNullOrEmpty(script))
        {
            return;
        }

        Syteren.HtmlCaptureNet.IE.IHTMLDocument2 document = webBrowser.Document as Syteren.HtmlCaptureNet.IE.IHTMLDocument2;

        if (document == null)
        {
            throw new Syteren.HtmlCaptureNet.HtmlCaptureException
                (StringTable.ResolveString(-1508993500));
        }

        Syteren.HtmlCaptureNet.IE.IHTMLWindow2 window = document.parentWindow;

        if (window == null)
        {
            throw new Syteren.HtmlCaptureNet.HtmlCaptureException
                (StringTable.ResolveString(-1508993128));
        }

        // The second argument is the language name, taken from the string table.
        window.execScript(script, StringTable.ResolveString(-1508993114));
    }

    /// <summary>
    /// Clearing busy is the only effect; it lets IsBusy return false and lets the next NavigateTo
    /// or LoadHtml start.
    /// </summary>
    private void OnComplete(Syteren.HtmlCaptureNet.CompleteEventArgs e)
    {
        busy = false;
    }

    private void OnItem(ItemEventArgs e)
    {
    }

    private void OnProgressChange(IndexEventArgs e)
    {
    }

    private void OnStatusTextChange(TextEventArgs e)
    {
    }

    private void OnRender(RenderEventArgs e)
    {
    }
}
