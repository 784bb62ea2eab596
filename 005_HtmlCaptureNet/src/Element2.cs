/*
 * Keeps an element's local transform and derives a world matrix from it and, when the parent is
 * also an Element2, the parent's world matrix, caching the product until a transform edit clears
 * the flag. Move, Rotate, ScaleFrom and Skew edit the local transform; Move and ScaleFrom also
 * call the context's InvalidateItem before and after the change. SetCodedValue parses code 31 as
 * the transform and ignores codes 12 and 160. Load creates an ElementBase configured from the
 * canvas, navigates, polls until it is idle, waits the configured delay and stores the captured
 * bitmap as the snapshot.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;

internal abstract class Element2 : ConfigElement
{
	private ElementBase browser;

	/// <summary>
	/// Local transform; reset to identity by ResetTreeCore and replaced when code 31 parses.
	/// </summary>
	private Matrix transform;

	private Matrix worldMatrix;

	/// <summary>
	/// Cleared by every local transform edit; GetWorldMatrix sets it after rebuilding worldMatrix.
	/// </summary>
	private bool worldMatrixValid;

	protected ElementStyle style;

	private Syteren.HtmlCaptureNet.Status status;

	private CaptureSettings canvas;

	private Bitmap snapshot;

	protected Element2()
	{
		this.transform = new Matrix();
		this.worldMatrix = new Matrix();
	}

	public PointF GetCenter()
	{
		RectangleF rectangleF = this.GetBounds();
		CaptureSettings settings = this.GetCanvas();
		settings.SetMaxSize(this.GetBounds().Size.ToSize());
		return new PointF(rectangleF.X + rectangleF.Width / 2f, rectangleF.Y + rectangleF.Height / 2f);
	}

	/// <summary>
	/// The cache is cleared only by this element's own transform changes; elements with a parent
	/// element recompute on every call so parent changes are picked up.
	/// </summary>
	public Matrix GetWorldMatrix()
	{
		if (!this.worldMatrixValid || this.parent is Element2)
		{
			this.worldMatrix.Reset();
			// Local transform first, parent appended after: with an own translation of (10,0) and
			// a parent scale of 2, point (0,0) maps to (10,0) and then to (20,0).
			this.worldMatrix.Multiply(this.transform);
			Element2 parentElement = this.parent as Element2;
			if (parentElement != null)
			{
				this.worldMatrix.Multiply(parentElement.GetWorldMatrix(), MatrixOrder.Append);
			}
			this.worldMatrixValid = true;
		}
		return this.worldMatrix;
	}

	public ElementStyle GetStyle()
	{
		return this.style;
	}

	public void MoveCenterTo(PointF point)
	{
		RectangleF rectangleF = this.GetBounds();
		PointF center = this.GetCenter();
		this.Move(point.X - center.X, point.Y - center.Y);
	}

	public void Move(float dx, float dy)
	{
		// Called once with the old transform in place and again with the new one.
		this.context.InvalidateItem(this);
		// Appended, so dx, dy act in the parent's units and are not rotated or scaled by the
		// existing transform.
		this.transform.Translate(dx, dy, MatrixOrder.Append);
		this.worldMatrixValid = false;
		this.context.InvalidateItem(this);
	}

	public void Rotate(float angle, PointF point)
	{
		// RotateAt uses the default prepend order, so the rotation (in degrees) acts in local
		// coordinates before the existing transform.
		this.transform.RotateAt(angle, point);
		this.worldMatrixValid = false;
	}

	public void ScaleFrom(float scaleX, float scaleY, int handle)
	{
		this.context.InvalidateItem(this);
		RectangleF rectangleF = this.GetBounds();
		PointF center = this.GetCenter();
		PointF anchor = default(PointF);
		// Handle 0 anchors at the centre; 1 to 8 run clockwise from the top-left corner around the
		// bounds. Any other value leaves the anchor at (0,0).
		switch (handle)
		{
		case 0:
			anchor = center;
			break;
		case 1:
			anchor.X = rectangleF.Left;
			anchor.Y = rectangleF.Top;
			break;
		case 2:
			anchor.X = center.X;
			anchor.Y = rectangleF.Top;
			break;
		case 3:
			anchor.X = rectangleF.Right;
			anchor.Y = rectangleF.Top;
			break;
		case 4:
			anchor.X = rectangleF.Right;
			anchor.Y = center.Y;
			break;
		case 5:
			anchor.X = rectangleF.Right;
			anchor.Y = rectangleF.Bottom;
			break;
		case 6:
			anchor.X = center.X;
			anchor.Y = rectangleF.Bottom;
			break;
		case 7:
			anchor.X = rectangleF.Left;
			anchor.Y = rectangleF.Bottom;
			break;
		case 8:
			anchor.X = rectangleF.Left;
			anchor.Y = center.Y;
			break;
		}
		// Moving the anchor to the origin, scaling and moving back keeps the anchor fixed: with
		// anchor (10,10) and scale 2, point (20,10) becomes (10,0), then (20,0), then (30,10),
		// while (10,10) maps to itself.
		this.transform.Translate(-anchor.X, -anchor.Y, MatrixOrder.Append);
		this.transform.Scale(scaleX, scaleY, MatrixOrder.Append);
		this.transform.Translate(anchor.X, anchor.Y, MatrixOrder.Append);
		this.worldMatrixValid = false;
		this.context.InvalidateItem(this);
	}

	public void Skew(float shearX, float shearY)
	{
		// Shear also uses the default prepend order, so it acts in local coordinates.
		this.transform.Shear(shearX, shearY);
		this.worldMatrixValid = false;
	}

	public abstract RectangleF GetBounds();

	public abstract void Paint(PaintEventArgs p0);

	public abstract Region GetClip();

	protected override void ResetTreeCore()
	{
		this.transform.Reset();
		this.worldMatrixValid = false;
		base.ResetTreeCore();
	}

	protected override void ReadChildren(XmlNode node)
	{
		// These three names are the strings StringTable2 registers as 31, 160 and 12, the codes
		// SetCodedValue intercepts.
		this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993674)]);
		this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993690)]);
		this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993770)]);
		this.style.diw(this, node);
		base.ReadChildren(node);
	}

	protected override void SetCodedValue(int code, string value)
	{
		if (code == 12)
		{
			return;
		}
		if (code == 31)
		{
			// Text that fails to parse leaves an identity transform.
			if (!Parsers.TryParseTransform(value, ref this.transform))
			{
				this.transform.Reset();
			}
			return;
		}
		if (code == 160)
		{
			return;
		}
		base.SetCodedValue(code, value);
	}

	public CaptureSettings GetCanvas()
	{
		return this.canvas;
	}

	public void SetCanvas(CaptureSettings settings)
	{
		this.canvas = settings;
	}

	public Bitmap GetSnapshot()
	{
		return this.snapshot;
	}

	public void SetSnapshot(Bitmap bitmap)
	{
		this.snapshot = bitmap;
	}

	public Syteren.HtmlCaptureNet.Status GetStatus()
	{
		return this.status;
	}

	private void CreateBrowser()
	{
		// A new ElementBase is made on each load, taking the canvas settings current at that
		// moment; SetCanvas must be called first.
		this.browser = new ElementBase();
		ElementBase elementBase = this.browser;
		elementBase.ApplySettings(this.GetCanvas());
	}

	public Syteren.HtmlCaptureNet.Status Load(string url)
	{
		TraceLogger.LogInfo(StringTable.ResolveString(-1508993765), new object[] { url });
		if (string.IsNullOrEmpty(url))
		{
			throw new global::System.ArgumentException(StringTable.ResolveString(-1508993733));
		}
		// Prevents a second Load on the same element while one is in progress.
		if (this.status == Syteren.HtmlCaptureNet.Status.Busy)
		{
			throw new global::System.InvalidOperationException(StringTable.ResolveString(-1508993326));
		}
		Syteren.HtmlCaptureNet.Status previousStatus = this.status;
		this.status = Syteren.HtmlCaptureNet.Status.Busy;
		try
		{
			this.CreateBrowser();
			this.browser.NavigateTo(url);
			// Blocks the calling thread, checking every 100 ms until the browser reports it is no
			// longer busy.
			while (this.browser.IsBusy())
			{
				global::System.Threading.Thread.Sleep(100);
			}
			this.status = Syteren.HtmlCaptureNet.Status.Success;
		}
		catch
		{
			// A failed navigation restores the earlier status so the element is not left Busy,
			// then rethrows.
			this.status = previousStatus;
			throw;
		}
		if (this.status == Syteren.HtmlCaptureNet.Status.Success && this.GetCanvas().GetDelayMilliseconds() > 0)
		{
			// The extra delay comes from the canvas setting and is checked in 100 ms steps.
			ExpiryTimer delay = new ExpiryTimer(this.GetCanvas().GetDelayMilliseconds());
			while (!delay.IsExpired())
			{
				global::System.Threading.Thread.Sleep(100);
			}
		}
		if (this.status == Syteren.HtmlCaptureNet.Status.Success || this.GetCanvas().GetForceSnap())
		{
			// The snapshot is replaced by whatever the browser captures at this point.
			this.SetSnapshot(this.browser.CaptureImage());
		}
		return this.status;
	}
}
