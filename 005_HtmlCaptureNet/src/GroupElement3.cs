/// <summary>
/// Treats a set of child elements as a single element. Painting, bounds and clip are each produced
/// by walking GetChildren().ayi() in order and combining the result from every child. Each walk
/// disposes the cursor in a finally block when it implements IDisposable, as foreach would, so the
/// cursor is released even if a child throws.
/// </summary>
internal class GroupElement3 : Element2 {
    public GroupElement3() {
    }

    /// <summary>
    /// Children paint in cursor order, so later children draw over earlier ones. Saving and
    /// restoring the Graphics state around each call keeps one child's transform or clip from
    /// reaching its siblings or the caller.
    /// </summary>
    public override void Paint(System.Windows.Forms.PaintEventArgs e) {
        ItemCursor cursor = GetChildren().ayi();
        try {
            while (cursor.MoveNext()) {
                Element2 child = (Element2)cursor.Current;
                System.Drawing.Drawing2D.GraphicsState state = e.Graphics.Save();
                child.Paint(e);
                e.Graphics.Restore(state);
            }
        } finally {
            System.IDisposable disposable = (object)cursor as System.IDisposable;
            if (disposable != null) {
                disposable.Dispose();
            }
        }
    }

    public override ElementKind GetElementKind() {
        return ElementKind.Group;
    }

    public override System.Drawing.RectangleF GetBounds() {
        // The union starts from the first child's bounds, so the origin is not forced into the
        // result. An empty group returns a zero-sized rectangle.
        System.Drawing.RectangleF bounds = new System.Drawing.RectangleF(0f, 0f, 0f, 0f);
        bool first = true;
        ItemCursor cursor = GetChildren().ayi();
        try {
            while (cursor.MoveNext()) {
                Element2 child = (Element2)cursor.Current;
                bounds = first ? child.GetBounds() : System.Drawing.RectangleF.Union(bounds, child.GetBounds());
                first = false;
            }
        } finally {
            System.IDisposable disposable = (object)cursor as System.IDisposable;
            if (disposable != null) {
                disposable.Dispose();
            }
        }
        return bounds;
    }

    /// <summary>
    /// The region starts empty, so a group with no children returns an empty region. Each child's
    /// region is then unioned in. The returned Region is a new object, so disposing it is up to the
    /// caller.
    /// </summary>
    public override System.Drawing.Region GetClip() {
        System.Drawing.Region clip = new System.Drawing.Region();
        clip.MakeEmpty();
        ItemCursor cursor = GetChildren().ayi();
        try {
            while (cursor.MoveNext()) {
                Element2 child = (Element2)cursor.Current;
                clip.Union(child.GetClip());
            }
        } finally {
            System.IDisposable disposable = (object)cursor as System.IDisposable;
            if (disposable != null) {
                disposable.Dispose();
            }
        }
        return clip;
    }
}
