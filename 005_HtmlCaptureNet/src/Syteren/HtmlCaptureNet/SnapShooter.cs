/*
 * Captures a web page, given as a URL or an HTML string, into a bitmap and serves a thumbnail of
 * it. Each snap disposes the old images, takes a fresh browser from
 * IeFeatureManager.GetInstance(), applies the shared settings, loads about:blank, then loads the
 * target while polling IsBusy under one expiry timer, optionally waits DelayTime, and captures.
 * The status field carries the outcome: a snap sets Busy, handlers attached only around the target
 * load set Ok or NavigateError, and an expired timer or a null capture then gives TimeOut or
 * UnknownError. Capture and imaging properties forward to the settings and thumbnail options
 * objects.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using System.Drawing;
using System.Drawing.Imaging;

namespace Syteren.HtmlCaptureNet
{
    /// <summary>
    /// Outcome of a snap; Busy also marks a snap in progress, during which both snap methods throw,
    /// and a new instance starts at Ok, the zero value.
    /// </summary>
    public enum Status 
    {
        Ok = 0,
        NavigateError = 1,
        TimeOut = 2,
        Busy = 3,
        UnknownError = 4
    }

    public class SnapShooter
    {

        /// <summary>
        /// Replaced by a newly acquired browser on every snap and set to null by Dispose; it is
        /// also null before the first snap.
        /// </summary>
        private IBrowser browser;
        /// <summary>
        /// Shared by every snap: each new browser receives it through ApplySettings, and OnComplete
        /// reads ReadyScript from it at completion time.
        /// </summary>
        private CaptureSettings settings = new CaptureSettings();
        private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();
        /// <summary>
        /// Written by the snap methods and by the browser event handlers; a snap returns whatever
        /// this holds at the end of its run.
        /// </summary>
        private Status status;
        /// <summary>
        /// Owned here: disposed and nulled by the next snap or by Dispose, so callers must copy it
        /// to keep it.
        /// </summary>
        private Bitmap rawImage;
        /// <summary>
        /// Lazily built from rawImage by the Image getter and cached; dropped when thumbnailOptions
        /// raises Changed or the images are disposed.
        /// </summary>
        private Bitmap thumbnail;
        /// <summary>
        /// Static, shared by all instances; the constructor increments it and Dispose decrements it
        /// atomically.
        /// </summary>
        private static int instanceCount = 0;
        private CompleteEventHandler complete;
        
        /*
         *
         *Variables and constructor for SnapShooter Class
         * 
         * 
         */
        public SnapShooter() {
            Interlocked.Increment(ref instanceCount);
            // Whenever thumbnailOptions raises Changed, the cached thumbnail is disposed so the
            // next Image read rebuilds it from the raw image.
            thumbnailOptions.Changed += delegate(object e, EventArgs m) {
                 if(thumbnail!=null) {
                thumbnail.Dispose();
                thumbnail = null;
                 }
            };
        }
        
        /*
         * Public method that takes one string parameter url. To get a snap shot of the webpage
         * 
         * Returns Status (an enum)
         * 
         */
        public Status SnapUrl(string url) {
             // Runs on the caller's thread and blocks it, sleeping in 100 ms steps, until the page
             // settles or TimeOut elapses.
             TraceLogger.LogInfo("Start to snap Url.", url);
             if (String.IsNullOrEmpty(url)) throw new ArgumentException("Parameter url can not be null.");
             if (status == Status.Busy) throw new InvalidOperationException("You can not request a snap action if SnapShooter is busy.");   //Use if to handle error
             // Kept so the catch block can restore it; a snap that returns normally keeps its own
             // outcome instead.
             Status previousStatus = this.status;
             this.status = Status.Busy;
             // From here on, the RawImage and Image bitmaps handed out by the last snap are
             // disposed, so callers must copy them before snapping again.
             try {
                 // One timer bounds the blank load, the target load and the delay together; e.g.
                 // TimeOut 5000 with a 4000 ms load leaves at most 1000 ms for the delay, and
                 // int.MaxValue ms is about 24.8 days.
                 ExpiryTimer timer = new ExpiryTimer(this.TimeOut == 0 ? int.MaxValue : this.TimeOut);      //Declaring a new timer, sets it to infinity if this.TimeOut = 0, otherwise set it to this.TimeOut
                 //Dispose image buffers.
                 this.DisposeImages();
                 //Clean wraper window's state.
                 this.InitializeBrowser();
                 //Goto the about:blank page quickly.
                 this.browser.NavigateTo("about:blank");
                 //Waitting start navigating.
                 while (this.browser.IsBusy() && !timer.IsExpired()) {
                     // No handlers are attached yet, so completing about:blank does not touch
                     // status, which stays Busy.
                     System.Threading.Thread.Sleep(100);
                 }
                 // If the blank load used up the timeout, the target is never requested and the
                 // result becomes TimeOut below.
                 if (!timer.IsExpired()) {
                     //Befor navigateing register handler
                     this.browser.AddCompleteHandler(new CompleteEventHandler(this.OnComplete));
                     // Both handlers go on before navigation starts so that a fast completion or
                     // error is not missed.
                     this.browser.AddNavigateErrorHandler(new NavigateErrorCallback(this.OnNavigateError));
                     //Start navigate
                     this.browser.NavigateTo(url);
                     //Waitting to complete
                     while (this.browser.IsBusy() && !timer.IsExpired()) {
                         // The loop stops once the browser is idle or the timer expires; status
                         // then holds what the last fired handler set, Ok or NavigateError.
                         System.Threading.Thread.Sleep(100);
                     }
                     // Removal passes new delegate instances; delegates compare equal by target
                     // and method, so these match the ones added.
                     this.browser.RemoveCompleteHandler(new CompleteEventHandler(this.OnComplete));
                     this.browser.RemoveNavigateErrorHandler(new NavigateErrorCallback(this.OnNavigateError));
                 }
                 if (this.status == Status.Ok && this.DelayTime > 0) {
                     // Only a successful load waits for DelayTime: with DelayTime 3000, TimeOut
                     // 5000 and a 4000 ms load, the wait ends at 5000 ms and status becomes
                     // TimeOut.
                     ExpiryTimer delay = new ExpiryTimer(this.DelayTime);
                     while (!delay.IsExpired() && !timer.IsExpired())
                     {
                         System.Threading.Thread.Sleep(100);
                     }
                 }
                 // Expiry overrides any status already set, including Ok and NavigateError.
                 if (timer.IsExpired()) this.status = Status.TimeOut;
                 // With ForceSnap, a page that failed or timed out is still captured, but the
                 // returned status keeps that failure.
                 if (this.status == Status.Ok || this.ForceSnap) { //get it if it's Ok or forced
                     this.rawImage = this.browser.CaptureImage();
                     // A null bitmap is reported as UnknownError, overriding even TimeOut or
                     // NavigateError on a forced snap.
                     if (this.rawImage == null) this.status = Status.UnknownError;
                 }
                 return this.status;
             } catch {
                 // A snap that throws leaves the status as it was, so the next snap can run.
                 this.status = previousStatus;
                 // A bare throw rethrows the original exception with its stack; the browser
                 // acquired for this snap is kept.
                 throw;
             }
        }



        /*
         * Public Snapstring that converts html string to webpage and snaps it...
         * 
         * Returns: Status (enum)
         */
        public Status SnapHtmlString(string htmlString)
        {
            // Same sequence as SnapUrl, except the target goes through LoadHtml instead of
            // NavigateTo and every wait polls in 10 ms steps, so a short document returns sooner
            // at the cost of more wakeups.
            TraceLogger.LogInfo("Start to snap htmlString.", new object[0]);
            if (String.IsNullOrEmpty(htmlString)) throw new ArgumentException("Parameter htmlString can not be null.");
            if (this.status == Status.Busy) throw new InvalidOperationException("You can not request a snap action if SnapShooter is busy.");
            Status previousStatus = this.status;
            this.status = Status.Busy;
            try {
                ExpiryTimer timer = new ExpiryTimer(this.TimeOut == 0 ? int.MaxValue : this.TimeOut);      //Declaring a new timer, sets it to infinity if this.TimeOut = 0, otherwise set it to this.TimeOut
             
                this.DisposeImages();

                this.InitializeBrowser();
                //Goto the about:blank page quickly.
                this.browser.NavigateTo("about:blank");
                //Waitting start navigating.
                while (this.browser.IsBusy() && !timer.IsExpired()) {
                    System.Threading.Thread.Sleep(10);
                }
                if (!timer.IsExpired()) {
                    //Befor navigateing register handler
                    this.browser.AddCompleteHandler(new CompleteEventHandler(this.OnComplete));
                    this.browser.AddNavigateErrorHandler(new NavigateErrorCallback(this.OnNavigateError));
                    //Start navigate
                    this.browser.LoadHtml(htmlString);
                    //Waitting to complete
                    while (this.browser.IsBusy() && !timer.IsExpired()) {
                        System.Threading.Thread.Sleep(10);
                    }
                    this.browser.RemoveCompleteHandler(new CompleteEventHandler(this.OnComplete));
                    this.browser.RemoveNavigateErrorHandler(new NavigateErrorCallback(this.OnNavigateError));
                }
                if (this.status == Status.Ok && this.DelayTime > 0) {
                    ExpiryTimer delay = new ExpiryTimer(this.DelayTime);
                    while (!delay.IsExpired() && !timer.IsExpired())
                    {
                        System.Threading.Thread.Sleep(10);
                    }
                }
                if (timer.IsExpired()) this.status = Status.TimeOut;
                if (this.status == Status.Ok || this.ForceSnap) { //get it if it's Ok or forced
                     this.rawImage = this.browser.CaptureImage();
                     if (this.rawImage == null) this.status = Status.UnknownError;
                }
                return this.status;
            } catch {
                // A snap that throws leaves the status as it was, so the next snap can run.
                this.status = previousStatus;
                throw;
            }
        }

        /*
         * Property that returns a Bitmap of the image
         * 
         */
        public Bitmap Image {
            // Builds the thumbnail from the raw image on first read and returns the same cached
            // Bitmap until options change, the next snap starts or Dispose runs; null when there
            // is no capture.
            get {
                if (this.rawImage == null) return null;
                if (this.thumbnail==null) this.thumbnail = this.thumbnailOptions.CreateThumbnail(this.rawImage);
                return this.thumbnail;
            }
        }


        /*
         * Read-Only property that returns a Bitmap of the raw image.
         *  
         */
        public Bitmap RawImage {
            // Returns the internal bitmap itself, which the next snap or Dispose disposes.
            get { return this.rawImage; }
        }



        /*
         * Read-Only DocumentHandle Property
         * 
         */
        public IntPtr DocumentHandle {
            get {
                // The browser is null before the first snap as well as after Dispose, so both
                // cases throw here.
                if (this.browser==null) throw new InvalidOperationException("The SnapShooter has been disposed.");
                return this.browser.GetDocumentHandle();
            }
        }

        /*
         * Read-Write (Verbose modes) Property that sets/gets the log trace
         * 
         */
        public TraceLevel LogLevel {
            // Reads and writes the static TraceLogger level, not state of this instance.
            get { return TraceLogger.GetLevel(); }
            set { TraceLogger.SetLevel(value); }
        }


        /* 
         * RegCode Write-only Property that handles registration.
         * 
         */
        public string RegCode {
            // Write-only: the value goes straight to Licensing.SetEncryptedData and is not kept
            // here.
            set { Licensing.SetEncryptedData(value); }
        }

        /*
         * Complete Event subscription
         * 
         */
        public event CompleteEventHandler Complete {
            // Lock-free subscribe: read the current list, combine, and swap in only if no other
            // thread changed it meanwhile; CompareExchange returns the value it found, so a
            // mismatch retries with that newer list.
            add { CompleteEventHandler l1;
                  CompleteEventHandler l2 = this.complete;
                  do {
                      l1 = l2;
                      l2 = Interlocked.CompareExchange<CompleteEventHandler>(ref this.complete, (CompleteEventHandler)Delegate.Combine(l1, value), l1);
                  } while (l2 != l1);
                }
            // Same retry loop with Delegate.Remove; removing a handler that is not subscribed
            // leaves the list unchanged.
            remove { CompleteEventHandler l1;
                     CompleteEventHandler l2 = this.complete;
                     do {  
                         l1 = l2;
                         l2 = Interlocked.CompareExchange<CompleteEventHandler>(ref this.complete, (CompleteEventHandler)Delegate.Remove(l1, value), l1);
                     } while (l2 != l1);
                   }
        }


        #region CaptureProperties
        /*
         * Read Write Property that handles - BrowserSize, Referer, PostData, Headers, UserAgent, Proxy, Credential
         * ReadyScript, DelayTime, TimeOut, ZoomFactor, ForceSnap, ActiveXEnabled, JavaEnabled, ImageEnabled, ScriptEnabled, UseCache
         * 
         */
        public Size BrowserSize {
            // Each capture property reads or writes the shared settings object; a browser gets
            // these values through ApplySettings when the next snap acquires it.
            get { return this.settings.GetViewportSize();}
            set { this.settings.SetViewportSize(value); }
        }

        public string Referer {
            get { return this.settings.GetReferer();}
            set { this.settings.SetReferer(value);}
        }

        public byte[] PostData {
            get { return this.settings.GetBody();}
            set { this.settings.SetBody(value);}
        }

        public string Headers {
            get { return this.settings.GetHeaders();}
            set { this.settings.SetHeaders(value);}
        }

        public CookieManager Cookies {
            // Get-only: the cookie manager lives in settings and is changed through the returned
            // object.
            get { return this.settings.GetCookies();}
        }

        public string UserAgent {
            get { return this.settings.GetUserAgent();}
            set { this.settings.SetUserAgent(value);}
        }

        public Proxy Proxy {
            get { return this.settings.GetProxy();}
            set { this.settings.SetProxy(value);}
        }

        public Credential Credential {
            get { return this.settings.GetCredentials();}
            set { this.settings.SetCredentials(value);}
        }

        public string ReadyScript {
            // Run by OnComplete when non-empty, before Complete subscribers are called; its result
            // is discarded.
            get { return this.settings.GetReadyScript();}
            set { this.settings.SetReadyScript(value);}
        }

        public int DelayTime {
            // Milliseconds to wait after a successful load; zero or a negative value skips the
            // wait.
            get { return this.settings.GetDelayMilliseconds();}
            set { this.settings.SetDelayMilliseconds(value);}
        }

        public int TimeOut {
            get { return this.settings.GetTimeoutMilliseconds();}
            set { this.settings.SetTimeoutMilliseconds(value);}
        }

        public float ZoomFactor {
            get { return this.settings.GetZoomFactor();}
            set { this.settings.SetZoomFactor(value);}
        }

        public bool ForceSnap {
                get { return this.settings.GetForceSnap(); }
                set { this.settings.SetForceSnap(value); }
        }

        public bool ActiveXEnabled {
                get { return this.settings.GetActiveXEnabled();}
                set { this.settings.SetActiveXEnabled(value);}
        }

        public bool JavaEnabled {
                get { return this.settings.GetJavaEnabled();}
                set { this.settings.SetJavaEnabled(value);}
        }

        public bool ImageEnabled {
            get { return this.settings.GetImagesEnabled(); }
            set { this.settings.SetImagesEnabled(value); }
        }

        public bool ScriptEnabled {
          get { return this.settings.GetScriptsEnabled();}
          set { this.settings.SetScriptsEnabled(value);}
        }

        public bool UseCache {
            get { return this.settings.GetCacheEnabled(); }
            set { this.settings.SetCacheEnabled(value); }
        }
        #endregion CaptureProperties

        /*
         * Read Write Property that handles ThumbnailSize, ThumbFitMode, ClipRect, Margin, MarginColor
         * 
         */
        #region ImagingProperties

        public Size ThumbnailSize {
              // Imaging properties forward to thumbnailOptions and affect only the Image
              // thumbnail, never RawImage.
              get { return this.thumbnailOptions.ThumbSize;}
              set { this.thumbnailOptions.ThumbSize=value;}
        }

        public ThumbFitMode ThumbFitMode {
             get { return this.thumbnailOptions.FitMode;}
             set { this.thumbnailOptions.FitMode=value;}
        }

        public Rectangle ClipRect {
            get { return this.thumbnailOptions.Crop;}
            set { this.thumbnailOptions.Crop=value;}
        }

        public Margin Margin {
            get { return this.thumbnailOptions.Padding;}
            set { this.thumbnailOptions.Padding=value;}
        }

        public Color MarginColor {
              get { return this.thumbnailOptions.Background;}
              set { this.thumbnailOptions.Background=value;}
            }
        #endregion ImagingProperties

        /// <summary>
        /// Releases the bitmaps and the browser; afterwards DocumentHandle throws, while properties
        /// still work and a later snap acquires a new browser.
        /// </summary>
        public void Dispose() {
               this.DisposeImages();
               this.DisposeBrowser();
               int decrement = Interlocked.Decrement(ref instanceCount);
        }



        /*
         * Private methods that clears the initalize the contents of WrapperWindow
         * Private methods that clears the contents of WrapperWindow
         * Private method that deals with the dispose/disposing of our images
         */
        private void InitializeBrowser() {
              // The old browser is disposed first, the pool is initialized on first need, and
              // settings are applied before any navigation.
              this.DisposeBrowser();
              if (!IeFeatureManager.GetInstance().HasBrowser()) IeFeatureManager.GetInstance().Initialize();
              this.browser = IeFeatureManager.GetInstance().AcquireBrowser();
              this.browser.ApplySettings(this.settings);  
         }
        
        private void DisposeBrowser() {
                // A second call finds null and does nothing.
                if (this.browser!=null) {
                    this.browser.Dispose();
                    this.browser = null;
                }
        }
        private void DisposeImages() {
            if (this.rawImage != null) {
                this.rawImage.Dispose();
                this.rawImage = null;
            }
            if (thumbnail !=null) {
                thumbnail.Dispose();
                thumbnail = null;
            }
        }


          
       /*
        * Private Handler Methods that let SnapShooter handle browser events.
        */
        private void OnComplete(object e, CompleteEventArgs m) {
            // Runs when the browser reports the target load complete; status is set first, so the
            // ready script and Complete subscribers see Ok.
            TraceLogger.LogInfo("Handle CompleteEventHandler.", new object[0]);
            this.status = Status.Ok;
            if (!String.IsNullOrEmpty(this.settings.GetReadyScript()))
                this.browser.RunReadyScript(this.settings.GetReadyScript());
            // The local copy keeps a concurrent unsubscribe from nulling the delegate between
            // check and call; subscribers get this SnapShooter as sender and the browser's event
            // args.
            CompleteEventHandler handler = this.complete;
            if (handler != null) handler(this, m);
        }
        
        private void OnNavigateError(object e, ItemEventArgs m) {
            //Error Handler
            TraceLogger.LogInfo("Handle NavigateErrorEventHandler, url={0}, error={1}", new object[2]{m.GetIndex(), m.GetName()});
            // A later OnComplete would set Ok again, so the final status reflects whichever event
            // came last.
            this.status = Status.NavigateError;
       }
    }
}
