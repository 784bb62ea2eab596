using System;
using System.Drawing;
using System.Windows.Forms;

/// <summary>
/// Design time node selection and editing agent. 
/// </summary>
internal sealed class ResizeTool : CaptureElement
{
	private enum DragMode
	{
		/// <summary>
		/// None.
		/// </summary>
		None,
		/// <summary>
		/// Moving.
		/// </summary>
		Move,
		/// <summary>
		/// Resizing.
		/// </summary>
		Resize,
		/// <summary>
		/// Rubber-banding.
		/// </summary>
		RubberBand,
	}
	private DragMode dragMode;
	/// <summary>
	/// Creates the tool for the given canvas.
	/// </summary>
	/// <param name="canvas">The canvas holding the items.</param>
	public ResizeTool(ItemCanvas canvas)
		: base(canvas)
	{
	}
	public SceneView GetActiveTool()
	{
		if (Host == null)
		{
			return null;
		}
		return Host.GetScene();
	}
	/// <summary>
	/// Determine which handle of the node is hit.
	/// </summary>
	private int HitTestHandle(TransformableItem item, PointF point)
	{
		//Handle 0 is for area interaction.
		for (int i = 1; i <= GetHandleIndex(item); ++i)
		{
			if (GetHandleRegion(item, i).IsVisible(point))
			{
				return i;
			}
		}
		return item.GetClip().IsVisible(point) ? 0 : -1;
	}
	/// <summary>
	/// It's the default implementation.
	/// </summary>
	/// <param name="item"></param>
	/// <returns></returns>
	protected override int GetHandleIndex(TransformableItem item)
	{
		return 8;
	}
	/// <summary>
	/// Gets the position of a sizing handle.
	/// </summary>
	protected override PointF GetHandlePoint(TransformableItem item, int handle)
	{
		PointF point = new PointF();
		RectangleF bounds = item.GetBounds();
		float x_center = bounds.X + bounds.Width / 2.0f;
		float y_center = bounds.Y + bounds.Height / 2.0f;
		switch (handle)
		{
			case 1: // top left
				point.X = bounds.Left;
				point.Y = bounds.Top;
				break;
			case 2: // top center
				point.X = x_center;
				point.Y = bounds.Top;
				break;
			case 3: // top right
				point.X = bounds.Right;
				point.Y = bounds.Top;
				break;
			case 4: // middle right
				point.X = bounds.Right;
				point.Y = y_center;
				break;
			case 5: // bottom right
				point.X = bounds.Right;
				point.Y = bounds.Bottom;
				break;
			case 6: // bottom middle
				point.X = x_center;
				point.Y = bounds.Bottom;
				break;
			case 7: // bottom left
				point.X = bounds.Left;
				point.Y = bounds.Bottom;
				break;
			case 8: // middle left
				point.X = bounds.Left;
				point.Y = y_center;
				break;

		}
		return point;
	}
	/// <summary>
	/// Scales the item so that the given handle follows the point.
	/// </summary>
	protected override void SetHandlePoint(TransformableItem item, int handle, PointF point)
	{
		// adjust it to original size
		RectangleF bounds = item.GetBounds();
		float ratio_x = 1;
		float ratio_y = 1;
		switch (handle)
		{
			case 1: // top left
				// Corner handles use the width ratio for both axes, keeping the aspect ratio; edge
				// handles scale one axis only.
				ratio_x = ratio_y = (bounds.Right - point.X) / bounds.Width;
				break;
			case 2: // top center
				// A zero width or height makes these ratios infinite or NaN; such ratios are reset
				// to 1 below.
				ratio_y = (bounds.Bottom - point.Y) / bounds.Height;
				break;
			case 3: // top right
				ratio_x = ratio_y = (point.X - bounds.Left) / bounds.Width;
				break;
			case 4: // middle right
				ratio_x = (point.X - bounds.Left) / bounds.Width;
				break;
			case 5: // bottom right
				ratio_x = ratio_y = (point.X - bounds.Left) / bounds.Width;
				break;
			case 6: // bottom middle
				ratio_y = (point.Y - bounds.Top) / bounds.Height;
				break;
			case 7: // bottom left
				ratio_x = ratio_y = (bounds.Right - point.X) / bounds.Width;
				break;
			case 8: // middle left
				ratio_x = (bounds.Right - point.X) / bounds.Width;
				break;
		}
		if (float.IsNaN(ratio_x) || float.IsInfinity(ratio_x))
		{
			ratio_x = 1;
		}
		if (float.IsNaN(ratio_y) || float.IsInfinity(ratio_y))
		{
			ratio_y = 1;
		}
		// Dragging a handle past the opposite edge gives a ratio of zero or less; it is clamped to
		// 0.1 so the item never collapses or flips.
		if (ratio_x <= 0)
		{
			ratio_x = 0.1f;
		}
		if (ratio_y <= 0)
		{
			ratio_y = 0.1f;
		}
		// Scales about the opposite handle: (h+3)%8+1 maps 1 to 5, 2 to 6, 4 to 8 and 8 to 4.
		item.ScaleFromHandle(ratio_x, ratio_y, (handle + 3) % 8 + 1);
	}
	/// <summary>
	/// Draw handles.
	/// </summary>
	/// <param name="item"></param>
	public override void PaintHandle(TransformableItem item, PaintEventArgs args)
	{
		for (int handle = 1; handle <= GetHandleIndex(item); ++handle)
		{
			// Clears the transform so handles are drawn in untransformed coordinates.
			args.Graphics.ResetTransform();
			args.Graphics.FillRegion(Brushes.LimeGreen, GetHandleRegion(item, handle));
		}
	}
	/// <summary>
	/// Starts moving, resizing or rubber-banding.
	/// </summary>
	public override void OnMouseDown(MouseEventArgs e)
	{
		Point location = e.Location;
		dragMode = DragMode.None;

		// image handles first.
		if (Host.GetItems().Count == 1)
		{
			TransformableItem item = Host.GetItems()[0];
			if (item.GetThumbnail() != null)
			{
				Depth = HitTestHandle(item, location);
				if (Depth >= 1 && Depth <= this.GetHandleIndex(item))
				{
					dragMode = DragMode.Resize;
				}
			}
		}
		if (dragMode == DragMode.None)
		{
			TransformableItem hit = GetActiveTool().HitTest(location);
			if (hit != null)
			{
				dragMode = DragMode.Move;
				if (!Host.ContainsItem(hit))
				{
					// Holding Shift adds the clicked item to the selection rather than replacing
					// it.
					Host.InsertItem(hit, Control.ModifierKeys == Keys.Shift);
				}
			}
			else
			{
				if (Control.ModifierKeys != Keys.Shift)
				{
					// Without Shift, an empty-space click clears the selection before
					// rubber-banding starts.
					Host.AddItem(null);
				}
				dragMode = DragMode.RubberBand;
			}
		}

		base.OnMouseDown(e);
	}
	/// <summary>
	/// Resizing is done in <see cref="ResizeTool.HandleMouseEvent"/>.
	/// </summary>
	public override void OnMouseUp(MouseEventArgs e)
	{
		if (dragMode == DragMode.RubberBand)
		{
			int x = CurrentPoint.X;
			Rectangle r = Rectangle.FromLTRB(x, CurrentPoint.Y, AnchorPoint.X, AnchorPoint.Y);
			// Drawing the same reversible frame again erases the last rubber band before
			// selecting.
			ControlPaint.DrawReversibleFrame(Host.RectangleToScreen(r), Host.BackColor, FrameStyle.Dashed);
			Host.SelectItemsInRect(1, r, true);
		}
		else if (dragMode != DragMode.None)
		{
			GetActiveTool().InvalidateViews();
		}
		base.OnMouseUp(e);
	}
	/// <summary>
	/// Nothing yet.
	/// </summary>
	public override void OnMouseMove(MouseEventArgs e)
	{
		base.OnMouseMove(e);
	}
	/// <summary>
	/// Moves, resizes or rubber-bands the selection while the mouse is captured.
	/// </summary>
	public override void HandleMouseEvent(MouseEventArgs e)
	{
		// Ignores moves unless the canvas holds mouse capture, i.e. a button is down.
		if (!Host.Capture) // not mouse down when move.
		{
			return;
		}
		Point point = ClampToBounds(e.Location);
		if (dragMode == DragMode.RubberBand)
		{
			// Each move erases the old reversible frame and draws the new one; both must use the
			// same screen rectangle or artifacts remain.
			Rectangle oldFrame = Rectangle.FromLTRB(CurrentPoint.X, CurrentPoint.Y, AnchorPoint.X, AnchorPoint.Y);
			Rectangle newFrame = Rectangle.FromLTRB(CurrentPoint.X, CurrentPoint.Y, point.X, point.Y);
			ControlPaint.DrawReversibleFrame(Host.RectangleToScreen(oldFrame), Host.BackColor, FrameStyle.Dashed);
			ControlPaint.DrawReversibleFrame(Host.RectangleToScreen(newFrame), Host.BackColor, FrameStyle.Dashed);
		}
		else
		{
			float dx = point.X - AnchorPoint.X;
			float dy = point.Y - AnchorPoint.Y;

			if (Control.ModifierKeys != Keys.Shift)
			{
				// Without Shift, moves under 5 pixels on both axes are ignored and AnchorPoint
				// stays put, so small moves add up until the threshold is passed.
				if (Math.Abs(dx) < 5.0f && Math.Abs(dy) < 5.0f)
				{
					// ignore mouse move as click.
					return;
				}
			}

			foreach (TransformableItem i in Host.GetItems())
			{
				if (dragMode == DragMode.Move)
				{
					i.Translate(dx, dy);
				}
				else if (Depth > 0)
				{
					SetHandlePoint(i, Depth, point);
				}
			}
		}
		// Deltas are measured from the previous point, so each move applies only the step since
		// the last one.
		AnchorPoint = point;
	}
}
