/*
 * Treats a list of child visual elements as one element: children are drawn in order, and the
 * bounds and clip region are unions over all children. Each method gets a new walker from
 * GetChildren() and disposes it in a finally block when it is IDisposable, as a foreach would.
 */
using System;
using System.Drawing;

internal class GroupElement : VisualElement
{
    public override void Draw(System.Windows.Forms.PaintEventArgs e)
    {
        // Paint each child element with its own graphics state.
        SequenceWalker walker = GetChildren().GetWalker();
        try
        {
            while (walker.MoveNext())
            {
                VisualElement element = (VisualElement)walker.GetCurrent();
                // Saving and restoring around each child keeps a transform or clip set by one
                // child from carrying over to the next sibling.
                System.Drawing.Drawing2D.GraphicsState state = e.Graphics.Save();
                element.Draw(e);
                e.Graphics.Restore(state);
            }
        }
        finally
        {
            IDisposable disposable = walker as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }
    }

    public override NodeKind GetKind()
    {
        return NodeKind.Group;
    }

    public override RectangleF GetBounds()
    {
        // Union of all sub-element bounds.
        RectangleF rectangle = new RectangleF(0, 0, 0, 0);
        // The flag keeps the starting zero rectangle out of the union, so one child at (10, 10, 5,
        // 5) does not become (0, 0, 15, 15). With no children, the zero rectangle at the origin is
        // returned.
        bool first = true;
        SequenceWalker walker = GetChildren().GetWalker();
        try
        {
            while (walker.MoveNext())
            {
                VisualElement element = (VisualElement)walker.GetCurrent();
                rectangle = first ? element.GetBounds() : RectangleF.Union(rectangle, element.GetBounds());
                first = false;
            }
        }
        finally
        {
            IDisposable disposable = walker as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }
        return rectangle;
    }

    public override Region GetClipRegion()
    {
        Region result = new Region();
        // new Region() covers the whole plane, so it must be emptied first or unioning the
        // children would change nothing.
        result.MakeEmpty();
        SequenceWalker walker = GetChildren().GetWalker();
        try
        {
            while (walker.MoveNext())
            {
                VisualElement element = (VisualElement)walker.GetCurrent();
                result.Union(element.GetClipRegion());
            }
        }
        finally
        {
            IDisposable disposable = walker as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
        }
        return result;
    }
}
