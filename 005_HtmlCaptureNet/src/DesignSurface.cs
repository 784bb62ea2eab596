/*
 * Keeps a list of selected elements for a chart panel and routes painting and mouse input to a
 * tool object picked by the active element kind. Selection calls change the list and then ask the
 * chart root to repaint either one item or all views. The tools dictionary maps an ElementKind to
 * a PageItemBase handler. Each mouse override and the overlay painter look up the handler for the
 * current kind and do nothing when none is registered. Changing the chart root clears the
 * selection first.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

internal sealed class DesignSurface : ChartPanel
{
    /// <summary>
    /// Chooses which entry of tools receives input and overlay painting; it is set through
    /// SetActiveTool.
    /// </summary>
    private ElementKind activeTool;
    /// <summary>
    /// GetSelectedItems returns this list object itself, so callers see, and can change, the live
    /// selection.
    /// </summary>
    private List<Element2> selectedItems;
    private Dictionary<ElementKind, PageItemBase> tools;

    public DesignSurface()
    {
        this.selectedItems = new List<Element2>();
        this.tools = new Dictionary<ElementKind, PageItemBase>();
        base.BackColor = Color.White;
        // Only the Select kind has a tool; for any other active kind the tools lookups find no
        // tool and the input is ignored.
        this.tools.Add(ElementKind.Select, new ResizeHandleTool(this));
    }
    #region Property

    public List<Element2> GetSelectedItems()
    {
        return this.selectedItems;
    }

    public ElementKind GetActiveTool()
    {
        return this.activeTool;
    }

    public void SetActiveTool(ElementKind activeTool)
    {
        this.activeTool = activeTool;
    }
    #endregion

    public void Select(Element2 item)
    {
        this.AddToSelection(item, false);
    }

    /// <summary>
    /// The flag decides both steps. False replaces the selection and repaints all views; true
    /// appends and repaints only that item. A null item with false just empties the selection. An
    /// item that is already selected is added again, since the list allows duplicates.
    /// </summary>
    public void AddToSelection(Element2 item, bool invalidate)
    {
        if (!invalidate)
        {
            this.selectedItems.Clear();
        }
        if (item != null)
        {
            this.selectedItems.Add(item);
        }
        if (invalidate)
        {
            base.GetChartRoot().InvalidateItem(item);
        }
        else
        {
            base.GetChartRoot().InvalidateViews();
        }
    }

    public void SelectInRectangle(RectangleF RectangleF, bool invalidate)
    {
        this.SelectInRegion(-1, RectangleF, invalidate);
    }

    /// <summary>
    /// A pageNum of -1 searches every session from root.GetEntries(); any other value indexes that
    /// list. An element is taken only if its whole bounds lie inside the rectangle, because
    /// RectangleF.Contains(RectangleF) needs full containment, so one that overlaps only partly is
    /// skipped. All views are repainted whatever was found.
    /// </summary>
    public void SelectInRegion(int pageNum, RectangleF RectangleF, bool invalidate)
    {
        if (!invalidate)
        {
            this.selectedItems.Clear();
        }
        if (pageNum == -1)
        {
            foreach (CaptureSession session in base.root.GetEntries())
            {
                using (ItemCursor cursor = session.GetChildren().ayi())
                {
                    while (cursor.MoveNext())
                    {
                        Element2 item = (Element2)cursor.get_Current();
                        if (RectangleF.Contains(item.GetBounds()))
                        {
                            this.selectedItems.Add(item);
                        }
                    }
                }
            }
        }
        else
        {
            using (ItemCursor cursor2 = base.root.GetEntries()[pageNum].GetChildren().ayi())
            {
                while (cursor2.MoveNext())
                {
                    Element2 item2 = (Element2)cursor2.get_Current();
                    if (RectangleF.Contains(item2.GetBounds()))
                    {
                        this.selectedItems.Add(item2);
                    }
                }
            }
        }
        base.root.InvalidateViews();
    }

    public void Deselect(Element2 itm)
    {
        // List.Remove drops only the first match and does nothing when the item is not selected.
        this.selectedItems.Remove(itm);
        if (itm != null)
        {
            base.GetChartRoot().InvalidateItem(itm);
        }
    }

    public bool IsSelected(Element2 item)
    {
        return this.selectedItems.Contains(item);
    }

    public override void OnChartRootChanged(Document3 e)
    {
        // Empties the selection before the base class switches to the new root.
        this.Select(null);
        base.OnChartRootChanged(e);
    }

    protected override void PaintChartOverlay(PaintEventArgs e)
    {
        // Drops the chart's transform so the tool paints its marks with an identity transform.
        e.Graphics.ResetTransform();
        foreach (Element2 item in this.selectedItems)
        {
            PageItemBase tool; this.tools.TryGetValue(this.activeTool, out tool);
            if ((tool != null) && (item != null))
            {
                tool.OnPaintItem(item, e);
            }
        }
        base.PaintChartOverlay(e);
    }

    protected override void OnMouseDown(MouseEventArgs e)
    {
        PageItemBase tool; this.tools.TryGetValue(this.activeTool, out tool);
        if (tool != null)
        {
            tool.OnMouseDown(e);
        }
    }

    protected override void OnMouseUp(MouseEventArgs e)
    {
        PageItemBase tool; this.tools.TryGetValue(this.activeTool, out tool);
        if (tool != null)
        {
            tool.OnMouseUp(e);
        }
    }

    protected override void OnMouseDoubleClick(MouseEventArgs e)
    {
        PageItemBase tool; this.tools.TryGetValue(this.activeTool, out tool);
        if (tool != null)
        {
            tool.OnMouseMove(e);
        }
    }

    protected override void OnMouseMove(MouseEventArgs e)
    {
        PageItemBase tool; this.tools.TryGetValue(this.activeTool, out tool);
        if (tool != null)
        {
            tool.HandleMouseDown(e);
        }
    }
}
