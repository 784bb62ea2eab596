/*
 * Represents a circle element whose centre and radius come from coded attributes. It also holds
 * capture settings that are passed straight through to the object GetCanvas returns, plus
 * thumbnail options kept in a local ThumbnailOptions. SetCodedValue stores codes 77 to 79 into the
 * geometry fields, and OnLoaded rebuilds the inherited path as an ellipse from them. The geometry
 * setters raise a change only when the numeric value differs.
 */
using System.Diagnostics;
using System.Drawing;
using System.Xml;
using Syteren.HtmlCaptureNet;

/// <summary>
/// 円形の要素とキャプチャ設定を保持するビュー
/// </summary>
internal sealed class CaptureView : ElementBase
{
    /// <summary>
    /// centerX, centerY and radius hold the circle geometry used by OnLoaded, and are exposed in
    /// that order through the BodyFrame, HeaderFrame and FooterFrame accessors.
    /// </summary>
    private LengthValue centerX;
    private LengthValue centerY;
    private LengthValue radius;
    private IBrowser browser;
    private Status status;
    private Bitmap pageImage;
    private Bitmap thumbnailImage;
    /// <summary>
    /// Multicast delegate built up by AddCompleted and trimmed by RemoveCompleted; it is null until
    /// the first handler is added.
    /// </summary>
    private CompleteEventHandler completed;
    private CaptureSettings settings = new CaptureSettings();
    /// <summary>
    /// Created with the view and never reassigned in this class, so the layout, fit-mode and
    /// background accessors can use it without a null check.
    /// </summary>
    private ThumbnailOptions thumbnail = new ThumbnailOptions();

    public override ElementKind GetElementKind()
    {
        return ElementKind.Circle;
    }

    public LengthValue GetBodyFrame()
    {
        return centerX;
    }

    public void SetBodyFrame(LengthValue value)
    {
        // Compares the float conversions of the new and current values; when they match, the field
        // keeps its old value and no change is raised, so setting the same number twice notifies
        // only once.
        if ((float)value == (float)centerX)
        {
            return;
        }
        centerX = value;
        RaiseChanged();
    }

    public LengthValue GetHeaderFrame()
    {
        return centerY;
    }

    public void SetHeaderFrame(LengthValue value)
    {
        if ((float)value == (float)centerY)
        {
            return;
        }
        centerY = value;
        RaiseChanged();
    }

    public LengthValue GetFooterFrame()
    {
        return radius;
    }

    public void SetFooterFrame(LengthValue value)
    {
        if ((float)value == (float)radius)
        {
            return;
        }
        radius = value;
        RaiseChanged();
    }

    protected override void OnLoaded()
    {
        // Reset clears the previous figure so that a repeated load does not stack a second ellipse
        // onto the path.
        path.Reset();
        // The bounding square starts one radius left of and above the centre and is two radii
        // wide; for centre (50, 40) and radius 10 it is x 40, y 30, width 20, height 20.
        path.AddEllipse((float)centerX - (float)radius, (float)centerY - (float)radius, 2f * (float)radius, 2f * (float)radius);
    }

    protected override void ReadChildren(XmlNode node)
    {
        // The attribute collection's indexer yields null for an absent attribute, and that null is
        // handed to ReadAttribute unchanged.
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993196)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993185)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993210)]);
        base.ReadChildren(node);
    }

    protected override void SetCodedValue(int code, string value)
    {
        // Codes 78, 79 and 77 select centerX, centerY and radius; if parsing fails, the field
        // becomes a zero LengthValue with the default unit, so a bad attribute clears any earlier
        // value rather than keeping it.
        switch (code)
        {
            case 78:
                if (!Parsers.TryParsePaint(value, ref centerX))
                {
                    centerX = new LengthValue(false, default(LengthUnit), 0f, 0f);
                }
                break;
            case 79:
                if (!Parsers.TryParsePaint(value, ref centerY))
                {
                    centerY = new LengthValue(false, default(LengthUnit), 0f, 0f);
                }
                break;
            case 77:
                if (!Parsers.TryParsePaint(value, ref radius))
                {
                    radius = new LengthValue(false, default(LengthUnit), 0f, 0f);
                }
                break;
            default:
                // Every other code is left to the base element.
                base.SetCodedValue(code, value);
                break;
        }
    }

    /// <summary>
    /// The trace level is read and set through static TraceLogger methods, so it is not held in
    /// this view.
    /// </summary>
    public TraceLevel GetTraceLevel()
    {
        return TraceLogger.GetLevel();
    }

    public void SetTraceLevel(TraceLevel level)
    {
        TraceLogger.SetLevel(level);
    }

    public void SetTraceFile(string value)
    {
        Licensing.SetEncryptedData(value);
    }

    public void AddCompleted(CompleteEventHandler handler)
    {
        completed += handler;
    }

    public void RemoveCompleted(CompleteEventHandler handler)
    {
        // Removing a handler that was never added leaves the delegate unchanged, and a handler
        // added twice must be removed twice.
        completed -= handler;
    }

    /// <summary>
    /// From here to SetPopupsEnabled, each pair only forwards to one Get/Set pair of the object
    /// GetCanvas returns, which is fetched anew on every call; nothing is cached in this view.
    /// </summary>
    public Size GetThumbnailSize()
    {
        return GetCanvas().GetViewportSize();
    }

    public void SetThumbnailSize(Size value)
    {
        GetCanvas().SetViewportSize(value);
    }

    public string GetOutputPath()
    {
        return GetCanvas().GetReferer();
    }

    public void SetOutputPath(string value)
    {
        GetCanvas().SetReferer(value);
    }

    public byte[] GetPostData()
    {
        return GetCanvas().GetBody();
    }

    public void SetPostData(byte[] value)
    {
        GetCanvas().SetBody(value);
    }

    public string GetUserAgent()
    {
        return GetCanvas().GetHeaders();
    }

    public void SetUserAgent(string value)
    {
        GetCanvas().SetHeaders(value);
    }

    public CookieManager GetCookies()
    {
        return GetCanvas().GetCookies();
    }

    public string GetAcceptLanguage()
    {
        return GetCanvas().GetUserAgent();
    }

    public void SetAcceptLanguage(string value)
    {
        GetCanvas().SetUserAgent(value);
    }

    public Proxy GetProxy()
    {
        return GetCanvas().GetProxy();
    }

    public void SetProxy(Proxy value)
    {
        GetCanvas().SetProxy(value);
    }

    public Credential GetCredential()
    {
        return GetCanvas().GetCredentials();
    }

    public void SetCredential(Credential value)
    {
        GetCanvas().SetCredentials(value);
    }

    public string GetDocumentTitle()
    {
        return GetCanvas().GetReadyScript();
    }

    public void SetDocumentTitle(string value)
    {
        GetCanvas().SetReadyScript(value);
    }

    public int GetTimeout()
    {
        return GetCanvas().GetDelayMilliseconds();
    }

    public void SetTimeout(int value)
    {
        GetCanvas().SetDelayMilliseconds(value);
    }

    public int GetRetryCount()
    {
        return GetCanvas().GetTimeoutMilliseconds();
    }

    public void SetRetryCount(int value)
    {
        GetCanvas().SetTimeoutMilliseconds(value);
    }

    public float GetZoom()
    {
        return GetCanvas().GetZoomFactor();
    }

    public void SetZoom(float value)
    {
        GetCanvas().SetZoomFactor(value);
    }

    public Size GetViewportSize()
    {
        return GetCanvas().GetMaxSize();
    }

    public void SetViewportSize(Size value)
    {
        GetCanvas().SetMaxSize(value);
    }

    public bool GetJavaScriptEnabled()
    {
        return GetCanvas().GetForceSnap();
    }

    public void SetJavaScriptEnabled(bool value)
    {
        GetCanvas().SetForceSnap(value);
    }

    public bool GetImagesEnabled()
    {
        return GetCanvas().GetActiveXEnabled();
    }

    public void SetImagesEnabled(bool value)
    {
        GetCanvas().SetActiveXEnabled(value);
    }

    public bool GetCookiesEnabled()
    {
        return GetCanvas().GetJavaEnabled();
    }

    public void SetCookiesEnabled(bool value)
    {
        GetCanvas().SetJavaEnabled(value);
    }

    public bool GetPluginsEnabled()
    {
        return GetCanvas().GetImagesEnabled();
    }

    public void SetPluginsEnabled(bool value)
    {
        GetCanvas().SetImagesEnabled(value);
    }

    public bool GetScriptsEnabled()
    {
        return GetCanvas().GetScriptsEnabled();
    }

    public void SetScriptsEnabled(bool value)
    {
        GetCanvas().SetScriptsEnabled(value);
    }

    public bool GetFramesEnabled()
    {
        return GetCanvas().GetVideosEnabled();
    }

    public void SetFramesEnabled(bool value)
    {
        GetCanvas().SetVideosEnabled(value);
    }

    public bool GetPopupsEnabled()
    {
        return GetCanvas().GetCacheEnabled();
    }

    public void SetPopupsEnabled(bool value)
    {
        GetCanvas().SetCacheEnabled(value);
    }

    /// <summary>
    /// These pairs read and write the thumbnail object's members directly, and raise no change
    /// notification.
    /// </summary>
    public Size GetLayoutSize()
    {
        return thumbnail.ThumbSize;
    }

    public void SetLayoutSize(Size value)
    {
        thumbnail.ThumbSize = value;
    }

    public ThumbFitMode GetThumbFitMode()
    {
        return thumbnail.FitMode;
    }

    public void SetThumbFitMode(ThumbFitMode value)
    {
        thumbnail.FitMode = value;
    }

    public Rectangle GetLayoutBounds()
    {
        return thumbnail.Crop;
    }

    public void SetLayoutBounds(Rectangle value)
    {
        thumbnail.Crop = value;
    }

    public Margin GetLayoutMargin()
    {
        return thumbnail.Padding;
    }

    public void SetLayoutMargin(Margin value)
    {
        thumbnail.Padding = value;
    }

    public Color GetBackgroundColor()
    {
        return thumbnail.Background;
    }

    public void SetBackgroundColor(Color value)
    {
        thumbnail.Background = value;
    }
}
