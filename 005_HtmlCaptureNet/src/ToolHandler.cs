/*
 * Implements the pointer tool for a canvas. TrackMouseDown picks a drag state: resizing when the
 * single selected element with a thumbnail is grabbed by one of its eight handles, moving when an
 * element is hit, and rubber-band selecting otherwise. TrackMouseMove and ProcessMouseInput then
 * act on that state, using pageIndex (the grabbed handle) and the lastClickPoint and lastMovePoint
 * fields shared with the base class.
 */
#pragma warning disable 1591

using System;
using Syteren.HtmlCaptureNet;
using System.Drawing;
using System.Windows.Forms;

internal sealed class ToolHandler : CaptureElement2
{
	private enum DragState
	{
		None = 0,
		Moving = 1,
		Resizing = 2,
		Selecting = 3,
	}

	private ToolHandler.DragState dragState = DragState.None;

	public ToolHandler(DrawingCanvas2 canvas)
	    : base(canvas)
	{
	}

	public CaptureDocument GetSelectedLayer() {
		return host != null ? host.oq() : null;
	}

	/// <summary>
	/// Returns the first handle (1–8) whose hit region contains the point, so the lower number wins
	/// on overlap. It returns 0 if the point is inside the element but on no handle, and -1 if the
	/// point is outside the element.
	/// </summary>
	private int GetHandleAt(VisualElement element, System.Drawing.PointF point) {
		for (int handle = 1; handle <= HitTest(element); handle++)
		{
			if (CreateHitRegion(element, handle).IsVisible(point))
			{
				return handle;
			}
		}
		return element.GetClipRegion().IsVisible(point) ? 0 : -1;
	}

	/// <summary>
	/// Fixed handle count; the loops that test or paint handles use it as their upper bound.
	/// </summary>
	protected override int HitTest(VisualElement element) {
		return 8;
	}

	/// <summary>
	/// Handles run clockwise from the top-left: 1 top-left, 2 top-middle, 3 top-right, 4
	/// right-middle, 5 bottom-right, 6 bottom-middle, 7 bottom-left, 8 left-middle. For bounds
	/// (10,20,100,50), handle 4 gives (110,45). Any other number yields (0,0).
	/// </summary>
	protected override System.Drawing.PointF GetAnchorPoint(VisualElement element, int handle) {
		System.Drawing.PointF point = new System.Drawing.PointF();
		System.Drawing.RectangleF bounds = element.GetBounds();
		float middleX = bounds.X + bounds.Width / 2;
		float middleY = bounds.Y + bounds.Height / 2;
		switch (handle)
		{
			case 1:
			point.X = bounds.Left;
			point.Y = bounds.Top;
			break;
			case 2:
			point.X = middleX;
			point.Y = bounds.Top;
			break;
			case 3:
			point.X = bounds.Right;
			point.Y = bounds.Top;
			break;
			case 4:
			point.X = bounds.Right;
			point.Y = middleY;
			break;
			case 5:
			point.X = bounds.Right;
			point.Y = bounds.Bottom;
			break;
			case 6:
			point.X = middleX;
			point.Y = bounds.Bottom;
			break;
			case 7:
			point.X = bounds.Left;
			point.Y = bounds.Bottom;
			break;
			case 8:
			point.X = bounds.Left;
			point.Y = middleY;
			break;
		}
		return point;
	}

	/// <summary>
	/// Corner handles scale both axes by the same factor, taken from the X distance only; edge
	/// handles scale a single axis. For example, with left 10 and width 100, dragging handle 4 to
	/// x=60 gives scaleX (60−10)/100 = 0.5 and leaves scaleY at 1.
	/// </summary>
	protected override void OnPointPlaced(VisualElement element, int handle, System.Drawing.PointF point) {
		System.Drawing.RectangleF bounds = element.GetBounds() ;
		float scaleX = 1;
		float scaleY = 1;
		switch (handle)
		{
			case 1:
			scaleX = scaleY = (bounds.Right - point.X) / bounds.Width;
			break;
			case 2:
			scaleY = (bounds.Bottom - point.Y) / bounds.Height;
			break;
			case 3:
			scaleX = scaleY = (point.X - bounds.Left) / bounds.Width;
			break;
			case 4:
			scaleX = (point.X - bounds.Left) / bounds.Width;
			break;
			case 5:
			scaleX = scaleY = (point.X - bounds.Left) / bounds.Width;
			break;
			case 6:
			scaleY = (point.Y - bounds.Top) / bounds.Height;
			break;
			case 7:
			scaleX = scaleY = (bounds.Right - point.X) / bounds.Width;
			break;
			case 8:
			scaleX = (bounds.Right - point.X) / bounds.Width;
			break;
		}
		// A factor of zero or below, as when the pointer crosses the opposite edge, is clamped to
		// 0.1.
		if(scaleX <= 0)
		{
			scaleX = 0.1f;
		}
		if(scaleY <= 0)
		{
			scaleY = 0.1f;
		}
		// (handle+3)%8+1 maps each handle to the opposite one: 1→5, 2→6, 4→8, 5→1, 8→4.
		element.ScaleFromHandle(scaleX, scaleY, (handle + 3) % 8 + 1);
	}

	public override void PaintOverlay(VisualElement element, System.Windows.Forms.PaintEventArgs args) {
		args.Graphics.Transform.Reset();
		for (int handle = 1; handle <= HitTest(element); handle++)
		{
			args.Graphics.FillRegion(System.Drawing.Brushes.LimeGreen, CreateHitRegion(element, handle));
		}
	}

	public override void TrackMouseDown(System.Windows.Forms.MouseEventArgs e) {
		System.Drawing.Point location = e.Location;
		// The state is reset on every press so nothing carries over from the previous drag.
		dragState = DragState.None;
		if (host.GetSelection().Count == 1)
		{
			VisualElement selected = host.GetSelection()[0];
			System.Drawing.Bitmap thumbnail = selected.GetThumbnail();
			if (thumbnail != null)
			{
				pageIndex = GetHandleAt(selected, location);
				// Handle 0 (the element body) or -1 (a miss) does not start a resize and falls
				// through to hit-testing.
				if (pageIndex >= 1 && pageIndex <= HitTest(selected))
				{
					dragState = DragState.Resizing;
				}
			}
		}
		if (dragState == DragState.None)
		{
			VisualElement hit = GetSelectedLayer().HitTest(location);
			if (hit != null)
			{
				dragState = DragState.Moving;
				if (!host.IsSelected(hit))
				{
					host.ApplySelection(hit, System.Windows.Forms.Control.ModifierKeys == System.Windows.Forms.Keys.Shift);
				}
			}
			else
			{
				// A press on empty space clears the selection unless Shift alone is held, then
				// starts a rubber-band selection.
				if (System.Windows.Forms.Control.ModifierKeys != System.Windows.Forms.Keys.Shift)
				{
					host.SelectShape(null);
				}
				dragState = DragState.Selecting;
			}
		}
		base.TrackMouseDown(e);
	}

	public override void TrackMouseMove(System.Windows.Forms.MouseEventArgs e) {
		if (dragState == DragState.Selecting)
		{
				int left = lastMovePoint.X;
				System.Drawing.Rectangle frame = System.Drawing.Rectangle.FromLTRB(left, lastMovePoint.Y, lastClickPoint.X, lastClickPoint.Y);
				System.Windows.Forms.ControlPaint.DrawReversibleFrame(
					host.RectangleToScreen(frame), host.BackColor, System.Windows.Forms.FrameStyle.Dashed);
				host.SelectInRegion(1, frame, true);
		}
		else if (dragState != DragState.None)
		{
			GetSelectedLayer().InvalidateLayers();
		}
		base.TrackMouseMove(e);
	}

	public override void HandleMouseLeave(System.Windows.Forms.MouseEventArgs e) {
		base.HandleMouseLeave(e);
	}

	public override void ProcessMouseInput(System.Windows.Forms.MouseEventArgs e) {
		// Input is ignored unless the host holds mouse capture.
		if (!host.Capture)
		{
			return;
		}
		System.Drawing.Point location = ClampToBounds(e.Location);
		if (dragState == DragState.Selecting)
		{
			System.Drawing.Graphics.FromHwnd(host.Handle);
			// Drawing the previous reversible frame again erases it, and then the frame to the
			// current point is drawn.
			System.Drawing.Rectangle oldFrame = System.Drawing.Rectangle.FromLTRB(lastMovePoint.X, lastMovePoint.Y, lastClickPoint.X, lastClickPoint.Y);
			System.Drawing.Rectangle newFrame = System.Drawing.Rectangle.FromLTRB(lastMovePoint.X, lastMovePoint.Y, location.X, location.Y);
			System.Windows.Forms.ControlPaint.DrawReversibleFrame(host.RectangleToScreen(oldFrame),
				host.BackColor, System.Windows.Forms.FrameStyle.Dashed);
			System.Windows.Forms.ControlPaint.DrawReversibleFrame(host.RectangleToScreen(newFrame),
				host.BackColor, System.Windows.Forms.FrameStyle.Dashed);
		}
		else
		{
			float deltaX = location.X - lastClickPoint.X;
			float deltaY = location.Y - lastClickPoint.Y;
			// Steps under 5 px on both axes are ignored unless Shift alone is held. Because this
			// returns before lastClickPoint is updated, small moves accumulate: from (100,100), a
			// move to (103,102) is skipped, and a later (105,101) applies.
			if (System.Windows.Forms.Control.ModifierKeys != System.Windows.Forms.Keys.Shift
				&& System.Math.Abs(deltaX) < 5 && System.Math.Abs(deltaY) < 5)
			{
				return;
			}
			foreach (VisualElement element in host.GetSelection())
			{
				if (dragState == DragState.Moving)
				{
					element.Translate(deltaX, deltaY);
				}
				else if (pageIndex > 0)
				{
					OnPointPlaced(element, pageIndex, location);
				}
			}
		}
		// Stored so that the next event's delta is measured from this point.
		lastClickPoint = location;
	}
}
