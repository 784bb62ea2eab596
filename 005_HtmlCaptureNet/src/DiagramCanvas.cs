/*
 * A white canvas panel that keeps an ordered list of selected canvas items and hands mouse input
 * and selection painting to a tool looked up by the active key. Selection changes go through
 * SelectShape or SelectInAreaOnLayer. These edit the list and then invalidate either one item or
 * every component, so the overlay is repainted. PaintOverlay then lets the active tool draw over
 * each selected item before the base overlay is drawn. Loading a new diagram clears the selection
 * first.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

internal sealed class DiagramCanvas : ContentPanel
{
    /// <summary>
    /// Key used to pick the tool that receives mouse input and draws the selection overlay;
    /// SetActiveKey changes it without repainting anything.
    /// </summary>
    private ElementKind3 activeKey;

    /// <summary>
    /// Selected items in insertion order. SelectShape and the area methods append without checking
    /// for an existing entry, so the same item can appear more than once.
    /// </summary>
    private List<CanvasItem> selectedShapes = new List<CanvasItem>();

    /// <summary>
    /// Only the Selection tool is registered; with another active key the handlers find no tool
    /// and do nothing.
    /// </summary>
    private Dictionary<ElementKind3, CaptureViewBase> tools = new Dictionary<ElementKind3, CaptureViewBase>();

    public DiagramCanvas()
    {
        this.BackColor = Color.White;
        tools.Add(ElementKind3.Selection, new SelectionHandleTool(this));
    }

    public List<CanvasItem> GetSelectedShapes()
    {
        return selectedShapes;
    }

    public ElementKind3 GetActiveKey()
    {
        return activeKey;
    }

    public void SetActiveKey(ElementKind3 key)
    {
        activeKey = key;
    }

    public void ReplaceSelection(CanvasItem shape)
    {
        SelectShape(shape, false);
    }

    /// <summary>
    /// With addToSelection false, the list is cleared first and every component is invalidated.
    /// With true, the shape is appended and only that item is invalidated. A null shape with false
    /// just empties the selection, which ReplaceSelection(null) relies on.
    /// </summary>
    public void SelectShape(CanvasItem shape, bool addToSelection)
    {
        if (!addToSelection)
        {
            selectedShapes.Clear();
        }

        if (shape != null)
        {
            selectedShapes.Add(shape);
        }

        if (!addToSelection)
        {
            GetContent().InvalidateComponents();
        }
        else
        {
            GetContent().InvalidateItem(shape);
        }
    }

    /// <summary>
    /// Layer -1 makes SelectInAreaOnLayer scan every page.
    /// </summary>
    public void SelectInArea(RectangleF area, bool addToSelection)
    {
        int layer = -1;
        SelectInAreaOnLayer(layer, area, addToSelection);
    }

    /// <summary>
    /// Only items whose bounds lie wholly inside area are added; bounds touching its edges from
    /// inside count. A non-negative layer indexes content.GetItems() directly. Every component is
    /// invalidated at the end, even when nothing matched.
    /// </summary>
    public void SelectInAreaOnLayer(int layer, RectangleF area, bool addToSelection)
    {
        if (!addToSelection)
        {
            selectedShapes.Clear();
        }

        if (layer == -1)
        {
            foreach (PageCapture page in content.GetItems())
            {
                ShapeCursor cursor = page.GetChildren().dae();
                try
                {
                    while (cursor.Advance())
                    {
                        var shape = (CanvasItem)(object)cursor.GetCurrent();
                        if (area.Contains(shape.GetBounds()))
                        {
                            selectedShapes.Add(shape);
                        }
                    }
                }
                finally
                {
                    // The cursor is disposed in finally only when it implements IDisposable, so an
                    // exception from a cast or a bounds call still releases it.
                    IDisposable disposable = (object)cursor as IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
            }
        }
        else
        {
            ShapeCursor cursor = content.GetItems()[layer].GetChildren().dae();
            try
            {
                while (cursor.Advance())
                {
                    var shape = (CanvasItem)(object)cursor.GetCurrent();
                    if (area.Contains(shape.GetBounds()))
                    {
                        selectedShapes.Add(shape);
                    }
                }
            }
            finally
            {
                IDisposable disposable = (object)cursor as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }

        content.InvalidateComponents();
    }

    /// <summary>
    /// Null is ignored; List.Remove drops only the first matching entry.
    /// </summary>
    public void RemoveShape(CanvasItem shape)
    {
        if (shape != null)
        {
            this.selectedShapes.Remove(shape);
            GetContent().InvalidateItem(shape);
        }
    }

    public bool IsSelected(CanvasItem shape)
    {
        return selectedShapes.Contains(shape);
    }

    /// <summary>
    /// Emptying the selection before the base handles the new diagram keeps the previous diagram's
    /// shapes out of the list and out of the overlay.
    /// </summary>
    public override void OnContentChanged(Diagram diagram)
    {
        this.ReplaceSelection(null);
        base.OnContentChanged(diagram);
    }

    protected override void PaintOverlay(PaintEventArgs e)
    {
        // The transform is reset to identity before the tools draw, so handles are painted in
        // control coordinates. The tool is looked up once per shape, and null shapes are skipped.
        e.Graphics.ResetTransform();
        foreach (var shape in selectedShapes)
        {
            CaptureViewBase tool; tools.TryGetValue(activeKey, out tool);
            if ((tool != null) && (shape != null))
            {
                tool.OnPaint(shape, e);
            }
        }

        base.PaintOverlay(e);
    }

    protected override void OnMouseDown(MouseEventArgs e)
    {
        CaptureViewBase tool; tools.TryGetValue(activeKey, out tool);
        if (tool != null)
        {
            tool.OnMouseDown(e);
        }
    }

    protected override void OnMouseUp(MouseEventArgs e)
    {
        CaptureViewBase tool; tools.TryGetValue(activeKey, out tool);
        if (tool != null)
        {
            tool.OnMouseUp(e);
        }
    }

    /// <summary>
    /// A double-click is passed to the tool's OnMouseMove, while a real move, below, goes to
    /// HandleMouseInput.
    /// </summary>
    protected override void OnMouseDoubleClick(MouseEventArgs e)
    {
        CaptureViewBase tool; tools.TryGetValue(activeKey, out tool);
        if (tool != null)
        {
            tool.OnMouseMove(e);
        }
    }

    protected override void OnMouseMove(MouseEventArgs e)
    {
        CaptureViewBase tool; tools.TryGetValue(activeKey, out tool);
        if (tool != null)
        {
            tool.HandleMouseInput(e);
        }
    }
}
