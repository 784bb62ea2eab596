/*
 * Hosts a COM browser object inside a scene item that also draws itself as a filled, outlined
 * path, and captures the loaded page into a bitmap. ApplySettings must run first: it creates the
 * browser, makes this object its client site, activates it in place, subscribes to its
 * DWebBrowserEvents2 events and applies proxy and cookie settings through InternetSession3.
 * NavigateTo or LoadHtml then starts a load and sets a busy flag. DocumentComplete for the
 * top-level browser clears that flag through OnComplete, and Reset also clears it. CaptureImage
 * draws the current document through IViewObject at the viewport size times the zoom factor, and
 * Dispose undoes the event subscription and the client site.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using System.Xml;

using Syteren.HtmlCaptureNet;
using Syteren.HtmlCaptureNet.IE;

using System.Runtime.InteropServices.ComTypes;

using IServiceProvider = Syteren.HtmlCaptureNet.IE.IServiceProvider;

/// <summary>
/// The browser calls back into the explicit interface members below because ApplySettings registers
/// this instance as its client site, its in-place site and its event sink.
/// </summary>
class CaptureComponent : TransformableItem, IDisposable, IBrowser, DWebBrowserEvents2, IDocHostUIHandler, IOleClientSite, IOleInPlaceSite, IServiceProvider, IWindowForBindingUI, IOleCommandTarget, IDocHostShowUI
{
	/// <summary>
	/// Verb passed to IOleObject.DoVerb in ApplySettings to activate the browser in place.
	/// </summary>
	private const int OLEIVERB_INPLACEACTIVATE = -5;
	/// <summary>
	/// Result of QueryService for every service it does not hand out.
	/// </summary>
	private const int E_NOINTERFACE = unchecked((int)0x80004002);
	/// <summary>
	/// Returned by both IOleCommandTarget members, so the browser finds no command supported by
	/// this host.
	/// </summary>
	private const int OLECMDERR_E_NOTSUPPORTED = unchecked((int)0x80040100);
	private const int OLECMDERR_E_UNKNOWNGROUP = unchecked((int)0x80040104);

	/// <summary>
	/// No 3D border, no scroll bars, themed controls
	/// </summary>
	private const int HOST_UI_FLAGS = 0x0004 | 0x0008 | 0x40000;

	/// <summary>
	/// Set once in ApplySettings and cleared in Dispose; the public operations check bInitialized
	/// before touching it.
	/// </summary>
	private IWebBrowser2 webBrowser = null;
	/// <summary>
	/// Kept from ApplySettings; NavigateTo reads the body and headers from it, and CaptureImage
	/// reads the viewport size and zoom factor.
	/// </summary>
	private CaptureSettings connectionSettings = null;

	/// <summary>
	/// Specifies whether the browser control is initialized
	/// </summary>
	private bool bInitialized = false;

	/// <summary>
	/// Specifies whether a instruction is currently running.
	/// </summary>
	private bool bRunning = false;

	/// <summary>
	/// unique id for connection point cookie
	/// </summary>
	private int eventCookie = 0;

	/// <summary>
	/// Installed only when OsVersionCheck.IsVistaOrLater returns false; Dispose uninstalls it.
	/// </summary>
	private KeyboardHook keyboardHook = null;

	/// <summary>
	/// Outline in item-local coordinates; Paint, GetBounds and GetClip each map it through
	/// GetWorldTransform. ClearChildren disposes it and sets it to null.
	/// </summary>
	protected GraphicsPath path = new GraphicsPath();

	/// <summary>
	/// constructor
	/// </summary>
	public CaptureComponent()
	{

	}

	/// <summary>
	/// A bare component, the browser a scene item drives, is not a drawn shape; it reports the
	/// window kind. Each shape derived from it reports its own kind.
	/// </summary>
	public override ShapeKind2 GetKind()
	{
		return ShapeKind2.Window;
	}

	public GraphicsPath GetOutline()
	{
		// Returns the stored path itself, so a caller that changes it changes what Paint draws.
		return path;
	}

	public override void Paint(PaintEventArgs e)
	{
		Graphics g = e.Graphics;
		// The world transform is set first, so both the fill and the outline below are drawn from
		// the local path in world coordinates.
		g.Transform = GetWorldTransform();

		// The fill comes before the stroke, so the outline sits on top of it.
		SolidBrush myBrush = new SolidBrush(this.Persister.FillStyle.Shade);
		e.Graphics.FillPath(myBrush, path);

		Pen p = new Pen(Persister.LineStyle.Shade, (float)Persister.LineWidth);
		e.Graphics.DrawPath(p, path);
	}

	#region Engine Base class functions

	/// <summary>
	/// Hook for derived items; runs after child nodes load and before the base class handles a
	/// value change.
	/// </summary>
	protected virtual void ResetState()
	{

	}

	protected override void LoadChildNodes(XmlNode xmlScript)
	{
		base.LoadChildNodes(xmlScript);
		// The reset runs after the base load, so derived state is rebuilt from the values just
		// loaded.
		ResetState();
	}


	protected override void ClearChildren()
	{
		// The null check makes a second ClearChildren call pass over the disposal.
		if (path != null)
		{
			path.Dispose();
			path = null;
		}
		base.ClearChildren();
	}

	protected override void OnValueChanged()
	{
		// The reset runs before the base class handles the change.
		ResetState();

		base.OnValueChanged();
	}

	public override RectangleF GetBounds()
	{
		GraphicsPath outline = this.path;
		// Bounds of the transformed path, so a rotated or scaled item reports its axis-aligned box
		// in world space.
		return outline.GetBounds(GetWorldTransform());
	}

	public override Region GetClip()
	{
		// Works on a clone so the stored local path is not transformed in place; transforming the
		// original would move the outline for every later Paint.
		GraphicsPath clip = (GraphicsPath)this.path.Clone();
		clip.Transform(GetWorldTransform());
		return new Region(clip);
	}

	#endregion



	#region IBrowser methods

	/// <summary>
	/// This method is used to initialize the Browser control
	/// </summary>
	/// <param name="settings"> Settings to work upon </param>
	public void ApplySettings(CaptureSettings settings)
	{
		// A second call returns quietly and ignores the new settings.
		if (bInitialized) return;
		TraceLogger.LogVerbose("Initializing IE Web browser", new object[0]);

		connectionSettings = settings;

		// create a new instance of the Web Browser control
		Type t = Type.GetTypeFromCLSID(GuidRegistry.ClassGuid01, true);

		// The same instance is used below as IOleObject, IWebBrowser2 and
		// IConnectionPointContainer.
		Object obj = Activator.CreateInstance(t);
		IOleObject oleObject = obj as IOleObject;

		// The client site is set before DoVerb, so in-place activation finds this object's site
		// interfaces.
		oleObject.SetClientSite(this);

		// Reports the container name; the document name is empty.
		oleObject.SetHostNames("Syteren.com HtmlCapture.Net", string.Empty);

		NativeMethods.NativeMsg msg = new NativeMethods.NativeMsg();
		NativeMethods.NativeRect rc = new NativeMethods.NativeRect(0, 0, 0, 0);
		// An empty message and a zero-sized rectangle: activation without an input message or a
		// display area.
		oleObject.DoVerb(OLEIVERB_INPLACEACTIVATE, ref msg, this, 0, IntPtr.Zero, ref rc);

		webBrowser = obj as IWebBrowser2;

		// hook up to DWebBrowserEvents2 so we can receive some callbacks
		IConnectionPointContainer cpc = (IConnectionPointContainer)obj;
		Guid interfaceGuid = typeof(DWebBrowserEvents2).GUID;
		IConnectionPoint cp = null;
		cpc.FindConnectionPoint(ref interfaceGuid, out cp);
		// eventCookie identifies this subscription; Dispose passes it back to Unadvise.
		cp.Advise(this, out eventCookie);

		// The control itself stays one pixel square; the captured size comes from the viewport
		// settings in CaptureImage.
		webBrowser.Width = 1;
		webBrowser.Height = 1;
		webBrowser.Silent = true; // suppress script error dialogs and other notifications

		if (!OsVersionCheck.IsVistaOrLater())
		{
			keyboardHook = new KeyboardHook();
			keyboardHook.Install();
		}

		// initialize the connection settings
		if (!settings.GetProxy().IsEmpty)
		{
			// A non-empty proxy is applied by host and port; otherwise InternetSession3 is set to
			// a direct connection.
			InternetSession3.ApplyProxy(settings.GetProxy().HostName, settings.GetProxy().Port);
		}
		else
		{
			InternetSession3.ApplyDirectConnection();
		}

		foreach (string name in settings.GetCookies().GetNames())
		{
			// Each named cookie is handed to InternetSession3.SyncCookies in turn, before any page
			// is requested.
			InternetSession3.SyncCookies(name, settings.GetCookies()[name]);
		}

		// Set last, so an exception earlier leaves bInitialized false and a later call runs the
		// whole setup again.
		bInitialized = true;

	}

	/// <summary>
	/// Navigate the current Browser to the given address
	/// </summary>
	/// <param name="url">The address to be loaded</param>
	public void NavigateTo(string url)
	{
		if (!bInitialized)
		{
			throw new InvalidOperationException("Engine has not yet been initialized.");
		}

		if (bRunning)
		{
			throw new InvalidOperationException("Script is already running.");
		}

		string headers = string.Empty;
		// The extra header text from the string table is added only for a non-null, non-empty
		// body; the configured headers are then appended after it.
		if (connectionSettings.GetBody() != null && connectionSettings.GetBody().Length != 0)
		{
			headers += StringTable.ResolveString(-1508993471);
		}
		headers += connectionSettings.GetHeaders();

		object flags = 2; // navNoHistory
		// Navigate takes its optional arguments by reference as objects, so each one is boxed into
		// a local first.
		object targetFrame = string.Empty;
		object postData = connectionSettings.GetBody();
		object headersObject = headers;
		webBrowser.Navigate(url, ref flags, ref targetFrame, ref postData, ref headersObject);

		// Set only after Navigate returns, so a throwing Navigate leaves the engine not busy. The
		// top-level completion and Reset clear this flag.
		bRunning = true;
	}

	/// <summary>
	/// Load html contents into the current Browser
	/// </summary>
	/// <param name="htmlContent">The contents to be loaded</param>
	public void LoadHtml(string htmlContent)
	{
		if (!bInitialized)
		{
			throw new InvalidOperationException("Engine has not yet been initialized.");
		}

		if (bRunning)
		{
			throw new InvalidOperationException("Script is already running.");
		}

		TraceLogger.LogVerbose(StringTable.ResolveString(-1508993511), new object[0]);

		// Stops the browser before writing; the busy flag is already false at this point.
		Reset();

		// The document can be null, for example before any page exists; that case raises
		// HtmlCaptureException.
		IHTMLDocument2 document = webBrowser.Document as IHTMLDocument2;
		if (document == null)
		{
			throw new HtmlCaptureException(StringTable.ResolveString(-1508993500));
		}

		// write takes a variant array, so the whole HTML goes in as its single element; close then
		// ends the write stream.
		object[] content = new object[1];
		content[0] = htmlContent;
		document.write(content);
		document.close();

		// Busy until DocumentComplete for the top-level browser or a Reset.
		bRunning = true;
	}

	public void Reset()
	{
		// The log entry is written before the initialization check, so it appears even when Reset
		// then throws.
		TraceLogger.LogVerbose(StringTable.ResolveString(-1508993083), new object[0]);

		if (!bInitialized)
		{
			throw new InvalidOperationException("Engine has not yet been initialized.");
		}

		// The flag is cleared before Stop, so the engine reads as idle even if Stop throws.
		bRunning = false;
		webBrowser.Stop();
	}

	public bool IsBusy()
	{
		// True from a successful NavigateTo or LoadHtml until the top-level DocumentComplete or
		// Reset.
		return bRunning;
	}

	/// <summary>
	/// Take a picture of the current page
	/// </summary>
	/// <returns>The newly created bitmap object</returns>
	public Bitmap CaptureImage()
	{
		if (!bInitialized)
		{
			throw new InvalidOperationException("Engine has not yet been initialized.");
		}

		TraceLogger.LogVerbose(StringTable.ResolveString(-1508993028), new object[0]);

		IHTMLDocument2 document = webBrowser.Document as IHTMLDocument2;
		if (document == null)
		{
			throw new HtmlCaptureException(StringTable.ResolveString(-1508993500));
		}

		IHTMLWindow2 window = document.parentWindow;
		if (window == null)
		{
			throw new HtmlCaptureException(StringTable.ResolveString(-1508993128));
		}

		// The cast goes through object so the COM interop layer queries for the interface; the
		// result is null when the document has no body.
		IHTMLElement2 body = (object)document.body as IHTMLElement2;
		if (body == null)
		{
			// With no body, the result is a bitmap of viewport size times zoom without DrawView's
			// white fill; for example, 1024 by 768 at zoom 1.5 gives 1536 by 1152.
			int emptyWidth = (int)Math.Round((double)(connectionSettings.GetViewportSize().Width * connectionSettings.GetZoomFactor()));
			int emptyHeight = (int)Math.Round((double)(connectionSettings.GetViewportSize().Height * connectionSettings.GetZoomFactor()));
			return new Bitmap(emptyWidth, emptyHeight);
		}

		// Only a body element has the scroll property; it is set from the string table before
		// drawing.
		if (body is IHTMLBodyElement)
		{
			(body as IHTMLBodyElement).scroll = StringTable.ResolveString(-1508993089);
		}

		// Negative viewport sizes are clamped to zero. Math.Round rounds halves to even: 333 times
		// 1.5 is 499.5, which becomes 500, while 335 times 1.5 is 502.5, which becomes 502.
		int width = (int)Math.Round((double)(Math.Max(0, connectionSettings.GetViewportSize().Width) * connectionSettings.GetZoomFactor()));
		int height = (int)Math.Round((double)(Math.Max(0, connectionSettings.GetViewportSize().Height) * connectionSettings.GetZoomFactor()));

		IViewObject viewObject = (object)document as IViewObject;
		Bitmap bmp = DrawView(viewObject, new Size(width, height));

		// The overlay is drawn onto the same bitmap when Licensing.IsValid returns false.
		if (!Licensing.IsValid())
		{
			ImageOverlay.ApplyOverlay(bmp);
		}

		return bmp;
	}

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

	void IDisposable.Dispose()
	{
		// Does nothing unless ApplySettings completed.
		if (!bInitialized) return;

		IConnectionPointContainer cpc = (object)webBrowser as IConnectionPointContainer;
		Guid interfaceGuid = typeof(DWebBrowserEvents2).GUID;
		IConnectionPoint cp = null;
		cpc.FindConnectionPoint(ref interfaceGuid, out cp);
		// Unsubscribes with the saved cookie while webBrowser is still set, then detaches the
		// client site.
		cp.Unadvise(eventCookie);

		((object)webBrowser as IOleObject).SetClientSite(null);
		if (keyboardHook != null)
		{
			keyboardHook.Uninstall();
			keyboardHook = null;
		}

		webBrowser = null;
		// Cleared so a later ApplySettings sets everything up again.
		bInitialized = false;
	}

	#region DWebBrowserEvents2

	void DWebBrowserEvents2.StatusTextChange(string text)
	{
		OnStatusText(new TextEventArgs(text));
	}

	void DWebBrowserEvents2.ProgressChange(int progress, int progressMax)
	{
		// Passes progress modulo 100: 250 becomes 50. The C# remainder keeps the sign, so -1 stays
		// -1.
		OnProgress(new IndexEventArgs(progress % 100));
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

	void DWebBrowserEvents2.DocumentComplete(object pDisp, ref object url)
	{
		IWebBrowser2 browser = webBrowser;
		// The event also arrives for frames with their own pDisp; only the object equal to the
		// hosted browser counts as completion.
		if (browser.Equals(pDisp))
		{
			OnComplete(new CompleteEventArgs(Status.Ok));
		}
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

	#endregion

	#region IOleClientSite

	/// <summary>
	/// The client site members report success (0), and those with outputs return null, so the
	/// browser gets no moniker and no container.
	/// </summary>
	int IOleClientSite.SaveObject()
	{
		return 0;
	}

	int IOleClientSite.GetMoniker(uint assign, uint whichMoniker, out IMoniker moniker)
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

	#endregion

	#region IOleInPlaceSite

	/// <summary>
	/// Returns success without setting hwnd, so hwnd keeps whatever value the caller passed in.
	/// </summary>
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
		// Returning 0 here lets the in-place activation requested by DoVerb in ApplySettings go
		// ahead.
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
		// No frame and no document window are given to the browser.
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

	#endregion

	#region IDocHostShowUI

	/// <summary>
	/// A result of 0 tells the browser the host handled the message, so no message box appears;
	/// ShowHelp below does the same for help.
	/// </summary>
	int IDocHostShowUI.ShowMessage(IntPtr hwnd, string text, string caption, int type, string helpFile, int helpContext, ref int result)
	{
		return 0;
	}

	int IDocHostShowUI.ShowHelp(IntPtr hwnd, string helpFile, int command, int data, NativeMethods.NativeContextPoint mousePos, object hitTestObject)
	{
		return 0;
	}

	#endregion

	#region IDocHostUIHandler

	int IDocHostUIHandler.ShowContextMenu(int id, ref NativeMethods.NativeContextPoint point, object commandTarget, object dispatch)
	{
		// A result of 0 tells the browser the host handled the menu, so no context menu appears.
		return 0;
	}

	int IDocHostUIHandler.GetHostInfo(ref NativeMethods.HostUiInfo info)
	{
		// cbSize is taken from the marshalled size of the struct, and the flags come from
		// HOST_UI_FLAGS.
		info.cbSize = Marshal.SizeOf((object)info);
		info.dwFlags = HOST_UI_FLAGS;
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
		// A result of 0 reports the key as handled by the host.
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

	int IDocHostUIHandler.GetExternal(out object external)
	{
		external = null;
		return 0;
	}

	int IDocHostUIHandler.TranslateUrl(uint translate, string url, out string translated)
	{
		translated = null;
		return 0;
	}

	int IDocHostUIHandler.FilterDataObject(System.Runtime.InteropServices.ComTypes.IDataObject dataObject, out System.Runtime.InteropServices.ComTypes.IDataObject result)
	{
		result = null;
		return 0;
	}

	#endregion

	#region IOleCommandTarget

	int IOleCommandTarget.QueryStatus(IntPtr group, uint count, IntPtr commands, IntPtr text)
	{
		// Every queried command is reported unsupported, and every Exec group as unknown.
		return OLECMDERR_E_NOTSUPPORTED;
	}

	int IOleCommandTarget.Exec(IntPtr group, uint commandId, uint options, IntPtr input, IntPtr output)
	{
		return OLECMDERR_E_UNKNOWNGROUP;
	}

	#endregion

	/// <summary>
	/// Each listed interface that this object implements is handed out from this object; any other
	/// request returns E_NOINTERFACE with a zero pointer.
	/// </summary>
	int IServiceProvider.QueryService(ref Guid service, ref Guid riid, out IntPtr result)
	{
		result = IntPtr.Zero;
		int hr = E_NOINTERFACE;

		// Branches are checked in order and the first match wins. The `this is` tests succeed only
		// for interfaces the runtime type implements, so a derived class takes part by
		// implementing them.
		if (service == GuidRegistry.ClassGuid07 && riid == GuidRegistry.ClassGuid07 && this is IAuthenticate)
		{
			result = Marshal.GetComInterfaceForObject(this, typeof(IAuthenticate));
			hr = 0;
		}
		else if (riid == GuidRegistry.ClassGuid18 && this is IInternetSecurityManager)
		{
			result = Marshal.GetComInterfaceForObject(this, typeof(IInternetSecurityManager));
			hr = 0;
		}
		else if (riid == GuidRegistry.ClassGuid09 && this is IHttpSecurity)
		{
			result = Marshal.GetComInterfaceForObject(this, typeof(IHttpSecurity));
			hr = 0;
		}
		else if (riid == GuidRegistry.ClassGuid10 && this is INewWindowManager)
		{
			result = Marshal.GetComInterfaceForObject(this, typeof(INewWindowManager));
			hr = 0;
		}
		else if (riid == GuidRegistry.ClassGuid08)
		{
			// Needs no type check because this class implements IWindowForBindingUI; the pointer
			// from GetComInterfaceForObject carries a reference the caller must release.
			result = Marshal.GetComInterfaceForObject(this, typeof(IWindowForBindingUI));
			hr = 0;
		}

		return hr;
	}

	int IWindowForBindingUI.GetWindow(ref Guid reason, ref IntPtr hwnd)
	{
		hwnd = IntPtr.Zero;
		// Returns 1 (S_FALSE) with a zero handle, so binding UI gets no window from this host.
		return 1;
	}

	/// <summary>
	/// Draws the document view into a new bitmap
	/// </summary>
	/// <param name="viewObject">The view of the document</param>
	/// <param name="size"> The required picture size</param>
	/// <returns>The newly created bitmap object</returns>
	private Bitmap DrawView(IViewObject viewObject, Size size)
	{
		Bitmap bmp = new Bitmap(size.Width, size.Height);
		using (Graphics g = Graphics.FromImage(bmp))
		{
			// The white fill shows wherever the document draws nothing.
			g.Clear(Color.White);
			IntPtr hdc = g.GetHdc();
			NativeMethods.NativeRect bounds = new NativeMethods.NativeRect(0, 0, size.Width, size.Height);
			// Aspect 1 is the content view and -1 asks for the whole object; the bounds span the
			// full bitmap.
			int hr = viewObject.Draw(1u, -1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, hdc, ref bounds, IntPtr.Zero, IntPtr.Zero, 0u);
			// The device context is released before the result check, so a failed draw still
			// releases it before the Graphics is disposed.
			g.ReleaseHdc(hdc);
			if (hr < 0)
			{
				// On failure the bitmap is disposed and the HRESULT is thrown, so the caller never
				// receives a partial image.
				bmp.Dispose();
				Marshal.ThrowExceptionForHR(hr);
			}
		}

		return bmp;
	}

	private void OnComplete(CompleteEventArgs e)
	{
		// Clears the busy flag set by NavigateTo or LoadHtml.
		bRunning = false;
	}

	private void OnProgress(IndexEventArgs e)
	{
	}

	private void OnStatusText(TextEventArgs e)
	{
	}
}
