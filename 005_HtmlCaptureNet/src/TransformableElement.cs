/*
 * Base for drawable elements that carry their own 2D matrix and can also capture a web page into a
 * bitmap. Translate, ScaleFromAnchor, RotateAt and Shear edit the local matrix and clear
 * transformValid, and GetCombinedTransform rebuilds local times parent on demand. Capture runs
 * synchronously: it marks the element Busy, builds an ElementLoader from the page properties,
 * polls until loading ends, waits any configured delay and stores the image through SetBitmap.
 * SetPageProperties must be called before GetCenter or Capture, since both read those settings.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using Syteren.HtmlCaptureNet;

internal abstract class TransformableElement : Node2
{
    private ElementLoader loader;

    /// <summary>
    /// Holds the local matrix of this element alone, starting as identity; transformValid tells
    /// GetCombinedTransform whether combinedTransform still matches it.
    /// </summary>
    private Matrix transform = new Matrix();

    private bool transformValid;

    private Matrix combinedTransform = new Matrix();

    protected InlineStyle behavior;

    private Status status;

    private CaptureSettings pageProperties;

    private Bitmap bitmap;

    public abstract RectangleF GetBounds();

    public abstract Region GetRegion();

    public abstract void Paint(PaintEventArgs e);

    public PointF GetCenter()
    {
        RectangleF bounds;
        bounds = this.GetBounds();
        // Besides computing the center, this writes the bounds size, truncated to whole units by
        // ToSize, into the page properties as their max size.
        this.GetPageProperties().SetMaxSize(this.GetBounds().Size.ToSize());
        // Example: bounds at (10, 20) sized 100 by 50 give a center of (60, 45).
        return new PointF(bounds.X + bounds.Width / (float)2, bounds.Y + bounds.Height / (float)2);
    }

    /// <summary>
    /// Computes local times parent, recursing up the tree. The result is rebuilt whenever a parent
    /// exists, so a changed parent matrix is always picked up.
    /// </summary>
    public Matrix GetCombinedTransform()
    {
        if (!this.transformValid || Parent is TransformableElement)
        {
            this.combinedTransform.Reset();
            // Multiplying the reset identity by the local matrix copies it, and appending the
            // parent's combined matrix then maps a point through the local matrix first and the
            // parent's second.
            this.combinedTransform.Multiply(this.transform);
            TransformableElement parent;
            parent = ((Parent as TransformableElement));
            if (parent != null)
            {
                this.combinedTransform.Multiply(parent.GetCombinedTransform(), MatrixOrder.Append);
            }
            this.transformValid = true;
        }
        return this.combinedTransform;
    }

    public InlineStyle GetBehavior()
    {
        return this.behavior;
    }

    public void MoveTo(PointF point)
    {
        PointF center;
        center = this.GetCenter();
        // The offset is the target minus the current center; with a center of (60, 45) and a
        // target of (100, 100), the element is translated by (40, 55).
        this.Translate(point.X - center.X, point.Y - center.Y);
    }

    public void Translate(float dx, float dy)
    {
        // InvalidateItem runs once before and once after the matrix change, so the item is
        // reported both where it was and where it moves to.
        this.Context.InvalidateItem(this);
        // Append applies the shift after the existing transform, in the same outer space as the
        // Append steps in ScaleFromAnchor.
        this.transform.Translate(dx, dy, MatrixOrder.Append);
        this.transformValid = false;
        this.Context.InvalidateItem(this);
    }

    public void RotateAt(float angle, PointF point)
    {
        // RotateAt uses the default Prepend order, so the rotation acts before the existing
        // transform, in the element's local space.
        this.transform.RotateAt(angle, point);
        this.transformValid = false;
    }

    public void ScaleFromAnchor(float scaleX, float scaleY, int anchor)
    {
        CaptureSurface surface;
        surface = this.Context;
        surface.InvalidateItem(this);
        RectangleF bounds;
        bounds = this.GetBounds();
        PointF center;
        center = this.GetCenter();
        PointF origin;
        origin = default(PointF);
        // Anchor 0 is the center, and 1 to 8 go clockwise from the top-left corner through the top
        // middle, top-right, right middle, bottom-right, bottom middle, bottom-left and left
        // middle; any other value leaves the origin at (0, 0).
        switch (anchor)
        {
	        case 0:
	            origin = center;
	            break;
	        case 1:
	            origin.X = bounds.Left;
	            origin.Y = bounds.Top;
	            break;
	        case 2:
	            origin.X = center.X;
	            origin.Y = bounds.Top;
	            break;
	        case 3:
	            origin.X = bounds.Right;
	            origin.Y = bounds.Top;
	            break;
	        case 4:
	            origin.X = bounds.Right;
	            origin.Y = center.Y;
	            break;
	        case 5:
	            origin.X = bounds.Right;
	            origin.Y = bounds.Bottom;
	            break;
	        case 6:
	            origin.X = center.X;
	            origin.Y = bounds.Bottom;
	            break;
	        case 7:
	            origin.X = bounds.Left;
	            origin.Y = bounds.Bottom;
	            break;
	        case 8:
	            origin.X = bounds.Left;
	            origin.Y = center.Y;
	            break;
        };
        // All three steps use Append order, so the scale happens after translating by -origin.
        // That keeps the origin fixed through the order -origin, scale, +origin.
        this.transform.Translate(-origin.X, -origin.Y, MatrixOrder.Append);
        // Example: bounds at (10, 20) sized 100 by 50 with anchor 5 give an origin of (110, 70),
        // which maps back to itself after the three steps while the rest of the shape scales
        // toward or away from it.
        this.transform.Scale(scaleX, scaleY, MatrixOrder.Append);
        this.transform.Translate(origin.X, origin.Y, MatrixOrder.Append);
        this.transformValid = false;
        this.Context.InvalidateItem(this);
    }

    public void Shear(float shearX, float shearY)
    {
        // Shear also uses the default Prepend order, so it acts in local space before the existing
        // transform.
        this.transform.Shear(shearX, shearY);
        this.transformValid = false;
    }

    protected override void ClearChildren()
    {
        // Resetting to identity and clearing transformValid drops any loaded transform, so a
        // reload starts untransformed.
        this.transform.Reset();
        this.transformValid = false;
        base.ClearChildren();
    }

    protected override void LoadChildren(XmlNode node)
    {
        // The attribute names come from StringTable; behavior must already be assigned, because
        // Apply is called on it after the three attributes are read and before the base class
        // loads the rest.
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993674)]);
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993690)]);
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993770)]);
        this.behavior.Apply(this, node);
        base.LoadChildren(node);
    }

    protected override void ApplyAttribute(int id, string value)
    {
        switch (id)
        {
	        // Ids 12 and 160 are accepted and dropped here, so they never reach the base class.
	        case 12:
	            break;
	        case 31:
	            // Id 31 parses straight into the local matrix, and on failure the matrix is reset
	            // to identity.
	            if (ValueParser.TryParseTransform(value, ref transform))
	            {
	                break;
	            }
	            this.transform.Reset();
	            break;
	        case 160:
	            break;
	        default:
	            base.ApplyAttribute(id, value);
	            break;
        };
    }

    public CaptureSettings GetPageProperties()
    {
        return this.pageProperties;
    }

    public void SetPageProperties(CaptureSettings settings)
    {
        this.pageProperties = settings;
    }

    public Bitmap GetBitmap()
    {
        return this.bitmap;
    }

    public void SetBitmap(Bitmap bitmap)
    {
        this.bitmap = bitmap;
    }

    public Status GetStatus()
    {
        return this.status;
    }

    private void CreateLoader()
    {
        // Each call replaces the loader with a new one set up from the current page properties, so
        // later changes to those properties do not reach a load already started.
        this.loader = new ElementLoader();
        ElementLoader created;
        created = this.loader;
        created.ApplySettings(this.GetPageProperties());
    }

    public Status Capture(string url)
    {
        object[] objects;
        objects = new object[1];
        objects[0] = url;
        TraceLogger.LogInfo(StringTable.ResolveString(-1508993765), objects);
        // A null or empty url throws before the status changes, and a call made while Busy throws
        // instead of starting a second load.
        if (string.IsNullOrEmpty(url))
        {
            throw new ArgumentException(StringTable.ResolveString(-1508993733));
        }
        if (this.status == Status.Busy)
        {
            throw new InvalidOperationException(StringTable.ResolveString(-1508993326));
        }
        this.status = Status.Busy;
        this.CreateLoader();
        this.loader.NavigateTo(url);
        // This blocks the calling thread, checking IsBusy every 100 ms for as long as it returns
        // true.
        while (this.loader.IsBusy())
        {
            Thread.Sleep(100);
        }
        this.status = Status.Complete;
        // When a delay is configured after a Complete load, this waits that many milliseconds.
        if (this.status == Status.Complete && this.GetPageProperties().GetDelayMilliseconds() > 0)
        {
            // The timer is polled every 100 ms, so a 2500 ms delay takes about 25 checks and can
            // end up to roughly one interval late.
            ExpiryTimer delay = new ExpiryTimer(this.GetPageProperties().GetDelayMilliseconds());
            while (!delay.IsExpired())
            {
                Thread.Sleep(100);
            }
        }
        // The image is taken when the status is Complete or the page properties request a forced
        // snap, and SetBitmap replaces any earlier bitmap.
        if ((this.status == Status.Complete || this.GetPageProperties().GetForceSnap()))
        {
            this.SetBitmap(this.loader.CaptureImage());
        }
        return this.status;
    }
}
