/*
 * A scene panel that keeps a list of selected items and hands handle painting and mouse input to
 * the tool registered for the current mode. Selection changes invalidate either every view or just
 * the affected item. A scene change clears the selection.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

internal sealed class ItemCanvas: ScenePanel
{
	ShapeKind2 mode;
	List<TransformableItem> selectedItems = new List<TransformableItem> ();
	/// <summary>
	/// Only Default has a tool; in any other mode the handlers find no tool and do nothing.
	/// </summary>
	Dictionary<ShapeKind2, CaptureElement> tools = new Dictionary<ShapeKind2, CaptureElement> ();
	
	public ItemCanvas()
	{
		BackColor = Color.White;
		tools.Add (ShapeKind2.Default, new ResizeTool (this));
	}
	
	public List<TransformableItem> GetItems ()
	{
		return selectedItems;
	}
	
	public ShapeKind2 GetMode ()
	{
		return mode;
	}
	
	public void SetMode (ShapeKind2 value)
	{
		mode = value;
	}
	
	public void AddItem (TransformableItem item)
	{
		InsertItem (item, false);
	}
	
	/// <summary>
	/// When add is false, the selection is replaced and all views are invalidated, so a null item
	/// simply clears it. When add is true, the item is appended and only that item is redrawn.
	/// </summary>
	public void InsertItem (TransformableItem item, bool add)
	{
		if (!add)
			selectedItems.Clear ();
		
		if (item != null)
			selectedItems.Add (item);
		
		if (!add)
			GetScene ().InvalidateViews ();
		else
			GetScene ().InvalidateItem (item);
	}
	
	public void SelectInRect (RectangleF location, bool add)
	{
		SelectItemsInRect (-1, location, add);
	}
	
	/// <summary>
	/// A rootPage of −1 scans every layer; any other value indexes a single layer. An item is
	/// selected only when its bounds lie fully inside location.
	/// </summary>
	public void SelectItemsInRect (int rootPage, RectangleF location, bool add)
	{
		if (!add)
			selectedItems.Clear ();
		
		if (rootPage == -1)
		{
			foreach (LabelLayer layer in scene.GetItems ())
			{
				ItemCursor2 cursor = layer.GetChildren ().GetCursor ();
				while (cursor.Advance ())
				{
					// The cast assumes every child is a TransformableItem; any other type throws
					// InvalidCastException.
					TransformableItem item = (TransformableItem) cursor.GetCurrent ();
					if (location.Contains (item.GetBounds ())) selectedItems.Add (item);
				}
			}
		}
		else
		{
			ItemCursor2 cursor = scene.GetItems ()[rootPage].GetChildren ().GetCursor ();
			while (cursor.Advance ())
			{
				TransformableItem item = (TransformableItem) cursor.GetCurrent ();
				if (location.Contains (item.GetBounds ())) selectedItems.Add (item);
			}
		}
		scene.InvalidateViews ();
	}
	
	public void RemoveItem (TransformableItem item)
	{
		// Removes only the first matching entry and does nothing if the item is absent.
		selectedItems.Remove (item);
		if (item != null)
			GetScene ().InvalidateItem (item);
	}
	
	public bool ContainsItem (TransformableItem item)
	{
		return selectedItems.Contains (item);
	}
	
	public override void HandleSceneChanged (SceneView view)
	{
		// Clears the selection before the base class handles the new scene.
		AddItem (null);
		base.HandleSceneChanged (view);
	}
	
	protected override void DrawOverlay (PaintEventArgs e)
	{
		// The handles are painted with an identity transform, after the scene transform has been
		// reset.
		e.Graphics.ResetTransform ();
		
		foreach (TransformableItem item in selectedItems)
		{
			CaptureElement tool; tools.TryGetValue(mode, out tool);
			if (tool != null && item != null)
				tool.PaintHandle (item, e);
		}
		
		base.DrawOverlay (e);
	}
	
	protected override void OnMouseDown(MouseEventArgs e)
	{
		CaptureElement tool; tools.TryGetValue(mode, out tool);
		if (tool != null)
			tool.OnMouseDown (e);
	}
	
	protected override void OnMouseUp(MouseEventArgs e)
	{
		CaptureElement tool; tools.TryGetValue(mode, out tool);
		if (tool != null)
			tool.OnMouseUp (e);
	}
	
	protected override void OnMouseDoubleClick(MouseEventArgs e)
	{
		CaptureElement tool; tools.TryGetValue(mode, out tool);
		if (tool != null)
			tool.OnMouseMove (e);
	}
	
	protected override void OnMouseMove(MouseEventArgs e)
	{
		CaptureElement tool; tools.TryGetValue(mode, out tool);
		if (tool != null)
			tool.HandleMouseEvent (e);
	}
}
