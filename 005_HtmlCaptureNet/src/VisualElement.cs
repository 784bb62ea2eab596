/*
 * Base class for drawable tree nodes. It keeps a local transform and caches a world transform
 * combined with the parent's, and it can load a web page and capture it into a thumbnail.
 * Translate, ScaleFromHandle, RotateAt and Shear edit the local matrix and mark the cache stale,
 * and GetTransform rebuilds the cache on demand. ExecuteCommand uses the CaptureSettings given
 * through SetContainer to set up a new browser, waits for the page and an optional delay, and
 * stores the captured image.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using Syteren.HtmlCaptureNet;

internal abstract class VisualElement : TreeNode
{
    private HtmlCaptureBrowser browser;
    private Matrix transform = new Matrix();
    private Matrix worldTransform = new Matrix();
    /// <summary>
    /// This is false whenever transform has changed since worldTransform was last built;
    /// GetTransform checks it before reusing the cache.
    /// </summary>
    private bool transformValid;
    protected StyleDeclaration serializer;
    private Status status;
    private CaptureSettings settings;
    private Bitmap thumbnail;

    protected VisualElement()
    {
    }
    #region Content method

    public abstract RectangleF GetBounds();
    public abstract Region GetClipRegion();
    public abstract void Draw(PaintEventArgs e);
    #endregion
    #region Property

    public StyleDeclaration GetSerializer()
    {
        return this.serializer;
    }

    public CaptureSettings GetContainer2()
    {
        return this.settings;
    }

    public void SetContainer(CaptureSettings size)
    {
        this.settings = size;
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
    #endregion


    /// <summary>
    /// Returns the center of the bounds, so bounds at (10,20) sized 100×40 give (60,40). It also
    /// stores the bounds size as the settings' max size, so the settings must be set first.
    /// </summary>
    public PointF GetCenter()
    {
        RectangleF RectangleF = this.GetBounds();
        CaptureSettings settings = this.GetContainer2();
        settings.SetMaxSize(this.GetBounds().Size.ToSize());
        return new PointF(RectangleF.X + (RectangleF.Width / 2f), RectangleF.Y + (RectangleF.Height / 2f));
    }

    public Matrix GetTransform()
    {
        if (!this.transformValid)
        {
            // The local matrix is applied first and the parent's world matrix is appended after
            // it. A point is therefore mapped by this element and then by each ancestor in turn,
            // with the parent's call recursing up the tree.
            this.worldTransform.Reset();
            this.worldTransform.Multiply(this.transform);
            VisualElement parent = this.Parent as VisualElement;
            if (parent != null)
            {
                this.worldTransform.Multiply(parent.GetTransform(), MatrixOrder.Append);
            }
            this.transformValid = true;
        }
        return this.worldTransform;
    }

    /// <summary>
    /// Shifts by the distance from the current center: a center of (60,40) and a p of (100,100)
    /// give a translation of (40,60).
    /// </summary>
    public void MoveTo(PointF p)
    {
        RectangleF RectangleF = this.GetBounds();
        PointF ptB = this.GetCenter();
        this.Translate(p.X - ptB.X, p.Y - ptB.Y);
    }

    public void Translate(float rdx, float rdy)
    {
        // Invalidating both before and after the move repaints the old area and the new one.
        this.Context.InvalidateItem(this);
        this.transform.Translate(rdx, rdy, MatrixOrder.Append);
        this.transformValid = false;
        this.Context.InvalidateItem(this);
    }

    public void RotateAt(float a, PointF p)
    {
        // Only marks the cache stale; no repaint is requested here.
        this.transform.RotateAt(a, p);
        this.transformValid = false;
    }

    public void ScaleFromHandle(float sx, float sy, int anchor)
    {
        this.Context.InvalidateItem(this);
        RectangleF RectangleF = this.GetBounds();
        PointF ptB = this.GetCenter();
        PointF empty = PointF.Empty;
        // Anchor 0 is the center, and 1 to 8 run clockwise from the top-left corner through the
        // edge midpoints. Any other value leaves the anchor at (0,0).
        switch (anchor)
        {
            case 0:
                empty = ptB;
                break;

            case 1:
                empty.X = RectangleF.Left;
                empty.Y = RectangleF.Top;
                break;

            case 2:
                empty.X = ptB.X;
                empty.Y = RectangleF.Top;
                break;

            case 3:
                empty.X = RectangleF.Right;
                empty.Y = RectangleF.Top;
                break;

            case 4:
                empty.X = RectangleF.Right;
                empty.Y = ptB.Y;
                break;

            case 5:
                empty.X = RectangleF.Right;
                empty.Y = RectangleF.Bottom;
                break;

            case 6:
                empty.X = ptB.X;
                empty.Y = RectangleF.Bottom;
                break;

            case 7:
                empty.X = RectangleF.Left;
                empty.Y = RectangleF.Bottom;
                break;

            case 8:
                empty.X = RectangleF.Left;
                empty.Y = ptB.Y;
                break;
        }
        // The offsets are appended in the order −anchor, scale, +anchor; with anchor (10,0) and sx
        // 2 the point (10,0) maps to (10,0), not (20,0).
        this.transform.Translate(-empty.X, -empty.Y, MatrixOrder.Append);
        this.transform.Scale(sx, sy, MatrixOrder.Append);
        this.transform.Translate(empty.X, empty.Y, MatrixOrder.Append);
        this.transformValid = false;
        this.Context.InvalidateItem(this);
    }

    public void Shear(float shx, float shy)
    {
        this.transform.Shear(shx, shy);
        this.transformValid = false;
    }

    protected override void ClearChildren()
    {
        // Resetting to identity and marking the cache stale keeps GetTransform from returning the
        // old cached matrix.
        this.transform.Reset();
        this.transformValid = false;
        base.ClearChildren();
    }
    #region XML

    protected override void LoadChildren(XmlNode node)
    {
        // Three attributes are loaded from the node before the serializer and the base loader run.
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993674)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993690)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993770)]);
        this.serializer.dyb(this, node);
        base.LoadChildren(node);
    }

    protected override void ApplyAttributeId(int id, string val)
    {
        switch (id)
        {
            // Ids 12 and 160 are consumed here and never reach the base handler.
            case 12:
            case 160:
                return;

            case 0x1f:
                // The parser writes into transform by reference; if it fails, the local matrix
                // falls back to identity.
                if (AttributeParser.TryParseTransform(val, ref transform))
                {
                    return;
                }
                this.transform.Reset();
                return;
        }
        base.ApplyAttributeId(id, val);
    }
    #endregion

    private void CreateBrowser()
    {
        this.browser = new HtmlCaptureBrowser();
        this.browser.ApplySettings(this.GetContainer2());
    }

    /// <summary>
    /// An empty URL throws ArgumentException, and a call made while Busy throws
    /// InvalidOperationException, both before any state changes.
    /// </summary>
    public Status ExecuteCommand(string url)
    {
        TraceLogger.LogInfo(StringTable.ResolveString(-1508993765), new object[] { url });
        if (string.IsNullOrEmpty(url))
        {
            throw new ArgumentException(StringTable.ResolveString(-1508993733));
        }
        if (this.status == Status.Busy)
        {
            throw new InvalidOperationException(StringTable.ResolveString(-1508993326));
        }
        this.status = Status.Busy;
        // Each call builds a new browser from the current settings.
        this.CreateBrowser();
        this.browser.NavigateTo(url);
        // Blocks the calling thread, polling every 100 ms until the browser reports it is no
        // longer busy.
        while (this.browser.IsBusy())
        {
            Thread.Sleep(100);
        }
        this.status = Status.Success;
        // With a delay set, waits that many milliseconds before the snapshot.
        if ((this.status == Status.Success) && (this.GetContainer2().GetDelayMilliseconds() > 0))
        {
            ExpiryTimer delay = new ExpiryTimer(this.GetContainer2().GetDelayMilliseconds());
            while (!delay.IsExpired())
            {
                Thread.Sleep(100);
            }
        }
        // The image is kept through SetThumbnail and can be read back with GetThumbnail.
        if ((this.status == Status.Success) || this.GetContainer2().GetForceSnap())
        {
            this.SetThumbnail(this.browser.CaptureImage());
        }
        return this.status;
    }
}
