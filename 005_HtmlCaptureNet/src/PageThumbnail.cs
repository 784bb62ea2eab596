/*
 * Describes a circle element, given by centerX, centerY and radius, whose outline ResetState
 * rebuilds into the inherited path, and it also exposes a set of capture options. The three
 * lengths come either from the public setters, which call OnValueChanged only when the float value
 * changes, or from XML attributes that LoadChildNodes routes to ApplyAttribute, which assigns them
 * without that notification. Most other accessors forward to the object returned by GetPage(),
 * while the thumbnail layout accessors use the local thumbnailOptions instance. Completion
 * handlers share one delegate field updated by compare-and-swap loops.
 */
using Syteren.HtmlCaptureNet;

internal sealed class PageThumbnail : CaptureComponent
{
	public PageThumbnail()
	{
	}

	/// <summary>
	/// Reports a circle, matching the ellipse with equal width and height that ResetState builds.
	/// </summary>
	public override ShapeKind2 GetKind()
	{
		return ShapeKind2.Circle;
	}

	private LengthValue2 centerX;

	private LengthValue2 centerY;

	private LengthValue2 radius;

	private IBrowser browser;

	public LengthValue2 GetCenter2()
	{
		return centerX;
	}

	/// <summary>
	/// Writes only the X coordinate. The test compares float conversions, so a value whose float
	/// matches the current one is dropped without OnValueChanged, even if it differs in some other
	/// way.
	/// </summary>
	public void SetCenter(LengthValue2 value)
	{
		if ((float)value == (float)centerX)
		{
			return;
		}
		centerX = value;
		OnValueChanged();
	}

	private CaptureSettings settings = new CaptureSettings();

	public LengthValue2 GetOffsetY()
	{
		return centerY;
	}

	public void SetOffsetY(LengthValue2 value)
	{
		if ((float)value == (float)centerY)
		{
			return;
		}
		centerY = value;
		OnValueChanged();
	}

	public LengthValue2 GetHandleRadius()
	{
		return radius;
	}

	public void SetHandleRadius(LengthValue2 value)
	{
		if ((float)value == (float)radius)
		{
			return;
		}
		radius = value;
		OnValueChanged();
	}

	protected override void ResetState()
	{
		// Clearing first keeps repeated resets from stacking several circles in one path. The
		// bounding box is the square around the centre: centerX 50, centerY 40 and radius 10 give
		// (40, 30, 20, 20).
		path.Reset();
		path.AddEllipse((float)centerX - (float)radius, (float)centerY - (float)radius, 2f * (float)radius, 2f * (float)radius);
	}

	protected override void LoadChildNodes(System.Xml.XmlNode node)
	{
		// The circle's own three attributes go to LoadAttribute before the base implementation
		// runs.
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993196)]);
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993185)]);
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993210)]);
		base.LoadChildNodes(node);
	}

	protected override void ApplyAttribute(int id, string value)
	{
		switch (id)
		{
		// Ids 78, 79 and 77 fill centerX, centerY and radius. A value that fails to parse becomes
		// a zero length built with false and HandleKind.None. These assignments bypass the
		// setters, so no OnValueChanged is raised.
		case 78:
			if (!TextParsers.TryParsePenSpec(value, ref centerX))
			{
				centerX = new LengthValue2(false, HandleKind.None, 0f, 0f);
			}
			return;
		case 79:
			if (!TextParsers.TryParsePenSpec(value, ref centerY))
			{
				centerY = new LengthValue2(false, HandleKind.None, 0f, 0f);
			}
			return;
		case 77:
			if (!TextParsers.TryParsePenSpec(value, ref radius))
			{
				radius = new LengthValue2(false, HandleKind.None, 0f, 0f);
			}
			return;
		default:
			base.ApplyAttribute(id, value);
			return;
		}
	}

	public System.Diagnostics.TraceLevel GetTraceLevel()
	{
		return TraceLogger.GetLevel();
	}

	public void SetTraceLevel(System.Diagnostics.TraceLevel level)
	{
		TraceLogger.SetLevel(level);
	}

	private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();

	/// <summary>
	/// Nothing is stored on this object; the string goes straight to Licensing.SetEncryptedData.
	/// </summary>
	public void SetOutputPath(string value)
	{
		Licensing.SetEncryptedData(value);
	}

	/// <summary>
	/// Holds the combined invocation list and is null until a handler is added.
	/// </summary>
	private Syteren.HtmlCaptureNet.CompleteEventHandler complete;

	public void AddCompleteHandler2(Syteren.HtmlCaptureNet.CompleteEventHandler handler)
	{
		// Lock-free add: the code combines the handler with a snapshot and publishes the result
		// only if the field still holds that snapshot. If another thread swapped the list in
		// between, CompareExchange returns the newer list and the loop retries on it, so a
		// concurrent add is not lost.
		Syteren.HtmlCaptureNet.CompleteEventHandler current = complete;
		Syteren.HtmlCaptureNet.CompleteEventHandler previous;
		do
		{
			previous = current;
			Syteren.HtmlCaptureNet.CompleteEventHandler combined = (Syteren.HtmlCaptureNet.CompleteEventHandler)System.Delegate.Combine(previous, handler);
			current = System.Threading.Interlocked.CompareExchange(ref complete, combined, previous);
		}
		while (!ReferenceEquals(current, previous));
	}

	public void RemoveCompleteHandler2(Syteren.HtmlCaptureNet.CompleteEventHandler handler)
	{
		Syteren.HtmlCaptureNet.CompleteEventHandler current = complete;
		Syteren.HtmlCaptureNet.CompleteEventHandler previous;
		do
		{
			previous = current;
			// Delegate.Remove returns the list unchanged when the handler is absent, and null once
			// the last one goes. The same retry loop publishes the result.
			Syteren.HtmlCaptureNet.CompleteEventHandler remaining = (Syteren.HtmlCaptureNet.CompleteEventHandler)System.Delegate.Remove(previous, handler);
			current = System.Threading.Interlocked.CompareExchange(ref complete, remaining, previous);
		}
		while (!ReferenceEquals(current, previous));
	}

	public System.Drawing.Size GetViewportSize()
	{
		// None of these accessors keep state here. Each maps to a page member that often has a
		// different name, such as GetUserAgent reading GetReferer and GetTimeout reading
		// GetDelayMilliseconds.
		return GetPage().GetViewportSize();
	}

	public void SetViewportSize(System.Drawing.Size value)
	{
		GetPage().SetViewportSize(value);
	}

	public string GetUserAgent()
	{
		return GetPage().GetReferer();
	}

	public void SetUserAgent(string value)
	{
		GetPage().SetReferer(value);
	}

	public byte[] GetPostData()
	{
		return GetPage().GetBody();
	}

	public void SetPostData(byte[] value)
	{
		GetPage().SetBody(value);
	}

	public string GetReferer()
	{
		return GetPage().GetHeaders();
	}

	public void SetReferer(string value)
	{
		GetPage().SetHeaders(value);
	}

	private Syteren.HtmlCaptureNet.Status status;

	private System.Drawing.Bitmap pageImage;

	private System.Drawing.Bitmap thumbnailImage;

	public Syteren.HtmlCaptureNet.CookieManager GetCookies()
	{
		return GetPage().GetCookies();
	}

	public string GetCharset()
	{
		return GetPage().GetUserAgent();
	}

	public void SetCharset(string value)
	{
		GetPage().SetUserAgent(value);
	}

	public Syteren.HtmlCaptureNet.Proxy GetProxy()
	{
		return GetPage().GetProxy();
	}

	public void SetProxy(Syteren.HtmlCaptureNet.Proxy value)
	{
		GetPage().SetProxy(value);
	}

	public Syteren.HtmlCaptureNet.Credential GetCredential()
	{
		return GetPage().GetCredentials();
	}

	public void SetCredential(Syteren.HtmlCaptureNet.Credential value)
	{
		GetPage().SetCredentials(value);
	}

	public string GetLanguage()
	{
		return GetPage().GetReadyScript();
	}

	public void SetLanguage(string value)
	{
		GetPage().SetReadyScript(value);
	}

	public int GetTimeout()
	{
		return GetPage().GetDelayMilliseconds();
	}

	public void SetTimeout(int value)
	{
		GetPage().SetDelayMilliseconds(value);
	}

	public int GetRetryCount()
	{
		return GetPage().GetTimeoutMilliseconds();
	}

	public void SetRetryCount(int value)
	{
		GetPage().SetTimeoutMilliseconds(value);
	}

	public float GetZoom()
	{
		return GetPage().GetZoomFactor();
	}

	public void SetZoom(float value)
	{
		GetPage().SetZoomFactor(value);
	}

	/// <summary>
	/// Reads the page's MaxSize, while GetPageSize reads ThumbSize from thumbnailOptions.
	/// </summary>
	public System.Drawing.Size GetThumbnailSize()
	{
		return GetPage().GetMaxSize();
	}

	public void SetThumbnailSize(System.Drawing.Size value)
	{
		GetPage().SetMaxSize(value);
	}

	public bool GetAllowScripts()
	{
		return GetPage().GetForceSnap();
	}

	public void SetAllowScripts(bool value)
	{
		GetPage().SetForceSnap(value);
	}

	public bool GetLoadImages()
	{
		return GetPage().GetActiveXEnabled();
	}

	public void SetLoadImages(bool value)
	{
		GetPage().SetActiveXEnabled(value);
	}

	public bool GetEnableCookies()
	{
		return GetPage().GetJavaEnabled();
	}

	public void SetEnableCookies(bool value)
	{
		GetPage().SetJavaEnabled(value);
	}

	public bool GetUseCache()
	{
		return GetPage().GetImagesEnabled();
	}

	public void SetUseCache(bool value)
	{
		GetPage().SetImagesEnabled(value);
	}

	public bool GetFollowRedirects()
	{
		return GetPage().GetScriptsEnabled();
	}

	public void SetFollowRedirects(bool value)
	{
		GetPage().SetScriptsEnabled(value);
	}

	public bool GetIgnoreErrors()
	{
		return GetPage().GetVideosEnabled();
	}

	public void SetIgnoreErrors(bool value)
	{
		GetPage().SetVideosEnabled(value);
	}

	public bool GetDebugMode()
	{
		return GetPage().GetCacheEnabled();
	}

	public void SetDebugMode(bool value)
	{
		GetPage().SetCacheEnabled(value);
	}

	public System.Drawing.Size GetPageSize()
	{
		// From here on the values live in thumbnailOptions, created with this object, and are not
		// passed to GetPage().
		return thumbnailOptions.ThumbSize;
	}

	public void SetPageSize(System.Drawing.Size value)
	{
		thumbnailOptions.ThumbSize = value;
	}

	public Syteren.HtmlCaptureNet.ThumbFitMode GetFitMode()
	{
		return thumbnailOptions.FitMode;
	}

	public void SetFitMode(Syteren.HtmlCaptureNet.ThumbFitMode value)
	{
		thumbnailOptions.FitMode = value;
	}

	public System.Drawing.Rectangle GetClipRect()
	{
		return thumbnailOptions.Crop;
	}

	public void SetClipRect(System.Drawing.Rectangle value)
	{
		thumbnailOptions.Crop = value;
	}

	public Syteren.HtmlCaptureNet.Margin GetMargin()
	{
		return thumbnailOptions.Padding;
	}

	public void SetMargin(Syteren.HtmlCaptureNet.Margin value)
	{
		thumbnailOptions.Padding = value;
	}

	public System.Drawing.Color GetBackground()
	{
		return thumbnailOptions.Background;
	}

	public void SetBackground(System.Drawing.Color value)
	{
		thumbnailOptions.Background = value;
	}
}
