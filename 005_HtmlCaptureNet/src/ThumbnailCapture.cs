/*
 * Implements a capture browser node that reports itself as a marker point and describes a circle
 * by center x, center y and radius measurements. LoadChildren reads those three XML attributes
 * before the base children, ApplyAttributeId parses them, and OnLoaded rebuilds the inherited
 * outline path as the circle's bounding ellipse. Most other accessor pairs forward straight to the
 * container returned by GetContainer2, so their values live there and not here. Thumbnail size,
 * fit, crop, padding and background are kept in a local ThumbnailOptions object. Complete handlers
 * are combined into one delegate field with a lock-free compare-and-swap loop.
 */
using System;
using System.Xml;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using Syteren.HtmlCaptureNet;

internal sealed class ThumbnailCapture : HtmlCaptureBrowser {

    private Measurement centerX;
    private Measurement centerY;
    private Measurement radius;

    private IBrowser browser = null;

    private CaptureSettings settings = new CaptureSettings();
    private Status status;

    private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();
    private Bitmap capturedImage = null;
    private Bitmap thumbnailImage = null;

    /// <summary>
    /// Combined invocation list of complete handlers; it is only replaced as a whole by the
    /// compare-and-swap loops below, never edited in place.
    /// </summary>
    private CompleteEventHandler complete = null;

    public override NodeKind GetKind() {
        return NodeKind.MarkerPoint;
    }

    public Measurement Origin() {
        return centerX;
    }

    public void Origin(Measurement value) {
        // Compares as floats, so a new value equal after conversion is ignored and RaiseChanged
        // fires only on a real change: setting 10 over 10 does nothing, while 10 over 12 stores
        // and notifies.
        if ((float)centerX != (float)value) {
            centerX = value;
            RaiseChanged();
        }
    }

    public Measurement Pivot() {
        return centerY;
    }

    public void Pivot(Measurement value) {
        if ((float)centerY != (float)value) {
            centerY = value;
            RaiseChanged();
        }
    }

    public Measurement Handle() {
        return radius;
    }

    public void Handle(Measurement value) {
        if ((float)radius != (float)value) {
            radius = value;
            RaiseChanged();
        }
    }

    protected override void OnLoaded() {
        // Reset first so the path holds only the current circle; without it each load would add
        // another ellipse. With center (50, 40) and radius 10 the bounding box starts at (40, 30)
        // and is 20 by 20.
        outlinePath.Reset();
        outlinePath.AddEllipse((float)centerX - (float)radius, (float)centerY - (float)radius, 2.0f * (float)radius, 2.0f * (float)radius);
    }

    protected override void LoadChildren(XmlNode node) {
        // The three attribute names come from the string table and are read before
        // base.LoadChildren runs.
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993196)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993185)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993210)]);
        base.LoadChildren(node);
    }

    protected override void ApplyAttributeId(int id, string value) {
        switch (id) {
            case 78: {
                // A failed parse replaces the field with a zero-valued Measurement rather than
                // keeping whatever value it held before.
                if (!AttributeParser.TryParseStroke(value, ref centerX)) {
                    centerX = new Measurement(false, default(LengthUnit2), 0f, 0f);
                }
                return;
            }
            case 79: {
                if (!AttributeParser.TryParseStroke(value, ref centerY)) {
                    centerY = new Measurement(false, default(LengthUnit2), 0f, 0f);
                }
                return;
            }
            case 77: {
                if (!AttributeParser.TryParseStroke(value, ref radius)) {
                    radius = new Measurement(false, default(LengthUnit2), 0f, 0f);
                }
                return;
            }
        }
        // Ids other than 77, 78 and 79 fall through to the base class; handled ids return early,
        // so the base never sees them.
        base.ApplyAttributeId(id, value);
    }

    /// <summary>
    /// Level lives in the static TraceLogger, not in this instance, so it is shared across
    /// instances.
    /// </summary>
    public TraceLevel LogLevel() {
        return TraceLogger.GetLevel();
    }

    public void LogLevel(TraceLevel value) {
        TraceLogger.SetLevel(value);
    }

    public void LogPath(string value) {
        Licensing.SetEncryptedData(value);
    }

    public void AddCompleteHandler3(CompleteEventHandler handler) {


        CompleteEventHandler previous;
        CompleteEventHandler current = complete;


        // Lock-free add: combine the handler with the snapshot, then CompareExchange stores the
        // result only if the field still equals that snapshot. If another thread changed it first,
        // current receives the newer value and the loop retries, so no concurrent add or remove is
        // lost.
        do {

            previous = current;


            CompleteEventHandler value = (CompleteEventHandler)Delegate.Combine(previous, handler);


            current = Interlocked.CompareExchange(ref complete, value, previous);

        }

        while ((object)current != (object)previous);
    }

    public void RemoveCompleteHandler3(CompleteEventHandler handler) {


        CompleteEventHandler previous;
        CompleteEventHandler current = complete;


        do {

            previous = current;


            // Delegate.Remove of a handler not in the list returns the list unchanged, so the swap
            // succeeds and the loop ends with no effect.
            CompleteEventHandler value = (CompleteEventHandler)Delegate.Remove(previous, handler);


            current = Interlocked.CompareExchange(ref complete, value, previous);

        }

        while ((object)current != (object)previous);
    }

    /// <summary>
    /// Each accessor calls GetContainer2 anew on every read or write, so changes made through the
    /// container directly are seen here.
    /// </summary>
    public Size ViewSize() {
        return GetContainer2().GetViewportSize();
    }

    public void ViewSize(Size value) {
        GetContainer2().SetViewportSize(value);
    }

    public string UserAgent() {
        return GetContainer2().GetReferer();
    }

    public void UserAgent(string value) {
        GetContainer2().SetReferer(value);
    }

    public byte[] Payload() {
        return GetContainer2().GetBody();
    }

    public void Payload(byte[] value) {
        GetContainer2().SetBody(value);
    }

    public string Referer() {
        return GetContainer2().GetHeaders();
    }

    public void Referer(string value) {
        GetContainer2().SetHeaders(value);
    }

    public CookieManager Cookies() {
        return GetContainer2().GetCookies();
    }

    public string Url() {
        return GetContainer2().GetUserAgent();
    }

    public void Url(string value) {
        GetContainer2().SetUserAgent(value);
    }

    public Proxy ProxyServer() {
        return GetContainer2().GetProxy();
    }

    public void ProxyServer(Proxy value) {
        GetContainer2().SetProxy(value);
    }

    public Credential Credentials() {
        return GetContainer2().GetCredentials();
    }

    public void Credentials(Credential value) {
        GetContainer2().SetCredentials(value);
    }

    public string Name() {
        return GetContainer2().GetReadyScript();
    }

    public void Name(string value) {
        GetContainer2().SetReadyScript(value);
    }

    public int Timeout() {
        return GetContainer2().GetDelayMilliseconds();
    }

    public void Timeout(int value) {
        GetContainer2().SetDelayMilliseconds(value);
    }

    public int Retries() {
        return GetContainer2().GetTimeoutMilliseconds();
    }

    public void Retries(int value) {
        GetContainer2().SetTimeoutMilliseconds(value);
    }

    public float Scale() {
        return GetContainer2().GetZoomFactor();
    }

    public void Scale(float value) {
        GetContainer2().SetZoomFactor(value);
    }

    public Size ImageSize() {
        return GetContainer2().GetMaxSize();
    }

    public void ImageSize(Size value) {
        GetContainer2().SetMaxSize(value);
    }

    public bool AutoScroll() {
        return GetContainer2().GetForceSnap();
    }

    public void AutoScroll(bool value) {
        GetContainer2().SetForceSnap(value);
    }

    public bool EnableScripts() {
        return GetContainer2().GetActiveXEnabled();
    }

    public void EnableScripts(bool value) {
        GetContainer2().SetActiveXEnabled(value);
    }

    public bool LoadImages() {
        return GetContainer2().GetJavaEnabled();
    }

    public void LoadImages(bool value) {
        GetContainer2().SetJavaEnabled(value);
    }

    public bool EnableCookies() {
        return GetContainer2().GetImagesEnabled();
    }

    public void EnableCookies(bool value) {
        GetContainer2().SetImagesEnabled(value);
    }

    public bool ShowProgress() {
        return GetContainer2().GetScriptsEnabled();
    }

    public void ShowProgress(bool value) {
        GetContainer2().SetScriptsEnabled(value);
    }

    public bool IgnoreErrors() {
        return GetContainer2().GetVideosEnabled();
    }

    public void IgnoreErrors(bool value) {
        GetContainer2().SetVideosEnabled(value);
    }

    public bool KeepSession() {
        return GetContainer2().GetCacheEnabled();
    }

    public void KeepSession(bool value) {
        GetContainer2().SetCacheEnabled(value);
    }

    /// <summary>
    /// thumbnailOptions is created with the object and not reassigned here, so these accessors need
    /// no null check.
    /// </summary>
    public Size PageSize() {
        return thumbnailOptions.ThumbSize;
    }

    public void PageSize(Size value) {
        thumbnailOptions.ThumbSize = value;
    }

    public ThumbFitMode FitMode() {
        return thumbnailOptions.FitMode;
    }

    public void FitMode(ThumbFitMode value) {
        thumbnailOptions.FitMode = value;
    }

    public Rectangle Viewport() {
        return thumbnailOptions.Crop;
    }

    public void Viewport(Rectangle value) {
        thumbnailOptions.Crop = value;
    }

    public Margin Padding() {
        return thumbnailOptions.Padding;
    }

    public void Padding(Margin value) {
        thumbnailOptions.Padding = value;
    }

    public Color BackgroundColor() {
        return thumbnailOptions.Background;
    }

    public void BackgroundColor(Color value) {
        thumbnailOptions.Background = value;
    }
}
