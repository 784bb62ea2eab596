/*
 * Element loader that holds a circular clip region plus a set of page and thumbnail settings.
 * Three CssLength values parsed from XML attributes give the circle's center x, center y and
 * radius, and OnLoaded turns them into an ellipse in clipPath. Most accessor pairs pass straight
 * through to the object returned by GetPageProperties, under that object's own member names. The
 * thumbnail size, fit mode, crop, padding and background are kept in a ThumbnailOptions held by
 * this instance. Completion handlers share one delegate field, updated with a compare-and-swap
 * loop.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Threading;
using System.Xml;
using Syteren.HtmlCaptureNet;

internal sealed class ThumbnailView2 : ElementLoader
{
	private CssLength anchor;

	private CssLength upper;

	private CssLength lower;

	private IBrowser browser;

	private Status status;

	private Bitmap pageImage;

	private Bitmap thumbnailImage;

	private CaptureSettings settings = new CaptureSettings();

	private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();

	private CompleteEventHandler completed;

	public override ElementKind2 GetNodeKind()
	{
		return ElementKind2.Circle;
	}

	public CssLength GetAnchor()
	{
		return anchor;
	}

	public void SetAnchor(CssLength e)
	{
		// Change is detected on the float value only, so setting an equal value raises no
		// notification.
		if ((float)e == (float)anchor)
		{
			return;
		}
		anchor = e;
		RaiseChanged();
	}

	public CssLength GetUpper()
	{
		return upper;
	}

	public void SetUpper(CssLength e)
	{
		if ((float)e == (float)upper)
		{
			return;
		}
		upper = e;
		RaiseChanged();
	}

	public CssLength GetLower()
	{
		return lower;
	}

	public void SetLower(CssLength e)
	{
		if ((float)e == (float)lower)
		{
			return;
		}
		lower = e;
		RaiseChanged();
	}

	protected override void OnLoaded()
	{
		clipPath.Reset();
		// Example: anchor 50, upper 30 and lower 10 give the box (40, 20, 20, 20). That is a
		// circle centered at (50, 30) with radius 10.
		clipPath.AddEllipse((float)anchor - (float)lower, (float)upper - (float)lower, 2f * (float)lower, 2f * (float)lower);
	}

	protected override void LoadChildren(XmlNode e)
	{
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508993196)]);
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508993185)]);
		ReadAttribute(e.Attributes[StringTable.ResolveString(-1508993210)]);
		base.LoadChildren(e);
	}

	protected override void ApplyAttribute(int n, string v)
	{
		switch (n)
		{
		default:
			base.ApplyAttribute(n, v);
			break;
		case 78:
			// If parsing fails, the field is reset to a zero CssLength instead of keeping its
			// previous value. These assignments skip RaiseChanged.
			if (!ValueParser.TryParseNoValue(v, ref anchor))
			{
				anchor = new CssLength(false, Anchoring.None, 0f, 0f);
			}
			break;
		case 79:
			if (!ValueParser.TryParseNoValue(v, ref upper))
			{
				upper = new CssLength(false, Anchoring.None, 0f, 0f);
			}
			break;
		case 77:
			if (!ValueParser.TryParseNoValue(v, ref lower))
			{
				lower = new CssLength(false, Anchoring.None, 0f, 0f);
			}
			break;
		}
	}

	public TraceLevel GetTraceLevel()
	{
		// The trace level is read and written through TraceLogger's static methods, not through
		// this instance, so it is not held per view.
		return TraceLogger.GetLevel();
	}

	public void SetTraceLevel(TraceLevel e)
	{
		TraceLogger.SetLevel(e);
	}

	public void SetLogFile(string e)
	{
		// The string is passed to Licensing.SetEncryptedData; nothing is stored on this instance.
		Licensing.SetEncryptedData(e);
	}

	public void AddCompletedHandler(CompleteEventHandler e)
	{
		// Lock-free add: read the current delegate, combine the new handler with it, and publish
		// the result with CompareExchange only if the field still holds what was read. If another
		// thread changed the field in the meantime, the loop retries from the value that
		// CompareExchange returned.
		CompleteEventHandler completeEventHandler = completed;
		CompleteEventHandler completeEventHandler2;
		do
		{
			completeEventHandler2 = completeEventHandler;
			CompleteEventHandler value = (CompleteEventHandler)Delegate.Combine(completeEventHandler2, e);
			completeEventHandler = Interlocked.CompareExchange(ref completed, value, completeEventHandler2);
		}
		while (completeEventHandler != completeEventHandler2);
	}

	public void RemoveCompletedHandler(CompleteEventHandler e)
	{
		CompleteEventHandler completeEventHandler = completed;
		CompleteEventHandler completeEventHandler2;
		do
		{
			completeEventHandler2 = completeEventHandler;
			// Delegate.Remove leaves the list unchanged when the handler is absent. It yields null
			// when it removes the last handler.
			CompleteEventHandler value = (CompleteEventHandler)Delegate.Remove(completeEventHandler2, e);
			completeEventHandler = Interlocked.CompareExchange(ref completed, value, completeEventHandler2);
		}
		while (completeEventHandler != completeEventHandler2);
	}

	public Size GetThumbnailSize()
	{
		// Thumbnail size is the page's viewport size. GetPageProperties is called afresh on every
		// access.
		return GetPageProperties().GetViewportSize();
	}

	public void SetThumbnailSize(Size e)
	{
		GetPageProperties().SetViewportSize(e);
	}

	public string GetHeaderText()
	{
		// Header text maps to the referer. Further down, footer text maps to the headers and image
		// data maps to the page body.
		return GetPageProperties().GetReferer();
	}

	public void SetHeaderText(string e)
	{
		GetPageProperties().SetReferer(e);
	}

	public byte[] GetImageData()
	{
		return GetPageProperties().GetBody();
	}

	public void SetImageData(byte[] e)
	{
		GetPageProperties().SetBody(e);
	}

	public string GetFooterText()
	{
		return GetPageProperties().GetHeaders();
	}

	public void SetFooterText(string e)
	{
		GetPageProperties().SetHeaders(e);
	}

	public CookieManager GetCookies()
	{
		return GetPageProperties().GetCookies();
	}

	public string GetReferrer()
	{
		// Referrer maps to the user-agent value, and the user name below maps to the ready script.
		return GetPageProperties().GetUserAgent();
	}

	public void SetReferrer(string e)
	{
		GetPageProperties().SetUserAgent(e);
	}

	public Proxy GetProxy()
	{
		return GetPageProperties().GetProxy();
	}

	public void SetProxy(Proxy e)
	{
		GetPageProperties().SetProxy(e);
	}

	public Credential GetCredentials()
	{
		return GetPageProperties().GetCredentials();
	}

	public void SetCredentials(Credential e)
	{
		GetPageProperties().SetCredentials(e);
	}

	public string GetUserName()
	{
		return GetPageProperties().GetReadyScript();
	}

	public void SetUserName(string e)
	{
		GetPageProperties().SetReadyScript(e);
	}

	public int GetTimeout()
	{
		// Timeout reads the delay in milliseconds, while the retry count below reads the timeout
		// in milliseconds.
		return GetPageProperties().GetDelayMilliseconds();
	}

	public void SetTimeout(int e)
	{
		GetPageProperties().SetDelayMilliseconds(e);
	}

	public int GetRetryCount()
	{
		return GetPageProperties().GetTimeoutMilliseconds();
	}

	public void SetRetryCount(int e)
	{
		GetPageProperties().SetTimeoutMilliseconds(e);
	}

	public float GetScale()
	{
		return GetPageProperties().GetZoomFactor();
	}

	public void SetScale(float e)
	{
		GetPageProperties().SetZoomFactor(e);
	}

	public Size GetViewSize()
	{
		// View size maps to the maximum size. Border, title, enabled, visible, auto-scroll,
		// transparent and cached map in turn to snap forcing, ActiveX, Java, images, scripts,
		// videos and cache.
		return GetPageProperties().GetMaxSize();
	}

	public void SetViewSize(Size e)
	{
		GetPageProperties().SetMaxSize(e);
	}

	public bool GetShowBorder()
	{
		return GetPageProperties().GetForceSnap();
	}

	public void SetShowBorder(bool e)
	{
		GetPageProperties().SetForceSnap(e);
	}

	public bool GetShowTitle()
	{
		return GetPageProperties().GetActiveXEnabled();
	}

	public void SetShowTitle(bool e)
	{
		GetPageProperties().SetActiveXEnabled(e);
	}

	public bool GetEnabled()
	{
		return GetPageProperties().GetJavaEnabled();
	}

	public void SetEnabled(bool e)
	{
		GetPageProperties().SetJavaEnabled(e);
	}

	public bool GetVisible()
	{
		return GetPageProperties().GetImagesEnabled();
	}

	public void SetVisible(bool e)
	{
		GetPageProperties().SetImagesEnabled(e);
	}

	public bool GetAutoScroll()
	{
		return GetPageProperties().GetScriptsEnabled();
	}

	public void SetAutoScroll(bool e)
	{
		GetPageProperties().SetScriptsEnabled(e);
	}

	public bool GetTransparent()
	{
		return GetPageProperties().GetVideosEnabled();
	}

	public void SetTransparent(bool e)
	{
		GetPageProperties().SetVideosEnabled(e);
	}

	public bool GetCached()
	{
		return GetPageProperties().GetCacheEnabled();
	}

	public void SetCached(bool e)
	{
		GetPageProperties().SetCacheEnabled(e);
	}

	public Size GetLayoutSize()
	{
		// From here on the settings live in this view's own ThumbnailOptions, which is created
		// with the instance, not in the page properties.
		return thumbnailOptions.ThumbSize;
	}

	public void SetLayoutSize(Size e)
	{
		thumbnailOptions.ThumbSize = e;
	}

	public ThumbFitMode GetFitMode()
	{
		return thumbnailOptions.FitMode;
	}

	public void SetFitMode(ThumbFitMode e)
	{
		thumbnailOptions.FitMode = e;
	}

	public Rectangle GetCropRegion()
	{
		return thumbnailOptions.Crop;
	}

	public void SetCropRegion(Rectangle e)
	{
		thumbnailOptions.Crop = e;
	}

	public Margin GetPadding()
	{
		return thumbnailOptions.Padding;
	}

	public void SetPadding(Margin e)
	{
		thumbnailOptions.Padding = e;
	}

	public Color GetBackColor()
	{
		return thumbnailOptions.Background;
	}

	public void SetBackColor(Color e)
	{
		thumbnailOptions.Background = e;
	}
}
