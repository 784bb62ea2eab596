/*
 * Hosts a browser COM object off-screen as an OLE container and turns its rendered page into a
 * Bitmap, while also acting as a canvas item that draws itself as a filled and stroked path.
 * ApplySettings must run first: it creates and activates the object with this class as its client
 * site, subscribes to its events and applies proxy and cookie settings, and NavigateTo, LoadHtml,
 * Reset and CaptureImage throw until it has. A load sets a busy flag that is cleared only when the
 * top-level document reports completion, and a second load is refused while it is set.
 * CaptureImage then draws the document through IViewObject at the viewport size scaled by the zoom
 * factor. Dispose undoes the event subscription and client site and clears the initialized flag,
 * so ApplySettings can set everything up again.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Syteren.HtmlCaptureNet;
using Syteren.HtmlCaptureNet.IE;

internal class HtmlCaptureBrowser2 : CanvasItem, IDisposable, IBrowser, DWebBrowserEvents2, IDocHostShowUI, IDocHostUIHandler, IOleClientSite, IOleCommandTarget, IOleInPlaceSite, Syteren.HtmlCaptureNet.IE.IServiceProvider, IWindowForBindingUI
{
    /// <summary>
    /// The browser object created in ApplySettings; null before that and after Dispose.
    /// </summary>
    private IWebBrowser2 browser;
    private CaptureSettings settings;
    /// <summary>
    /// Set only as the last step of ApplySettings and cleared by Dispose; every public browser
    /// operation checks it first.
    /// </summary>
    private bool initialized;
    /// <summary>
    /// True from a successful NavigateTo or LoadHtml until the top-level DocumentComplete event or
    /// Reset clears it.
    /// </summary>
    private bool busy;
    /// <summary>
    /// Cookie returned by Advise in ApplySettings; Dispose needs the same value to Unadvise the
    /// event sink.
    /// </summary>
    private int connectionCookie;
    /// <summary>
    /// Created only on systems where OsVersionCheck.IsVistaOrLater is false, so it stays null
    /// elsewhere and Dispose checks it before uninstalling.
    /// </summary>
    private KeyboardHook keyboardHook;
    /// <summary>
    /// Shape used for drawing, bounds and clipping in the canvas; ClearChildren disposes it and
    /// sets it to null.
    /// </summary>
    protected GraphicsPath pagePath = new GraphicsPath();

    public HtmlCaptureBrowser2()
    {
    }

    public GraphicsPath GetPagePath()
    {
        return this.pagePath;
    }

    /// <summary>
    /// Fills the path first and strokes it second, so the outline is drawn on top of the fill, both
    /// in world coordinates set on the Graphics transform.
    /// </summary>
    public override void DrawContent(PaintEventArgs e)
    {
        Graphics graphics = e.Graphics;
        graphics.Transform = this.GetWorldTransform();
        SolidBrush brush = new SolidBrush(this.Context.FillStyle.Color);
        e.Graphics.FillPath(brush, this.pagePath);
        Pen pen = new Pen(this.Context.StrokeStyle.Color, (float)this.Context.StrokeWidth);
        e.Graphics.DrawPath(pen, this.pagePath);
    }

    protected virtual void OnBeforeCapture()
    {
    }

    /// <summary>
    /// Runs the OnBeforeCapture hook only after the base class has loaded the child nodes, so an
    /// override sees the loaded children.
    /// </summary>
    protected override void LoadChildren(System.Xml.XmlNode node)
    {
        base.LoadChildren(node);
        this.OnBeforeCapture();
    }

    protected override void ClearChildren()
    {
        if (this.pagePath != null)
        {
            this.pagePath.Dispose();
            this.pagePath = null;
        }
        base.ClearChildren();
    }

    /// <summary>
    /// The hook runs before the base change handling, so anything it updates is already in place
    /// when the base class reacts to the change.
    /// </summary>
    protected override void OnChanged()
    {
        this.OnBeforeCapture();
        base.OnChanged();
    }

    /// <summary>
    /// Passing the transform to GetBounds measures the transformed path without changing pagePath
    /// itself.
    /// </summary>
    public override RectangleF GetBounds()
    {
        GraphicsPath path = this.pagePath;
        return path.GetBounds(this.GetWorldTransform());
    }

    /// <summary>
    /// The path is cloned before Transform because Transform modifies the path in place; without
    /// the clone pagePath would be moved on every call.
    /// </summary>
    public override Region GetClipRegion()
    {
        GraphicsPath graphicsPath = (GraphicsPath)this.pagePath.Clone();
        graphicsPath.Transform(this.GetWorldTransform());
        return new Region(graphicsPath);
    }

    /// <summary>
    /// Runs once: a call after initialization returns early and ignores the new settings. Because
    /// initialized is set only at the end, an exception partway through leaves the object
    /// uninitialized and a later call starts over.
    /// </summary>
    public void ApplySettings(CaptureSettings captureSettings)
    {
        if (this.initialized)
        {
            return;
        }
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993293), new object[0]);
        this.settings = captureSettings;
        // Passing true makes GetTypeFromCLSID throw if the class is not registered, instead of
        // returning null.
        Type typeFromCLSID = Type.GetTypeFromCLSID(GuidRegistry.ClassGuid01, true);
        object obj = Activator.CreateInstance(typeFromCLSID);
        IOleObject oleObj = obj as IOleObject;
        // The client site is set before DoVerb, so the object can already call back into this host
        // while it activates.
        oleObj.SetClientSite(this);
        oleObj.SetHostNames(StringTable.ResolveString(-1508993386), string.Empty);
        NativeMethods.NativeMsg msg = default(NativeMethods.NativeMsg);
        NativeMethods.NativeRect pPosRect = new NativeMethods.NativeRect(0, 0, 0, 0);
        // Activates the object with an empty 0,0,0,0 position rectangle; nothing of it is meant to
        // be visible on screen.
        oleObj.DoVerb(-5, ref msg, this, 0, IntPtr.Zero, ref pPosRect);
        this.browser = obj as IWebBrowser2;
        System.Runtime.InteropServices.ComTypes.IConnectionPointContainer container = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)obj;
        Guid eventsGuid = typeof(DWebBrowserEvents2).GUID;
        System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
        // Subscribes this instance to the DWebBrowserEvents2 interface, which is how
        // DocumentComplete later clears the busy flag.
        container.FindConnectionPoint(ref eventsGuid, out connectionPoint);
        connectionPoint.Advise(this, out this.connectionCookie);
        this.browser.Width = 1;
        this.browser.Height = 1;
        // Silent makes the browser suppress its dialog boxes, which matters because no user is
        // there to dismiss them.
        this.browser.Silent = true;
        if (!OsVersionCheck.IsVistaOrLater())
        {
            this.keyboardHook = new KeyboardHook();
            this.keyboardHook.Install();
        }
        // A non-empty proxy from the settings is applied; otherwise a direct connection is
        // applied, so the setting from an earlier call does not carry over.
        if (!captureSettings.GetProxy().IsEmpty)
        {
            InternetSession3.ApplyProxy(captureSettings.GetProxy().HostName, captureSettings.GetProxy().Port);
        }
        else
        {
            InternetSession3.ApplyDirectConnection();
        }
        // Each cookie key is passed to SyncCookies together with its value from the same
        // collection.
        foreach (string current in captureSettings.GetCookies().GetKeys())
        {
            InternetSession3.SyncCookies(current, captureSettings.GetCookies()[current]);
        }
        this.initialized = true;
    }

    /// <summary>
    /// Requires initialization and an idle browser. When a body is set, an extra header string is
    /// put before the configured headers; with a null or empty body the headers are just
    /// GetHeaders().
    /// </summary>
    public void NavigateTo(string url)
    {
        if (!this.initialized)
        {
            throw new InvalidOperationException(StringTable.ResolveString(-1508993396));
        }
        if (this.busy)
        {
            throw new InvalidOperationException(StringTable.ResolveString(-1508993367));
        }
        string text = string.Empty;
        if (this.settings.GetBody() != null && this.settings.GetBody().Length != 0)
        {
            text += StringTable.ResolveString(-1508993471);
        }
        text += this.settings.GetHeaders();
        object Url = 2;
        object TargetFrameName = string.Empty;
        object PostData = this.settings.GetBody();
        object Headers = text;
        // Navigate receives its options as ref objects, which is why plain locals are boxed above.
        this.browser.Navigate(url, ref Url, ref TargetFrameName, ref PostData, ref Headers);
        // Set only after Navigate returns, so if Navigate throws the browser stays free for
        // another call.
        this.busy = true;
    }

    /// <summary>
    /// Writes the HTML into the document that is already loaded, so a document must exist; when
    /// Document is not an IHTMLDocument2 an HtmlCaptureException is thrown.
    /// </summary>
    public void LoadHtml(string html)
    {
        if (!this.initialized)
        {
            throw new InvalidOperationException(StringTable.ResolveString(-1508993396));
        }
        if (this.busy)
        {
            throw new InvalidOperationException(StringTable.ResolveString(-1508993367));
        }
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993511), new object[0]);
        // Reset stops any current activity and clears busy before writing, although busy is
        // already known to be false here.
        this.Reset();
        IHTMLDocument2 iHTMLDocument = this.browser.Document as IHTMLDocument2;
        if (iHTMLDocument == null)
        {
            throw new HtmlCaptureException(StringTable.ResolveString(-1508993500));
        }
        object[] content = new object[1];
        content[0] = html;
        iHTMLDocument.write(content);
        this.busy = true;
    }

    /// <summary>
    /// The log entry is written before the initialized check, so it also appears for calls that
    /// then throw.
    /// </summary>
    public void Reset()
    {
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993083), new object[0]);
        if (!this.initialized)
        {
            throw new InvalidOperationException(StringTable.ResolveString(-1508993396));
        }
        this.busy = false;
        this.browser.Stop();
    }

    public bool IsBusy()
    {
        return this.busy;
    }

    /// <summary>
    /// The bitmap size is the viewport size times the zoom factor, rounded with Math.Round, which
    /// by default rounds halves to even: a 1024x768 viewport at zoom 1.5 gives 1536x1152, and a
    /// width of 5 at zoom 0.5 gives 2.5, rounded to 2.
    /// </summary>
    public Bitmap CaptureImage()
    {
        if (!this.initialized)
        {
            throw new InvalidOperationException(StringTable.ResolveString(-1508993396));
        }
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993028), new object[0]);
        IHTMLDocument2 iHTMLDocument = this.browser.Document as IHTMLDocument2;
        if (iHTMLDocument == null)
        {
            throw new HtmlCaptureException(StringTable.ResolveString(-1508993500));
        }
        IHTMLWindow2 parentWindow = iHTMLDocument.parentWindow;
        if (parentWindow == null)
        {
            throw new HtmlCaptureException(StringTable.ResolveString(-1508993128));
        }
        // When the document has no body that can be cast to IHTMLElement2, a blank bitmap of the
        // scaled viewport size is returned without rendering or overlay.
        IHTMLElement2 iHTMLElement = iHTMLDocument.body as IHTMLElement2;
        if (iHTMLElement == null)
        {
            int emptyWidth = (int)Math.Round((double)(this.settings.GetViewportSize().Width * this.settings.GetZoomFactor()));
            int emptyHeight = (int)Math.Round((double)(this.settings.GetViewportSize().Height * this.settings.GetZoomFactor()));
            return new Bitmap(emptyWidth, emptyHeight);
        }
        if (iHTMLElement is IHTMLBodyElement)
        {
            (iHTMLElement as IHTMLBodyElement).scroll = StringTable.ResolveString(-1508993089);
        }
        // Negative viewport dimensions are raised to zero before scaling.
        int width = (int)Math.Round((double)(Math.Max(0, this.settings.GetViewportSize().Width) * this.settings.GetZoomFactor()));
        int height = (int)Math.Round((double)(Math.Max(0, this.settings.GetViewportSize().Height) * this.settings.GetZoomFactor()));
        IViewObject iViewObject = iHTMLDocument as IViewObject;
        Bitmap bitmap = this.RenderView(iViewObject, new Size(width, height));
        // The overlay is drawn onto the rendered bitmap only when Licensing.IsValid returns false.
        if (!Licensing.IsValid())
        {
            ImageOverlay.ApplyOverlay(bitmap);
        }
        return bitmap;
    }

    private Bitmap CaptureWindow(Size size)
    {
        IOleWindow iOleWindow = this.browser as IOleWindow;
        IntPtr windowHandle;
        iOleWindow.GetWindow(out windowHandle);
        Bitmap bitmap = new Bitmap(size.Width, size.Height, PixelFormat.Format32bppArgb);
        Graphics graphics = Graphics.FromImage(bitmap);
        graphics.Clear(Color.White);
        IntPtr hdc = graphics.GetHdc();
        NativeMethods.PrintWindow(windowHandle, hdc, 0u);
        graphics.ReleaseHdc(hdc);
        graphics.Dispose();
        return bitmap;
    }

    /// <summary>
    /// The IBrowser members below ignore their arguments; handlers passed to them are not stored,
    /// so completion is seen here only through IsBusy turning false.
    /// </summary>
    string IBrowser.RunReadyScript(string script)
    {
        return string.Empty;
    }

    IntPtr IBrowser.GetDocumentHandle()
    {
        return IntPtr.Zero;
    }

    void IBrowser.AddCompleteHandler(CompleteEventHandler handler)
    {
    }

    void IBrowser.RemoveCompleteHandler(CompleteEventHandler handler)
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

    void IBrowser.RemoveRedirectHandler(RedirectCallback handler)
    {
    }

    void IBrowser.AddDownloadHandler(DownloadCallback handler)
    {
    }

    void IBrowser.RemoveDownloadHandler(DownloadCallback handler)
    {
    }

    /// <summary>
    /// Does nothing unless initialized. It undoes ApplySettings by disconnecting the event sink
    /// with the saved cookie, detaching this client site and removing the keyboard hook, then
    /// clears initialized so ApplySettings can run again.
    /// </summary>
    void System.IDisposable.Dispose()
    {
        if (!this.initialized)
        {
            return;
        }
        System.Runtime.InteropServices.ComTypes.IConnectionPointContainer container = this.browser as System.Runtime.InteropServices.ComTypes.IConnectionPointContainer;
        Guid eventsGuid = typeof(DWebBrowserEvents2).GUID;
        System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = null;
        container.FindConnectionPoint(ref eventsGuid, out connectionPoint);
        connectionPoint.Unadvise(this.connectionCookie);
        (this.browser as IOleObject).SetClientSite(null);
        if (this.keyboardHook != null)
        {
            this.keyboardHook.Uninstall();
            this.keyboardHook = null;
        }
        this.browser = null;
        this.initialized = false;
    }

    void DWebBrowserEvents2.StatusTextChange(string text)
    {
        this.OnStatus(new TextEventArgs(text));
    }

    /// <summary>
    /// Progress is passed on modulo 100: a progress of 250 becomes 50, and a progress of 100
    /// becomes 0.
    /// </summary>
    void DWebBrowserEvents2.ProgressChange(int progress, int progressMax)
    {
        this.OnProgress(new IndexEventArgs(progress % 100));
    }

    void DWebBrowserEvents2.CommandStateChange(long command, bool enable)
    {
    }

    void DWebBrowserEvents2.DownloadBegin()
    {
    }

    void DWebBrowserEvents2.DownloadComplete()
    {
    }

    void DWebBrowserEvents2.TitleChange(string text)
    {
    }

    void DWebBrowserEvents2.PropertyChange(string property)
    {
    }

    void DWebBrowserEvents2.BeforeNavigate2(object pDisp, ref object url, ref object flags, ref object targetFrameName, ref object postData, ref object headers, ref bool cancel)
    {
    }

    void DWebBrowserEvents2.NewWindow2(ref object ppDisp, ref bool cancel)
    {
    }

    void DWebBrowserEvents2.NavigateComplete2(object pDisp, ref object url)
    {
    }

    /// <summary>
    /// DocumentComplete also fires for frames; comparing pDisp with the top-level browser ensures
    /// that only the main document's completion clears busy.
    /// </summary>
    void DWebBrowserEvents2.DocumentComplete(object pDisp, ref object url)
    {
        if (!this.browser.Equals(pDisp))
        {
            return;
        }
        this.OnComplete(new CompleteEventArgs(Status.Ok));
    }

    void DWebBrowserEvents2.OnQuit()
    {
    }

    void DWebBrowserEvents2.OnVisible(bool visible)
    {
    }

    void DWebBrowserEvents2.OnToolBar(bool toolBar)
    {
    }

    void DWebBrowserEvents2.OnMenuBar(bool menuBar)
    {
    }

    void DWebBrowserEvents2.OnStatusBar(bool statusBar)
    {
    }

    void DWebBrowserEvents2.OnFullScreen(bool fullScreen)
    {
    }

    void DWebBrowserEvents2.OnTheaterMode(bool theaterMode)
    {
    }

    void DWebBrowserEvents2.WindowSetResizable(bool resizable)
    {
    }

    void DWebBrowserEvents2.WindowSetLeft(int left)
    {
    }

    void DWebBrowserEvents2.WindowSetTop(int top)
    {
    }

    void DWebBrowserEvents2.WindowSetWidth(int width)
    {
    }

    void DWebBrowserEvents2.WindowSetHeight(int height)
    {
    }

    void DWebBrowserEvents2.WindowClosing(bool isChildWindow, ref bool cancel)
    {
    }

    void DWebBrowserEvents2.ClientToHostWindow(ref long cx, ref long cy)
    {
    }

    void DWebBrowserEvents2.SetSecureLockIcon(int secureLockIcon)
    {
    }

    void DWebBrowserEvents2.FileDownload(ref bool cancel)
    {
    }

    void DWebBrowserEvents2.NavigateError(object pDisp, ref object url, ref object frame, ref object statusCode, ref bool cancel)
    {
    }

    void DWebBrowserEvents2.PrintTemplateInstantiation(object pDisp)
    {
    }

    void DWebBrowserEvents2.PrintTemplateTeardown(object pDisp)
    {
    }

    void DWebBrowserEvents2.UpdatePageStatus(object pDisp, ref object page, ref object done)
    {
    }

    void DWebBrowserEvents2.PrivacyImpactedStateChange(bool impacted)
    {
    }

    void DWebBrowserEvents2.NewWindow3(ref object ppDisp, ref bool cancel, uint flags, string urlContext, string url)
    {
    }

    /// <summary>
    /// The IOleClientSite and IOleInPlaceSite members return 0, the COM success code, and give null
    /// for every out parameter, so the object runs without a container, frame or window.
    /// </summary>
    int IOleClientSite.SaveObject()
    {
        return 0;
    }

    int IOleClientSite.GetMoniker(uint assign, uint whichMoniker, out System.Runtime.InteropServices.ComTypes.IMoniker moniker)
    {
        moniker = null;
        return 0;
    }

    int IOleClientSite.GetContainer(out IOleContainer container)
    {
        container = null;
        return 0;
    }

    int IOleClientSite.ShowObject()
    {
        return 0;
    }

    int IOleClientSite.OnShowWindow(bool show)
    {
        return 0;
    }

    int IOleClientSite.RequestNewObjectLayout()
    {
        return 0;
    }

    int IOleInPlaceSite.GetWindow(ref IntPtr hwnd)
    {
        return 0;
    }

    int IOleInPlaceSite.ContextSensitiveHelp(bool enterMode)
    {
        return 0;
    }

    int IOleInPlaceSite.CanInPlaceActivate()
    {
        return 0;
    }

    int IOleInPlaceSite.OnInPlaceActivate()
    {
        return 0;
    }

    int IOleInPlaceSite.OnUIActivate()
    {
        return 0;
    }

    int IOleInPlaceSite.GetWindowContext(out IOleInPlaceFrame frame, out IOleInPlaceUIWindow doc, ref NativeMethods.NativeRect posRect, ref NativeMethods.NativeRect clipRect, IntPtr frameInfo)
    {
        frame = null;
        doc = null;
        return 0;
    }

    int IOleInPlaceSite.Scroll(ref NativeMethods.NativeScrollInfo scrollExtent)
    {
        return 0;
    }

    int IOleInPlaceSite.OnUIDeactivate(bool undoable)
    {
        return 0;
    }

    int IOleInPlaceSite.OnInPlaceDeactivate()
    {
        return 0;
    }

    int IOleInPlaceSite.DiscardUndoState()
    {
        return 0;
    }

    int IOleInPlaceSite.DeactivateAndUndo()
    {
        return 0;
    }

    int IOleInPlaceSite.OnPosRectChange(ref NativeMethods.NativeRect posRect)
    {
        return 0;
    }

    int IDocHostShowUI.ShowMessage(IntPtr hwnd, string text, string caption, int type, string helpFile, int helpContext, ref int result)
    {
        return 0;
    }

    int IDocHostShowUI.ShowHelp(IntPtr hwnd, string helpFile, int command, int data, NativeMethods.NativeContextPoint mouse, object hit)
    {
        return 0;
    }

    int IDocHostUIHandler.ShowContextMenu(int id, ref NativeMethods.NativeContextPoint point, object commandTarget, object reserved)
    {
        return 0;
    }

    /// <summary>
    /// cbSize is set to the marshaled size of the structure, as the structure-size convention
    /// requires, together with a fixed set of host flags.
    /// </summary>
    int IDocHostUIHandler.GetHostInfo(ref NativeMethods.HostUiInfo structDoc)
    {
        structDoc.cbSize = Marshal.SizeOf(structDoc);
        structDoc.dwFlags = 262156;
        return 0;
    }

    int IDocHostUIHandler.ShowUI(int id, IOleInPlaceActiveObject activeObject, IOleCommandTarget commandTarget, IOleInPlaceFrame frame, IOleInPlaceUIWindow doc)
    {
        return 0;
    }

    int IDocHostUIHandler.HideUI()
    {
        return 0;
    }

    int IDocHostUIHandler.UpdateUI()
    {
        return 0;
    }

    int IDocHostUIHandler.EnableModeless(bool enable)
    {
        return 0;
    }

    int IDocHostUIHandler.OnDocWindowActivate(bool activate)
    {
        return 0;
    }

    int IDocHostUIHandler.OnFrameWindowActivate(bool activate)
    {
        return 0;
    }

    int IDocHostUIHandler.ResizeBorder(ref NativeMethods.NativeRect border, IOleInPlaceUIWindow window, bool frameWindow)
    {
        return 0;
    }

    int IDocHostUIHandler.TranslateAccelerator(ref NativeMethods.NativeMsg msg, ref Guid group, uint commandId)
    {
        return 0;
    }

    int IDocHostUIHandler.GetOptionKeyPath(out string key, uint reserved)
    {
        key = null;
        return 0;
    }

    int IDocHostUIHandler.GetDropTarget(System.Windows.Forms.IDropTarget dropTarget, out System.Windows.Forms.IDropTarget result)
    {
        result = null;
        return 0;
    }

    int IDocHostUIHandler.GetExternal(out object dispatch)
    {
        dispatch = null;
        return 0;
    }

    int IDocHostUIHandler.TranslateUrl(uint translate, string url, out string translatedUrl)
    {
        translatedUrl = null;
        return 0;
    }

    int IDocHostUIHandler.FilterDataObject(System.Runtime.InteropServices.ComTypes.IDataObject dataObject, out System.Runtime.InteropServices.ComTypes.IDataObject result)
    {
        result = null;
        return 0;
    }

    /// <summary>
    /// Both command-target methods return negative HRESULTs, so every command query and execution
    /// reports failure to the browser.
    /// </summary>
    int IOleCommandTarget.QueryStatus(IntPtr group, uint count, IntPtr commands, IntPtr text)
    {
        return -2147221248;
    }

    int IOleCommandTarget.Exec(IntPtr group, uint commandId, uint options, IntPtr input, IntPtr output)
    {
        return -2147221244;
    }

    /// <summary>
    /// Starts from a negative failure code with a null pointer and checks the conditions in order,
    /// so the first match wins; only the first check also compares guidService. On a match the
    /// pointer comes from GetComInterfaceForObject, which returns an AddRef'd interface pointer
    /// that the caller owns.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IServiceProvider.QueryService(ref Guid guidService, ref Guid riid, out IntPtr ppvObject)
    {
        ppvObject = IntPtr.Zero;
        int num = -2147467262;
        if (guidService == GuidRegistry.ClassGuid07 && riid == GuidRegistry.ClassGuid07)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IAuthenticate));
            num = 0;
        }
        else if (riid == GuidRegistry.ClassGuid18)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IInternetSecurityManager));
            num = 0;
        }
        else if (riid == GuidRegistry.ClassGuid09)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IHttpSecurity));
            num = 0;
        }
        else if (riid == GuidRegistry.ClassGuid10)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(INewWindowManager));
            num = 0;
        }
        else if (riid == GuidRegistry.ClassGuid08)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IWindowForBindingUI));
            num = 0;
        }
        return num;
    }

    /// <summary>
    /// Gives a zero window handle and returns 1 rather than 0, for every reason passed in.
    /// </summary>
    int IWindowForBindingUI.GetWindow(ref Guid reason, ref IntPtr hwnd)
    {
        hwnd = IntPtr.Zero;
        return 1;
    }

    private Bitmap RenderView(IViewObject viewObject, Size size)
    {
        Bitmap bitmap = new Bitmap(size.Width, size.Height);
        using (Graphics graphics = Graphics.FromImage(bitmap))
        {
            // The white fill is done before GetHdc, because Graphics methods cannot be used while
            // its device context is checked out.
            graphics.Clear(Color.White);
            IntPtr hdc = graphics.GetHdc();
            // The bounds span the whole bitmap, so the document is drawn to fill the full width by
            // height area.
            NativeMethods.NativeRect lprcBounds = new NativeMethods.NativeRect(0, 0, size.Width, size.Height);
            // Draw aspect 1 is DVASPECT_CONTENT, with lindex -1;
            // the bounds rectangle sets the size the page is drawn at.
            int num = viewObject.Draw(1u, -1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, hdc, ref lprcBounds, IntPtr.Zero, IntPtr.Zero, 0u);
            graphics.ReleaseHdc(hdc);
            // A failed Draw disposes the bitmap and throws the failure code as an exception, so
            // callers never get a disposed Bitmap.
            if (num < 0)
            {
                bitmap.Dispose();
                Marshal.ThrowExceptionForHR(num);
            }
        }
        return bitmap;
    }

    private void ExecuteScript(string script)
    {
        if (string.IsNullOrEmpty(script))
        {
            return;
        }
        IHTMLDocument2 iHTMLDocument = this.browser.Document as IHTMLDocument2;
        if (iHTMLDocument == null)
        {
            throw new HtmlCaptureException(StringTable.ResolveString(-1508993500));
        }
        IHTMLWindow2 parentWindow = iHTMLDocument.parentWindow;
        if (parentWindow == null)
        {
            throw new HtmlCaptureException(StringTable.ResolveString(-1508993128));
        }
        parentWindow.execScript(script, StringTable.ResolveString(-1508993114));
    }

    /// <summary>
    /// The only place besides Reset that clears busy, reached from DocumentComplete for the
    /// top-level document.
    /// </summary>
    private void OnComplete(CompleteEventArgs e)
    {
        this.busy = false;
    }

    private void OnError(ItemEventArgs e)
    {
    }

    private void OnProgress(IndexEventArgs e)
    {
    }

    private void OnStatus(TextEventArgs e)
    {
    }

    private void OnHtmlLoad(RenderEventArgs e)
    {
    }
}
