/*
 * xUnit tests for SnapShooter and its helpers, run without a working browser engine. They check
 * argument validation on every setting, failure reporting, licence checks and value types. They
 * also check the CaptureProxy timeout, using stub browser and thread objects that never finish.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Threading;
using Syteren.HtmlCaptureNet;
using Xunit;

public class SnapShooterTests
{
    [Fact]
    public void SnapWithoutTheBrowserEngineFailsAsHtmlCaptureException()
    {
        // Internet Explorer and WinINet are absent here, so the snap reports the library's failure.
        SnapShooter shooter = new SnapShooter();
        // A short timeout bounds how long the failing snap can take.
        shooter.TimeOut = 2000;
        Assert.Throws<HtmlCaptureException>(() => shooter.SnapHtmlString("<p>x</p>"));
        // The failed snap does not leave the shooter busy: the next one runs and fails the same way.
        Assert.Throws<HtmlCaptureException>(() => shooter.SnapUrl("http://localhost/"));
        // Neither failed snap leaves an image behind.
        Assert.Null(shooter.RawImage);
        Assert.Null(shooter.Image);
    }

    [Fact]
    public void EmptyUrlIsRejectedBeforeAnythingStarts()
    {
        SnapShooter shooter = new SnapShooter();
        // An empty URL and null HTML are both rejected with ArgumentException, before any browser
        // work begins.
        Assert.Throws<ArgumentException>(() => shooter.SnapUrl(""));
        Assert.Throws<ArgumentException>(() => shooter.SnapHtmlString(null));
    }

    [Fact]
    public void DocumentHandleBeforeAnySnapThrows()
    {
        // There is no document until a snap has run, so reading the handle throws.
        Assert.Throws<InvalidOperationException>(() => new SnapShooter().DocumentHandle);
    }

    [Fact]
    public void SettingsRejectOutOfRangeValues()
    {
        SnapShooter shooter = new SnapShooter();
        Assert.Throws<ArgumentOutOfRangeException>(() => shooter.BrowserSize = new Size(0, 100));
        // 1000001 lies just outside the accepted delay range.
        Assert.Throws<ArgumentOutOfRangeException>(() => shooter.DelayTime = 1000001);
        Assert.Throws<ArgumentException>(() => shooter.TimeOut = -1);
        Assert.Throws<ArgumentException>(() => shooter.ZoomFactor = 0.005f);
        // The boundary values 0 and 100 are accepted and read back unchanged.
        shooter.TimeOut = 0;
        shooter.ZoomFactor = 100f;
        Assert.Equal(0, shooter.TimeOut);
        Assert.Equal(100f, shooter.ZoomFactor);
    }

    [Fact]
    public void ImagingOptionsRejectInvalidValues()
    {
        SnapShooter shooter = new SnapShooter();
        Assert.Throws<ArgumentOutOfRangeException>(() => shooter.ThumbnailSize = new Size(10001, 10));
        // 6 is cast into the enum but is not a defined fit mode, so the setter rejects it.
        Assert.Throws<ArgumentOutOfRangeException>(() => shooter.ThumbFitMode = (ThumbFitMode)6);
        Assert.Throws<ArgumentException>(() => shooter.ClipRect = new Rectangle(-1, 0, 10, 10));
        // Any negative margin component is rejected, here the second one.
        Assert.Throws<ArgumentException>(() => shooter.Margin = new Margin(0, -1, 0, 0));
    }

    [Fact]
    public void RegistrationCodeWithoutTheKeyLeavesTheLicenceInvalid()
    {
        SnapShooter shooter = new SnapShooter();
        // Eight arbitrary bytes make valid base64 that still fails the licence check.
        shooter.RegCode = Convert.ToBase64String(new byte[] { 1, 2, 3, 4, 5, 6, 7, 8 });
        Assert.False(Licensing.IsValid());
        // Text that is not base64 is accepted by the setter without throwing and simply leaves the
        // licence invalid.
        shooter.RegCode = "not base64 !";
        Assert.False(Licensing.IsValid());
    }

    [Fact]
    public void ProxyAndCredentialAreEmptyWithoutAName()
    {
        // A proxy counts as empty only without a host. A credential counts as empty only without a
        // user name; a password alone does not count.
        Assert.True(Proxy.Empty.IsEmpty);
        Assert.False(new Proxy("proxy.local", 8080).IsEmpty);
        Assert.True(new Credential(null, "pw").IsEmpty);
        Assert.False(new Credential("me", null).IsEmpty);
    }

    [Fact]
    public void ExpiryTimerOfZeroHasExpiredAtOnce()
    {
        // A zero-millisecond timer has already expired; a 60000 ms one has not.
        Assert.True(new ExpiryTimer(0).IsExpired());
        Assert.False(new ExpiryTimer(60000).IsExpired());
    }

    [Fact]
    public void CaptureFromABackendThatDoesNotAnswerTimesOutAsNull()
    {
        // The proxy probes the browser thread for 3000 ms and gives up with no image.
        CaptureProxy proxy = new CaptureProxy(new IdleBrowser(), new StuckThread());
        DateTime start = DateTime.UtcNow;
        Assert.Null(proxy.CaptureImage());
        // The 2900 to 10000 ms window allows scheduling slack around the 3000 ms probe.
        Assert.InRange((DateTime.UtcNow - start).TotalMilliseconds, 2900, 10000);
    }

    [Fact]
    public void CookieManagerListsEveryUrlSetAndRejectsAnEmptyOne()
    {
        CookieManager cookies = new CookieManager();
        cookies["http://a/"] = "x=1";
        // A null value still records its URL, and names come back in the order they were set.
        cookies["http://b/"] = null;
        Assert.Equal(new[] { "http://a/", "http://b/" }, cookies.GetNames());
        // An unknown URL yields null instead of throwing.
        Assert.Null(cookies["http://c/"]);
        Assert.Throws<ArgumentException>(() => cookies[""] = "x");
    }

    /// <summary>
    /// Every member is a no-op except IsBusy, which always reports true, so a page never appears
    /// loaded.
    /// </summary>
    private sealed class IdleBrowser : IBrowser
    {
        public void ApplySettings(CaptureSettings settings) { }
        public void NavigateTo(string url) { }
        public void LoadHtml(string html) { }
        public void Reset() { }
        public bool IsBusy() { return true; }
        public Bitmap CaptureImage() { return new Bitmap(1, 1); }
        public string RunReadyScript(string script) { return string.Empty; }
        public IntPtr GetDocumentHandle() { return IntPtr.Zero; }
        public void AddCompleteHandler(CompleteEventHandler handler) { }
        public void RemoveCompleteHandler(CompleteEventHandler handler) { }
        public void AddNavigateErrorHandler(NavigateErrorCallback handler) { }
        public void RemoveNavigateErrorHandler(NavigateErrorCallback handler) { }
        public void AddFrameEventHandler(FrameEventCallback handler) { }
        public void RemoveFrameEventHandler(FrameEventCallback handler) { }
        public void AddRedirectHandler(RedirectCallback handler) { }
        public void RemoveRedirectHandler(RedirectCallback handler) { }
        public void AddDownloadHandler(DownloadCallback handler) { }
        public void RemoveDownloadHandler(DownloadCallback handler) { }
        public void Dispose() { }
    }

    /// <summary>
    /// InvokeRequired forces marshalling, BeginInvoke returns a result that never completes, and
    /// Invoke and EndInvoke throw.
    /// </summary>
    private sealed class StuckThread : ISynchronizeInvoke
    {
        public bool InvokeRequired { get { return true; } }

        public IAsyncResult BeginInvoke(Delegate method, object[] args) { return new NeverDone(); }

        public object EndInvoke(IAsyncResult result) { throw new InvalidOperationException(); }

        public object Invoke(Delegate method, object[] args) { throw new InvalidOperationException("stuck"); }
    }

    private sealed class NeverDone : IAsyncResult
    {
        public bool IsCompleted { get { return false; } }
        /// <summary>
        /// Each read creates a new unsignalled event, so waiting on it can only time out.
        /// </summary>
        public WaitHandle AsyncWaitHandle { get { return new ManualResetEvent(false); } }
        public object AsyncState { get { return null; } }
        public bool CompletedSynchronously { get { return false; } }
    }
}
