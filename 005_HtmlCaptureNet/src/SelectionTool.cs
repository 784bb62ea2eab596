/*
 * Interactive tool that selects, moves and resizes shapes on the owner canvas. OnMouseDown picks a
 * mode: Resizing when exactly one shape is selected and the press lands on one of its eight
 * handles; Moving when a shape is hit, adding it to the selection first; otherwise SelectionBox.
 * While the owner has mouse capture, HandleMouse applies the drag. It translates the selected
 * shapes, rescales them about the handle opposite the one grabbed, or redraws a dashed rubber-band
 * frame. OnMouseMove then ends the gesture: it erases the frame and selects shapes inside it, or
 * invalidates views, and returns the mode to Idle.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

/// <summary>
/// Represents a tool that selects, moves and resizes shapes on the canvas.
/// </summary>
internal sealed partial class SelectionTool : InteractionTool
{
    #region Private Fields

    // mode of transformation
    private SelectionState mode;

    #endregion

    #region Constructors

    public SelectionTool(ShapeCanvas owner) : base(owner)
    {
    }

    #endregion

    #region Methods

    /// <summary>
    /// Returns null when the tool has no owner canvas.
    /// </summary>
    public PageCache FindHitTarget()
    {
        if (Owner == null)
        {
            return null;
        }
        return Owner.GetContent();
    }

    /// <summary>
    /// Returns the handle number (1 to the handle count) if the point lies in a handle region, 0 if
    /// it lies inside the shape's own region, and -1 if it misses both. Handles are tested in
    /// ascending order, so where regions overlap the lower number wins.
    /// </summary>
    private int CheckHandles(TransformableShape dispObj, PointF point)
    {
        int result = 1;
        while (result <= GetHandleCount(dispObj))
        {
            if (GetHandleRegion(dispObj, result).IsVisible(point))
            {
                return result;
            }
            result++;
        }
        if (dispObj.GetRegion().IsVisible(point))
        {
            return 0;
        }
        return -1;
    }

    protected override int GetHandleCount(TransformableShape dispObj)
    {
        return 8;
    }

    protected override PointF GetHandlePoint(TransformableShape dispObj, int handleNumber)
    {
        // Handles run clockwise from the top-left corner: 1 top-left, 2 top-middle, 3 top-right, 4
        // right-middle, 5 bottom-right, 6 bottom-middle, 7 bottom-left, 8 left-middle. A number
        // outside 1–8 yields (0,0).
        PointF result = new PointF();
        RectangleF boundingBox = dispObj.GetBounds();
        float single = boundingBox.X + boundingBox.Width / 2f;
        float y = boundingBox.Y + boundingBox.Height / 2f;
        switch (handleNumber)
        {
            case 1:
                result.X = boundingBox.Left;
                result.Y = boundingBox.Top;
                return result;

            case 2:
                result.X = single;
                result.Y = boundingBox.Top;
                return result;

            case 3:
                result.X = boundingBox.Right;
                result.Y = boundingBox.Top;
                return result;

            case 4:
                result.X = boundingBox.Right;
                result.Y = y;
                return result;

            case 5:
                result.X = boundingBox.Right;
                result.Y = boundingBox.Bottom;
                return result;

            case 6:
                result.X = single;
                result.Y = boundingBox.Bottom;
                return result;

            case 7:
                result.X = boundingBox.Left;
                result.Y = boundingBox.Bottom;
                return result;

            case 8:
                result.X = boundingBox.Left;
                result.Y = y;
                return result;
        }
        return result;
    }

    protected override void SetHandlePoint(TransformableShape dispObj, int handleNumber, PointF point)
    {
        // Converts the dragged point into scale factors relative to the current bounds. Side
        // handles scale one axis only. Corner handles use the horizontal ratio for both axes, so
        // the aspect ratio is kept. Example: for bounds X=10, Width=100, dragging handle 4 to
        // X=160 gives width = (160-10)/100 = 1.5.
        RectangleF rectangleF = dispObj.GetBounds();
        float width = 1f;
        float height = 1f;

        switch (handleNumber)
        {
            case 1:
                {
                    width = height = (rectangleF.Right - point.X) / rectangleF.Width;
                    break;
                }

            case 2:
                {
                    height = (rectangleF.Bottom - point.Y) / rectangleF.Height;
                    break;
                }

            case 3:
                {
                    width = height = (point.X - rectangleF.Left) / rectangleF.Width;
                    break;
                }

            case 4:
                {
                    width = (point.X - rectangleF.Left) / rectangleF.Width;
                    break;
                }

            case 5:
                {
                    width = height = (point.X - rectangleF.Left) / rectangleF.Width;
                    break;
                }

            case 6:
                {
                    height = (point.Y - rectangleF.Top) / rectangleF.Height;
                    break;
                }

            case 7:
                {
                    width = height = (rectangleF.Right - point.X) / rectangleF.Width;
                    break;
                }

            case 8:
                {
                    width = (rectangleF.Right - point.X) / rectangleF.Width;
                    break;
                }
        }

        // A drag past the opposite edge gives a factor of zero or less. It is clamped to 0.1 so
        // the shape never collapses or flips.
        if (width <= 0.0)
        {
            width = 0.1f;
        }
        if (height <= 0.0)
        {
            height = 0.1f;
        }

        // ((h+3)%8)+1 maps each handle to the opposite one, which stays fixed as the anchor. For
        // example 1→5, 2→6, 4→8, 5→1, 8→4.
        dispObj.ScaleFrom(width, height, ((handleNumber + 3) % 8) + 1);
    }

    public override void Paint(TransformableShape dispObj, PaintEventArgs e)
    {
        // Fills each handle region of the shape in lime green.
        for (int i = 1; i <= GetHandleCount(dispObj); i++)
        {
            e.Graphics.Transform.Reset();
            Graphics graphics = e.Graphics;
            Brush limeGreen = Brushes.LimeGreen;
            graphics.FillRegion(limeGreen, GetHandleRegion(dispObj, i));
        }
    }

    public override void OnMouseDown(MouseEventArgs e)
    {
        Point point = e.Location;
        // The mode is recomputed on every press. Handle hits are checked only when exactly one
        // shape is selected.
        mode = SelectionState.Idle;

        if (Owner.GetShapes().Count == 1)
        {
            TransformableShape selectedObject = Owner.GetShapes()[0];

            HandleIndex = CheckHandles(selectedObject, point);
            if (HandleIndex >= 1 &&
                HandleIndex <= GetHandleCount(selectedObject))
            {
                mode = SelectionState.Resizing;
            }
        }
        if (mode == SelectionState.Idle)
        {
            TransformableShape displayObjectAt = FindHitTarget().HitTest(point);
            if (displayObjectAt != null)
            {
                mode = SelectionState.Moving;
                if (!Owner.ContainsShape(displayObjectAt))
                {
                    // The second argument is true only when Shift is the sole modifier held.
                    Owner.InsertShape(displayObjectAt, Control.ModifierKeys == Keys.Shift);
                }
            }
            else
            {
                // Without Shift, AddShape is called with null before a rubber-band selection
                // starts. With Shift it is skipped.
                if (Control.ModifierKeys != Keys.Shift)
                {
                    Owner.AddShape(null);
                }
                mode = SelectionState.SelectionBox;
            }
        }

        base.OnMouseDown(e);
    }

    public override void OnMouseMove(MouseEventArgs e)
    {
        if (mode == SelectionState.SelectionBox)
        {
            // Redrawing the same reversible frame that HandleMouse last drew erases it. The canvas
            // rectangle is then used to select shapes.
            Rectangle rectangle = Rectangle.FromLTRB(
                StartPoint.X, StartPoint.Y, LastPoint.X, LastPoint.Y);
            ControlPaint.DrawReversibleFrame(
                Owner.RectangleToScreen(rectangle), Owner.BackColor, FrameStyle.Dashed);
            Owner.SelectShapesInRect(1, rectangle, true);
        }
        else if (mode != SelectionState.Idle)
        {
            FindHitTarget().InvalidateViews();
        }
        mode = SelectionState.Idle;

        base.OnMouseMove(e);
    }

    public override void OnMouseUp(MouseEventArgs e)
    {
        base.OnMouseUp(e);
    }

    public override void HandleMouse(MouseEventArgs e)
    {
        // Drag updates apply only while the owner canvas has mouse capture.
        if (!Owner.Capture)
        {
            return;
        }

        Point point = ClampToOwner(e.Location);

        if (mode == SelectionState.SelectionBox)
        {
            // The old frame is drawn again to erase it, then the new frame is drawn from
            // StartPoint to the current point.
            Rectangle rectangle = Rectangle.FromLTRB(StartPoint.X, StartPoint.Y, LastPoint.X, LastPoint.Y);
            Rectangle rectangle2 = Rectangle.FromLTRB(
                StartPoint.X, StartPoint.Y, point.X, point.Y);
            ControlPaint.DrawReversibleFrame(Owner.RectangleToScreen(rectangle), Owner.BackColor, FrameStyle.Dashed);
            ControlPaint.DrawReversibleFrame(
                Owner.RectangleToScreen(rectangle2), Owner.BackColor, FrameStyle.Dashed);
        }
        else
        {
            float num = point.X - LastPoint.X;
            float num2 = point.Y - LastPoint.Y;
            // Drags under 5 pixels on both axes are ignored unless Shift is held. LastPoint is
            // then left unchanged, so small moves add up. Example: two 3-pixel moves give a
            // 6-pixel delta on the second move, which is applied.
            if (!(Control.ModifierKeys == Keys.Shift || Math.Abs(num) >= 5f ||
                  Math.Abs(num2) >= 5f))
            {
                return;
            }

            // Every selected shape receives the same translation or handle rescale.
            foreach (TransformableShape o4 in Owner.GetShapes())
            {
                if (mode == SelectionState.Moving)
                {
                    o4.Translate(num, num2);
                }
                else if (HandleIndex > 0)
                {
                    SetHandlePoint(o4, HandleIndex, point);
                }
            }
        }

        LastPoint = point;
    }

    #endregion
}
