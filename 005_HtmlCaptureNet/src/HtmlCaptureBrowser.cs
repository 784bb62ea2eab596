/*
 * Hosts a COM browser object as an embedded OLE object with no visible window, loads either a URL
 * or a raw HTML string into it, and renders the resulting document into a Bitmap. ApplySettings
 * must run first. It creates the object, makes this instance its client site, activates it in
 * place, subscribes to its event interface and applies proxy and cookie settings. NavigateTo,
 * LoadHtml, Reset and CaptureImage throw until then. The busy flag is set when a load starts and
 * cleared by Reset or by DocumentComplete for the top-level object, so callers poll IsBusy before
 * capturing. The OLE and document-host interfaces return fixed results so the object runs without
 * any user interface.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Xml;
using Syteren.HtmlCaptureNet;
using Syteren.HtmlCaptureNet.IE;
using ComTypes = System.Runtime.InteropServices.ComTypes;

/// <summary>
/// Implementing the site and host interfaces on this one object lets the browser object find each
/// of them by querying the client site handed to it in ApplySettings.
/// </summary>
internal class HtmlCaptureBrowser : VisualElement, IDisposable, IBrowser, DWebBrowserEvents2, IDocHostShowUI, IDocHostUIHandler, IOleClientSite, IOleCommandTarget, IOleInPlaceSite, Syteren.HtmlCaptureNet.IE.IServiceProvider, IWindowForBindingUI
{
    #region Constants
    /// <summary>
    /// HRESULT values returned to COM callers; they are negative as int, hence the unchecked casts.
    /// </summary>
    private const int E_NOINTERFACE = unchecked((int)0x80004002);
    private const int OLECMDERR_E_NOTSUPPORTED = unchecked((int)0x80040100);
    private const int OLECMDERR_E_UNKNOWNGROUP = unchecked((int)0x80040104);
    /// <summary>
    /// Verb passed to DoVerb in ApplySettings to activate the object in place.
    /// </summary>
    private const int OLEIVERB_INPLACEACTIVATE = -5;
    /// <summary>
    /// Passed as the Navigate Flags argument so the navigation stays out of the history list.
    /// </summary>
    private const int NAV_NO_HISTORY = 2;
    /// <summary>
    /// Bit flags combined in GetHostInfo, so each must stay a distinct bit.
    /// </summary>
    private const int DOCHOSTUIFLAG_NO3DBORDER = 0x0004;
    private const int DOCHOSTUIFLAG_SCROLL_NO = 0x0008;
    private const int DOCHOSTUIFLAG_THEME = 0x40000;
    #endregion

    #region Fields
    /// <summary>
    /// Null until ApplySettings and again after Dispose; the public methods that use it check
    /// initialized first.
    /// </summary>
    private IWebBrowser2 browser;
    /// <summary>
    /// Kept from ApplySettings; NavigateTo reads the body and headers from it and CaptureImage
    /// reads viewport size and zoom.
    /// </summary>
    private CaptureSettings settings;
    /// <summary>
    /// Set only at the end of ApplySettings and cleared by Dispose; while true, ApplySettings
    /// returns early and keeps the first settings.
    /// </summary>
    private bool initialized;
    /// <summary>
    /// True from a successful NavigateTo or LoadHtml until Reset or a top-level DocumentComplete.
    /// </summary>
    private bool busy;
    /// <summary>
    /// Connection id from Advise in ApplySettings; Dispose needs it for Unadvise.
    /// </summary>
    private int cookie;
    /// <summary>
    /// Stays null unless ApplySettings installs it after the OS version check fails; Dispose
    /// uninstalls it.
    /// </summary>
    private KeyboardHook keyboardHook;
    /// <summary>
    /// Shared by Draw, GetBounds and GetClipRegion; ClearChildren disposes it and sets it to null.
    /// </summary>
    protected GraphicsPath outlinePath = new GraphicsPath();
    #endregion

    #region Public Methods
    /// <summary>
    /// Returns the field itself rather than a copy, so changes a caller makes show up in later
    /// drawing and bounds.
    /// </summary>
    public GraphicsPath GetOutlinePath()
    {
        return this.outlinePath;
    }
    #endregion

    #region Override Methods
    /// <summary>
    /// Paint the window info to the specified <see cref="Graphics"/> surface.
    /// </summary>
    /// <param name="event">A <see cref="PaintEventArgs"/> object that contains information about the paint event.</param>
    public override void Draw(PaintEventArgs @event)
    {
        // Prepare
        var graphics = @event.Graphics;
        // The element transform is set on the Graphics so the untransformed path is drawn in its
        // placed position; the fill comes first so the border is drawn over it.
        graphics.Transform = GetTransform();
        SolidBrush bkgBrush = new SolidBrush(serializer.Fill.Color);
        @event.Graphics.FillPath(bkgBrush, outlinePath);
        Pen pen = new Pen(serializer.Border.Color, (float)serializer.BorderWidth);
        @event.Graphics.DrawPath(pen, outlinePath);
    }

    /// <summary>
    /// Passing the transform to GetBounds gives transformed bounds without changing the stored
    /// path.
    /// </summary>
    public override RectangleF GetBounds()
    {
        GraphicsPath path = this.outlinePath;
        return path.GetBounds(GetTransform());
    }

    public override Region GetClipRegion()
    {
        // Clone first, because Transform changes a path in place and applying it to the field
        // would compound on every call.
        GraphicsPath path = (GraphicsPath)this.outlinePath.Clone();
        path.Transform(GetTransform());
        return new Region(path);
    }
    #endregion

    #region Protected Methods
    /// <summary>
    /// When overridden in a derived class, runs after the object
    /// has been loaded or changed.
    /// </summary>
    protected virtual void OnLoaded()
    {

    }

    /// <summary>
    /// When overridden in a derived class, reads the information
    /// from the node and initializes the object.
    /// </summary>
    /// <param name="node"></param>
    protected override void LoadChildren(XmlNode node)
    {
        // Children are loaded before OnLoaded runs, so overrides see the loaded state.
        base.LoadChildren(node);

        OnLoaded();
    }
    #endregion

    #region Virtual Methods
    /// <summary>
    /// Releases the outline path and clears the children.
    /// </summary>
    protected override void ClearChildren()
    {
        // The path is disposed before the reference is dropped, releasing its GDI+ resources.
        if (outlinePath != null)
            outlinePath.Dispose();
        outlinePath = null;

        base.ClearChildren();
    }
    /// <summary>
    /// Runs <see cref="OnLoaded"/> and raises the changed notification.
    /// </summary>
    protected override void RaiseChanged()
    {
        // OnLoaded runs before the base notification, so listeners see the updated state.
        OnLoaded();
        base.RaiseChanged();
    }
    #endregion

    #region IBrowser Members
    public void ApplySettings(CaptureSettings settings)
    {
        // A second call returns here and changes nothing, including the stored settings.
        if (initialized)
            return;
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993293), new object[0]);

        this.settings = settings;
        // The true argument makes GetTypeFromCLSID throw when the class is not registered.
        Type browserType = Type.GetTypeFromCLSID(GuidRegistry.ClassGuid01, true);
        object instance = Activator.CreateInstance(browserType);

        IOleObject oleObject = instance as IOleObject;
        // The client site is set before DoVerb so the object can query this instance for host
        // interfaces during activation.
        oleObject.SetClientSite(this);
        oleObject.SetHostNames(StringTable.ResolveString(-1508993386), string.Empty);
        NativeMethods.NativeMsg msg = default(NativeMethods.NativeMsg);
        NativeMethods.NativeRect rect = new NativeMethods.NativeRect(0, 0, 0, 0);
        // The empty message and zero rectangle are accepted because the in-place site methods
        // below return success for every request.
        oleObject.DoVerb(OLEIVERB_INPLACEACTIVATE, ref msg, this, 0, IntPtr.Zero, ref rect);

        browser = instance as IWebBrowser2;

        // Connect to DWebBrowserEvents2.
        ComTypes.IConnectionPointContainer container = (ComTypes.IConnectionPointContainer)instance;
        Guid g = typeof(DWebBrowserEvents2).GUID;
        ComTypes.IConnectionPoint connectionPoint = null;
        container.FindConnectionPoint(ref g, out connectionPoint);
        // Advise registers this instance as the event sink; the returned cookie identifies that
        // connection for Unadvise.
        connectionPoint.Advise(this, out cookie);

        // The object is kept at 1x1; Silent = true stops it from showing dialog boxes.
        browser.Width = 1;
        browser.Height = 1;
        browser.Silent = true;

        if (!OsVersionCheck.IsVistaOrLater())
        {
            keyboardHook = new KeyboardHook();
            keyboardHook.Install();
        }

        // The connection setting is applied before any navigation, as either the given proxy host
        // and port or a direct connection.
        if (!settings.GetProxy().IsEmpty)
            InternetSession3.ApplyProxy(settings.GetProxy().HostName, settings.GetProxy().Port);
        else
            InternetSession3.ApplyDirectConnection();

        // Each cookie key is passed with its value; an empty collection applies none.
        foreach (string name in settings.GetCookies().GetKeys())
            InternetSession3.SyncCookies(name, settings.GetCookies()[name]);

        // Set last, so if any earlier step throws, initialized stays false and a later call
        // repeats the whole setup.
        initialized = true;
    }

    /// <summary>
    /// Requires ApplySettings and no load in progress; both cases throw InvalidOperationException.
    /// </summary>
    public void NavigateTo(string url)
    {
        if (!initialized)
            throw new InvalidOperationException(StringTable.ResolveString(-1508993396));
        if (busy)
            throw new InvalidOperationException(StringTable.ResolveString(-1508993367));

        string headers = string.Empty;
        // The extra header text goes in only when a body exists: a 5-byte body gives that prefix
        // plus the caller's headers, while a null or empty body gives the caller's headers alone.
        if (settings.GetBody() != null && settings.GetBody().Length != 0)
            headers += StringTable.ResolveString(-1508993471);
        headers += settings.GetHeaders();

        // Navigate takes its optional arguments as ref object, so each value is boxed into a local
        // first.
        object flags = NAV_NO_HISTORY;
        object targetFrameName = string.Empty;
        object postData = settings.GetBody();
        object headersData = headers;
        browser.Navigate(url, ref flags, ref targetFrameName, ref postData, ref headersData);
        // Set only after Navigate returns, so a throwing Navigate leaves busy false.
        busy = true;
    }

    public void LoadHtml(string html)
    {
        if (!initialized)
            throw new InvalidOperationException(StringTable.ResolveString(-1508993396));
        if (busy)
            throw new InvalidOperationException(StringTable.ResolveString(-1508993367));
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993511), new object[0]);

        // Stops whatever the object is doing before the document is written to.
        Reset();

        // Get document
        IHTMLDocument2 document = browser.Document as IHTMLDocument2;

        #region Sanity check
        if (document == null)
            throw new HtmlCaptureException(StringTable.ResolveString(-1508993500));
        #endregion

        // write takes an object array, so the whole HTML string goes in as its single element;
        // busy then waits for DocumentComplete.
        document.write(new object[] { html });
        busy = true;
    }

    public void Reset()
    {
        // The log call comes before the initialized check, so it is written even when Reset then
        // throws.
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993083), new object[0]);
        if (!initialized)
            throw new InvalidOperationException(StringTable.ResolveString(-1508993396));

        busy = false;
        browser.Stop();
    }

    public bool IsBusy()
    {
        return busy;
    }

    /// <summary>
    /// Busy is not checked here, so a capture taken during a load shows whatever has rendered so
    /// far.
    /// </summary>
    public Bitmap CaptureImage()
    {
        if (!initialized)
            throw new InvalidOperationException(StringTable.ResolveString(-1508993396));
        TraceLogger.LogVerbose(StringTable.ResolveString(-1508993028), new object[0]);

        // Get document
        IHTMLDocument2 document = browser.Document as IHTMLDocument2;

        #region Sanity check
        if (document == null)
            throw new HtmlCaptureException(StringTable.ResolveString(-1508993500));
        #endregion

        IHTMLWindow2 window = document.parentWindow;

        #region Sanity check
        if (window == null)
            throw new HtmlCaptureException(StringTable.ResolveString(-1508993128));
        #endregion

        IHTMLElement2 body = document.body as IHTMLElement2;
        // With no body element, a blank bitmap of viewport × zoom is returned without drawing or
        // overlay: 800×600 at zoom 1.5 gives 1200×900.
        if (body == null)
        {
            int blankWidth = (int)Math.Round((double)(settings.GetViewportSize().Width * settings.GetZoomFactor()));
            int blankHeight = (int)Math.Round((double)(settings.GetViewportSize().Height * settings.GetZoomFactor()));
            return new Bitmap(blankWidth, blankHeight);
        }

        // Only a body that supports IHTMLBodyElement has its scroll attribute set before drawing.
        if (body is IHTMLBodyElement)
            (body as IHTMLBodyElement).scroll = StringTable.ResolveString(-1508993089);

        // Negative viewport sizes are clamped to 0 before scaling, and Math.Round rounds halves to
        // even: width 335 at zoom 1.5 is 502.5, which becomes 502.
        int width = (int)Math.Round((double)(Math.Max(0, settings.GetViewportSize().Width) * settings.GetZoomFactor()));
        int height = (int)Math.Round((double)(Math.Max(0, settings.GetViewportSize().Height) * settings.GetZoomFactor()));
        IViewObject viewObject = document as IViewObject;
        Bitmap image = DrawDocument(viewObject, new Size(width, height));
        // The overlay is applied to the drawn image only when Licensing.IsValid returns false.
        if (!Licensing.IsValid())
            ImageOverlay.ApplyOverlay(image);
        return image;
    }

    /// <summary>
    /// These explicit members do nothing: RunReadyScript returns an empty string, GetDocumentHandle
    /// returns zero, and handlers passed to the Add and Remove methods are not stored, so they are
    /// never called.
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
    #endregion

    #region IDisposable Members
    /// <summary>
    /// Returns early before ApplySettings and after an earlier Dispose. Otherwise it finds the same
    /// connection point again, unadvises with the saved cookie, clears the client site so the
    /// object drops its reference to this instance, removes the keyboard hook and resets
    /// initialized so ApplySettings can run again.
    /// </summary>
    void IDisposable.Dispose()
    {
        // Disconnect from DWebBrowserEvents2 in case the browser has been created.
        if (!initialized)
            return;

        // Declare cp.
        ComTypes.IConnectionPointContainer cp = browser as ComTypes.IConnectionPointContainer;

        // Get the GUID
        Guid g = typeof(DWebBrowserEvents2).GUID;

        // Get the connection point.
        ComTypes.IConnectionPoint connectionPoint = null;
        cp.FindConnectionPoint(ref g, out connectionPoint);

        // Disconnect from the connection point, using the connection.
        connectionPoint.Unadvise(cookie);

        (browser as IOleObject).SetClientSite(null);
        if (keyboardHook != null)
        {
            keyboardHook.Uninstall();
            keyboardHook = null;
        }

        // Reset controls.
        browser = null;

        initialized = false;
    }
    #endregion
    #region IWebBrowserEvents2 Members
    void DWebBrowserEvents2.StatusTextChange(string Text)
    {
        // Status text is wrapped and passed to OnStatusTextChanged, which does nothing with it.
        OnStatusTextChanged(new TextEventArgs(Text));
    }
    void DWebBrowserEvents2.ProgressChange(int Progress, int ProgressMax)
    {
        // The index passed on is Progress modulo 100, so 250 gives 50; ProgressMax is not used.
        OnProgressChanged(new IndexEventArgs(Progress % 100));
    }
    /// <summary>
    /// This event and the other empty handlers below are accepted and ignored.
    /// </summary>
    void DWebBrowserEvents2.CommandStateChange(long Command, bool Enable)
    {

    }
    void DWebBrowserEvents2.DownloadBegin()
    {

    }
    void DWebBrowserEvents2.DownloadComplete()
    {

    }
    void DWebBrowserEvents2.TitleChange(string Text)
    {

    }
    void DWebBrowserEvents2.PropertyChange(string szProperty)
    {

    }
    void DWebBrowserEvents2.BeforeNavigate2(
         object pDisp,
         ref object URL,
         ref object Flags,
         ref object TargetFrameName,
         ref object PostData,
         ref object Headers,
         ref bool Cancel)
    {

    }
    void DWebBrowserEvents2.NewWindow2(ref object ppDisp, ref bool Cancel)
    {

    }
    void DWebBrowserEvents2.NavigateComplete2(object pDisp, ref object URL)
    {

    }
    /// <summary>
    /// DocumentComplete fires for each frame with that frame's browser as pDisp; only the top-level
    /// object equals browser, so frame completions leave busy set.
    /// </summary>
    void DWebBrowserEvents2.DocumentComplete(object pDisp, ref object URL)
    {
        if (!browser.Equals(pDisp))
            return;

        OnDocumentCompleted(new CompleteEventArgs(Status.Ok));
    }
    void DWebBrowserEvents2.OnQuit()
    {

    }
    void DWebBrowserEvents2.OnVisible(bool Visible)
    {

    }
    void DWebBrowserEvents2.OnToolBar(bool ToolBar)
    {

    }
    void DWebBrowserEvents2.OnMenuBar(bool MenuBar)
    {

    }
    void DWebBrowserEvents2.OnStatusBar(bool StatusBar)
    {

    }
    void DWebBrowserEvents2.OnFullScreen(bool FullScreen)
    {

    }
    void DWebBrowserEvents2.OnTheaterMode(bool TheaterMode)
    {

    }
    void DWebBrowserEvents2.WindowSetResizable(bool Resizable)
    {

    }
    void DWebBrowserEvents2.WindowSetLeft(int Left)
    {

    }
    void DWebBrowserEvents2.WindowSetTop(int Top)
    {

    }
    void DWebBrowserEvents2.WindowSetWidth(int Width)
    {

    }
    void DWebBrowserEvents2.WindowSetHeight(int Height)
    {

    }
    void DWebBrowserEvents2.WindowClosing(bool IsChildWindow, ref bool Cancel)
    {

    }
    void DWebBrowserEvents2.ClientToHostWindow(ref long CX, ref long CY)
    {

    }
    void DWebBrowserEvents2.SetSecureLockIcon(int SecureLockIcon)
    {

    }
    void DWebBrowserEvents2.FileDownload(ref bool Cancel)
    {

    }
    void DWebBrowserEvents2.NavigateError(object pDisp, ref object URL, ref object Frame, ref object StatusCode, ref bool Cancel)
    {

    }
    void DWebBrowserEvents2.PrintTemplateInstantiation(object pDisp)
    {

    }
    void DWebBrowserEvents2.PrintTemplateTeardown(object pDisp)
    {

    }
    void DWebBrowserEvents2.UpdatePageStatus(object pDisp, ref object nPage, ref object fDone)
    {

    }
    void DWebBrowserEvents2.PrivacyImpactedStateChange(bool bImpacted)
    {

    }
    void DWebBrowserEvents2.NewWindow3(ref object ppDisp, ref bool Cancel, uint dwFlags, String bstrUrlContext, String bstrUrl)
    {

    }
    #endregion
    #region IOleClientSite Members
    /// <summary>
    /// The client site methods return S_OK and set any output to null.
    /// </summary>
    int IOleClientSite.SaveObject()
    {
        return 0; // S_OK
    }
    int IOleClientSite.GetMoniker(
        uint dwAssign,
        uint dwWhichMoniker,
        out ComTypes.IMoniker ppmk)
    {
        ppmk = null;
        return 0; // S_OK
    }
    int IOleClientSite.GetContainer(
        out IOleContainer ppContainer)
    {
        ppContainer = null;
        return 0; // S_OK
    }
    int IOleClientSite.ShowObject()
    {
        return 0; // S_OK
    }
    int IOleClientSite.OnShowWindow(bool fShow)
    {
        return 0; // S_OK
    }
    int IOleClientSite.RequestNewObjectLayout()
    {
        return 0; // S_OK
    }
    #endregion
    #region IOleInPlaceSite Members
    /// <summary>
    /// Each in-place site method returns 0; GetWindow does not write a window handle into phwnd.
    /// </summary>
    int IOleInPlaceSite.GetWindow(ref IntPtr phwnd)
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.ContextSensitiveHelp(bool fEnterMode)
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.CanInPlaceActivate()
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.OnInPlaceActivate()
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.OnUIActivate()
    {
        return 0; // Silence errors
    }
    /// <summary>
    /// No frame or document window is supplied, and the position and clip rectangles are left as
    /// passed.
    /// </summary>
    int IOleInPlaceSite.GetWindowContext(
        out IOleInPlaceFrame ppFrame,
        out IOleInPlaceUIWindow ppDoc,
        ref NativeMethods.NativeRect lprcPosRect,
        ref NativeMethods.NativeRect lprcClipRect,
        IntPtr lpFrameInfo)
    {
        ppFrame = null;
        ppDoc = null;
        return 0; // Silence errors
    }
    int IOleInPlaceSite.Scroll(
        ref NativeMethods.NativeScrollInfo scrollExtant)
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.OnUIDeactivate(bool fUndoable)
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.OnInPlaceDeactivate()
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.DiscardUndoState()
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.DeactivateAndUndo()
    {
        return 0; // Silence errors
    }
    int IOleInPlaceSite.OnPosRectChange(
        ref NativeMethods.NativeRect lprcPosRect)
    {
        return 0; // Silence errors
    }
    #endregion
    #region IDocHostShowUI Members
    /// <summary>
    /// Returning S_OK tells the browser the host handled the message, so no message box appears;
    /// lpResult is not set.
    /// </summary>
    int IDocHostShowUI.ShowMessage(
        IntPtr hwnd,
        string lpstrText,
        string lpstrCaption,
        int dwType,
        string lpstrHelpFile,
        int dwHelpContext,
        ref int lpResult)
    {
        return 0; // S_OK
    }
    int IDocHostShowUI.ShowHelp(
        IntPtr hwnd,
        string pszHelpFile,
        int uCommand,
        int dwData,
        NativeMethods.NativeContextPoint ptMouse,
        object pDispatchObjectHit)
    {
        // ShowHelp likewise reports success, so no help is shown.
        return 0; // S_OK
    }
    #endregion
    #region IDocHostUIHandler Members
    int IDocHostUIHandler.ShowContextMenu(
        int dwID,
        ref NativeMethods.NativeContextPoint pt,
        object pcmdtReserved,
        object pdispReserved)
    {
        // Disable default WebBrowser context menu
        return 0; // S_OK
    }
    int IDocHostUIHandler.GetHostInfo(ref NativeMethods.HostUiInfo info)
    {
        // dwSize must hold the marshalled size of the structure; the combined flags come to 0x4 |
        // 0x8 | 0x40000 = 0x4000C.
        info.dwSize = Marshal.SizeOf(info);
        info.dwFlags = DOCHOSTUIFLAG_NO3DBORDER |
                DOCHOSTUIFLAG_SCROLL_NO |
                DOCHOSTUIFLAG_THEME;
        return 0; // S_OK
    }
    int IDocHostUIHandler.ShowUI(
        int dwID,
        IOleInPlaceActiveObject activeObject,
        IOleCommandTarget commandTarget,
        IOleInPlaceFrame frame,
        IOleInPlaceUIWindow doc)
    {
        // These handler methods return S_OK; a null output leaves the matching feature unused.
        return 0; // S_OK
    }
    int IDocHostUIHandler.HideUI()
    {
        return 0; // S_OK
    }
    int IDocHostUIHandler.UpdateUI()
    {
        return 0; // S_OK
    }
    int IDocHostUIHandler.EnableModeless(bool fEnable)
    {
        return 0; // S_OK
    }
    int IDocHostUIHandler.OnDocWindowActivate(bool fActivate)
    {
        return 0; // S_OK
    }
    int IDocHostUIHandler.OnFrameWindowActivate(bool fActivate)
    {
        return 0; // S_OK
    }
    int IDocHostUIHandler.ResizeBorder(
        ref NativeMethods.NativeRect rect,
        IOleInPlaceUIWindow doc,
        bool fFrameWindow)
    {
        return 0; // S_OK
    }
    int IDocHostUIHandler.TranslateAccelerator(
        ref NativeMethods.NativeMsg msg,
        ref Guid group,
        uint nCmdID)
    {
        // S_OK here reports the keystroke as handled, so the browser does no further processing of
        // it.
        return 0; // S_OK
    }
    int IDocHostUIHandler.GetOptionKeyPath(
        out string pchKey,
        uint dw)
    {
        pchKey = null;
        return 0; // S_OK
    }
    int IDocHostUIHandler.GetDropTarget(
        IDropTarget pDropTarget,
        out IDropTarget ppDropTarget)
    {
        ppDropTarget = null;
        return 0; // S_OK
    }
    int IDocHostUIHandler.GetExternal(out object ppDispatch)
    {
        ppDispatch = null;
        return 0; // S_OK
    }
    int IDocHostUIHandler.TranslateUrl(
        uint dwTranslate,
        string strUrlIn,
        out string pstrUrlOut)
    {
        pstrUrlOut = null;
        return 0; // S_OK
    }
    int IDocHostUIHandler.FilterDataObject(
        ComTypes.IDataObject pDO,
        out ComTypes.IDataObject ppDORet)
    {
        ppDORet = null;
        return 0; // S_OK
    }
    #endregion
    #region IOleCommandTarget Members
    int IOleCommandTarget.QueryStatus(
        IntPtr pguidCmdGroup,
        uint cCmds,
        IntPtr prgCmds,
        IntPtr pCmdText)
    {

        // Every command status query reports the command as unsupported.
        return OLECMDERR_E_NOTSUPPORTED;
    }
    int IOleCommandTarget.Exec(
        IntPtr pguidCmdGroup,
        uint nCmdID,
        uint nCmdexecopt,
        IntPtr pvaIn,
        IntPtr pvaOut)
    {
        // Every Exec call reports its command group as unknown, whatever the group or command.
        return OLECMDERR_E_UNKNOWNGROUP;
    }
    #endregion
    #region IServiceProvider Members
    int Syteren.HtmlCaptureNet.IE.IServiceProvider.QueryService(
        ref Guid guidService,
        ref Guid riid,
        out IntPtr ppvObject)
    {
        // Silence errors
        ppvObject = IntPtr.Zero;
        int hr = E_NOINTERFACE;
        // The first branch needs both the service and interface GUIDs to match; the others check
        // only riid. A match returns a COM interface pointer for this object typed as the listed
        // interface, and any other request returns E_NOINTERFACE with a zero pointer.
        if (guidService == GuidRegistry.ClassGuid07 && riid == GuidRegistry.ClassGuid07)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IAuthenticate));
            hr = 0;
        }
        else if (riid == GuidRegistry.ClassGuid18)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IInternetSecurityManager));
            hr = 0;
        }
        else if (riid == GuidRegistry.ClassGuid09)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IHttpSecurity));
            hr = 0;
        }
        else if (riid == GuidRegistry.ClassGuid10)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(INewWindowManager));
            hr = 0;
        }
        else if (riid == GuidRegistry.ClassGuid08)
        {
            ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IWindowForBindingUI));
            hr = 0;
        }
        return hr;
    }
    #endregion
    #region IWindowForBindingUI Members
    int IWindowForBindingUI.GetWindow(
        ref Guid rguidReason,
        ref IntPtr phwnd)
    {
        phwnd = IntPtr.Zero;
        // Returns S_FALSE with no window handle.
        return 1; // S_FALSE
    }
    #endregion
    #region Private Methods
    /// <summary>
    /// Renders the view object's content into a new bitmap of the given size through a GDI device
    /// context.
    /// </summary>
    private Bitmap DrawDocument(IViewObject viewObject, Size size)
    {
        Bitmap result = new Bitmap(size.Width, size.Height);
        using (Graphics graphics = Graphics.FromImage(result))
        {
            // The white fill stays wherever the document paints nothing.
            graphics.Clear(Color.White);    // default blank

            IntPtr hdc = graphics.GetHdc();
            NativeMethods.NativeRect rect = new NativeMethods.NativeRect(0, 0, size.Width, size.Height);
            // Aspect 1 is content and index -1 means the whole object; the rectangle covers the
            // whole bitmap.
            int hr = viewObject.Draw(1, -1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, hdc, ref rect, IntPtr.Zero, IntPtr.Zero, 0);
            // The HDC is released before the result is checked, since the Graphics object cannot
            // be used while the handle is held.
            graphics.ReleaseHdc(hdc);
            // A negative HRESULT disposes the bitmap and is rethrown as an exception; success or
            // S_FALSE returns it.
            if (hr < 0)
            {
                result.Dispose();
                Marshal.ThrowExceptionForHR(hr);
            }
        }
        return result;
    }

    private void OnDocumentCompleted(CompleteEventArgs result)
    {
        // Only busy is cleared; the completion status is not examined.
        busy = false;
    }
    private void OnProgressChanged(IndexEventArgs ex)
    {
    }
    private void OnStatusTextChanged(TextEventArgs ex)
    {
    }
    #endregion
}
