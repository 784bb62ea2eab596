using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;
using System.Xml;
using Syteren.HtmlCaptureNet;
using Syteren.HtmlCaptureNet.IE;

internal class ElementLoader : TransformableElement, IDisposable, IBrowser, DWebBrowserEvents2, IDocHostShowUI, IDocHostUIHandler, IOleClientSite, IOleCommandTarget, IOleInPlaceSite, Syteren.HtmlCaptureNet.IE.IServiceProvider, IWindowForBindingUI {

    #region Fields

    private const int OLECMDERR_E_NOTSUPPORTED = unchecked((int) 0x80040100);
    private const int OLECMDERR_E_UNKNOWNGROUP = unchecked((int) 0x80040104);

    protected GraphicsPath clipPath = new GraphicsPath();

    private IWebBrowser2 webBrowser;
    private CaptureSettings state;
    private bool initialized;
    private bool navigated;
    private int cookie;
    private KeyboardHook keyboardHook;

    #endregion

    #region Methods

    public GraphicsPath GetClipPath() { return this.clipPath; }

    /// <summary>
    /// Species how to paint the shape.
    /// </summary>
    /// <param name="e">The event arguments.</param>
    public override void Paint(PaintEventArgs e) {
        // The combined transform is applied before both the fill and the outline, so both use the
        // same coordinates as GetBounds and GetRegion.
        e.Graphics.Transform = this.GetCombinedTransform();
        e.Graphics.FillPath(new SolidBrush(this.behavior.fillColor.Color), this.clipPath);
        e.Graphics.DrawPath(new Pen(this.behavior.outlineColor.Color, (float) this.behavior.outlineWidth), this.clipPath);
    }

    /// <summary>
    /// Called after the element has been loaded or changed.
    /// </summary>
    protected virtual void OnLoaded() { }

    /// <summary>
    /// Initializes the shape from its element within the template.
    /// </summary>
    /// <param name="element">The element.</param>
    protected override void LoadChildren(XmlNode element) {
        base.LoadChildren(element);
        this.OnLoaded();
    }

    /// <summary>
    /// Releases the path and clears the children.
    /// </summary>
    protected override void ClearChildren() {
        // The null check lets ClearChildren be called more than once without disposing the path
        // twice.
        if (this.clipPath != null) {
            this.clipPath.Dispose();
            this.clipPath = null;
        }

        base.ClearChildren();
    }

    /// <summary>
    /// Called when one of the shape's properties changes.
    /// </summary>
    protected override void RaiseChanged() {
        // OnLoaded runs before the base change notification, so listeners see state that has
        // already been rebuilt.
        this.OnLoaded();
        base.RaiseChanged();
    }

    /// <summary>
    /// Gets a bounding rectangle for the shape.
    /// </summary>
    public override RectangleF GetBounds() {
        // The bounds include the combined transform, so they are in the same coordinates as Paint.
        return this.clipPath.GetBounds(this.GetCombinedTransform());
    }

    /// <summary>
    /// Gets the region of the shape.
    /// </summary>
    public override Region GetRegion() {
        // The path is cloned before it is transformed, so the stored path stays untransformed.
        GraphicsPath path = (GraphicsPath) this.clipPath.Clone();
        path.Transform(this.GetCombinedTransform());
        return new Region(path);
    }

    /// <summary>
    /// Creates the browser object and applies the specified settings.
    /// </summary>
    /// <param name="settings">The capture settings.</param>
    public void ApplySettings(CaptureSettings settings) {
        // Settings are applied only once. Later calls are ignored, including any new settings they
        // pass, until Dispose clears the initialized flag.
        if (this.initialized)
            return;

        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993293), new object[0]);

        // The settings are stored so that NavigateTo and CaptureImage can later read the body,
        // headers, viewport size and zoom factor.
        this.state = settings;
        Type browserType = Type.GetTypeFromCLSID(GuidRegistry.ClassGuid01, true);
        object browser = Activator.CreateInstance(browserType);

        IOleObject oleObject = browser as IOleObject;
        oleObject.SetClientSite(this);
        oleObject.SetHostNames(StringTable.ResolveString(-1508993386), string.Empty);
        NativeMethods.NativeMsg msg = default(NativeMethods.NativeMsg);
        NativeMethods.NativeRect rect = new NativeMethods.NativeRect(0, 0, 0, 0);
        // The client site is set before DoVerb so the browser can call back into this object while
        // it activates. The empty rectangle gives the control no visible area, because pages are
        // drawn through IViewObject rather than shown.
        oleObject.DoVerb(-5, ref msg, this, 0, IntPtr.Zero, ref rect);

        this.webBrowser = browser as IWebBrowser2;

        // Subscribes this object to DWebBrowserEvents2. The cookie returned here is the only
        // handle Dispose can use to unsubscribe, so it must stay unchanged while the browser is
        // alive.
        IConnectionPointContainer connection = (IConnectionPointContainer) browser;
        Guid guid = typeof(DWebBrowserEvents2).GUID;
        IConnectionPoint connectionPoint = null;
        connection.FindConnectionPoint(ref guid, out connectionPoint);
        // If FindConnectionPoint fails, connectionPoint stays null and this call throws. In that
        // case initialized is never set.
        connectionPoint.Advise(this, out this.cookie);

        // A 1x1 size keeps the control minimal. The capture size comes from the viewport and zoom
        // settings in CaptureImage, not from these values.
        this.webBrowser.Width = 1;
        this.webBrowser.Height = 1;
        // Silent mode stops the browser from showing script error and other dialogs during an
        // unattended capture.
        this.webBrowser.Silent = true;

        // The keyboard hook is installed only on systems older than Vista. Newer systems skip it
        // entirely.
        if (!OsVersionCheck.IsVistaOrLater()) {
            this.keyboardHook = new KeyboardHook();
            this.keyboardHook.Install();
        }

        // Proxy and cookie settings go to the shared internet session, not to this browser
        // instance, and they are applied after the browser has been created. With no proxy
        // configured, a direct connection is set explicitly instead of keeping whatever was active
        // before.
        if (!settings.GetProxy().IsEmpty)
            InternetSession3.ApplyProxy(settings.GetProxy().HostName, settings.GetProxy().Port);
        else
            InternetSession3.ApplyDirectConnection();

        // Each cookie name is synced on its own. An empty cookie collection makes this loop do
        // nothing.
        foreach (string name in settings.GetCookies().GetNames())
            InternetSession3.SyncCookies(name, settings.GetCookies()[name]);

        this.initialized = true;
    }

    /// <summary>
    /// Begins loading a page of HTML from the specified URL into the shape.
    /// </summary>
    /// <param name="url">The URL of the HTML page.</param>
    public void NavigateTo(string url) {
        if (!this.initialized)
            throw new InvalidOperationException("WebBrowser is not initialized.");
        if (this.navigated)
            throw new InvalidOperationException("WebBrowser has already navigated once.");

        string additional = string.Empty;
        // A non-empty body is sent as post data with an XML content-type header. A null or empty
        // body adds no content-type header.
        if (this.state.GetBody() != null && this.state.GetBody().Length != 0)
            additional += "Content-Type: text/xml\r\n";
        additional += this.state.GetHeaders();

        object flags = 2;
        object targetFrameName = string.Empty;
        object postData = this.state.GetBody();
        object headers = additional;

        // Every Navigate argument is passed as a ref object, as the COM signature requires. That
        // is why the locals above are boxed.
        this.webBrowser.Navigate(url, ref flags, ref targetFrameName, ref postData, ref headers);

        // Only one navigation or HTML load is allowed per Reset. A second call throws until Reset
        // clears this flag.
        this.navigated = true;
    }

    /// <summary>
    /// Writes the specified HTML string into the shape.
    /// </summary>
    /// <param name="html">The HTML string.</param>
    public void LoadHtml(string html) {
        if (!this.initialized)
            throw new InvalidOperationException("WebBrowser is not initialized.");
        if (this.navigated)
            throw new InvalidOperationException("WebBrowser has already navigated once.");

        TraceLogger.LogVerbose("WebBrowser.Write", new object[0]);

        // Reset stops any pending load and clears the navigated flag. This runs before the
        // document is fetched, so the write goes into whatever document the browser currently
        // holds.
        this.Reset();
        IHTMLDocument2 document2 = this.webBrowser.Document as IHTMLDocument2;
        if (document2 == null)
            throw new HtmlCaptureException("Unable to retrieve the document object.");
        // The HTML is passed as a single-element array because IHTMLDocument2.write takes a
        // variable argument list.
        document2.write(new object[] { html });
        this.navigated = true;
    }

    /// <summary>
    /// Immediately stops navigating to the current contents.
    /// </summary>
    public void Reset() {
        TraceLogger.LogVerbose("WebBrowser.Stop", new object[0]);
        if (!this.initialized)
            throw new InvalidOperationException("WebBrowser is not initialized.");

        // Clearing the flag is what allows NavigateTo or LoadHtml to be called again. Reset throws
        // if ApplySettings has not run yet.
        this.navigated = false;
        this.webBrowser.Stop();
    }

    /// <summary>
    /// Gets a bool indicating whether content has been loaded into the browser.
    /// </summary>
    public bool IsBusy() {
        // Returns true from a navigation or HTML load until the top-level completion or the next
        // Reset.
        return this.navigated;
    }

    /// <summary>
    /// Gets the image.
    /// </summary>
    /// <returns>The image.</returns>
    public Bitmap CaptureImage() {
        if (!this.initialized)
            throw new InvalidOperationException("WebBrowser is not initialized.");

        TraceLogger.LogVerbose("WebBrowser.Image", new object[0]);

        // Get an IViewObject from IHTMLDocument2.
        IHTMLDocument2 document = this.webBrowser.Document as IHTMLDocument2;
        if (document == null)
            throw new HtmlCaptureException("Unable to retrieve the document object.");

        IHTMLWindow2 window = document.parentWindow;
        if (window == null)
            throw new HtmlCaptureException("Unable to retrieve the window object.");

        IHTMLElement2 bodyElement = document.body as IHTMLElement2;
        // With no body element, a blank bitmap of the zoomed viewport size is returned with no
        // overlay. For example, a 1024x768 viewport at zoom 1.5 gives a 1536x1152 bitmap.
        if (bodyElement == null) {
            // No body element - return an empty image.
            int width = (int) Math.Round((double) (this.state.GetViewportSize().Width * this.state.GetZoomFactor()));
            int height = (int) Math.Round((double) (this.state.GetViewportSize().Height * this.state.GetZoomFactor()));
            return new Bitmap(width, height);
        } else {
            // Set properties of the body element to remove page scrollbars.
            if (bodyElement is IHTMLBodyElement)
                (bodyElement as IHTMLBodyElement).scroll = "no";

            // Negative viewport sizes are clamped to zero before the zoom factor is applied, and
            // the result is rounded to the nearest pixel. For example, a width of 800 at zoom 0.75
            // gives 600.
            int width = (int) Math.Round((double) (Math.Max(0, this.state.GetViewportSize().Width) * this.state.GetZoomFactor()));
            int height = (int) Math.Round((double) (Math.Max(0, this.state.GetViewportSize().Height) * this.state.GetZoomFactor()));

            IViewObject viewObject = document as IViewObject;
            Bitmap bitmap = GetPageImage(viewObject, new Size(width, height));
            // The watermark is drawn onto the captured bitmap only when the license check fails.
            if (!Licensing.IsValid())
                ImageOverlay.ApplyOverlay(bitmap);
            return bitmap;
        }
    }

    string IBrowser.RunReadyScript(string script) {
        return string.Empty;
    }

    IntPtr IBrowser.GetDocumentHandle() {
        return IntPtr.Zero;
    }

    void IBrowser.AddCompleteHandler(CompleteEventHandler handler) { }

    void IBrowser.RemoveCompleteHandler(CompleteEventHandler handler) { }

    void IBrowser.AddNavigateErrorHandler(NavigateErrorCallback handler) { }

    void IBrowser.RemoveNavigateErrorHandler(NavigateErrorCallback handler) { }

    void IBrowser.AddFrameEventHandler(FrameEventCallback handler) { }

    void IBrowser.RemoveFrameEventHandler(FrameEventCallback handler) { }

    void IBrowser.AddRedirectHandler(RedirectCallback handler) { }

    void IBrowser.RemoveRedirectHandler(RedirectCallback handler) { }

    void IBrowser.AddDownloadHandler(DownloadCallback handler) { }

    void IBrowser.RemoveDownloadHandler(DownloadCallback handler) { }

    /// <summary>
    /// Disposes of resources held by this instance.
    /// </summary>
    void IDisposable.Dispose() {
        // Does nothing if the browser was never initialized or was already disposed. Otherwise it
        // unadvises with the cookie saved in ApplySettings, so it must run before webBrowser is
        // cleared.
        if (!this.initialized) return;

        IConnectionPointContainer connection = this.webBrowser as IConnectionPointContainer;
        Guid guid = typeof(DWebBrowserEvents2).GUID;
        IConnectionPoint connectionPoint = null;
        connection.FindConnectionPoint(ref guid, out connectionPoint);
        connectionPoint.Unadvise(this.cookie);

        IOleObject oleObject = this.webBrowser as IOleObject;
        oleObject.SetClientSite(null);

        if (this.keyboardHook != null)
        {
            this.keyboardHook.Uninstall();
            this.keyboardHook = null;
        }

        this.webBrowser = null;
        // After this, ApplySettings can run again on the same instance and create a new browser.
        this.initialized = false;
    }

    /// <summary>
    /// Notifies the host that the browser's status text has changed.
    /// </summary>
    /// <param name="text">Status text.</param>
    void DWebBrowserEvents2.StatusTextChange(string text) {
        this.fire_OnStatusText(new TextEventArgs(text));
    }

    /// <summary>
    /// Indicates the percentage of completion as the browser downloads the current URL.
    /// </summary>
    /// <param name="progress">The progress.</param>
    /// <param name="progressMax">The maximum progress.</param>
    void DWebBrowserEvents2.ProgressChange(int progress, int progressMax) {
        this.fire_OnProgress(new IndexEventArgs(progress % 100));
    }

    /// <summary>
    /// Indicates a change in the value of one of the browser's control commands, such as a change from forward-enabled to forward-disabled.
    /// </summary>
    /// <param name="Command">The command.</param>
    /// <param name="enabled">Whether the command is enabled.</param>
    void DWebBrowserEvents2.CommandStateChange(long Command, bool enabled) {
    }

    /// <summary>
    /// Indicates the beginning of a navigation to a resource from the network.
    /// </summary>
    void DWebBrowserEvents2.DownloadBegin() { }

    /// <summary>
    /// Indicates the completion of a download operation of a navigation to a resource from the network.
    /// </summary>
    void DWebBrowserEvents2.DownloadComplete() { }

    /// <summary>
    /// Notifies the host about the changed title name.
    /// </summary>
    /// <param name="text">The title to change to.</param>
    void DWebBrowserEvents2.TitleChange(string text) { }

    /// <summary>
    /// Trigger the event for this property.
    /// </summary>
    /// <param name="szProperty">The szProperty.</param>
    void DWebBrowserEvents2.PropertyChange(string szProperty) { }

    /// <summary>
    /// Notifies the host of a resource that is about to be navigated to and provides an opportunity to cancel the navigation.
    /// </summary>
    /// <param name="pDisp">The pDisp.</param>
    /// <param name="URL">The URL.</param>
    /// <param name="Flags">The Flags.</param>
    /// <param name="TargetFrameName">Name of the TargetFrame.</param>
    /// <param name="PostData">The PostData.</param>
    /// <param name="Headers">The Headers.</param>
    /// <param name="Cancel">The flag to set to cancel.</param>
    void DWebBrowserEvents2.BeforeNavigate2(object pDisp, ref object URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers, ref bool Cancel) { }

    /// <summary>
    /// Notifies the host that a new window is being requested.
    /// </summary>
    /// <param name="ppDisp">The ppDisp.</param>
    /// <param name="Cancel">The flag to set to cancel.</param>
    void DWebBrowserEvents2.NewWindow2(ref object ppDisp, ref bool Cancel) { }

    /// <summary>
    /// Notifies the host that navigation to a resource has succeeded.
    /// </summary>
    /// <param name="pDisp">The pDisp.</param>
    /// <param name="URL">The URL.</param>
    void DWebBrowserEvents2.NavigateComplete2(object pDisp, ref object URL) { }

    /// <summary>
    /// Indicates the status of the download.
    /// </summary>
    /// <param name="pDisp">The pDisp.</param>
    /// <param name="URL">The URL.</param>
    void DWebBrowserEvents2.DocumentComplete(object pDisp, ref object URL) {
        // DocumentComplete is raised for each frame as well as for the top-level document. Only
        // the event whose sender is the top-level browser counts as completion.
        if (this.webBrowser.Equals(pDisp))
            this.Completed(new CompleteEventArgs(Status.Ok));
    }

    void DWebBrowserEvents2.OnQuit() { }
    void DWebBrowserEvents2.OnVisible(bool visible) { }
    void DWebBrowserEvents2.OnToolBar(bool toolBar) { }
    void DWebBrowserEvents2.OnMenuBar(bool menuBar) { }
    void DWebBrowserEvents2.OnStatusBar(bool statusBar) { }
    void DWebBrowserEvents2.OnFullScreen(bool fullScreen) { }
    void DWebBrowserEvents2.OnTheaterMode(bool theaterMode) { }
    void DWebBrowserEvents2.WindowSetResizable(bool resizable) { }
    void DWebBrowserEvents2.WindowSetLeft(int left) { }
    void DWebBrowserEvents2.WindowSetTop(int top) { }
    void DWebBrowserEvents2.WindowSetWidth(int width) { }
    void DWebBrowserEvents2.WindowSetHeight(int height) { }
    void DWebBrowserEvents2.WindowClosing(bool isChildWindow, ref bool cancel) { }
    void DWebBrowserEvents2.ClientToHostWindow(ref long cx, ref long cy) { }
    void DWebBrowserEvents2.SetSecureLockIcon(int secureLockIcon) { }
    void DWebBrowserEvents2.FileDownload(ref bool cancel) { }
    void DWebBrowserEvents2.NavigateError(object pDisp, ref object URL, ref object Frame, ref object StatusCode, ref bool cancel) { }
    void DWebBrowserEvents2.PrintTemplateInstantiation(object pDisp) { }
    void DWebBrowserEvents2.PrintTemplateTeardown(object pDisp) { }
    void DWebBrowserEvents2.UpdatePageStatus(object pDisp, ref object nPage, ref object fDone) { }
    void DWebBrowserEvents2.PrivacyImpactedStateChange(bool bImpacted) { }
    void DWebBrowserEvents2.NewWindow3(ref object ppDisp, ref bool Cancel, uint dwFlags, string bstrUrlContext, string bstrUrl) { }

    int IOleClientSite.SaveObject() { return 0; }
    int IOleClientSite.GetMoniker(uint dwAssign, uint dwWhichMoniker, out IMoniker moniker) { moniker = null; return 0; }
    int IOleClientSite.GetContainer(out IOleContainer container) { container = null; return 0; }
    int IOleClientSite.ShowObject() { return 0; }
    int IOleClientSite.OnShowWindow(bool show) { return 0; }
    int IOleClientSite.RequestNewObjectLayout() { return 0; }
    int IOleInPlaceSite.GetWindow(ref IntPtr phwnd) { return 0; }
    int IOleInPlaceSite.ContextSensitiveHelp(bool fEnterMode) { return 0; }
    int IOleInPlaceSite.CanInPlaceActivate() { return 0; }
    int IOleInPlaceSite.OnInPlaceActivate() { return 0; }
    int IOleInPlaceSite.OnUIActivate() { return 0; }
    int IOleInPlaceSite.GetWindowContext(out IOleInPlaceFrame ppFrame, out IOleInPlaceUIWindow ppDoc, ref NativeMethods.NativeRect lprcPosRect, ref NativeMethods.NativeRect lprcClipRect, IntPtr lpFrameInfo) { ppFrame = null; ppDoc = null; return 0; }
    int IOleInPlaceSite.Scroll(ref NativeMethods.NativeScrollInfo scrollExtent) { return 0; }
    int IOleInPlaceSite.OnUIDeactivate(bool fUndoable) { return 0; }
    int IOleInPlaceSite.OnInPlaceDeactivate() { return 0; }
    int IOleInPlaceSite.DiscardUndoState() { return 0; }
    int IOleInPlaceSite.DeactivateAndUndo() { return 0; }
    int IOleInPlaceSite.OnPosRectChange(ref NativeMethods.NativeRect lprcPosRect) { return 0; }
    int IDocHostShowUI.ShowMessage(IntPtr hwnd, string lpstrText, string lpstrCaption, int dwType, string lpstrHelpFile, int dwHelpContext, ref int lpResult) { return 0; }
    int IDocHostShowUI.ShowHelp(IntPtr hwnd, string pszHelpFile, int uCommand, int dwData, NativeMethods.NativeContextPoint ptMouse, object pDispatchObjectHit) { return 0; }
    int IDocHostUIHandler.ShowContextMenu(int dwID, ref NativeMethods.NativeContextPoint ppt, object pcmdtReserved, object pdispReserved) { return 0; }
    /// <summary>
    /// The size field must be filled in by the host, and the flags tell the browser how to present
    /// the document. The HRESULT is S_OK.
    /// </summary>
    int IDocHostUIHandler.GetHostInfo(ref NativeMethods.HostUiInfo pInfo) { pInfo.cbSize = Marshal.SizeOf((object) pInfo); pInfo.dwFlags = 0x4000C; return 0; }
    int IDocHostUIHandler.ShowUI(int dwID, IOleInPlaceActiveObject activeObject, IOleCommandTarget commandTarget, IOleInPlaceFrame frame, IOleInPlaceUIWindow doc) { return 0; }
    int IDocHostUIHandler.HideUI() { return 0; }
    int IDocHostUIHandler.UpdateUI() { return 0; }
    int IDocHostUIHandler.EnableModeless(bool fEnable) { return 0; }
    int IDocHostUIHandler.OnDocWindowActivate(bool fActivate) { return 0; }
    int IDocHostUIHandler.OnFrameWindowActivate(bool fActivate) { return 0; }
    int IDocHostUIHandler.ResizeBorder(ref NativeMethods.NativeRect rect, IOleInPlaceUIWindow doc, bool fFrameWindow) { return 0; }
    int IDocHostUIHandler.TranslateAccelerator(ref NativeMethods.NativeMsg msg, ref Guid group, uint nCmdID) { return 0; }
    int IDocHostUIHandler.GetOptionKeyPath(out string key, uint dw) { key = null; return 0; }
    int IDocHostUIHandler.GetDropTarget(System.Windows.Forms.IDropTarget pDropTarget, out System.Windows.Forms.IDropTarget ppDropTarget) { ppDropTarget = null; return 0; }
    int IDocHostUIHandler.GetExternal(out object ppDispatch) { ppDispatch = null; return 0; }
    int IDocHostUIHandler.TranslateUrl(uint dwTranslate, string strURLIn, out string pstrURLOut) { pstrURLOut = null; return 0; }
    int IDocHostUIHandler.FilterDataObject(System.Runtime.InteropServices.ComTypes.IDataObject pDO, out System.Runtime.InteropServices.ComTypes.IDataObject ppDORet) { ppDORet = null; return 0; }
    /// <summary>
    /// No command groups are supported, so every status query reports "not supported".
    /// </summary>
    int IOleCommandTarget.QueryStatus(IntPtr commandGroup, uint commandCount, IntPtr commands, IntPtr output) { return OLECMDERR_E_NOTSUPPORTED; }
    /// <summary>
    /// Every Exec call reports "unknown group", which leaves commands to the browser's default
    /// handling.
    /// </summary>
    int IOleCommandTarget.Exec(IntPtr commandGroup, uint commandCount, uint commandParameters, IntPtr input, IntPtr output) { return OLECMDERR_E_UNKNOWNGROUP; }

    /// <summary>
    /// Hands out this object under a fixed set of service and interface IDs. Any other request gets
    /// E_NOINTERFACE (0x80004002) with a null pointer, so the browser falls back to its own
    /// handling. The first branch needs both the service and the interface ID to match, while the
    /// later branches check only the interface ID.
    /// </summary>
    int Syteren.HtmlCaptureNet.IE.IServiceProvider.QueryService(ref Guid guidService, ref Guid riid, out IntPtr ppvObject) {
        ppvObject = IntPtr.Zero;
        int result = unchecked((int) 0x80004002);
        // The order of the branches matters. A request that matches the first pair never reaches
        // the interface-only checks below.
        if (guidService == GuidRegistry.ClassGuid07 && riid == GuidRegistry.ClassGuid07) {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IAuthenticate));
            result = 0;
        } else if (riid == GuidRegistry.ClassGuid18) {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IInternetSecurityManager));
            result = 0;
        } else if (riid == GuidRegistry.ClassGuid09) {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IHttpSecurity));
            result = 0;
        } else if (riid == GuidRegistry.ClassGuid10) {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(INewWindowManager));
            result = 0;
        } else if (riid == GuidRegistry.ClassGuid08) {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IWindowForBindingUI));
            result = 0;
        }

        return result;
    }

    /// <summary>
    /// Gets a window handle used for displaying dialog boxes or message boxes that take effect over a particular window.
    /// </summary>
    /// <param name="rguidReason">The rguidReason.</param>
    /// <param name="phWnd">A pointer for the window.</param>
    /// <returns>The result code.</returns>
    int IWindowForBindingUI.GetWindow(ref Guid rguidReason, ref IntPtr phWnd) { phWnd = IntPtr.Zero; return 1; }

    #endregion

    /// <summary>
    /// Gets an image of the specified object.
    /// </summary>
    /// <param name="viewObject">The view Object.</param>
    /// <param name="size">The size to capture.</param>
    /// <returns>The bitmap of the image requested.</returns>
    private Bitmap GetPageImage(IViewObject viewObject, Size size) {
        // The bitmap is cleared to white first, so areas the page leaves unpainted come out white
        // instead of transparent.
        Bitmap image = new Bitmap(size.Width, size.Height);
        Graphics graphics = Graphics.FromImage(image);
        try {
            graphics.Clear(Color.White);
            // The device context must be released before the Graphics object is used or disposed.
            // GDI+ calls on a Graphics whose HDC is held will fail.
            IntPtr deviceContext = graphics.GetHdc();
            // The drawing bounds match the bitmap size exactly, so the page is scaled to fill the
            // whole requested area.
            NativeMethods.NativeRect bounds = new NativeMethods.NativeRect(0, 0, size.Width, size.Height);
            int result = viewObject.Draw(
                (uint) DVASPECT.DVASPECT_CONTENT, // Draw whole page.
                -1,
                IntPtr.Zero, // Parameter not used.
                IntPtr.Zero, // Target device information.
                IntPtr.Zero, // Target device context.
                deviceContext, // Device context to draw to.
                ref bounds, // Bounds to draw in.
                IntPtr.Zero, // Parameter not used.
                IntPtr.Zero, // Parameter not used.
                0
            );
            graphics.ReleaseHdc(deviceContext);
            if (result < 0) {
                image.Dispose();
                throw new HtmlCaptureException("Unable to draw the page image.");
            }
        } finally {
            graphics.Dispose();
        }

        return image;
    }

    private void Completed(CompleteEventArgs e) {
        this.navigated = false;
    }

    private void fire_OnProgress(IndexEventArgs e) {
    }

    private void fire_OnStatusText(TextEventArgs e) {
    }

}
