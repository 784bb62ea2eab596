/*
 * Exposes a circular capture region plus page and thumbnail settings on top of
 * HtmlCaptureBrowser2. Three handle values (x, y and radius) are loaded from XML attributes in
 * ApplyValue and changed through properties that raise OnChanged. OnBeforeCapture turns them into
 * an ellipse in pagePath just before a capture. Most page properties hold no state here: each
 * access calls GetLayout() and forwards to a getter or setter on the returned layout object. The
 * thumbnail properties instead read and write a private ThumbnailOptions instance that lives as
 * long as the view.
 */
using System.Drawing;
using System.Xml;
using Syteren.HtmlCaptureNet;

internal sealed class ThumbnailView : HtmlCaptureBrowser2
{
    private UnitValue handleX;

    private UnitValue handleY;

    private UnitValue handleRadius;

    private IBrowser browser;

    private CaptureSettings settings = new CaptureSettings();

    /// <summary>
    /// Backs LayoutSize, ThumbFitMode, LayoutBounds, LayoutMargin and BackColor, and is created
    /// with the view, so those five properties act on this one object rather than on the layout.
    /// </summary>
    private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();

    private Status status;

    private Bitmap bitmap;

    private Bitmap thumbnail;

    public event CompleteEventHandler Completed;

    public override ElementKind3 GetKind()
    {
        return ElementKind3.Capture;
    }

    public UnitValue HandleX
    {
        get
        {
            return this.handleX;
        }
        set
        {
            // Both values are compared after their explicit conversion to float, so assigning a
            // value that converts to the same number keeps the old field and raises no OnChanged;
            // when they differ, OnChanged fires only after the new value is stored.
            if ((float)value != (float)this.handleX)
            {
                this.handleX = value;
                this.OnChanged();
            }
        }
    }

    public UnitValue HandleY
    {
        get
        {
            return this.handleY;
        }
        set
        {
            // Same float comparison as HandleX: OnChanged runs only when the converted number
            // differs.
            if ((float)value != (float)this.handleY)
            {
                this.handleY = value;
                this.OnChanged();
            }
        }
    }

    public UnitValue HandleRadius
    {
        get
        {
            return this.handleRadius;
        }
        set
        {
            // Same float comparison as HandleX: OnChanged runs only when the converted number
            // differs.
            if ((float)value != (float)this.handleRadius)
            {
                this.handleRadius = value;
                this.OnChanged();
            }
        }
    }

    protected override void OnBeforeCapture()
    {
        // Reset clears any shape left from an earlier capture, so the path holds only the current
        // circle.
        this.pagePath.Reset();
        // The ellipse is bounded by the square centred on the handle with a side of twice the
        // radius; for example, x 50, y 40 and radius 10 give the rectangle at (40, 30) sized 20 by
        // 20.
        this.pagePath.AddEllipse((float)this.handleX - (float)this.handleRadius, (float)this.handleY - (float)this.handleRadius, 2f * (float)this.handleRadius, 2f * (float)this.handleRadius);
    }

    protected override void LoadChildren(XmlNode node)
    {
        // The three attribute names come from StringTable, and each attribute goes to
        // LoadAttribute before base.LoadChildren runs, so the handle values are set before the
        // base class loads the rest of the node.
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993196)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993185)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993210)]);
        base.LoadChildren(node);
    }

    protected override void ApplyValue(int id, string value)
    {
        switch (id)
        {
	        // Ids 78, 79 and 77 fill handleX, handleY and handleRadius in place, and a successful
	        // parse returns at once.
	        case 78:
	            if (AttributeParser2.TryParseUValue(value, ref handleX))
	                return;
	            // On a parse failure the field becomes a zero pixel value, so a bad attribute
	            // yields 0 rather than keeping an earlier value.
	            handleX = new UnitValue(false, UnitKind.Pixel, (float)0, (float)0);
	            break;
	        case 79:
	            if (AttributeParser2.TryParseUValue(value, ref handleY))
	                return;
	            handleY = new UnitValue(false, UnitKind.Pixel, (float)0, (float)0);
	            break;
	        case 77:
	            if (AttributeParser2.TryParseUValue(value, ref handleRadius))
	                return;
	            handleRadius = new UnitValue(false, UnitKind.Pixel, (float)0, (float)0);
	            break;
	        // Any other id goes to the base class, which handles attributes this class does not
	        // own.
	        default:
	            base.ApplyValue(id, value);
	            break;
        };
    }

    public System.Diagnostics.TraceLevel TraceLevel
    {
        get
        {
            // The level is read from and written to the static TraceLogger, not stored on this
            // instance.
            return TraceLogger.GetLevel();
        }
        set
        {
            TraceLogger.SetLevel(value);
        }
    }

    public string LogPath
    {
        set
        {
            // This property is write-only: the value is passed to Licensing.SetEncryptedData and
            // no getter reads it back.
            Licensing.SetEncryptedData(value);
        }
    }

    public System.Drawing.Size PageSize
    {
        get
        {
            // Each layout-backed property calls GetLayout() on every access and keeps no copy, so
            // it always shows the layout's current value.
            return this.GetLayout().GetViewportSize();
        }
        set
        {
            this.GetLayout().SetViewportSize(value);
        }
    }

    public string PageTitle
    {
        get
        {
            // Reads and writes the layout's referer value.
            return this.GetLayout().GetReferer();
        }
        set
        {
            this.GetLayout().SetReferer(value);
        }
    }

    public byte[] PageData
    {
        get
        {
            // Reads and writes the layout's body bytes.
            return this.GetLayout().GetBody();
        }
        set
        {
            this.GetLayout().SetBody(value);
        }
    }

    public string PageUrl
    {
        get
        {
            // Reads and writes the layout's headers string.
            return this.GetLayout().GetHeaders();
        }
        set
        {
            this.GetLayout().SetHeaders(value);
        }
    }

    public CookieManager CookieManager
    {
        get
        {
            // Read-only; the cookie manager is held by the layout and returned from it.
            return this.GetLayout().GetCookies();
        }
    }

    public string UserAgent
    {
        get
        {
            return this.GetLayout().GetUserAgent();
        }
        set
        {
            this.GetLayout().SetUserAgent(value);
        }
    }

    public Proxy Proxy
    {
        get
        {
            return this.GetLayout().GetProxy();
        }
        set
        {
            this.GetLayout().SetProxy(value);
        }
    }

    public Credential Credential
    {
        get
        {
            return this.GetLayout().GetCredentials();
        }
        set
        {
            this.GetLayout().SetCredentials(value);
        }
    }

    public string Referer
    {
        get
        {
            // Reads and writes the layout's ready script.
            return this.GetLayout().GetReadyScript();
        }
        set
        {
            this.GetLayout().SetReadyScript(value);
        }
    }

    public int Timeout
    {
        get
        {
            // Maps to the layout's delay in milliseconds, the same value Capture waits on after
            // loading.
            return this.GetLayout().GetDelayMilliseconds();
        }
        set
        {
            this.GetLayout().SetDelayMilliseconds(value);
        }
    }

    public int MaxDepth
    {
        get
        {
            // Maps to the layout's timeout in milliseconds.
            return this.GetLayout().GetTimeoutMilliseconds();
        }
        set
        {
            this.GetLayout().SetTimeoutMilliseconds(value);
        }
    }

    public float Scale
    {
        get
        {
            return this.GetLayout().GetZoomFactor();
        }
        set
        {
            this.GetLayout().SetZoomFactor(value);
        }
    }

    public System.Drawing.Size Margins
    {
        get
        {
            // Reads and writes the layout's max size.
            return this.GetLayout().GetMaxSize();
        }
        set
        {
            this.GetLayout().SetMaxSize(value);
        }
    }

    public bool EnableScripts
    {
        get
        {
            // Reads and writes the layout's force-snap flag.
            return this.GetLayout().GetForceSnap();
        }
        set
        {
            this.GetLayout().SetForceSnap(value);
        }
    }

    public bool EnableImages
    {
        get
        {
            // Reads and writes the layout's ActiveX flag.
            return this.GetLayout().GetActiveXEnabled();
        }
        set
        {
            this.GetLayout().SetActiveXEnabled(value);
        }
    }

    public bool EnableCookies
    {
        get
        {
            // Reads and writes the layout's Java flag.
            return this.GetLayout().GetJavaEnabled();
        }
        set
        {
            this.GetLayout().SetJavaEnabled(value);
        }
    }

    public bool EnableCache
    {
        get
        {
            // Reads and writes the layout's images flag.
            return this.GetLayout().GetImagesEnabled();
        }
        set
        {
            this.GetLayout().SetImagesEnabled(value);
        }
    }

    public bool EnableRedirects
    {
        get
        {
            // Reads and writes the layout's scripts flag.
            return this.GetLayout().GetScriptsEnabled();
        }
        set
        {
            this.GetLayout().SetScriptsEnabled(value);
        }
    }

    public bool EnableSsl
    {
        get
        {
            // Reads and writes the layout's videos flag.
            return this.GetLayout().GetVideosEnabled();
        }
        set
        {
            this.GetLayout().SetVideosEnabled(value);
        }
    }

    public bool EnableForms
    {
        get
        {
            // Reads and writes the layout's cache flag.
            return this.GetLayout().GetCacheEnabled();
        }
        set
        {
            this.GetLayout().SetCacheEnabled(value);
        }
    }

    public System.Drawing.Size LayoutSize
    {
        get
        {
            return this.thumbnailOptions.ThumbSize;
        }
        set
        {
            this.thumbnailOptions.ThumbSize = value;
        }
    }

    public ThumbFitMode ThumbFitMode
    {
        get
        {
            return this.thumbnailOptions.FitMode;
        }
        set
        {
            this.thumbnailOptions.FitMode = value;
        }
    }

    public System.Drawing.Rectangle LayoutBounds
    {
        get
        {
            return this.thumbnailOptions.Crop;
        }
        set
        {
            this.thumbnailOptions.Crop = value;
        }
    }

    public Margin LayoutMargin
    {
        get
        {
            return this.thumbnailOptions.Padding;
        }
        set
        {
            this.thumbnailOptions.Padding = value;
        }
    }

    public System.Drawing.Color BackColor
    {
        get
        {
            return this.thumbnailOptions.Background;
        }
        set
        {
            this.thumbnailOptions.Background = value;
        }
    }
}
