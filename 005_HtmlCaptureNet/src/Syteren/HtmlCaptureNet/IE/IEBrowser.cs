/*
 * Hosts an off-screen COM web browser object inside a borderless popup form and turns the loaded
 * page into a bitmap. IBrowser.ApplySettings must run first: it creates the browser, makes this
 * form its client site, subscribes to its events and applies proxy and cookie settings. NavigateTo
 * or LoadHtml then sets m_navigating, which IsBusy reports until DocumentComplete or NavigateError
 * clears it through OnComplete or OnNavigateError. CaptureImage resizes the browser to the full
 * content size and draws it through PrintImage. The many COM interfaces let the browser ask this
 * host for download flags, user agent, credentials, dialogs and security decisions.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Syteren.HtmlCaptureNet.IE
{
    /// <summary>
    /// Acts as both the hosting window and the single COM site object for the browser. The browser
    /// reaches every service through this one instance: the client site, the in-place site, the
    /// event sink, the ambient-property dispatch and the objects handed out by QueryService.
    /// Explicit interface implementations keep those callbacks off the public Form surface.
    /// m_savedBounds is the size and position authority, and WndProc enforces it.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class IEBrowser : Form, IDisposable, IBrowser, DWebBrowserEvents2, IAuthenticate, IDocHostShowUI, IDocHostUIHandler, IHttpSecurity, IInternetSecurityManager, INewWindowManager, IOleClientSite, IOleCommandTarget, IOleInPlaceSite, IServiceProvider, IWindowForBindingUI
    {
        /// <summary>
        /// HRESULT values returned to the browser. Negative values are failures, and S_FALSE is a
        /// success code that means "no" or "not handled".
        /// </summary>
        private const int S_OK = 0;
        private const int S_FALSE = 1;
        private const int E_NOTIMPL = unchecked((int)0x80004001);
        private const int E_NOINTERFACE = unchecked((int)0x80004002);
        private const int E_ABORT = unchecked((int)0x80004004);
        private const int E_FAIL = unchecked((int)0x80004005);
        private const int E_UNEXPECTED = unchecked((int)0x8000FFFF);
        private const int INET_E_DEFAULT_ACTION = unchecked((int)0x800C0011);
        private const int OLECMDERR_E_NOTSUPPORTED = unchecked((int)0x80040100);
        private const int OLECMDERR_E_UNKNOWNGROUP = unchecked((int)0x80040104);

        /// <summary>
        /// Verb and option values passed to IOleObject, IWebBrowser2.ExecWB, IViewObject and
        /// IOleCommandTarget.
        /// </summary>
        private const int OLEIVERB_INPLACEACTIVATE = -5;
        private const uint OLECLOSE_NOSAVE = 1;
        private const uint OLECMDID_STOP = 23;
        private const uint OLECMDID_SHOWSCRIPTERROR = 40;
        private const int OLECMDID_OPTICAL_ZOOM = 63;
        private const int OLECMDEXECOPT_DONTPROMPTUSER = 2;
        private const uint DVASPECT_CONTENT = 1;

        /// <summary>
        /// Dispatch ids that the browser uses to read ambient properties. The DispId attributes on
        /// IDispatchAmbientDownloadControl and IDispatchAmbientUserAgent bind the methods to these
        /// ids.
        /// </summary>
        private const int DISPID_AMBIENT_DLCONTROL = -5512;
        private const int DISPID_AMBIENT_USERAGENT = -5513;

        /// <summary>
        /// Bit flags that IDispatchAmbientDownloadControl ORs together into the download-control
        /// ambient value.
        /// </summary>
        private const int DLCTL_DLIMAGES = 0x10;
        private const int DLCTL_VIDEOS = 0x20;
        private const int DLCTL_NO_SCRIPTS = 0x80;
        private const int DLCTL_NO_JAVA = 0x100;
        private const int DLCTL_NO_DLACTIVEXCTLS = 0x200;
        private const int DLCTL_NO_RUNACTIVEXCTLS = 0x400;
        private const int DLCTL_PRAGMA_NO_CACHE = 0x4000;
        private const int DLCTL_SILENT = 0x40000000;

        /// <summary>
        /// Flags that GetHostInfo reports back to the browser.
        /// </summary>
        private const int DOCHOSTUIFLAG_NO3DBORDER = 0x4;
        private const int DOCHOSTUIFLAG_SCROLL_NO = 0x8;
        private const int DOCHOSTUIFLAG_DPI_AWARE = 0x40000;

        /// <summary>
        /// Window messages that WndProc intercepts to pin the form to m_savedBounds.
        /// </summary>
        private const int WM_GETMINMAXINFO = 0x24;
        private const int WM_WINDOWPOSCHANGING = 0x46;

        /// <summary>
        /// The handle has to exist before ApplySettings runs. DoVerb receives this.Handle, and
        /// IOleInPlaceSite.GetWindow returns E_FAIL while IsHandleCreated is false.
        /// </summary>
        public IEBrowser()
        {
            ShowInTaskbar = false;
            // Necessary for browser control to be actually usable:
            CreateHandle();
        }
        #region IBrowser interface

        /// <summary>
        /// Later calls return at once, so only the first settings object is ever used. The client
        /// site is set before DoVerb so the browser can call back into this host while it
        /// activates. The event sink is advised only after activation.
        /// </summary>
        void IBrowser.ApplySettings(CaptureSettings settings)
        {
            // The method is idempotent once m_initialized is true. Changing settings afterwards
            // needs a new instance.
            if (this.m_initialized)
            {
                return;
            }

            TraceLogger.LogVerbose("Initializing browser...");

            // m_data is stored before any COM call because the ambient-property and IAuthenticate
            // callbacks read it. Those callbacks can fire during SetClientSite or DoVerb.
            this.m_data = settings;

            // Create IE itself:
            System.Type typeIE = System.Type.GetTypeFromCLSID(GuidRegistry.ClassGuid01, true);
            // The object is created from the class id in GuidRegistry.ClassGuid01. The call to
            // GetTypeFromCLSID passes true, so it throws if that class cannot be resolved.
            object objIE = System.Activator.CreateInstance(typeIE);

            // Get its OLE interface to be able to control it:
            IOleObject objIEOle = objIE as IOleObject;

            // Provide our client site to IE:
            objIEOle.SetClientSite(this);

            // Tell IE that we're hosting it:
            objIEOle.SetHostNames(StringTable.ResolveString(-1508993386), string.Empty);

            // Instigate IE into In-Place activation:
            NativeMethods.NativeMsg msg = new NativeMethods.NativeMsg();
            NativeMethods.NativeRect olerect = new NativeMethods.NativeRect(0, 0, 0, 0);

            // The zero-sized rectangle and empty message are only placeholders. The real size is
            // set afterwards through the IWebBrowser2 Width and Height.
            objIEOle.DoVerb(OLEIVERB_INPLACEACTIVATE, ref msg, this, 0, this.Handle, ref olerect);

            // Get IE events:
            this.m_webBrowser2 = objIE as IWebBrowser2;

            // The sink registers for DWebBrowserEvents2 on the browser's connection point.
            // m_sinkId keeps the cookie that IDisposable.Dispose passes to Unadvise.
            IConnectionPointContainer objCPC = (IConnectionPointContainer)objIE;

            Guid guid = typeof(DWebBrowserEvents2).GUID;
            IConnectionPoint objCP = null;

            objCPC.FindConnectionPoint(ref guid, out objCP);

            // From here on, browser events arrive on the explicit DWebBrowserEvents2 methods of
            // this instance.
            objCP.Advise(this, out this.m_sinkId);

            // The browser starts at 1 by 1 pixel. CaptureImage later grows it to the measured
            // content size.
            this.m_webBrowser2.Width = 1;
            this.m_webBrowser2.Height = 1;

            this.m_webBrowser2.Silent = true;

            // The keyboard hook is installed only when OsVersionCheck.IsVistaOrLater returns
            // false. IDisposable.Dispose uninstalls it.
            if (!OsVersionCheck.IsVistaOrLater())
            {
                m_keyboardHook = new KeyboardHook();
                m_keyboardHook.Install();
            }

            // A non-empty proxy from the settings goes to InternetSession3.ApplyProxy as host and
            // port. Otherwise a direct connection is applied explicitly, so a proxy left over from
            // an earlier session is not reused.
            if (!this.m_data.GetProxy().IsEmpty)
            {
                InternetSession3.ApplyProxy(this.m_data.GetProxy().HostName, this.m_data.GetProxy().Port);
            }
            else
            {
                InternetSession3.ApplyDirectConnection();
            }

            // Each named cookie in the settings is passed to InternetSession3.SyncCookies before
            // any navigation. With no cookies the loop does nothing.
            foreach (string cookieName in this.m_data.GetCookies().GetNames())
            {
                InternetSession3.SyncCookies(cookieName, this.m_data.GetCookies()[cookieName]);
            }

            // m_initialized is set before Bounds changes and Show runs. WndProc uses
            // m_savedBounds, which still holds its initial 1 by 1 value at 8192,8192, so the form
            // appears at that spot.
            this.m_initialized = true;

            this.Bounds = this.m_savedBounds;

            this.Show();
        }

        /// <summary>
        /// This is a one-shot call. It throws if ApplySettings has not run or if a navigation or
        /// LoadHtml is still in flight. m_navigating is cleared only by Reset, OnComplete or
        /// OnNavigateError.
        /// </summary>
        void IBrowser.NavigateTo(string url)
        {
            if (!this.m_initialized)
            {
                throw new InvalidOperationException("Browser must be initialized.");
            }

            if (this.m_navigating)
            {
                throw new InvalidOperationException("Browser has already navigated. Create a new browser instance.");
            }

            TraceLogger.LogVerbose("Starting navigation to url: {0}...", url);

            // Let the browser query the download control flags again:
            IOleControl objIEOleControl = this.m_webBrowser2 as IOleControl;
            // OnAmbientPropertyChange makes the browser read DISPID_AMBIENT_DLCONTROL again. That
            // call reaches IDispatchAmbientDownloadControl, so the current settings apply to this
            // navigation.
            if (objIEOleControl != null)
            {
                objIEOleControl.OnAmbientPropertyChange(DISPID_AMBIENT_DLCONTROL);
            }

            // Header lines end in CRLF. For example, a referer "r" plus a non-empty body gives
            // "Referer: r\r\nContent-Type: text/xml\r\n" followed by GetHeaders(). Any extra
            // header lines therefore have to carry their own CRLF endings.
            string urlHeaderString = string.Empty;

            if (!string.IsNullOrEmpty(this.m_data.GetReferer()))
            {
                urlHeaderString += string.Format("Referer: {0}\r\n", this.m_data.GetReferer());
            }

            if (this.m_data.GetBody() != null && this.m_data.GetBody().Length != 0)
            {
                urlHeaderString += "Content-Type: text/xml\r\n";
            }

            // GetHeaders() is appended as it is, without checking or adding line endings.
            urlHeaderString += this.m_data.GetHeaders();

            // Navigate to the page:
            object flags = 2;
            object targetFrame = string.Empty;
            object postData = this.m_data.GetBody();
            object headers = urlHeaderString;
            // postData is the raw body from the settings. A null or empty body produces no
            // Content-Type line above.
            this.m_webBrowser2.Navigate(url, ref flags, ref targetFrame, ref postData, ref headers);

            // The flag is set only after Navigate returns. If Navigate throws, the instance stays
            // free for another attempt.
            this.m_navigating = true;
        }

        /// <summary>
        /// Loads an HTML string straight into the current document through IPersistStreamInit
        /// instead of navigating. Like NavigateTo, it refuses to run twice without an intervening
        /// completion or Reset.
        /// </summary>
        void IBrowser.LoadHtml(string html)
        {
            if (!this.m_initialized)
            {
                throw new InvalidOperationException("Browser must be initialized.");
            }

            if (this.m_navigating)
            {
                throw new InvalidOperationException("Browser has already navigated. Create a new browser instance.");
            }

            TraceLogger.LogVerbose("Preparing to load html...");

            // Encode string as byte array:
            MemoryStream m = new MemoryStream();
            // Disposing the writer flushes it into the MemoryStream, and ToArray still works on a
            // closed MemoryStream. StreamWriter with Encoding.Unicode writes the UTF-16
            // little-endian byte order mark first, so the byte array starts with it.
            using (StreamWriter w = new StreamWriter(m, System.Text.Encoding.Unicode))
            {
                w.Write(html);
            }
            // Reset runs next. It stops the browser and clears m_navigating before the document is
            // fetched and loaded.
            byte[] bodyBytes = m.ToArray();

            // Initialize the document:
            ((IBrowser)this).Reset();

            IHTMLDocument2 objDoc = this.m_webBrowser2.Document as IHTMLDocument2;

            if (objDoc == null)
            {
                throw new HtmlCaptureException("Document must be at least initialized.");
            }

            // Both interface checks throw HtmlCaptureException instead of failing later inside
            // Load.
            IPersistStreamInit objPSI = (object)objDoc as IPersistStreamInit;

            if (objPSI == null)
            {
                throw new HtmlCaptureException("Document does not supports IPersistStreamInit interface.");
            }

            // Load the HTML into the document:
            IntPtr hGlobal = Marshal.AllocHGlobal(bodyBytes.Length);
            // The HGLOBAL is filled with the bytes and wrapped in a stream. Passing false to
            // CreateStreamOnHGlobal means releasing the stream does not free the memory, so the
            // finally block frees it.
            try
            {
                Marshal.Copy(bodyBytes, 0, hGlobal, bodyBytes.Length);

                IStream stream = null;
                // A negative HRESULT is a failure and becomes a Win32Exception. The finally block
                // still frees the memory.
                int hr = NativeMethods.CreateStreamOnHGlobal(hGlobal, false, out stream);

                if (hr < 0)
                {
                    throw new Win32Exception(hr, "Unable to create stream for the HTML.");
                }

                objPSI.Load(stream);

                // The stream wrapper is released before its backing memory is freed.
                Marshal.ReleaseComObject(stream);
            }
            finally
            {
                Marshal.FreeHGlobal(hGlobal);
            }

            // The instance counts as busy until DocumentComplete or NavigateError arrives.
            this.m_navigating = true;
        }

        /// <summary>
        /// Clears the busy flag and asks the browser to stop. LoadHtml calls it first. It throws
        /// before initialization, after logging.
        /// </summary>
        void IBrowser.Reset()
        {
            TraceLogger.LogVerbose("Stopping browser...");

            if (!this.m_initialized)
            {
                throw new InvalidOperationException("Browser must be initialized.");
            }

            this.m_navigating = false;

            this.m_webBrowser2.Stop();
        }

        /// <summary>
        /// Returns true from a NavigateTo or LoadHtml call until OnComplete, OnNavigateError or
        /// Reset clears m_navigating.
        /// </summary>
        bool IBrowser.IsBusy()
        {
            return this.m_navigating;
        }

        /// <summary>
        /// Measures the document, grows the browser to that size, clamps it to the configured
        /// maximum, and renders it through PrintImage. Measuring uses the live document, so it is
        /// meaningful only after the completion event.
        /// </summary>
        System.Drawing.Bitmap IBrowser.CaptureImage()
        {
            if (!this.m_initialized)
            {
                throw new InvalidOperationException("Browser must be initialized.");
            }

            TraceLogger.LogVerbose("Initializing web page capture...");

            // Get browser document:
            IHTMLDocument2 objDoc = this.m_webBrowser2.Document as IHTMLDocument2;
            IHTMLDocument3 objDoc3 = objDoc as IHTMLDocument3;

            if (objDoc == null)
            {
                throw new HtmlCaptureException("Document must be at least initialized.");
            }

            IHTMLWindow2 window = objDoc.parentWindow;
            if (window == null)
            {
                throw new HtmlCaptureException("Window should be initialized");
            }

            // body and root come from different document interfaces. Their scroll sizes are
            // compared below, and the larger one wins.
            IHTMLElement2 body = objDoc.body as IHTMLElement2;
            IHTMLElement2 root = objDoc3.documentElement as IHTMLElement2;
            // A missing body produces a blank bitmap sized to the viewport times the zoom factor.
            // For example, an 800 by 600 viewport at zoom 1.25 gives 1000 by 750.
            if (body == null)
            {
                // This happens when browsing non-HTML documents, such as PDF or plain text.
                int width = (int)Math.Round((double)(this.m_data.GetViewportSize().Width * this.m_data.GetZoomFactor()));
                int height = (int)Math.Round((double)(this.m_data.GetViewportSize().Height * this.m_data.GetZoomFactor()));
                return new Bitmap(width, height);
            }

            // Scrollbars are turned off on the body and the root element before measuring, so they
            // do not take space from the scroll sizes.
            if (body is IHTMLBodyElement)
            {
                // remove the scrollbar if it's open
                ((IHTMLBodyElement)body).scroll = "no";
            }

            if (body is IHTMLElement)
            {
                // remove the scrollbar if it's open
                ((IHTMLElement)body).style.overflow = "hidden";
            }

            if (root is IHTMLElement)
            {
                // remove the scrollbar if it's open
                ((IHTMLElement)root).style.overflow = "hidden";
            }

            // Calculate the real height of the document:
            int contentWidth = Math.Max(body.scrollWidth, root.scrollWidth);
            // The width is the larger of the content and viewport widths, scaled by the zoom. For
            // example, a scrollWidth of 900 with a 1024 viewport at zoom 1.5 gives
            // max(900,1024)*1.5 = 1536.
            contentWidth = (int)Math.Round((double)(Math.Max(contentWidth, this.m_data.GetViewportSize().Width) * this.m_data.GetZoomFactor()));
            
            // resize the browser to scroll height for rendering offscreen
            this.m_webBrowser2.Width = contentWidth;

            // The height follows the same rule. For example, a scrollHeight of 2000 with a 768
            // viewport at zoom 1.5 gives max(2000,768)*1.5 = 3000, and the browser height is set
            // to that value.
            int contentHeight = Math.Max(body.scrollHeight, root.scrollHeight);
            contentHeight = (int)Math.Round((double)(Math.Max(contentHeight, this.m_data.GetViewportSize().Height) * this.m_data.GetZoomFactor()));
            
            // resize the browser to scroll height for rendering offscreen
            this.m_webBrowser2.Height = contentHeight;

            // and do it again - in case there was some feedback
            // between a vertical and horizontal scrollbar that changed
            // the dimensions...
            contentWidth = Math.Max(body.scrollWidth, root.scrollWidth);
            // The measurement is repeated after the first resize because the new width or height
            // can change wrapping and therefore the other dimension.
            contentWidth = (int)Math.Round((double)(Math.Max(contentWidth, this.m_data.GetViewportSize().Width) * this.m_data.GetZoomFactor()));
            // resize the browser to scroll height for rendering offscreen
            this.m_webBrowser2.Width = contentWidth;

            contentHeight = Math.Max(body.scrollHeight, root.scrollHeight);
            contentHeight = (int)Math.Round((double)(Math.Max(contentHeight, this.m_data.GetViewportSize().Height) * this.m_data.GetZoomFactor()));
            // resize the browser to scroll height for rendering offscreen
            this.m_webBrowser2.Height = contentHeight;

            // A maximum of zero or less means no limit on that side. For example, a height of 3000
            // with a maximum height of 2500 becomes 2500. The browser keeps its full size, so the
            // limit only crops what gets drawn. The form and m_savedBounds take the clamped size
            // together, because WndProc forces every size change back to m_savedBounds.
            Size maximumSize = this.m_data.GetMaxSize();

            if (maximumSize.Width > 0)
            {
                contentWidth = Math.Min(contentWidth, maximumSize.Width);
            }

            if (maximumSize.Height > 0)
            {
                contentHeight = Math.Min(contentHeight, maximumSize.Height);
            }

            // Correct size of the form:
            // not really a "form" in the classical sense,
            // we just use it as a crude canvas for
            // offscreen rendering of the page.
            this.Size = m_savedBounds.Size = new Size(contentWidth, contentHeight);

            // PrintImage draws the document's view object into a bitmap of the clamped size.
            IViewObject dataObject = objDoc as IViewObject;
            var bitmap = PrintImage(dataObject, new Size(contentWidth, contentHeight));

            // Pages are marked with ImageOverlay only when Licensing.IsValid returns false.
            if (!Licensing.IsValid())
            {
                ImageOverlay.ApplyOverlay(bitmap);
            }

            return bitmap;
        }

        /// <summary>
        /// Runs the given script in the page and always returns an empty string. Script failures
        /// are logged, not thrown. A null or empty script does nothing.
        /// </summary>
        string IBrowser.RunReadyScript(string script)
        {
            // Check for empty or null string
            if (string.IsNullOrEmpty(script))
            {
                return string.Empty;
            }

            TraceLogger.LogVerbose("Checking for Meta Refresh using JS...");
            
            try
            {
                this.ExecuteScript(script);
            }
            catch (Exception ex)
            {
                TraceLogger.LogError("Failed executing JS to check for Meta Refresh." + ex.Message);
            }

            return string.Empty;
        }

        /// <summary>
        /// Returns a COM pointer to the current document. Marshal.GetComInterfaceForObject returns
        /// an AddRef'd pointer, so the caller owns one reference and must release it.
        /// </summary>
        IntPtr IBrowser.GetDocumentHandle()
        {
            IHTMLDocument2 document = this.m_webBrowser2.Document as IHTMLDocument2;
            if (document == null)
            {
                throw new HtmlCaptureException("Document must be at least initialized.");
            }
            return Marshal.GetComInterfaceForObject(document, typeof(IHTMLDocument2));
        }

        /// <summary>
        /// Handlers are stored in m_events under static key objects. OnComplete invokes those
        /// registered under EventComplete.
        /// </summary>
        void IBrowser.AddCompleteHandler(CompleteEventHandler handler)
        {
            this.m_events.AddHandler(EventComplete, handler);
        }

        void IBrowser.RemoveCompleteHandler(CompleteEventHandler handler)
        {
            this.m_events.RemoveHandler(EventComplete, handler);
        }

        void IBrowser.AddNavigateErrorHandler(NavigateErrorCallback handler)
        {
            this.m_events.AddHandler(EventNavigateError, handler);
        }

        void IBrowser.RemoveNavigateErrorHandler(NavigateErrorCallback handler)
        {
            this.m_events.RemoveHandler(EventNavigateError, handler);
        }

        /// <summary>
        /// Frame handlers share the EventProgress key and receive progress percentages from
        /// ProgressChange.
        /// </summary>
        void IBrowser.AddFrameEventHandler(FrameEventCallback handler)
        {
            this.m_events.AddHandler(EventProgress, handler);
        }

        void IBrowser.RemoveFrameEventHandler(FrameEventCallback handler)
        {
            this.m_events.RemoveHandler(EventProgress, handler);
        }

        /// <summary>
        /// Redirect handlers are stored under EventStatus and receive the browser's status text
        /// from StatusTextChange.
        /// </summary>
        void IBrowser.AddRedirectHandler(RedirectCallback handler)
        {
            this.m_events.AddHandler(EventStatus, handler);
        }

        void IBrowser.RemoveRedirectHandler(RedirectCallback handler)
        {
            this.m_events.RemoveHandler(EventStatus, handler);
        }

        /// <summary>
        /// Download handlers are stored under EventBitmapPrepared and run from PrintImage while the
        /// bitmap's Graphics is still open.
        /// </summary>
        void IBrowser.AddDownloadHandler(DownloadCallback handler)
        {
            this.m_events.AddHandler(EventBitmapPrepared, handler);
        }

        void IBrowser.RemoveDownloadHandler(DownloadCallback handler)
        {
            this.m_events.RemoveHandler(EventBitmapPrepared, handler);
        }

        #endregion

        #region IDisposable interface

        /// <summary>
        /// This runs only through an IDisposable reference. Inside it, this.Dispose() resolves to
        /// the inherited public Dispose of the form. Calling Dispose on an IEBrowser-typed variable
        /// therefore goes straight to the form's Dispose and skips this COM teardown. It returns at
        /// once if ApplySettings never ran.
        /// </summary>
        void IDisposable.Dispose()
        {
            if (!this.m_initialized)
            {
                return;
            }
            
            // The document and window wrappers are finally released before the browser itself is
            // torn down.
            IHTMLDocument2 objDoc = this.m_webBrowser2.Document as IHTMLDocument2;
            if (objDoc != null)
            {
                IHTMLWindow2 objWindow = objDoc.parentWindow;
                if (objWindow != null)
                {
                    Marshal.FinalReleaseComObject(objWindow);
                }

                Marshal.FinalReleaseComObject(objDoc);
            }

            // The connection point is looked up again and unadvised with the cookie saved during
            // ApplySettings, so the browser stops calling into this object.
            IConnectionPointContainer objCPC = this.m_webBrowser2 as IConnectionPointContainer;
            Guid guid = typeof(DWebBrowserEvents2).GUID;
            IConnectionPoint objCP = null;

            objCPC.FindConnectionPoint(ref guid, out objCP);

            objCP.Unadvise(this.m_sinkId);

            // The object is closed without saving and detached from its client site before the
            // final release of the runtime wrapper. The site reference is dropped while the object
            // is still usable.
            IOleObject objIEOle = this.m_webBrowser2 as IOleObject;
            objIEOle.Close(OLECLOSE_NOSAVE);
            objIEOle.SetClientSite(null);
            Marshal.FinalReleaseComObject(this.m_webBrowser2);

            // This disposes the form and its window handle after the browser no longer refers to
            // them.
            this.Dispose();

            if (m_keyboardHook != null)
            {
                m_keyboardHook.Uninstall();
                m_keyboardHook = null;
            }

            // After this point the IBrowser methods that check m_initialized throw again.
            this.m_initialized = false;
        }

        #endregion

        #region IDispatch interface

        /// <summary>
        /// Controls download enabling flags for the web browser, based on the capture settings.
        /// Dialog boxes are always suppressed.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(DISPID_AMBIENT_DLCONTROL)]
        public int IDispatchAmbientDownloadControl()
        {
            // Set download flags during page initialization:
            int flags = 0;

            // Builds the flag value from the settings. For example, with scripts off, images on,
            // and ActiveX, Java and cache left enabled, the result is DLCTL_NO_SCRIPTS |
            // DLCTL_DLIMAGES | DLCTL_SILENT = 0x80 | 0x10 | 0x40000000 = 0x40000090. ActiveX,
            // Java, scripts and cache add "no" bits when disabled, while images and videos add
            // bits when enabled.
            if (!this.m_data.GetActiveXEnabled())
            {
                flags |= DLCTL_NO_DLACTIVEXCTLS | DLCTL_NO_RUNACTIVEXCTLS;
            }

            if (!this.m_data.GetJavaEnabled())
            {
                flags |= DLCTL_NO_JAVA;
            }

            if (!this.m_data.GetScriptsEnabled())
            {
                flags |= DLCTL_NO_SCRIPTS;
            }

            if (this.m_data.GetImagesEnabled())
            {
                flags |= DLCTL_DLIMAGES;
            }

            if (this.m_data.GetVideosEnabled())
            {
                flags |= DLCTL_VIDEOS;
            }

            if (!this.m_data.GetCacheEnabled())
            {
                flags |= DLCTL_PRAGMA_NO_CACHE;
            }

            // Suppress dialog boxes:
            flags |= DLCTL_SILENT;

            // DLCTL_SILENT is always included, whatever the settings say.
            return flags;
        }

        /// <summary>
        /// Provides custom user agent string for the web browser.
        /// </summary>
        [global::System.Runtime.InteropServices.DispId(DISPID_AMBIENT_USERAGENT)]
        public string IDispatchAmbientUserAgent()
        {
            // An empty or missing user agent returns null instead of an empty string.
            if (!string.IsNullOrEmpty(this.m_data.GetUserAgent()))
            {
                return this.m_data.GetUserAgent();
            }

            return null;
        }

        #endregion

        #region DWebBrowserEvents2 interface

        /// <summary>
        /// Status text goes to handlers registered with AddRedirectHandler.
        /// </summary>
        void DWebBrowserEvents2.StatusTextChange(string text)
        {
            this.OnStatus(new TextEventArgs(text));
        }

        /// <summary>
        /// Converts the browser's progress counters to a percentage from 0 to 100. A current value
        /// of -1 means done and gives 100. Other negative values, or a maximum of zero or less,
        /// give 0. For example, 50 of 200 gives 25, and 300 of 200 is capped at 100 by Math.Min.
        /// </summary>
        void DWebBrowserEvents2.ProgressChange(int current, int maximum)
        {
            int progress = 0;
            if (current == -1)
            {
                // Done:
                progress = 100;
            }
            else if (current < 0)
            {
                // Unknown...
            }
            else if (maximum > 0)
            {
                // Multiplying before dividing keeps integer precision. It assumes current*100 fits
                // in an int.
                progress = (current * 100) / maximum;
            }
            OnProgress(new IndexEventArgs(Math.Min(progress, 100)));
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

        void DWebBrowserEvents2.PropertyChange(string szProperty)
        {
        }

        void DWebBrowserEvents2.BeforeNavigate2(object pDisp, ref object URL, ref object Flags, ref object TargetFrameName, ref object PostData, ref object Headers, ref bool Cancel)
        {
        }

        /// <summary>
        /// Setting Cancel blocks pop-up windows requested through this event.
        /// </summary>
        void DWebBrowserEvents2.NewWindow2(ref object ppDisp, ref bool Cancel)
        {
            // Cancel:
            Cancel = true;
        }

        /// <summary>
        /// Applies the zoom and installs the script error handler once the top-level navigation
        /// commits. Frames raise the event with their own pDisp and are skipped.
        /// </summary>
        void DWebBrowserEvents2.NavigateComplete2(object pDisp, ref object URL)
        {
            IWebBrowser2 browser = this.m_webBrowser2;

            if (!browser.Equals(pDisp))
            {
                return;
            }

            TraceLogger.LogVerbose("NavigateComplete2");

            // The zoom factor becomes a whole percentage. For example, 1.25 gives 125, and 1.0
            // gives 100 and skips zooming.
            int zoom = (int)Math.Round((double)(this.m_data.GetZoomFactor() * 100.0f));
            if (zoom != 100)
            {
                // OLECMDID_OPTICAL_ZOOM needs IE 7 or later. GetDomVersion gives the MSIE version,
                // such as "6.0" or "7.0"; only a major version below 7 throws here. An empty result
                // (no "MSIE" token, as in IE 11) is left to ExecWB.
                int domMajor;
                // For example, a version string of "6.0" splits to "6", which parses as 6 and is
                // below 7, so the call throws. An empty version does not parse, so the code goes
                // straight to ExecWB.
                if (int.TryParse(GetDomVersion().Split('.')[0], out domMajor) && domMajor < 7)
                {
                    throw new HtmlCaptureException("Cannot zoom into document if version of IE is lower than 7.");
                }

                try
                {
                    this.m_webBrowser2.ExecWB(OLECMDID_OPTICAL_ZOOM, OLECMDEXECOPT_DONTPROMPTUSER, zoom, IntPtr.Zero);
                }
                catch (System.Runtime.InteropServices.COMException comEx)
                {
                    // When optical zoom fails, the stored zoom factor is reset to 1.0. Later
                    // CaptureImage sizing and the zoom check in DocumentComplete then use 1.0
                    // instead of the requested zoom.
                    TraceLogger.LogError("ExecWB.COMException" + comEx.ToString());
                    this.m_data.SetZoomFactor(1.0f);
                }
            }

            // Suppress JScript and VBScript errors:
            IHTMLDocument2 objDoc = this.m_webBrowser2.Document as IHTMLDocument2;
            // window.onerror is replaced for the top-level window so script errors in the page do
            // not raise dialogs.
            if (objDoc != null)
            {
                IHTMLWindow2 objWindow = objDoc.parentWindow;
                if (objWindow != null)
                {
                    objWindow.onerror = DummyErrorHandler.Instance;
                }
            }
        }

        /// <summary>
        /// Only the top-level document's completion counts. Frame completions carry a different
        /// pDisp and are ignored. The completion event is the signal that CaptureImage can run.
        /// </summary>
        void DWebBrowserEvents2.DocumentComplete(object pDisp, ref object URL)
        {
            if (this.m_webBrowser2.Equals(pDisp))
            {
                try
                {
                    this.ExecuteScript("javascript:window.gc()");
                }
                catch
                {
                    TraceLogger.LogError("Failed executing JS to run Garbage Collector.");
                }
                
                // GetMetaRedirect returns null when there is no document, an empty string when no
                // refresh meta tag exists, and otherwise the trimmed content of the first refresh
                // meta tag.
                string metaRefresh = GetMetaRedirect();
                string jsErrorHandler;

                // For the listed values the method logs and returns early. OnComplete is not
                // called, so m_navigating stays set and IsBusy keeps returning true.
                if (metaRefresh != null && (metaRefresh == "Trident/6.0" || metaRefresh.StartsWith("Trident/7.0")))
                {
                    TraceLogger.LogInfo(StringTable.ResolveString(-1508983694), metaRefresh);
                    return;
                }

                // A second error-suppressing script is injected only when the zoom factor differs
                // from 1. That includes the case where NavigateComplete2 reset a failed zoom to
                // 1.0, which skips it.
                if (this.m_data.GetZoomFactor() != 1d)
                {
                    //Injecting the JS in the web page:
                    try
                    {
                        jsErrorHandler = "function doneLoading(){return true;} window.onerror=function(){ return true;}";
                        this.ExecuteScript("javascript:" + jsErrorHandler);
                    }
                    catch
                    {
                        TraceLogger.LogError("Failed executing JS to prepare the webpage for the snapshot.");
                    }
                }

                TraceLogger.LogVerbose("DocumentComplete, completion event");
                // OnComplete clears m_navigating before the handlers run, so a handler may call
                // CaptureImage or Reset straight away.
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

        /// <summary>
        /// Setting cancel stops every file download the browser would start.
        /// </summary>
        void DWebBrowserEvents2.FileDownload(ref bool cancel)
        {
            // Don't download:
            cancel = true;
        }

        /// <summary>
        /// Reports navigation failures of the top-level browser only. OnNavigateError also clears
        /// m_navigating, so the instance no longer reports busy.
        /// </summary>
        void DWebBrowserEvents2.NavigateError(object pDisp, ref object URL, ref object TargetFrameName, ref object StatusCode, ref bool Cancel)
        {
            IWebBrowser2 browser = this.m_webBrowser2;

            if (browser.Equals(pDisp))
            {
                // StatusCode arrives boxed and is unboxed to int. ErrorMessages.GetErrorMessage
                // turns it into the text passed to the handlers.
                int error = (int)StatusCode;

                OnNavigateError(new ItemEventArgs(error, ErrorMessages.GetErrorMessage(error)));
            }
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

        void DWebBrowserEvents2.NewWindow3(ref object pDisp, ref bool Cancel, uint dwFlags, string bstrUrlContext, string bstrUrl)
        {
            Cancel = false;
        }

        #endregion

        #region IOleClientSite interface

        /// <summary>
        /// Every IOleClientSite member returns E_NOTIMPL. The browser gets no moniker, no container
        /// and no save support from this host.
        /// </summary>
        int IOleClientSite.SaveObject()
        {
            return E_NOTIMPL;
        }

        int IOleClientSite.GetMoniker(uint dwAssign, uint dwWhich, out IMoniker ppmk)
        {
            ppmk = null;
            return E_NOTIMPL;
        }

        int IOleClientSite.GetContainer(out IOleContainer ppContainer)
        {
            ppContainer = null;
            return E_NOTIMPL;
        }

        int IOleClientSite.ShowObject()
        {
            return E_NOTIMPL;
        }

        int IOleClientSite.OnShowWindow(bool fShow)
        {
            return E_NOTIMPL;
        }

        int IOleClientSite.RequestNewObjectLayout()
        {
            return E_NOTIMPL;
        }

        #endregion

        #region IOleInPlaceSite interface

        /// <summary>
        /// Hands the form's window to the browser as the parent for in-place activation. This is
        /// why the constructor creates the handle early.
        /// </summary>
        int IOleInPlaceSite.GetWindow(ref IntPtr phwnd)
        {
            if (!this.IsHandleCreated)
            {
                phwnd = IntPtr.Zero;
                return E_FAIL;
            }

            phwnd = this.Handle;

            return S_OK;
        }

        int IOleInPlaceSite.ContextSensitiveHelp(bool fEnterMode)
        {
            return E_NOTIMPL;
        }

        /// <summary>
        /// In-place activation is always allowed. The notification methods that follow return
        /// E_NOTIMPL.
        /// </summary>
        int IOleInPlaceSite.CanInPlaceActivate()
        {
            return S_OK;
        }

        int IOleInPlaceSite.OnInPlaceActivate()
        {
            return E_NOTIMPL;
        }

        int IOleInPlaceSite.OnUIActivate()
        {
            return E_NOTIMPL;
        }

        int IOleInPlaceSite.GetWindowContext(out IOleInPlaceFrame ppFrame, out IOleInPlaceUIWindow ppDoc, ref NativeMethods.NativeRect lprcPosRect, ref NativeMethods.NativeRect lprcClipRect, IntPtr lpFrameInfo)
        {
            ppFrame = null;
            ppDoc = null;

            return E_NOTIMPL;
        }

        int IOleInPlaceSite.Scroll(ref NativeMethods.NativeScrollInfo scrollExtant)
        {
            return E_NOTIMPL;
        }

        int IOleInPlaceSite.OnUIDeactivate(bool fUndoable)
        {
            return E_NOTIMPL;
        }

        int IOleInPlaceSite.OnInPlaceDeactivate()
        {
            return E_NOTIMPL;
        }

        int IOleInPlaceSite.DiscardUndoState()
        {
            return E_NOTIMPL;
        }

        int IOleInPlaceSite.DeactivateAndUndo()
        {
            return E_NOTIMPL;
        }

        /// <summary>
        /// Forwards the browser's new position rectangle to it as both the position and clip
        /// rectangle. If the browser lacks IOleInPlaceObject, or if the call returns a negative
        /// HRESULT, the result is E_UNEXPECTED.
        /// </summary>
        int IOleInPlaceSite.OnPosRectChange(ref NativeMethods.NativeRect lprcPosRect)
        {
            IOleInPlaceObject oIPObject = this.m_webBrowser2 as IOleInPlaceObject;

            if (oIPObject == null)
            {
                return E_UNEXPECTED;
            }

            int result = oIPObject.SetObjectRects(ref lprcPosRect, ref lprcPosRect);

            if (result < 0)
            {
                return E_UNEXPECTED;
            }

            return S_OK;
        }

        #endregion

        #region IDocHostShowUI interface

        /// <summary>
        /// Returning S_OK without showing anything tells the browser the message was handled, so no
        /// message box appears. lpnteResult is left unchanged.
        /// </summary>
        int IDocHostShowUI.ShowMessage(IntPtr hwnd, string lpstrText, string lpstrCaption, int dwType, string lpstrHelpFile, int dwHelpContext, ref int lpnteResult)
        {
            // Suppress dialogs of all sorts:
            return S_OK;
        }

        int IDocHostShowUI.ShowHelp(IntPtr hwnd, string pszHelpFile, int uCommand, int dwData, NativeMethods.NativeContextPoint ptMouse, object pDispatchObjectHit)
        {
            // Suppress help dialogs:
            return S_OK;
        }

        #endregion


        #region IDocHostUIHandler interface

        int IDocHostUIHandler.ShowContextMenu(int dwID, ref NativeMethods.NativeContextPoint pt, object pcmdtReserved, object pdispReserved)
        {
            return E_NOTIMPL;
        }

        /// <summary>
        /// cbSize is filled from the marshalled size of the structure. The flags ask for no 3D
        /// border, no scrollbars and DPI-aware layout, which matches the scrollbar removal in
        /// CaptureImage.
        /// </summary>
        int IDocHostUIHandler.GetHostInfo(ref NativeMethods.HostUiInfo info)
        {
            info.cbSize = Marshal.SizeOf(info);
            info.dwFlags = DOCHOSTUIFLAG_NO3DBORDER | DOCHOSTUIFLAG_SCROLL_NO | DOCHOSTUIFLAG_DPI_AWARE;
            return S_OK;
        }

        int IDocHostUIHandler.ShowUI(int dwID, IOleInPlaceActiveObject activeObject, IOleCommandTarget commandTarget, IOleInPlaceFrame frame, IOleInPlaceUIWindow doc)
        {
            return E_NOTIMPL;
        }

        int IDocHostUIHandler.HideUI()
        {
            return E_NOTIMPL;
        }

        int IDocHostUIHandler.UpdateUI()
        {
            return E_NOTIMPL;
        }

        int IDocHostUIHandler.EnableModeless(bool fEnable)
        {
            return E_NOTIMPL;
        }

        int IDocHostUIHandler.OnDocWindowActivate(bool fActivate)
        {
            return E_NOTIMPL;
        }

        int IDocHostUIHandler.OnFrameWindowActivate(bool fActivate)
        {
            return E_NOTIMPL;
        }

        int IDocHostUIHandler.ResizeBorder(ref NativeMethods.NativeRect rect, IOleInPlaceUIWindow doc, bool fFrameWindow)
        {
            return E_NOTIMPL;
        }

        int IDocHostUIHandler.TranslateAccelerator(ref NativeMethods.NativeMsg msg, ref Guid group, uint nCmdID)
        {
            return E_NOTIMPL;
        }

        int IDocHostUIHandler.GetOptionKeyPath(out string key, uint dwReserved)
        {
            key = null;

            return E_NOTIMPL;
        }

        int IDocHostUIHandler.GetDropTarget(System.Windows.Forms.IDropTarget pDropTarget, out System.Windows.Forms.IDropTarget ppDropTarget)
        {
            ppDropTarget = null;

            return E_NOTIMPL;
        }

        int IDocHostUIHandler.GetExternal(out object ppDispatch)
        {
            ppDispatch = null;

            return E_NOTIMPL;
        }

        int IDocHostUIHandler.TranslateUrl(uint dwTranslate, string strUrlIn, out string pstrUrlOut)
        {
            pstrUrlOut = null;

            return E_NOTIMPL;
        }

        int IDocHostUIHandler.FilterDataObject(System.Runtime.InteropServices.ComTypes.IDataObject pDO, out System.Runtime.InteropServices.ComTypes.IDataObject ppDORet)
        {
            ppDORet = null;

            return E_NOTIMPL;
        }

        #endregion

        #region IOleCommandTarget interface

        /// <summary>
        /// Every QueryStatus call is answered as not supported.
        /// </summary>
        int IOleCommandTarget.QueryStatus(IntPtr pguidCmdGroup, uint cCmds, IntPtr prgCmds, IntPtr pCmdText)
        {
            return OLECMDERR_E_NOTSUPPORTED;
        }

        /// <summary>
        /// Answers stop commands and one script-error query. OLECMDID_STOP returns S_OK in any
        /// command group, including a null group pointer.
        /// </summary>
        int IOleCommandTarget.Exec(IntPtr pguidCmdGroup, uint nCmdID, uint nCmdexecopt, IntPtr pvaIn, IntPtr pvaOut)
        {
            switch (nCmdID)
            {
                case OLECMDID_STOP:
                    {
                        return S_OK;
                    }
            }

            // The group GUID is read only when the pointer is non-null. Any exception while
            // reading it or writing the output variant is swallowed.
            if (pguidCmdGroup != IntPtr.Zero)
            {
                try
                {
                    Guid commandGroup = (Guid)Marshal.PtrToStructure(pguidCmdGroup, typeof(Guid));

                    // For the group in GuidRegistry.ClassGuid04, command OLECMDID_SHOWSCRIPTERROR
                    // writes false into pvaOut when one is supplied. Any other command in that
                    // group returns OLECMDERR_E_NOTSUPPORTED.
                    if (commandGroup == GuidRegistry.ClassGuid04)
                    {
                        if (nCmdID == OLECMDID_SHOWSCRIPTERROR)
                        {
                            if (pvaOut != IntPtr.Zero)
                            {
                                Marshal.GetNativeVariantForObject(false, pvaOut);
                            }
                        }
                        else
                        {
                            return OLECMDERR_E_NOTSUPPORTED;
                        }
                    }
                }
                catch (Exception)
                {
                }
            }

            // This value is returned on every path that does not return earlier.
            return OLECMDERR_E_UNKNOWNGROUP;
        }
        #endregion

        #region IServiceProvider interface

        /// <summary>
        /// Hands out this same object under different interfaces. Only the first branch needs both
        /// the service and the interface id to match GuidRegistry.ClassGuid07. The other branches
        /// match on riid alone, whatever the service. Unmatched requests get E_NOINTERFACE and a
        /// zero pointer.
        /// </summary>
        int IServiceProvider.QueryService(ref Guid guidService, ref Guid riid, out IntPtr ppvObject)
        {
            ppvObject = IntPtr.Zero;
            int hr = E_NOINTERFACE;

            if (guidService == GuidRegistry.ClassGuid07 && riid == GuidRegistry.ClassGuid07)
            {
                ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IAuthenticate));
                hr = S_OK;
            }
            else if (riid == GuidRegistry.ClassGuid18)
            {
                // Each pointer from GetComInterfaceForObject is AddRef'd, and the browser owns the
                // reference it receives.
                ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IInternetSecurityManager));
                hr = S_OK;
            }
            else if (riid == GuidRegistry.ClassGuid09)
            {
                ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IHttpSecurity));
                hr = S_OK;
            }
            else if (riid == GuidRegistry.ClassGuid10)
            {
                ppvObject = Marshal.GetComInterfaceForObject(this, typeof(INewWindowManager));
                hr = S_OK;
            }
            else if (riid == GuidRegistry.ClassGuid08)
            {
                ppvObject = Marshal.GetComInterfaceForObject(this, typeof(IWindowForBindingUI));
                hr = S_OK;
            }

            return hr;
        }

        #endregion

        #region IAuthenticate interface

        /// <summary>
        /// Supplies the configured credentials when the browser asks for authentication. It returns
        /// S_OK in all cases, with zero pointers when no credentials are set.
        /// </summary>
        int IAuthenticate.Authenticate(ref IntPtr hwnd, ref IntPtr szUsername, ref IntPtr szPassword)
        {
            TraceLogger.LogInfo("Getting userdata...");

            // All outputs are cleared first, so the empty-credential path returns zero window,
            // user and password.
            hwnd = IntPtr.Zero;
            szUsername = IntPtr.Zero;
            szPassword = IntPtr.Zero;

            Credential credential = this.m_data.GetCredentials();

            // The strings are allocated with CoTaskMem, the allocator COM callers use to free
            // returned strings. This method does not free them.
            if (!credential.IsEmpty)
            {
                szUsername = Marshal.StringToCoTaskMemUni(this.m_data.GetCredentials().Username);
                szPassword = Marshal.StringToCoTaskMemUni(this.m_data.GetCredentials().Password);
            }

            // No window is returned, so the browser has no parent window for a login prompt.
            return S_OK;
        }

        #endregion

        #region IInternetSecurityManager interface

        /// <summary>
        /// Every IInternetSecurityManager member returns INET_E_DEFAULT_ACTION, which sends zone
        /// and policy decisions back to the browser's default handling. Out parameters are zeroed.
        /// </summary>
        int IInternetSecurityManager.SetSecuritySite(IntPtr pSite)
        {
            return INET_E_DEFAULT_ACTION;
        }

        int IInternetSecurityManager.GetSecuritySite(out IntPtr ppSite)
        {
            ppSite = IntPtr.Zero;

            return INET_E_DEFAULT_ACTION;
        }

        int IInternetSecurityManager.MapUrlToZone(string pwszUrl, out uint pdwZone, uint dwFlags)
        {
            pdwZone = 0;

            return INET_E_DEFAULT_ACTION;
        }

        int IInternetSecurityManager.GetSecurityId(string pwszUrl, IntPtr pbSecurityId, ref uint pcbSecurityId, ref uint dwReserved)
        {
            return INET_E_DEFAULT_ACTION;
        }

        int IInternetSecurityManager.ProcessUrlAction(string pwszUrl, uint dwAction, IntPtr pPolicy, uint cbPolicy, IntPtr pContext, uint cbContext, uint dwFlags, uint dwReserved)
        {
            return INET_E_DEFAULT_ACTION;
        }

        int IInternetSecurityManager.QueryCustomPolicy(string pwszUrl, ref Guid guidKey, out IntPtr ppPolicy, out uint cbPolicy, IntPtr pContext, uint cbContext, uint dwReserved)
        {
            ppPolicy = IntPtr.Zero;
            cbPolicy = 0;

            return INET_E_DEFAULT_ACTION;
        }

        int IInternetSecurityManager.SetZoneMapping(uint dwZone, string lpszPattern, uint dwFlags)
        {
            return INET_E_DEFAULT_ACTION;
        }

        int IInternetSecurityManager.GetZoneMappings(uint dwZone, out IEnumString ppenumString, uint dwFlags)
        {
            ppenumString = null;

            return INET_E_DEFAULT_ACTION;
        }

        #endregion

        #region IHttpSecurity interface

        /// <summary>
        /// Returning S_FALSE with a zero window gives no window for security prompts.
        /// </summary>
        int IHttpSecurity.GetWindow(ref Guid rguidReason, ref IntPtr phwnd)
        {
            phwnd = IntPtr.Zero;

            return S_FALSE;
        }

        /// <summary>
        /// E_ABORT cancels the request when the browser reports a security problem, so such pages
        /// fail instead of prompting.
        /// </summary>
        int IHttpSecurity.OnSecurityProblem(uint dwProblem)
        {
            // Abort the download on security problems such as invalid certificates:
            return E_ABORT;
        }

        #endregion

        #region INewWindowManager interface

        /// <summary>
        /// S_FALSE is this host's answer for every new-window request passed to this method.
        /// </summary>
        int INewWindowManager.EvaluateNewWindow(string pszUrl, string pszName, string pszUrlContext, string pszFeatures, bool fReplace, uint dwFlags, uint dwUserActionTime)
        {
            return S_FALSE;
        }

        #endregion

        #region IWindowForBindingUI interface

        /// <summary>
        /// Returns no window for binding UI, like IHttpSecurity.GetWindow.
        /// </summary>
        int IWindowForBindingUI.GetWindow(ref Guid rguidReason, ref IntPtr phwnd)
        {
            phwnd = IntPtr.Zero;

            return S_FALSE;
        }

        #endregion

        /// <summary>
        /// The popup style replaces the base style outright instead of OR-ing into it. No caption
        /// or border styles remain, so the form's bounds match the area the page is drawn into.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                var cp = base.CreateParams;
                cp.Style = unchecked((int)0x80000000);   // WS_POPUP only
                return cp;
            }
        }

        /// <summary>
        /// Pins the window to m_savedBounds by rewriting position requests and raising the maximum
        /// tracking size. Any code that wants a different form size must update m_savedBounds
        /// first, as CaptureImage does.
        /// </summary>
        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            // Each position or size change is rewritten in place to m_savedBounds before the
            // default handling sees it. Setting Bounds or Size without updating m_savedBounds
            // therefore has no visible effect.
            if (m.Msg == WM_WINDOWPOSCHANGING)
            {
                // keep the window at the saved position and size

                // read in the structure from the lParam
                NativeMethods.WindowPosition cps = (NativeMethods.WindowPosition)m.GetLParam(typeof(NativeMethods.WindowPosition));

                // change the values:
                cps.X = this.m_savedBounds.X;
                cps.Y = this.m_savedBounds.Y;
                cps.CX = this.m_savedBounds.Width;
                cps.CY = this.m_savedBounds.Height;

                // After the structure is rewritten, base.WndProc still runs and applies the usual
                // handling to the rewritten values.
                m.Result = IntPtr.Zero;

                // write the structure back into the lParam
                System.Runtime.InteropServices.Marshal.StructureToPtr(cps, m.LParam, true);
            }
            else if (m.Msg == WM_GETMINMAXINFO)
            {
                // read it out:
                NativeMethods.MinMaxInfo minMaxInfo = (NativeMethods.MinMaxInfo)Marshal.PtrToStructure(
                    m.LParam, typeof(NativeMethods.MinMaxInfo));

                // allow the window to grow to the saved size:
                minMaxInfo.MaxTrackSize.X = this.m_savedBounds.Width;
                minMaxInfo.MaxTrackSize.Y = this.m_savedBounds.Height;

                // Without the raised maximum track size, the system limit would cap how large
                // CaptureImage could make the form.
                m.Result = IntPtr.Zero;

                // write the structure back into the parameter:
                Marshal.StructureToPtr(minMaxInfo, m.LParam, true);
            }

            base.WndProc(ref m);
        }

        // -- implementation --

        private Bitmap PrintImage(IViewObject viewObject, Size size)
        {
            // Only one page is rendered at a time:
            lock (objLock)
            {
                // Renders the document into a new bitmap of the given size. The lock is static, so
                // draws from every instance in the process run one at a time. The caller owns the
                // returned bitmap. On a failed Draw the bitmap is disposed and an exception is
                // thrown.
                Bitmap bitmap = new Bitmap(size.Width, size.Height);

                using (Graphics g = Graphics.FromImage(bitmap))
                {
                    // clear the bitmap
                    g.Clear(Color.FromArgb(13, 11, 12));
                    // get a new handle to an HDC
                    IntPtr hdc = g.GetHdc();

                    // create a new region from a rectangle defining our bitmap's area
                    IntPtr hrgn = NativeMethods.CreateRectRgn(0, 0, size.Width, size.Height);

                    // select the region into our HDC
                    NativeMethods.SelectClipRgn(hdc, hrgn);

                    // hr stays 0 if Freeze or Draw throws. The finally block still releases the
                    // HDC and the region before the exception propagates.
                    int hr = 0;

                    try
                    {
                        // Freeze the page:
                        viewObject.Freeze(DVASPECT_CONTENT, -1, IntPtr.Zero, out var dwFreeze);

                        // set up the RECT structure we use to decide what part of the IE window 
                        // should be rendered to our bitmap:
                        NativeMethods.NativeRect b = new NativeMethods.NativeRect(0, 0, size.Width, size.Height);
                        // The target rectangle starts at 0,0 with the bitmap's size, so only the
                        // top-left part of the document, up to that size, is drawn.
                        hr = viewObject.Draw(DVASPECT_CONTENT, -1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, hdc, ref b, IntPtr.Zero, IntPtr.Zero, 0);
                        
                        // Unfreeze:
                        viewObject.Unfreeze(dwFreeze);
                    }
                    finally
                    {
                        // release the temporary HDC
                        g.ReleaseHdc(hdc);
                        // delete our temporary region object
                        NativeMethods.DeleteObject(hrgn);
                    }

                    // The check runs after the HDC is released and the region deleted. A negative
                    // HRESULT from Draw becomes a Win32Exception.
                    if (hr < 0)
                    {
                        bitmap.Dispose();
                        throw new Win32Exception(hr, "Win32 exception when constructing bitmap from webpage.");
                    }

                    // Handlers get the bitmap's Graphics after the HDC is released, so they can
                    // draw on the capture. The Graphics is disposed right after they return, so
                    // handlers must not keep it.
                    OnBitmapPrepared(new RenderEventArgs(g, size));
                } // Close when done with g

                return bitmap;
            }
        }

        /// <summary>
        /// Scans meta tags for the first with an http-equiv of REFRESH, compared case-insensitively
        /// by upper-casing, and returns its trimmed content.
        /// </summary>
        private string GetMetaRedirect()
        {
            IHTMLDocument3 objDoc3 = this.m_webBrowser2.Document as IHTMLDocument3;
            if (objDoc3 == null)
            {
                return null;
            }

            IHTMLElementCollection metaCollection = objDoc3.getElementsByTagName("meta");
            if (metaCollection == null)
            {
                return null;
            }

            // Null entries and tags without http-equiv are skipped. The loop returns on the first
            // match, so later refresh tags are never read.
            foreach (IHTMLMetaElement meta in metaCollection)
            {
                if (meta == null || meta.httpEquiv == null || meta.httpEquiv.ToUpper() != "REFRESH")
                {
                    continue;
                }

                string location = (meta.content ?? string.Empty).Trim();
                return location;
            }

            // An empty string means the document exists but has no refresh tag. Null is kept for a
            // missing document or collection.
            return string.Empty;
        }

        /// <summary>
        /// Reads navigator.appVersion and extracts the number after "MSIE ". For example, a string
        /// containing "MSIE 6.0;" returns "6.0". It returns an empty string when there is no
        /// document, no window, no appVersion or no match.
        /// </summary>
        private string GetDomVersion()
        {
            IHTMLDocument2 objDoc = this.m_webBrowser2.Document as IHTMLDocument2;

            if (objDoc == null)
            {
                return string.Empty;
            }

            IHTMLWindow2 window = objDoc.parentWindow;

            if (window != null)
            {
                string appVersion = window.navigator.appVersion;

                if (!string.IsNullOrEmpty(appVersion))
                {
                    Match m = Regex.Match(appVersion, @"MSIE ([0-9|.]+);");
                    
                    if (m.Success)
                    {
                        return m.Groups[1].Value;
                    }
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Runs a script in the top-level window through execScript. Null or empty input is
        /// ignored. A missing document or window throws HtmlCaptureException, and script errors
        /// raised by execScript propagate to the caller.
        /// </summary>
        private void ExecuteScript(string javaScript)
        {
            if (string.IsNullOrEmpty(javaScript))
            {
                // Ignore
                return;
            }

            IHTMLDocument2 objDoc = this.m_webBrowser2.Document as IHTMLDocument2;

            if (objDoc == null)
            {
                throw new HtmlCaptureException("Document must be at least initialized.");
            }

            IHTMLWindow2 window = objDoc.parentWindow;

            if (window == null)
            {
                throw new HtmlCaptureException("Window should be initialized");
            }

            window.execScript(javaScript, "javascript");
        }

        /// <summary>
        /// The busy flag is cleared before handlers run, so a handler that calls NavigateTo does
        /// not hit the already-navigated check.
        /// </summary>
        private void OnComplete(CompleteEventArgs args)
        {
            this.m_navigating = false;

            CompleteEventHandler handler = this.m_events[EventComplete] as CompleteEventHandler;

            if (handler != null)
            {
                handler(this, args);
            }
        }

        /// <summary>
        /// Like OnComplete, this clears m_navigating first and then invokes the handlers registered
        /// under EventNavigateError.
        /// </summary>
        private void OnNavigateError(ItemEventArgs args)
        {
            this.m_navigating = false;

            NavigateErrorCallback handler = this.m_events[EventNavigateError] as NavigateErrorCallback;

            if (handler != null)
            {
                handler(this, args);
            }
        }

        /// <summary>
        /// The remaining dispatchers leave m_navigating untouched. They only invoke whatever
        /// delegate is stored under their key, if there is one.
        /// </summary>
        private void OnProgress(IndexEventArgs args)
        {
            FrameEventCallback handler = this.m_events[EventProgress] as FrameEventCallback;

            handler?.Invoke(this, args);
        }

        private void OnStatus(TextEventArgs args)
        {
            RedirectCallback handler = this.m_events[EventStatus] as RedirectCallback;

            handler?.Invoke(this, args);
        }

        private void OnBitmapPrepared(RenderEventArgs args)
        {
            DownloadCallback handler = this.m_events[EventBitmapPrepared] as DownloadCallback;

            handler?.Invoke(this, args);
        }

        /// <summary>
        /// Stores all registered handlers. Delegates added under the same key are combined by
        /// EventHandlerList.
        /// </summary>
        private readonly EventHandlerList m_events = new EventHandlerList();
        /// <summary>
        /// The lock is static, so it spans every IEBrowser instance. PrintImage uses it to
        /// serialize rendering.
        /// </summary>
        private static readonly object objLock = new object();

        /// <summary>
        /// Identity-only keys into m_events, one per kind of event that IBrowser exposes.
        /// </summary>
        private static readonly object EventComplete = new object();
        private static readonly object EventNavigateError = new object();
        private static readonly object EventProgress = new object();
        private static readonly object EventStatus = new object();
        private static readonly object EventBitmapPrepared = new object();

        /// <summary>
        /// The browser object created in ApplySettings. It stays null until then, which is why most
        /// members first check m_initialized.
        /// </summary>
        private IWebBrowser2 m_webBrowser2;
        private CaptureSettings m_data;

        /// <summary>
        /// Non-null only when ApplySettings installed the hook.
        /// </summary>
        private KeyboardHook m_keyboardHook;

        /// <summary>
        /// Set at the end of ApplySettings and cleared by IDisposable.Dispose. Guards every
        /// IBrowser member that touches the browser.
        /// </summary>
        private bool m_initialized = false;
        /// <summary>
        /// True from NavigateTo or LoadHtml until completion, navigation error or Reset. IsBusy
        /// reports it.
        /// </summary>
        private bool m_navigating = false;

        /// <summary>
        /// The size and position that WndProc forces on the window. It starts as a 1 by 1 rectangle
        /// at 8192,8192, and CaptureImage replaces its size while keeping that location.
        /// </summary>
        private Rectangle m_savedBounds = new Rectangle(8192, 8192, 1, 1);
        /// <summary>
        /// Cookie returned by IConnectionPoint.Advise and passed to Unadvise during disposal.
        /// </summary>
        private int m_sinkId = 0;
    }
}
