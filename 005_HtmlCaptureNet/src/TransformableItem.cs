/*
 * Base for items placed by a local Matrix, whose world matrix is cached and combined with a parent
 * item's. Its edit methods change the local matrix and clear that cache. It also drives a page
 * capture. CaptureUrl creates a fresh CaptureComponent from the page settings, navigates, polls
 * until loading ends, waits an optional delay and stores the snapshot as the thumbnail. A status
 * field refuses a second capture while one runs. SetPage must come before GetCenter or CaptureUrl,
 * which read the settings, and Persister must be set before LoadChildNodes.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Threading;
using Syteren.HtmlCaptureNet;
using System.Xml;

internal abstract class TransformableItem : Node
{
    private CaptureComponent component;
    /// <summary>
    /// Cleared by every local matrix change; GetWorldTransform rebuilds the product when it is
    /// false.
    /// </summary>
    private bool worldTransformValid;
    protected BrowserOptions Persister;
    private Status status;
    private CaptureSettings page;
    private Bitmap thumbnail;

    public abstract RectangleF GetBounds();

    public abstract Region GetClip();

    public abstract void Paint(PaintEventArgs e);

    private Matrix transform = new Matrix();
    private Matrix worldTransform = new Matrix();

    protected TransformableItem()
    {
    }

    /// <summary>
    /// Besides returning the middle of the bounds, this sets the page's maximum size to the bounds
    /// size. Bounds at (10, 20) sized 100 by 50 give center (60, 45) and max size 100 by 50.
    /// </summary>
    public PointF GetCenter()
    {
        RectangleF bounds = this.GetBounds();
        CaptureSettings settings = this.GetPage();
        settings.SetMaxSize(this.GetBounds().Size.ToSize());

        return new PointF(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2);
    }

    /// <summary>
    /// The cached world transform is the local transform followed by the parent's world transform.
    /// Any change to the local matrix must clear worldTransformValid, or callers keep getting the
    /// stale product; an item with a parent item recomputes it on each call, so the parent's changes
    /// are seen.
    /// </summary>
    public Matrix GetWorldTransform()
    {
        if( !this.worldTransformValid || this.Parent is TransformableItem )
        {
            this.worldTransform.Reset();
            this.worldTransform.Multiply(this.transform);
            TransformableItem parent = this.Parent as TransformableItem;
            if( parent != null)
            {
                this.worldTransform.Multiply(parent.GetWorldTransform(), MatrixOrder.Append);
            }
            this.worldTransformValid = true;
        }

        return this.worldTransform;
    }

    public BrowserOptions GetPersister()
    {
        return this.Persister;
    }

    /// <summary>
    /// Shifts the item so its center lands on location; center (60, 45) and location (100, 100)
    /// translate by (40, 55).
    /// </summary>
    public void MoveTo(PointF location)
    {
        RectangleF bounds = this.GetBounds();
        PointF center = this.GetCenter();
        this.Translate(location.X - center.X, location.Y - center.Y);
    }

    public void Translate(float dx, float dy)
    {
        // Invalidating before and after the change lets the owner repaint both the old and the new
        // area.
        this.Owner.InvalidateItem(this);
        // Append applies the shift after the existing transform, in outer coordinates.
        this.transform.Translate(dx, dy, MatrixOrder.Append);
        this.worldTransformValid = false;
        this.Owner.InvalidateItem(this);
    }

    public void Rotate(float angle, PointF center)
    {
        // RotateAt uses the default Prepend order, so the rotation acts before the existing
        // transform; no repaint is requested here, unlike Translate.
        this.transform.RotateAt(angle, center);
        this.worldTransformValid = false;
    }

    public void ScaleFromHandle(float scaleX, float scaleY, int handle)
    {
        this.Owner.InvalidateItem(this);
        RectangleF bounds = this.GetBounds();
        PointF center = this.GetCenter();
        PointF origin = new PointF();

        // Handle 0 is the center, and 1 to 8 go clockwise from the top-left corner through the
        // edge midpoints; any other value leaves the origin at (0, 0).
        switch (handle)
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
        }

        // Moving the origin to (0, 0), scaling and moving back keeps the origin fixed. With origin
        // (10, 10) and scale 2, the point (20, 10) goes to (30, 10) while (10, 10) stays put.
        this.transform.Translate(-origin.X, -origin.Y, MatrixOrder.Append);
        this.transform.Scale(scaleX, scaleY, MatrixOrder.Append);
        this.transform.Translate(origin.X, origin.Y, MatrixOrder.Append);
        this.worldTransformValid = false;
        this.Owner.InvalidateItem(this);
    }

    public void Shear(float shearX, float shearY)
    {
        // Shear also uses the default Prepend order.
        this.transform.Shear(shearX, shearY);
        this.worldTransformValid = false;
    }

    protected override void ClearChildren()
    {
        // Clearing also returns the local transform to identity.
        this.transform.Reset();
        this.worldTransformValid = false;
        base.ClearChildren();
    }

    protected override void LoadChildNodes(XmlNode node)
    {
        // Three attributes are loaded, then the persister reads its own item data, before the base
        // class continues.
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993674)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993690)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993770)]);
        this.Persister.LoadItem(this, node);
        base.LoadChildNodes(node);
    }

    protected override void ApplyAttribute(int attribute, string value)
    {
        switch ( attribute )
        {
            // These ids are swallowed here and never reach the base class.
            case 12:
            case 160:
                break;
            case 31:
                // The cache is cleared first; a transform that fails to parse becomes identity.
                this.worldTransformValid = false;
                if( !TextParsers.TryParseTransform(value, ref this.transform) )
                {
                    this.transform.Reset();
                    return;
                }
                break;
            default:
                base.ApplyAttribute(attribute, value);
                break;
        }
    }

    public CaptureSettings GetPage()
    {
        return this.page;
    }

    public void SetPage(CaptureSettings settings)
    {
        this.page = settings;
    }

    public Bitmap GetThumbnail()
    {
        return this.thumbnail;
    }

    public void SetThumbnail(Bitmap image)
    {
        this.thumbnail = image;
    }

    public Status GetStatus()
    {
        return this.status;
    }

    private void CreateComponent()
    {
        this.component = new CaptureComponent();
        CaptureComponent created = this.component;
        created.ApplySettings(this.GetPage());
    }

    public Status CaptureUrl(string url)
    {
        TraceLogger.LogInfo("Navigate with {0}", new object[] { url });
        if( string.IsNullOrEmpty(url) )
        {
            throw new ArgumentException("The paramenter is incorrect!");
        }

        if (this.status == Status.Busy)
        {
            throw new InvalidOperationException("Current capture is busy,please try again later!");
        }

        // On any exception the earlier status is restored, so a failed capture does not leave the
        // item stuck at Busy.
        Status previousStatus = this.status;
        this.status = Status.Busy;
        try
        {
            this.CreateComponent();
            this.component.NavigateTo(url);
            // Polled every 100 ms with no time limit.
            while(this.component.IsBusy())
            {
                Thread.Sleep(100);
            }
            this.status = Status.Ok;
        }
        catch
        {
            this.status = previousStatus;
            throw;
        }

        // With a delay configured, a successful load waits that many milliseconds before the
        // snapshot.
        if (this.status == Status.Ok && this.GetPage().GetDelayMilliseconds() > 0)
        {
            #region wait TimeOut
            ExpiryTimer delay = new ExpiryTimer(this.GetPage().GetDelayMilliseconds());
            while (!delay.IsExpired())
            {
                Thread.Sleep(100);
            }
            #endregion
        }

        // With ForceSnap set a snapshot is taken even after a failed load, so the page can be
        // inspected.
        if( this.status == Status.Ok || this.GetPage().GetForceSnap() )
        {
            this.SetThumbnail(this.component.CaptureImage());
        }

        return this.status;
    }
}
