/*
 * Supplies drawing and capture helpers. ArcPathBuilder3 turns an endpoint-specified elliptical arc
 * into cubic Bezier pieces on a GraphicsPath. ShapeGroup paints and measures its child shapes as
 * one shape. CaptureElement holds capture settings, thumbnail options, completion handlers and
 * mouse-drag points for an ItemCanvas. LayoutSpec parses an alignment keyword and a meet or slice
 * mode. AddArc converts the arc to center form and then calls AddArcSegment once per piece, with
 * each piece starting at the path's last point.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Threading;
using System.Windows.Forms;
using Syteren.HtmlCaptureNet;

internal sealed class ArcPathBuilder3
{
	/// <summary>
	/// Appends one cubic Bezier for the arc from startAngle to endAngle (radians) on a unit circle
	/// around (centerX, centerY), with the center already in unit space as AddArc computes it. The
	/// control and end points are then mapped through the radii and rotation into path coordinates,
	/// while the first point is taken as given.
	/// </summary>
	public static void AddArcSegment(GraphicsPath path, float startX, float startY, float centerX, float centerY, float startAngle, float endAngle, float radiusX, float radiusY, float rotation)
	{
		float sin = (float)Math.Sin(rotation * 0.017453292519943295);
		float cos = (float)Math.Cos(rotation * 0.017453292519943295);
		// This 2x2 matrix scales by the radii and then rotates by rotation degrees, undoing the
		// mapping AddArc used to reach the unit circle.
		float a00 = cos * radiusX;
		float a01 = -sin * radiusY;
		float a10 = sin * radiusX;
		float a11 = cos * radiusY;
		float halfSweep = 0.5f * (endAngle - startAngle);
		// Tangent length for the control points, 8/3·sin²(h/2)/sin(h) for half-sweep h; a quarter
		// turn (h = π/4) gives about 0.5523.
		float factor = (float)(2.6666666666666665 * Math.Sin((double)(halfSweep * 0.5f)) * Math.Sin((double)(halfSweep * 0.5f)) / Math.Sin((double)halfSweep));
		// The first control point is the start on the unit circle stepped along its tangent; the
		// second mirrors this back from the end point (x3, y3).
		float x1 = centerX + (float)Math.Cos((double)startAngle) - factor * (float)Math.Sin((double)startAngle);
		float y1 = centerY + (float)Math.Sin((double)startAngle) + factor * (float)Math.Cos((double)startAngle);
		float x3 = centerX + (float)Math.Cos((double)endAngle);
		float y3 = centerY + (float)Math.Sin((double)endAngle);
		float x2 = x3 + factor * (float)Math.Sin((double)endAngle);
		float y2 = y3 - factor * (float)Math.Cos((double)endAngle);
		path.AddBezier(startX, startY, a00 * x1 + a01 * y1, a10 * x1 + a11 * y1, a00 * x2 + a01 * y2, a10 * x2 + a11 * y2, a00 * x3 + a01 * y3, a10 * x3 + a11 * y3);
	}

	/// <summary>
	/// Endpoint arc form: largeArc and sweep pick one of the possible arcs, and rotation is in
	/// degrees. Each piece starts at path.GetLastPoint(), so the path must already end at (startX,
	/// startY).
	/// </summary>
	public static void AddArc(GraphicsPath path, float startX, float startY, float radiusX, float radiusY, float rotation, int largeArc, int sweep, float endX, float endY)
	{
		float sin = (float)Math.Sin(rotation * 0.017453292519943295);
		float cos = (float)Math.Cos(rotation * 0.017453292519943295);
		if (radiusX < 0f)
		{
			radiusX = -radiusX;
		}
		if (radiusY < 0f)
		{
			radiusY = -radiusY;
		}
		// Half the start-to-end vector, rotated into the ellipse's axes.
		float midX = cos * (startX - endX) * 0.5f + sin * (startY - endY) * 0.5f;
		float midY = cos * (startY - endY) * 0.5f - sin * (startX - endX) * 0.5f;
		// Above 1 the radii cannot span the endpoints, so they are scaled up until they just do.
		// Example: with rotation 0, radii 1 and 1, and endpoints 4 apart on x, midX is ±2 and
		// scale is 4, so both radii become 2.
		float scale = midX * midX / (radiusX * radiusX) + midY * midY / (radiusY * radiusY);
		if ((double)scale > 1.0)
		{
			scale = (float)Math.Sqrt((double)scale);
			radiusX *= scale;
			radiusY *= scale;
		}
		// Inverse of the matrix in AddArcSegment: it rotates by -rotation and divides by the
		// radii, so the ellipse becomes a unit circle.
		float a00 = cos / radiusX;
		float a01 = sin / radiusX;
		float a10 = -sin / radiusY;
		float a11 = cos / radiusY;
		float x0 = a00 * startX + a01 * startY;
		float y0 = a10 * startX + a11 * startY;
		float x1 = a00 * endX + a01 * endY;
		float y1 = a10 * endX + a11 * endY;
		float distanceSquared = (x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0);
		// On a unit circle the center lies sqrt(1/d² - 1/4) from the chord midpoint, where d is
		// the chord length. A negative value is clamped to 0, which puts the center on the
		// midpoint; in the example above d is 2, so the factor is 0.
		float factorSquared = 1f / distanceSquared - 0.25f;
		if (factorSquared < 0f)
		{
			factorSquared = 0f;
		}
		float factor = (float)Math.Sqrt((double)factorSquared);
		// Two centers fit the chord, one on each side, and the other side is taken when sweep
		// equals largeArc.
		if (sweep == largeArc)
		{
			factor = -factor;
		}
		float centerX = 0.5f * (x0 + x1) - factor * (y1 - y0);
		float centerY = 0.5f * (y0 + y1) + factor * (x1 - x0);
		float theta0 = (float)Math.Atan2((double)(y0 - centerY), (double)(x0 - centerX));
		float theta1 = (float)Math.Atan2((double)(y1 - centerY), (double)(x1 - centerX));
		float thetaArc = theta1 - theta0;
		// Sets the direction: with sweep set the angle must increase, otherwise it must decrease,
		// so one full turn (6.2831855 is 2π) is added or removed.
		if (thetaArc < 0f && sweep != 0)
		{
			thetaArc += 6.2831855f;
		}
		else if (thetaArc > 0f && sweep == 0)
		{
			thetaArc -= 6.2831855f;
		}
		// 1.5717964 is just above π/2, so each piece spans at most about a quarter turn. A half
		// turn, π, gives 1.9987, which rounds up to 2 segments; a zero sweep gives none.
		int segments = (int)Math.Ceiling((double)Math.Abs(thetaArc / 1.5717964f));
		PointF lastPoint = new PointF(startX, startY);
		for (int i = 0; i < segments; i++)
		{
			lastPoint = path.GetLastPoint();
			// Piece bounds are equal slices of thetaArc measured from theta0, so rounding does not
			// build up across pieces.
			ArcPathBuilder3.AddArcSegment(path, lastPoint.X, lastPoint.Y, centerX, centerY, theta0 + i * thetaArc / segments, theta0 + (i + 1) * thetaArc / segments, radiusX, radiusY, rotation);
		}
	}
}

/// <summary>
/// Composite shape: painting, bounds and region each fold over GetChildren in order.
/// </summary>
internal class ShapeGroup : TransformableShape
{
	public override void Paint(PaintEventArgs e)
	{
		foreach (TransformableShape child in base.GetChildren())
		{
			// Each child's transform or clip changes are rolled back before the next child paints,
			// so siblings do not inherit them.
			GraphicsState gstate = e.Graphics.Save();
			child.Paint(e);
			e.Graphics.Restore(gstate);
		}
	}

	public override ShapeKind GetKind()
	{
		return ShapeKind.Group;
	}

	public override RectangleF GetBounds()
	{
		// The union starts from the first child's bounds, so the origin is not forced into the
		// result.
		RectangleF rectangleF = new RectangleF(0f, 0f, 0f, 0f);
		// With no children the result stays the zero rectangle at the origin.
		bool first = true;
		foreach (TransformableShape child in base.GetChildren())
		{
			rectangleF = first ? child.GetBounds() : RectangleF.Union(rectangleF, child.GetBounds());
			first = false;
		}
		return rectangleF;
	}

	public override Region GetRegion()
	{
		// Starts from an empty region rather than the default infinite one, so an empty group
		// yields an empty region and each child only adds area.
		Region region = new Region();
		region.MakeEmpty();
		foreach (TransformableShape child in base.GetChildren())
		{
			region.Union(child.GetRegion());
		}
		return region;
	}
}

/// <summary>
/// Abstract base that keeps capture settings, thumbnail options and completion handlers, and tracks
/// the anchor and current point of a mouse drag clamped to the Host canvas; subclasses supply
/// HandleMouseEvent and the handle hooks.
/// </summary>
internal abstract class CaptureElement
{
	protected int Depth;

	protected ItemCanvas Host;

	private IBrowser browser;

	private Status status;

	private Bitmap image;

	private Bitmap thumbnail;

	private CompleteEventHandler completed;

	public abstract void HandleMouseEvent(MouseEventArgs e);

	protected Point AnchorPoint = default(Point);

	protected Point CurrentPoint = default(Point);

	private CaptureSettings settings = new CaptureSettings();

	private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();

	public CaptureElement(ItemCanvas host)
	{
		this.Host = host;
	}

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
		// The value goes to Licensing.SetEncryptedData; TraceLogger is not touched here.
		Licensing.SetEncryptedData(value);
	}

	public void AddCompleted(CompleteEventHandler handler)
	{
		CompleteEventHandler original;
		CompleteEventHandler combined;
		// Lock-free subscribe: read the delegate, build the combined one, and publish it only if
		// no other thread replaced the field meanwhile, otherwise retry with the newer value.
		// Adding one handler twice keeps both entries.
		do
		{
			original = this.completed;
			combined = (CompleteEventHandler)Delegate.Combine(original, handler);
		}
		while (Interlocked.CompareExchange<CompleteEventHandler>(ref this.completed, combined, original) != original);
	}

	public void RemoveCompleted(CompleteEventHandler handler)
	{
		CompleteEventHandler original;
		CompleteEventHandler remaining;
		// Same retry loop. Delegate.Remove drops the last matching entry, and an absent handler
		// leaves the list unchanged.
		do
		{
			original = this.completed;
			remaining = (CompleteEventHandler)Delegate.Remove(original, handler);
		}
		while (Interlocked.CompareExchange<CompleteEventHandler>(ref this.completed, remaining, original) != original);
	}

	public Size GetViewportSize()
	{
		return this.settings.GetViewportSize();
	}

	public void SetViewportSize(Size size)
	{
		this.settings.SetViewportSize(size);
	}

	/// <summary>
	/// From here each accessor pair forwards to one CaptureSettings getter and setter pair; the
	/// settings method names, which can differ from the accessor's, identify the stored value.
	/// </summary>
	public string GetUserAgent()
	{
		return this.settings.GetReferer();
	}

	public void SetUserAgent(string value)
	{
		this.settings.SetReferer(value);
	}

	public byte[] GetPostData()
	{
		return this.settings.GetBody();
	}

	public void SetPostData(byte[] data)
	{
		this.settings.SetBody(data);
	}

	public string GetReferer()
	{
		return this.settings.GetHeaders();
	}

	public void SetReferer(string value)
	{
		this.settings.SetHeaders(value);
	}

	public CookieManager GetCookies()
	{
		return this.settings.GetCookies();
	}

	public string GetUrl()
	{
		return this.settings.GetUserAgent();
	}

	public void SetUrl(string value)
	{
		this.settings.SetUserAgent(value);
	}

	public Proxy GetProxy()
	{
		return this.settings.GetProxy();
	}

	public void SetProxy(Proxy proxy)
	{
		this.settings.SetProxy(proxy);
	}

	public Credential GetCredentials()
	{
		return this.settings.GetCredentials();
	}

	public void SetCredentials(Credential credential)
	{
		this.settings.SetCredentials(credential);
	}

	public string GetMethod()
	{
		return this.settings.GetReadyScript();
	}

	public void SetMethod(string value)
	{
		this.settings.SetReadyScript(value);
	}

	public int GetTimeout()
	{
		return this.settings.GetDelayMilliseconds();
	}

	public void SetTimeout(int value)
	{
		this.settings.SetDelayMilliseconds(value);
	}

	public int GetRetries()
	{
		return this.settings.GetTimeoutMilliseconds();
	}

	public void SetRetries(int value)
	{
		this.settings.SetTimeoutMilliseconds(value);
	}

	public float GetZoom()
	{
		return this.settings.GetZoomFactor();
	}

	public void SetZoom(float value)
	{
		this.settings.SetZoomFactor(value);
	}

	public Size GetCaptureSize()
	{
		return this.settings.GetMaxSize();
	}

	public void SetCaptureSize(Size size)
	{
		this.settings.SetMaxSize(size);
	}

	public bool GetIsEnabled()
	{
		return this.settings.GetForceSnap();
	}

	public void SetIsEnabled(bool value)
	{
		this.settings.SetForceSnap(value);
	}

	public bool GetIsVisible()
	{
		return this.settings.GetActiveXEnabled();
	}

	public void SetIsVisible(bool value)
	{
		this.settings.SetActiveXEnabled(value);
	}

	public bool GetIsSelected()
	{
		return this.settings.GetJavaEnabled();
	}

	public void SetIsSelected(bool value)
	{
		this.settings.SetJavaEnabled(value);
	}

	public bool GetIsLocked()
	{
		return this.settings.GetImagesEnabled();
	}

	public void SetIsLocked(bool value)
	{
		this.settings.SetImagesEnabled(value);
	}

	public bool GetIsDirty()
	{
		return this.settings.GetScriptsEnabled();
	}

	public void SetIsDirty(bool value)
	{
		this.settings.SetScriptsEnabled(value);
	}

	public bool GetIsLoaded()
	{
		return this.settings.GetVideosEnabled();
	}

	public void SetIsLoaded(bool value)
	{
		this.settings.SetVideosEnabled(value);
	}

	public bool GetIsCaptured()
	{
		return this.settings.GetCacheEnabled();
	}

	public void SetIsCaptured(bool value)
	{
		this.settings.SetCacheEnabled(value);
	}

	/// <summary>
	/// Thumbnail accessors read and write ThumbnailOptions fields directly, with no checks.
	/// </summary>
	public Size GetThumbSize()
	{
		return this.thumbnailOptions.ThumbSize;
	}

	public void SetThumbSize(Size size)
	{
		this.thumbnailOptions.ThumbSize = size;
	}

	public ThumbFitMode GetThumbFitMode()
	{
		return this.thumbnailOptions.FitMode;
	}

	public void SetThumbFitMode(ThumbFitMode fitMode)
	{
		this.thumbnailOptions.FitMode = fitMode;
	}

	public Rectangle GetThumbBounds()
	{
		return this.thumbnailOptions.Crop;
	}

	public void SetThumbBounds(Rectangle bounds)
	{
		this.thumbnailOptions.Crop = bounds;
	}

	public Margin GetThumbMargin()
	{
		return this.thumbnailOptions.Padding;
	}

	public void SetThumbMargin(Margin margin)
	{
		this.thumbnailOptions.Padding = margin;
	}

	public Color GetThumbBackColor()
	{
		return this.thumbnailOptions.Background;
	}

	public void SetThumbBackColor(Color color)
	{
		this.thumbnailOptions.Background = color;
	}

	protected virtual int GetHandleIndex(TransformableItem item)
	{
		return 0;
	}

	protected virtual PointF GetHandlePoint(TransformableItem item, int handle)
	{
		return default(PointF);
	}

	/// <summary>
	/// Hit area is a 7x7 square around the handle point: point (10, 10) covers x and y from 7 up to
	/// 14. The base GetHandlePoint returns the origin, so subclasses override it.
	/// </summary>
	protected virtual Region GetHandleRegion(TransformableItem item, int handle)
	{
		PointF handlePoint = this.GetHandlePoint(item, handle);
		return new Region(new RectangleF(handlePoint.X - 3f, handlePoint.Y - 3f, 7f, 7f));
	}

	protected virtual void SetHandlePoint(TransformableItem item, int handle, PointF point)
	{
	}

	public virtual void PaintHandle(TransformableItem item, PaintEventArgs e)
	{
	}

	public virtual void OnMouseDown(MouseEventArgs e)
	{
		// A press starts a drag with the anchor and current point on the same spot.
		this.AnchorPoint = e.Location;
		this.CurrentPoint = e.Location;
	}

	public virtual void OnMouseUp(MouseEventArgs e)
	{
		// Release moves only the anchor to where the button came up; CurrentPoint keeps its last
		// value.
		this.AnchorPoint = e.Location;
	}

	public virtual void OnMouseMove(MouseEventArgs e)
	{
	}

	/// <summary>
	/// Clamps each axis to the range 0 through the host's Width and Height, edges included. On an
	/// 800x600 host, (-5, 900) becomes (0, 600).
	/// </summary>
	protected Point ClampToBounds(Point point)
	{
		if (point.X < 0)
		{
			point.X = 0;
		}
		if (point.Y < 0)
		{
			point.Y = 0;
		}
		if (point.X > this.Host.Width)
		{
			point.X = this.Host.Width;
		}
		if (point.Y > this.Host.Height)
		{
			point.Y = this.Host.Height;
		}
		return point;
	}

	public virtual void OnAttached(EventArgs e)
	{
	}

	public virtual void OnDetached(EventArgs e)
	{
	}

	public virtual void OnReset(EventArgs e)
	{
	}
}

/// <summary>
/// Result of parsing a layout keyword plus a meet or slice mode; Parsed is set only by a successful
/// TryParse.
/// </summary>
internal struct LayoutSpec
{
	public bool Parsed;

	public Alignment7 Layout;

	public Alignment3 Alignment;

	public static bool TryParse(string value, ref LayoutSpec spec)
	{
		// A null value fails and leaves spec as it was.
		if (value == null)
		{
			return false;
		}
		// Defaults kept when there are no tokens, so an empty or blank string parses as None with
		// Meet.
		Alignment7 layout = Alignment7.None;
		Alignment3 alignment = Alignment3.Meet;
		// Runs of separators produce empty tokens, which are skipped.
		string[] tokens = value.Split(new char[]
		{
			' ',
			'\r',
			'\n',
			'\t',
			','
		});
		for (int i = 0; i < tokens.Length; i++)
		{
			string token = tokens[i];
			if (!(token == string.Empty))
			{
				// Keywords come from StringTable by id and are compared exactly; a later keyword
				// replaces an earlier one of the same kind.
				if (token == StringTable.ResolveString(-1508991760))
				{
					layout = Alignment7.None;
				}
				else if (token == StringTable.ResolveString(-1508997796))
				{
					layout = Alignment7.XMinYMin;
				}
				else if (token == StringTable.ResolveString(-1508997811))
				{
					layout = Alignment7.XMidYMin;
				}
				else if (token == StringTable.ResolveString(-1508997774))
				{
					layout = Alignment7.XMaxYMin;
				}
				else if (token == StringTable.ResolveString(-1508997789))
				{
					layout = Alignment7.XMinYMid;
				}
				else if (token == StringTable.ResolveString(-1508997872))
				{
					layout = Alignment7.XMidYMid;
				}
				else if (token == StringTable.ResolveString(-1508997774))
				{
					layout = Alignment7.XMaxYMid;
				}
				else if (token == StringTable.ResolveString(-1508997887))
				{
					layout = Alignment7.XMinYMax;
				}
				else if (token == StringTable.ResolveString(-1508997834))
				{
					layout = Alignment7.XMidYMax;
				}
				else if (token == StringTable.ResolveString(-1508997849))
				{
					layout = Alignment7.XMaxYMax;
				}
				else if (token == StringTable.ResolveString(-1508997420))
				{
					alignment = Alignment3.Meet;
				}
				else
				{
					if (!(token == StringTable.ResolveString(-1508997415)))
					{
						// Any unrecognized token fails the whole parse before spec is written.
						return false;
					}
					alignment = Alignment3.Slice;
				}
			}
		}
		// Reached only on success, so spec changes all at once or not at all.
		spec.Layout = layout;
		spec.Alignment = alignment;
		spec.Parsed = true;
		return true;
	}
}
