/*
 * Treats a group node as the sum of its child elements. Painting draws each child in order, saving
 * the Graphics state before each child and restoring it afterwards, so a transform or clip set by
 * one child cannot carry over to the next. Bounds and hit region are unions over all children. A
 * group with no children reports a zero rectangle and an empty region.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

/// <summary>
/// Represents a shape composed of child elements.
/// </summary>
internal class CompositeShape : TransformableElement
{
    public CompositeShape()
    {
    }

    /// <summary>
    /// Children paint in enumeration order, so later children draw over earlier ones.
    /// </summary>
    public override void Paint(PaintEventArgs e)
    {
        SegmentEnumerator enumerator = GetChildren().CreateEnumerator();
        try
        {
            while (enumerator.MoveNext())
            {
                TransformableElement child = (TransformableElement)enumerator.GetCurrent();
                GraphicsState state = e.Graphics.Save();
                child.Paint(e);
                e.Graphics.Restore(state);
            }
        }
        finally
        {
            // The enumerator is disposed only if it implements IDisposable, matching what a
            // foreach loop would do.
            IDisposable disposable = (object)enumerator as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }
    }

    public override ElementKind2 GetNodeKind()
    {
        return ElementKind2.Group;
    }

    public override RectangleF GetBounds()
    {
        RectangleF bounds = new RectangleF(0f, 0f, 0f, 0f);
        // The first child's bounds replace the zero rectangle instead of being unioned with it.
        // Otherwise the origin (0,0) would always be inside the result.
        bool hasBounds = false;
        SegmentEnumerator enumerator = GetChildren().CreateEnumerator();
        try
        {
            while (enumerator.MoveNext())
            {
                TransformableElement child = (TransformableElement)enumerator.GetCurrent();
                bounds = hasBounds ? RectangleF.Union(bounds, child.GetBounds()) : child.GetBounds();
                hasBounds = true;
            }
        }
        finally
        {
            IDisposable disposable = (object)enumerator as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }
        return bounds;
    }

    public override Region GetRegion()
    {
        Region region = new Region();
        // A new Region starts out infinite, so it is emptied first. Otherwise the union would
        // cover everything.
        region.MakeEmpty();
        SegmentEnumerator enumerator = GetChildren().CreateEnumerator();
        try
        {
            while (enumerator.MoveNext())
            {
                TransformableElement child = (TransformableElement)enumerator.GetCurrent();
                region.Union(child.GetRegion());
            }
        }
        finally
        {
            IDisposable disposable = (object)enumerator as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }
        return region;
    }
}
