/*
 * A mouse tool on a design surface that moves, resizes or rubber-band selects items. On press it
 * picks a drag state: Resize when exactly one item is selected, it has a snapshot and the press
 * hits one of its eight handles; Move when the press hits an item; Select otherwise. While the
 * host has mouse capture, HandleMouseDown either redraws the dashed reversible frame or moves or
 * rescales the selected items, then stores the point as pressPoint. On release, Select redraws the
 * last frame to erase it and selects the rectangle. Move and Resize invalidate the views instead.
 */
using System.Drawing;
using System.Windows.Forms;

internal sealed class ResizeHandleTool : PageItemBase
{
    /// <summary>
    /// Set on each press and read by the drag and release handlers; it is None only before the
    /// first press.
    /// </summary>
    private ResizeHandleTool.DragState dragState;

    public ResizeHandleTool(DesignSurface surface) : base(surface)
    {
    }

    public Document3 GetTool()
    {
        if (host == null)
        {
            return null;
        }

        return host.GetChartRoot();
    }

    /// <summary>
    /// Tests handles 1 to 8 in order, and the first region containing the point wins. Otherwise a
    /// point inside the item's clip returns 0 for the body, and anything else returns -1.
    /// </summary>
    private int FindHandle(Element2 item, PointF point)
    {
        int index = 1;
        while (index <= GetHitIndex(item))
        {
            if (this.CreateHitRegion(item, index).IsVisible(point))
            {
                return index;
            }

            index++;
        }

        if (item.GetClip().IsVisible(point))
        {
            return 0;
        }

        return -1;
    }

    protected override int GetHitIndex(Element2 item)
    {
        return 8;
    }

    /// <summary>
    /// Handles run clockwise from the top-left: 1 top-left, 2 top-centre, 3 top-right, 4
    /// right-middle, 5 bottom-right, 6 bottom-centre, 7 bottom-left, 8 left-middle. Any other index
    /// returns (0,0).
    /// </summary>
    protected override PointF GetItemPoint(Element2 item, int index)
    {
        var point = default(PointF);
        RectangleF bounds = item.GetBounds();
        float centerX = bounds.X + (bounds.Width / 2f);
        float centerY = bounds.Y + (bounds.Height / 2f);
        switch (index)
        {

            case 1:
                {
                    point.X = bounds.Left;
                    point.Y = bounds.Top;
                    break;
                }


            case 2:
                {
                    point.X = centerX;
                    point.Y = bounds.Top;
                    break;
                }


            case 3:
                {
                    point.X = bounds.Right;
                    point.Y = bounds.Top;
                    break;
                }


            case 4:
                {
                    point.X = bounds.Right;
                    point.Y = centerY;
                    break;
                }


            case 5:
                {
                    point.X = bounds.Right;
                    point.Y = bounds.Bottom;
                    break;
                }


            case 6:
                {
                    point.X = centerX;
                    point.Y = bounds.Bottom;
                    break;
                }


            case 7:
                {
                    point.X = bounds.Left;
                    point.Y = bounds.Bottom;
                    break;
                }


            case 8:
                {
                    point.X = bounds.Left;
                    point.Y = centerY;
                    break;
                }

        }

        return point;
    }

    /// <summary>
    /// Each factor is the new distance from the opposite edge divided by the old size. Corners take
    /// both factors from the horizontal distance alone, so they keep the aspect ratio, while edge
    /// handles scale one axis. Example: with X 10 and Width 100, dragging handle 4 to x 60 gives
    /// scaleX (60-10)/100 = 0.5. Factors at or below zero become 0.1. The last argument is the
    /// opposite handle: (4+3)%8+1 = 8, and 5 maps to 1.
    /// </summary>
    protected override void OnPointChanged(Element2 item, int index, PointF point)
    {
        RectangleF bounds = item.GetBounds();
        float scaleX = 1f;
        float scaleY = 1f;
        switch (index)
        {

            case 1:
                {
                    scaleX = scaleY = (bounds.Right - point.X) / bounds.Width;
                    break;
                }


            case 2:
                {
                    scaleY = (bounds.Bottom - point.Y) / bounds.Height;
                    break;
                }


            case 3:
                {
                    scaleX = scaleY = (point.X - bounds.Left) / bounds.Width;
                    break;
                }


            case 4:
                {
                    scaleX = (point.X - bounds.Left) / bounds.Width;
                    break;
                }


            case 5:
                {
                    scaleX = scaleY = (point.X - bounds.Left) / bounds.Width;
                    break;
                }


            case 6:
                {
                    scaleY = (point.Y - bounds.Top) / bounds.Height;
                    break;
                }


            case 7:
                {
                    scaleX = scaleY = (bounds.Right - point.X) / bounds.Width;
                    break;
                }


            case 8:
                {
                    scaleX = (bounds.Right - point.X) / bounds.Width;
                    break;
                }

        }

        if (scaleX <= 0f)
        {
            scaleX = .1f;
        }

        if (scaleY <= 0f)
        {
            scaleY = .1f;
        }

        item.ScaleFrom(scaleX, scaleY, (index + 3) % 8 + 1);
    }

    /// <summary>
    /// Fills all eight handle regions in lime green.
    /// </summary>
    public override void OnPaintItem(Element2 item, PaintEventArgs e)
    {
        int index = 1;
        while (index <= GetHitIndex(item))
        {
            e.Graphics.Transform.Reset();
            Graphics graphics = e.Graphics;
            Brush brush = Brushes.LimeGreen;
            graphics.FillRegion(brush, this.CreateHitRegion(item, index));
            index++;
        }
    }

    /// <summary>
    /// The handle index is kept in pageIndex for the drag. A press on the body (0) falls through to
    /// the hit test. Shift is detected only when it is the sole modifier. A hit on an item that is
    /// already selected leaves the selection as it is, so several items can be moved together.
    /// </summary>
    public override void OnMouseDown(MouseEventArgs e)
    {
        Point location = e.Location;
        this.dragState = ResizeHandleTool.DragState.None;
        if (this.host.GetSelectedItems().Count == 1)
        {
            Element2 item = host.GetSelectedItems()[0];
            Bitmap snapshot = item.GetSnapshot();
            if (snapshot != null)
            {
                pageIndex = this.FindHandle(item, location);
                if ((pageIndex >= 1) && (pageIndex <= GetHitIndex(item)))
                {
                    this.dragState = ResizeHandleTool.DragState.Resize;
                }
            }
        }

        if (this.dragState == ResizeHandleTool.DragState.None)
        {
            Element2 hit = this.GetTool().HitTest(location);
            if (hit != null)
            {
                this.dragState = ResizeHandleTool.DragState.Move;
                if (!host.IsSelected(hit))
                {
                    host.AddToSelection(hit, Control.ModifierKeys == Keys.Shift);
                }
            }
            else
            {
                if (Control.ModifierKeys != Keys.Shift)
                {
                    host.Select(null);
                }

                this.dragState = ResizeHandleTool.DragState.Select;
            }
        }

        base.OnMouseDown(e);
    }

    /// <summary>
    /// Redrawing the same reversible frame that the last drag step drew erases it before the
    /// selection is taken from that rectangle.
    /// </summary>
    public override void OnMouseUp(MouseEventArgs e)
    {
        if (this.dragState == ResizeHandleTool.DragState.Select)
        {
            int left = this.dragPoint.X;
            var frame = Rectangle.FromLTRB(left, this.dragPoint.Y, pressPoint.X, pressPoint.Y);
            ControlPaint.DrawReversibleFrame(host.RectangleToScreen(frame), host.BackColor, FrameStyle.Dashed);
            int layer = 1;
            host.SelectInRegion(layer, frame, true);
        }
        else if (this.dragState != ResizeHandleTool.DragState.None)
        {
            GetTool().InvalidateViews();
        }

        base.OnMouseUp(e);
    }

    public override void OnMouseMove(MouseEventArgs e)
    {
        base.OnMouseMove(e);
    }

    /// <summary>
    /// Without Shift, a step under 5 pixels on both axes returns before pressPoint is updated.
    /// Small moves therefore add up until they pass the threshold, while with Shift every step
    /// applies. In Move, each selected item shifts by the delta. In Resize, each selected item is
    /// rescaled toward the clamped point through the stored handle.
    /// </summary>
    public override void HandleMouseDown(MouseEventArgs e)
    {
        if (!this.host.Capture)
        {
            return;
        }

        Point point = this.ClampToPage(e.Location);
        if (this.dragState == ResizeHandleTool.DragState.Select)
        {
            var oldFrame = Rectangle.FromLTRB(dragPoint.X, dragPoint.Y, pressPoint.X, pressPoint.Y);
            var newFrame = Rectangle.FromLTRB(dragPoint.X, dragPoint.Y, point.X, point.Y);
            ControlPaint.DrawReversibleFrame(host.RectangleToScreen(oldFrame), host.BackColor, FrameStyle.Dashed);
            ControlPaint.DrawReversibleFrame(host.RectangleToScreen(newFrame), host.BackColor, FrameStyle.Dashed);
        }
        else
        {
            float dx = point.X - pressPoint.X;
            float dy = point.Y - pressPoint.Y;
            if ((Control.ModifierKeys != Keys.Shift) && (System.Math.Abs(dx) < 5f) && (System.Math.Abs(dy) < 5f))
            {
                return;
            }

            foreach (Element2 item in host.GetSelectedItems())
            {
                if (this.dragState == ResizeHandleTool.DragState.Move)
                {
                    item.Move(dx, dy);
                }
                else if (pageIndex > 0)
                {
                    this.OnPointChanged(item, pageIndex, point);
                }
            }
        }

        pressPoint = point;
    }

    internal enum DragState
    {
        None,
        Move,
        Resize,
        Select
    }
}
