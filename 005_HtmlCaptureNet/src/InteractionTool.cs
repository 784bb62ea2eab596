/// <summary>
/// Base for mouse-driven tools that act on a ShapeCanvas owner. The base mouse handlers record
/// where a press started and where the pointer last was, so overrides need to call them to keep
/// StartPoint and LastPoint current. Handle geometry is supplied through overridable hooks. The
/// base reports no handles, and GetHandleRegion builds a hit area around whatever GetHandlePoint
/// returns.
/// </summary>
internal abstract class InteractionTool {
    protected int HandleIndex;
    protected ShapeCanvas Owner;
    public abstract void HandleMouse(System.Windows.Forms.MouseEventArgs e);
    protected System.Drawing.Point LastPoint = default(System.Drawing.Point);
    protected System.Drawing.Point StartPoint = default(System.Drawing.Point);

    public InteractionTool(ShapeCanvas owner) {
        Owner = owner;
    }

    protected virtual int GetHandleCount(TransformableShape shape) {
        return 0;
    }

    protected virtual System.Drawing.PointF GetHandlePoint(TransformableShape shape, int index) {
        return default(System.Drawing.PointF);
    }

    protected virtual System.Drawing.Region GetHandleRegion(TransformableShape shape, int index) {
        System.Drawing.PointF handle = GetHandlePoint(shape, index);
        // The square runs from 3 units before the handle to 4 units after it on each axis. It is
        // therefore 7 wide but not exactly centered: a handle at (10, 10) covers 7 to 14 on both
        // axes.
        return new System.Drawing.Region(new System.Drawing.RectangleF(handle.X - 3f, handle.Y - 3f, 7f, 7f));
    }

    protected virtual void SetHandlePoint(TransformableShape shape, int index, System.Drawing.PointF point) {
    }

    public virtual void Paint(TransformableShape shape, System.Windows.Forms.PaintEventArgs e) {
    }

    public virtual void OnMouseDown(System.Windows.Forms.MouseEventArgs e) {
        LastPoint = e.Location;
        StartPoint = e.Location;
    }

    public virtual void OnMouseMove(System.Windows.Forms.MouseEventArgs e) {
        LastPoint = e.Location;
    }

    public virtual void OnMouseUp(System.Windows.Forms.MouseEventArgs e) {
    }

    /// <summary>
    /// Each coordinate is limited to 0..Owner.Width or 0..Owner.Height inclusive, so the edge value
    /// itself is allowed. With a 400x300 owner, (-5, 350) becomes (0, 300).
    /// </summary>
    protected System.Drawing.Point ClampToOwner(System.Drawing.Point point) {
        System.Drawing.Point clamped = point;
        if (clamped.X < 0) {
            clamped.X = 0;
        }
        if (clamped.Y < 0) {
            clamped.Y = 0;
        }
        if (clamped.X > Owner.Width) {
            clamped.X = Owner.Width;
        }
        if (clamped.Y > Owner.Height) {
            clamped.Y = Owner.Height;
        }
        return clamped;
    }

    public virtual void OnActivated(System.EventArgs e) {
    }

    public virtual void OnDeactivated(System.EventArgs e) {
    }

    public virtual void OnResized(System.EventArgs e) {
    }
}
