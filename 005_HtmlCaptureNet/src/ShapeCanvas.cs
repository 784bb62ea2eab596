/*
 * Keeps a list of shapes on a canvas panel and routes painting and mouse input to the
 * InteractionTool registered for the active ShapeKind. Adding, removing and rectangle selection
 * change the list, then invalidate one item or every view. Painting resets the Graphics transform
 * and lets the tool draw each listed shape before the base handlers run. ProcessContent empties
 * the list before the base class processes new content.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

internal sealed class ShapeCanvas : CanvasPanel
{
    private ShapeKind activeKind;
    /// <summary>
    /// Returned by reference from GetShapes, so a caller that changes it directly skips the
    /// invalidation the methods here perform.
    /// </summary>
    private List<TransformableShape> shapes = new List<TransformableShape>();
    private Dictionary<ShapeKind, InteractionTool> tools = new Dictionary<ShapeKind, InteractionTool>();

    /// <summary>
    /// Only the selection tool is registered, so for any other active kind the paint and mouse
    /// handlers find no tool and do nothing.
    /// </summary>
    public ShapeCanvas()
    {
        this.BackColor = System.Drawing.Color.White;
        tools.Add(ShapeKind.Selection, new SelectionTool(this));
    }

    public List<TransformableShape> GetShapes()
    {
        return shapes;
    }
    public ShapeKind GetActiveTool()
    {
        return activeKind;
    }
    public void SetActiveTool(ShapeKind kind)
    {
        activeKind = kind;
    }
    public void AddShape(TransformableShape shape)
    {
        InsertShape(shape, false);
    }
    /// <summary>
    /// With append false the list is cleared and every view is invalidated, so AddShape(null) in
    /// ProcessContent simply empties it. With append true the shape is added without a duplicate
    /// check, and only that item is invalidated.
    /// </summary>
    public void InsertShape(TransformableShape shape, bool append)
    {
        if (!append)
        {
            shapes.Clear();
        }
        if (shape != null)
        {
            shapes.Add(shape);
        }

        if (!append)
        {
            GetContent().InvalidateViews();
        }
        else
        {
            GetContent().InvalidateItem(shape);
        }
    }
    public void SelectInRectangle(System.Drawing.RectangleF rect, bool append)
    {
        int pageIndex = -1;
        SelectShapesInRect(pageIndex, rect, append);
    }
    /// <summary>
    /// A shape is taken only when its bounds lie wholly inside rect, so shapes that merely overlap
    /// it are skipped. Every child of a scanned page is cast to TransformableShape, and any other
    /// type throws InvalidCastException. A pageIndex of -1 scans every page; any other value must
    /// index the page list.
    /// </summary>
    public void SelectShapesInRect(int pageIndex, System.Drawing.RectangleF rect, bool append)
    {
        if (!append)
        {
            shapes.Clear();
        }
        if (pageIndex == -1)
        {
            List<Page> pages = content.GetPages();
            for (int i = 0; i < pages.Count; i++)
            {
                Page page = pages[i];
                NodeCursor cursor = page.GetChildren().GetCursor();
                try
                {
                    while (cursor.MoveNext())
                    {
                        TransformableShape shape = (TransformableShape)cursor.Current();
                        if (rect.Contains(shape.GetBounds()))
                        {
                            shapes.Add(shape);
                        }
                    }
                }
                finally
                {
                    // Disposes the cursor only when it implements IDisposable, the same check a
                    // foreach loop makes, and runs even if the cast above throws.
                    IDisposable disposable = cursor as IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
            }
        }
        else
        {
            NodeCursor pageCursor = content.GetPages()[pageIndex].GetChildren().GetCursor();
            try
            {
                while (pageCursor.MoveNext())
                {
                    TransformableShape pageShape = (TransformableShape)pageCursor.Current();
                    if (rect.Contains(pageShape.GetBounds()))
                    {
                        shapes.Add(pageShape);
                    }
                }
            }
            finally
            {
                IDisposable pageDisposable = pageCursor as IDisposable;
                if (pageDisposable != null)
                {
                    pageDisposable.Dispose();
                }
            }
        }
        content.InvalidateViews();
    }
    public void RemoveShape(TransformableShape shape)
    {
        // Removes only the first occurrence. A shape that is not in the list is still invalidated
        // when it is non-null.
        shapes.Remove(shape);
        if (shape != null)
        {
            GetContent().InvalidateItem(shape);
        }
    }
    public bool ContainsShape(TransformableShape shape)
    {
        return shapes.Contains(shape);
    }
    public override void ProcessContent(PageCache cache)
    {
        AddShape(null);
        base.ProcessContent(cache);
    }

    protected override void RaisePaintHandlers(PaintEventArgs e)
    {
        e.Graphics.ResetTransform();
        foreach (TransformableShape d in shapes)
        {
            // Without a tool registered for the active kind, nothing is drawn here and only the
            // base handlers run.
            InteractionTool tool; tools.TryGetValue(activeKind, out tool);
            if (tool != null && d != null)
            {
                tool.Paint(d, e);
            }
        }
        base.RaisePaintHandlers(e);
    }

    /// <summary>
    /// Each mouse override forwards to the active tool, if one is registered, and never calls the
    /// base method, so the base class's handling of that event is skipped.
    /// </summary>
    protected override void OnMouseDown(MouseEventArgs e)
    {
        InteractionTool tool; tools.TryGetValue(activeKind, out tool);
        if (tool != null)
        {
            tool.OnMouseDown(e);
        }
    }

    protected override void OnMouseUp(MouseEventArgs e)
    {
        InteractionTool tool; tools.TryGetValue(activeKind, out tool);
        if (tool != null)
        {
            tool.OnMouseMove(e);
        }
    }

    protected override void OnMouseDoubleClick(MouseEventArgs e)
    {
        InteractionTool tool; tools.TryGetValue(activeKind, out tool);
        if (tool != null)
        {
            tool.OnMouseUp(e);
        }
    }

    protected override void OnMouseMove(MouseEventArgs e)
    {
        InteractionTool tool; tools.TryGetValue(activeKind, out tool);
        if (tool != null)
        {
            tool.HandleMouse(e);
        }
    }
}
