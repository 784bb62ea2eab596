/*
 * Lets the user select, move and resize canvas items with the mouse, and paints eight resize
 * handles around an item. OnMouseDown picks one interaction mode and stores it in state, with the
 * grabbed handle in pageNumber. HandleMouseInput then applies each drag step in that mode, and
 * OnMouseUp finishes it. Handles are numbered 1 to 8 clockwise from the top-left corner, and the
 * same numbering drives hit testing, painting and scaling.
 */
using System.Drawing;
using System.Windows.Forms;

internal sealed partial class SelectionHandleTool : CaptureViewBase
{
	/// <summary>
	/// Mode chosen on mouse down; HandleMouseInput and OnMouseUp read it until the next press.
	/// </summary>
	private SelectionHandleTool.InteractionState state;

	public SelectionHandleTool(DiagramCanvas canvas) : base(canvas)
	{
	}

	public Diagram GetSelectionOverlay()
	{
		if (this.host == null)
		{
			return null;
		}
		return this.host.GetContent();
	}

	/// <summary>
	/// Handles are tested before the item body, so a handle overlapping the item wins. Returns the
	/// handle number, 0 inside the item's clip region, or -1 on a miss.
	/// </summary>
	private int FindHandleAt(CanvasItem item, System.Drawing.PointF point)
	{
		int handle = 1;
		while (handle <= this.GetItemCount(item))
		{
			if (this.CreateHitRegion(item, handle).IsVisible(point))
			{
				return handle;
			}
			handle++;
		}
		if (item.GetClipRegion().IsVisible(point))
		{
			return 0;
		}
		return -1;
	}

	protected override int GetItemCount(CanvasItem item)
	{
		return 8;
	}

	/// <summary>
	/// Odd numbers are corners and even numbers are edge midpoints; e.g. bounds (0,0,100,50) put
	/// handle 4 at (100,25). Any other index yields (0,0).
	/// </summary>
	protected override System.Drawing.PointF GetItemPoint(CanvasItem item, int index)
	{
		System.Drawing.PointF result = default(System.Drawing.PointF);
		System.Drawing.RectangleF bounds = item.GetBounds();
		float centerX = bounds.X + bounds.Width / 2f;
		float centerY = bounds.Y + bounds.Height / 2f;
		switch (index)
		{
			case 1:
				result.X = bounds.Left;
				result.Y = bounds.Top;
				break;
			case 2:
				result.X = centerX;
				result.Y = bounds.Top;
				break;
			case 3:
				result.X = bounds.Right;
				result.Y = bounds.Top;
				break;
			case 4:
				result.X = bounds.Right;
				result.Y = centerY;
				break;
			case 5:
				result.X = bounds.Right;
				result.Y = bounds.Bottom;
				break;
			case 6:
				result.X = centerX;
				result.Y = bounds.Bottom;
				break;
			case 7:
				result.X = bounds.Left;
				result.Y = bounds.Bottom;
				break;
			case 8:
				result.X = bounds.Left;
				result.Y = centerY;
				break;
		}
		return result;
	}

	/// <summary>
	/// Scales relative to the opposite edge: bounds with left 0 and width 100, dragged by handle 4
	/// to x 150, give scaleX 1.5. Corner handles scale both axes from the X distance alone, keeping
	/// the aspect ratio.
	/// </summary>
	protected override void OnItemChanged(CanvasItem item, int index, System.Drawing.PointF point)
	{
		System.Drawing.RectangleF bounds = item.GetBounds();
		float scaleX = 1f;
		float scaleY = 1f;
		switch (index)
		{
			case 1:
				scaleX = (scaleY = (bounds.Right - point.X) / bounds.Width);
				break;
			case 2:
				scaleY = (bounds.Bottom - point.Y) / bounds.Height;
				break;
			case 3:
				scaleX = (scaleY = (point.X - bounds.Left) / bounds.Width);
				break;
			case 4:
				scaleX = (point.X - bounds.Left) / bounds.Width;
				break;
			case 5:
				scaleX = (scaleY = (point.X - bounds.Left) / bounds.Width);
				break;
			case 6:
				scaleY = (point.Y - bounds.Top) / bounds.Height;
				break;
			case 7:
				scaleX = (scaleY = (bounds.Right - point.X) / bounds.Width);
				break;
			case 8:
				scaleX = (bounds.Right - point.X) / bounds.Width;
				break;
		}
		// A drag past the opposite edge gives a zero or negative scale, so it is floored at 0.1.
		if (scaleX <= 0f)
		{
			scaleX = 0.1f;
		}
		if (scaleY <= 0f)
		{
			scaleY = 0.1f;
		}
		// (index + 3) % 8 + 1 is the opposite handle, which stays fixed as the anchor: handle 1
		// anchors at 5 and handle 6 at 2.
		item.ScaleFromAnchor(scaleX, scaleY, (index + 3) % 8 + 1);
	}

	public override void OnPaint(CanvasItem item, System.Windows.Forms.PaintEventArgs args)
	{
		int handle = 1;
		while (handle <= this.GetItemCount(item))
		{
			args.Graphics.Transform.Reset();
			System.Drawing.Graphics graphics = args.Graphics;
			System.Drawing.Brush brush = System.Drawing.Brushes.LimeGreen;
			graphics.FillRegion(brush, this.CreateHitRegion(item, handle));
			handle++;
		}
	}

	public override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
	{
		Point point = e.Location;
		this.state = SelectionHandleTool.InteractionState.None;
		// Resize takes priority, but only with exactly one selected item that has a snapshot and a
		// handle under the cursor.
		if (this.host.GetSelectedShapes().Count == 1)
		{
			CanvasItem item = this.host.GetSelectedShapes()[0];
			Bitmap snapshot = item.GetSnapshot();
			if (snapshot != null)
			{
				this.pageNumber = this.FindHandleAt(item, point);
				if (this.pageNumber >= 1 && this.pageNumber <= this.GetItemCount(item))
				{
					this.state = SelectionHandleTool.InteractionState.Resize;
				}
			}
		}
		if (this.state == SelectionHandleTool.InteractionState.None)
		{
			CanvasItem hit = this.GetSelectionOverlay().HitTest(point);
			if (hit != null)
			{
				this.state = SelectionHandleTool.InteractionState.Move;
				if (!this.host.IsSelected(hit))
				{
					this.host.SelectShape(hit, Control.ModifierKeys == Keys.Shift);
				}
			}
			else
			{
				// Clicking empty space clears the selection unless Shift is held, in which case
				// the area selection adds to it.
				if (Control.ModifierKeys != Keys.Shift)
				{
					this.host.ReplaceSelection(null);
				}
				this.state = SelectionHandleTool.InteractionState.SelectArea;
			}
		}
		base.OnMouseDown(e);
	}

	public override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
	{
		if (this.state == SelectionHandleTool.InteractionState.SelectArea)
		{
			// The frame is drawn in reversible mode, so drawing the last rectangle again erases it
			// before the area is selected on layer 1.
			Rectangle rectangle = System.Drawing.Rectangle.FromLTRB(this.MouseCurrentPoint.X, this.MouseCurrentPoint.Y, this.MouseDownPoint.X, this.MouseDownPoint.Y);
			ControlPaint.DrawReversibleFrame(this.host.RectangleToScreen(rectangle), this.host.BackColor, FrameStyle.Dashed);
			this.host.SelectInAreaOnLayer(1, rectangle, true);
		}
		else if (this.state != SelectionHandleTool.InteractionState.None)
		{
			this.GetSelectionOverlay().InvalidateComponents();
		}
		base.OnMouseUp(e);
	}

	public override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
	{
		base.OnMouseMove(e);
	}

	public override void HandleMouseInput(System.Windows.Forms.MouseEventArgs e)
	{
		if (!this.host.Capture)
		{
			return;
		}
		System.Drawing.Point point = this.ClampPoint(e.Location);
		if (this.state == SelectionHandleTool.InteractionState.SelectArea)
		{
			Rectangle rectangle = System.Drawing.Rectangle.FromLTRB(this.MouseCurrentPoint.X, this.MouseCurrentPoint.Y, this.MouseDownPoint.X, this.MouseDownPoint.Y);
			Rectangle rectangle2 = System.Drawing.Rectangle.FromLTRB(this.MouseCurrentPoint.X, this.MouseCurrentPoint.Y, point.X, point.Y);
			ControlPaint.DrawReversibleFrame(this.host.RectangleToScreen(rectangle), this.host.BackColor, FrameStyle.Dashed);
			ControlPaint.DrawReversibleFrame(this.host.RectangleToScreen(rectangle2), this.host.BackColor, FrameStyle.Dashed);
		}
		else
		{
			float deltaX = point.X - this.MouseDownPoint.X;
			float deltaY = point.Y - this.MouseDownPoint.Y;
			// A 5-pixel dead zone ignores small jitters unless Shift is held. Returning early also
			// leaves MouseDownPoint unchanged, so small movements add up until they cross the
			// threshold.
			if (Control.ModifierKeys != Keys.Shift && System.Math.Abs(deltaX) < 5f && System.Math.Abs(deltaY) < 5f)
			{
				return;
			}
			foreach (CanvasItem item in this.host.GetSelectedShapes())
			{
				if (this.state == SelectionHandleTool.InteractionState.Move)
				{
					item.Translate(deltaX, deltaY);
				}
				else if (this.pageNumber > 0)
				{
					this.OnItemChanged(item, this.pageNumber, point);
				}
			}
		}
		// Each step measures from the last applied point, so moves are incremental deltas, and the
		// old selection frame is erased from this point on the next call.
		this.MouseDownPoint = point;
	}
}
