using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Syteren.HtmlCaptureNet
{
    /// <summary>
    /// The kind a scene node reports from GetKind. GetKindName maps some kinds to their element
    /// names; ObjectNode and IndexNode share the group's name.
    /// </summary>
    internal enum ShapeKind2
    {
        Alternate,
        Channel,
        Circle,
        Comment,
        Ellipse,
        Image,
        IndexNode,
        Line,
        Method,
        ObjectNode,
        Path,
        Polypoints,
        Property,
        Rectangle,
        Request,
        Response,
        Text,
        Url,
        Window
    }

    /// <summary>
    /// Passed through Node.LoadWithContext to OnLoad; callers without one pass null.
    /// </summary>
    internal sealed class LoadContext
    {
    }

    /// <summary>
    /// A node's children, handed out by Node.GetChildren; each view is a new cursor at the start.
    /// </summary>
    internal sealed class ViewFactory
    {
        private Node node;

        public ViewFactory(Node value)
        {
            node = value;
        }

        public ItemCursor2 CreateView()
        {
            return new ItemCursor2(node);
        }
    }

    /// <summary>
    /// A group of scene items: it paints its transformable children in order, each in its own
    /// graphics state, and its bounds and clip are the union of theirs.
    /// </summary>
    internal class ElementBase2 : TransformableItem
    {
        public override ShapeKind2 GetKind()
        {
            return ShapeKind2.ObjectNode;
        }

        public override void Paint(PaintEventArgs e)
        {
            for (Node node = GetFirstChild(); node != null; node = node.GetNextSibling())
            {
                TransformableItem item = node as TransformableItem;
                if (item == null) continue;
                GraphicsState state = e.Graphics.Save();
                item.Paint(e);
                e.Graphics.Restore(state);
            }
        }

        public override RectangleF GetBounds()
        {
            RectangleF bounds = RectangleF.Empty;
            bool first = true;
            for (Node node = GetFirstChild(); node != null; node = node.GetNextSibling())
            {
                TransformableItem item = node as TransformableItem;
                if (item == null) continue;
                bounds = first ? item.GetBounds() : RectangleF.Union(bounds, item.GetBounds());
                first = false;
            }
            return bounds;
        }

        public override Region GetClip()
        {
            Region clip = new Region();
            clip.MakeEmpty();
            for (Node node = GetFirstChild(); node != null; node = node.GetNextSibling())
            {
                TransformableItem item = node as TransformableItem;
                if (item != null) clip.Union(item.GetClip());
            }
            return clip;
        }
    }

    /// <summary>
    /// The base of the scene document: a group that reports itself as the document node.
    /// </summary>
    internal abstract class FillableItem : ElementBase2
    {
        public override ShapeKind2 GetKind()
        {
            return ShapeKind2.IndexNode;
        }
    }
}
