/*
 * Holds a scene as a tree of child nodes grouped into LabelLayer layers. GetItems builds the layer
 * list lazily and caches it behind isBuilt. The child-change hooks and ClearChildren reset that
 * flag. Loading or refreshing first goes through RaiseChanged, where Validating callbacks can veto
 * and Changed callbacks are told after the scene is cleared. Registered ScenePanel views are
 * invalidated after loads and item changes. Painting and hit testing both work from the cached
 * layers, and items are also indexed by the registry id of their name.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;

namespace Syteren.HtmlCaptureNet;

/// <summary>
/// A scene of layers that can be loaded from a file, painted into views and hit tested.
/// </summary>
internal sealed class SceneView : FillableItem
{
	protected SceneViewChangedCallback Changed;

	protected SceneViewValidatingCallback Validating;

	/// <summary>
	/// True only while rootItems matches the current children; GetItems sets it and any structural
	/// change clears it.
	/// </summary>
	protected bool isBuilt;

	protected List<LabelLayer> rootItems = new List<LabelLayer>();

	protected List<ScenePanel> views = new List<ScenePanel>();

	/// <summary>
	/// Keyed by NameRegistry.GetId(name), not by the name, so names sharing an id share one slot.
	/// </summary>
	protected Hashtable itemsById = new Hashtable();

	/// <summary>
	/// Starts at 1 and only grows; ClearChildren does not reset it.
	/// </summary>
	protected ulong uniqueCounter = 1;

	public SceneView()
	{
		Owner = this;
	}

	/// <summary>
	/// Register a callback function to respond to change events.
	/// </summary>
	public void AddChanged(SceneViewChangedCallback value)
	{
		Changed = (SceneViewChangedCallback)Delegate.Combine(Changed,value);
	}

	/// <summary>
	/// Remove a callback function previously registered with this object.
	/// </summary>
	public void RemoveChanged(SceneViewChangedCallback value)
	{
		Changed = (SceneViewChangedCallback)Delegate.Remove(Changed,value);
	}

	public void AddValidating(SceneViewValidatingCallback value)
	{
		Validating = (SceneViewValidatingCallback)Delegate.Combine(Validating,value);
	}

	public void RemoveValidating(SceneViewValidatingCallback value)
	{
		Validating = (SceneViewValidatingCallback)Delegate.Remove(Validating,value);
	}

	public List<ScenePanel> GetViews()
	{
		return views;
	}

	/// <summary>
	/// Returns the layers of the scene, moving loose items into the last layer.
	/// </summary>
	public List<LabelLayer> GetItems()
	{
		if(!isBuilt)
		{
			rootItems.Clear();
			List<TransformableItem> others = new List<TransformableItem>();
			ItemCursor2 cursor = GetChildren().CreateView();
			try {
				while(cursor.Advance()) {
					TransformableItem item = (TransformableItem)cursor.GetCurrent();
					if(item is LabelLayer) {
						rootItems.Add((LabelLayer)item);
					} else {
						others.Add(item);
					}
				}
			} finally {
				// The cursor is disposed only when it implements IDisposable.
				IDisposable disposable = cursor as IDisposable;
				if(disposable != null) {
					disposable.Dispose();
				}
			}
			// A scene with no layers gets one default layer, so the list returned below is never
			// empty.
			if(rootItems.Count == 0) {
				LabelLayer layer = new LabelLayer(StringTable.ResolveString(-1508994825));
				AppendChild(layer);
				rootItems.Add(layer);
			}
			// Loose children move into the last layer. For example, with layers A and B and a
			// loose item X, X ends up under B.
			foreach(TransformableItem item in others) {
				ReparentChild(item, rootItems[rootItems.Count - 1]);
			}
			// Set last, after the layer and reparenting changes above.
			isBuilt = true;
		}
		return rootItems;
	}

	public void Refresh()
	{
		// Does nothing if vetoed; otherwise the cleared scene gets one fresh default-named layer.
		if(!RaiseChanged()) return;
		AddItem(StringTable.ResolveString(-1508994825));
		InvalidateViews();
	}

	/// <summary>
	/// Process the xml document in a file into the current scene.
	/// </summary>
	/// <param name="str">The file path of the file to read and process.</param>
	/// <returns>TRUE on success.</returns>
	public bool LoadDocument(string str)
	{
		string loadKey = StringTable.ResolveString(-1508994843);
		string parseKey = StringTable.ResolveString(-1508994834);
		string suffix = StringTable.ResolveString(-1508994882);

		if(!RaiseChanged()) return false;
		ProfileTimer.Start(loadKey);
		ProfileTimer.Reset(parseKey);

		XmlDocument doc = new XmlDocument();
		// With no resolver, external DTDs and entities are not fetched while loading.
		doc.XmlResolver = null;

		try {
			doc.Load(str);
			// The XmlNodeList indexer yields null when no element matches, which the next line
			// turns into a failed load.
			XmlNode node = doc.GetElementsByTagName("WKXML9")[0];
			if(node == null) return false;
			// RaiseChanged above already cleared the scene, so a failed load leaves it empty.
			Load(node);
		} catch(Exception) {
			return false;
		}

		InvalidateViews();
		ProfileTimer.Stop(loadKey);

		Trace.WriteLine(StringTable.ResolveString(-1508994920) + ProfileTimer.GetLastElapsedMs(loadKey).ToString("F2") + suffix);
		Trace.WriteLine(StringTable.ResolveString(-1508994911) + ProfileTimer.GetTotalMs(parseKey).ToString("F2") + suffix);
		Trace.WriteLine(StringTable.ResolveString(-1508995002) + ProfileTimer.GetCount(parseKey));
		Trace.WriteLine(StringTable.ResolveString(-1508994952) + ProfileTimer.GetAverageMs(parseKey).ToString("F2") + suffix);
		return true;
	}

	/// <summary>
	/// Asks the validating callbacks and, unless vetoed, clears the scene and raises the change event.
	/// Returns false when a callback vetoed it.
	/// </summary>
	public bool RaiseChanged()
	{
		// Passed by ref through the whole delegate chain, so each callback sees the value left by
		// the one before, and the final value decides the veto.
		bool handled = false;
		if(Validating != null) {
			Validating(this, ref handled);
		}

		if(!handled)
		{
			Clear();
			if(Changed != null) {
				Changed(this);
			}
		}
		return !handled;
	}

	public override void Paint(PaintEventArgs e)
	{
		e.Graphics.SmoothingMode = SmoothingMode.HighQuality;
		// Layers are painted first to last, so later layers draw on top; HitTestAt searches in the
		// reverse order.
		foreach(LabelLayer item in GetItems()) {
			item.Paint(e);
		}
	}

	public Bitmap RenderToBitmap()
	{
		RectangleF R = GetBounds();
		// Bounds are truncated to whole pixels, e.g. 10.7 x 4.2 gives a 10 x 4 bitmap.
		Bitmap upsample = new Bitmap((int)R.Width,(int)R.Height);
		Graphics gr = Graphics.FromImage(upsample);
		Paint(new PaintEventArgs(gr,Rectangle.Round(R)));
		return upsample;
	}

	public void AddView(ScenePanel value)
	{
		views.Add(value);
		value.SetScene(this);
		InvalidateViews();
	}

	public void RemoveView(ScenePanel value)
	{
		views.Remove(value);
	}

	public void ClearViews()
	{
		views.Clear();
	}

	public void InvalidateViews()
	{
		foreach(ScenePanel item in views) {
			item.Invalidate();
		}
	}

	public void InvalidateItem(TransformableItem value)
	{
		if(value == null) return;
		Rectangle area = Rectangle.Round(value.GetBounds());
		// Grows the area by 5 pixels on every side, e.g. bounds (20,20,10,10) become
		// (15,15,20,20).
		area.Inflate(5, 5);
		foreach(ScenePanel item in views) {
			item.Invalidate(area);
		}
	}

	/// <summary>
	/// Obtain a scene item for a given tag name.
	/// </summary>
	/// <returns>A new item, or null if the name is not known.</returns>
	public Node CreateItem(string tag_name)
	{
		Node node = null;
		// Text nodes become layers before any registry lookup.
		if(tag_name == "#text") return new LabelLayer();
		int id = NameRegistry.GetId(tag_name);
		switch(id) {
			case 2:
				node = new PageThumbnail();
				break;
			case 6:
				node = new EllipseHandle();
				break;
			case 7:
				node = new ElementBase2();
				break;
			case 9:
				node = new LineElement();
				break;
			case 14:
				node = new ImageShape();
				break;
			case 16:
				node = new PathElement4();
				break;
			case 17:
				node = new TextPathElement();
				break;
			case 19:
				node = new RoundedRectangle();
				break;
			// Unknown tag ids give null.
			default:
				node = null;
				break;
		}
		return node;
	}

	public void AddItem(string value)
	{
		LabelLayer node = new LabelLayer(value);
		AppendChild(node);
	}

	public LabelLayer GetItemAt(int index)
	{
		return GetItems()[index];
	}

	public void SetItemText(int index, string value)
	{
		GetItems()[index].SetName(value);
	}

	public TransformableItem HitTest(PointF point)
	{
		return HitTestAt(point, -1);
	}

	public TransformableItem HitTestAt(PointF point, int layer)
	{
		// -1 searches every layer from last to first and returns the first hit, so the topmost
		// painted item wins. Any other value indexes GetItems directly.
		if(layer == -1) {
			for(int i = GetItems().Count - 1; i >= 0; i--) {
				TransformableItem hit = GetItems()[i].HitTest(point);
				if(hit != null) return hit;
			}
			return null;
		}
		return GetItems()[layer].HitTest(point);
	}

	public string MakeUniqueName(string name, string prefix)
	{
		// A free name is returned unchanged. Otherwise prefix plus counter is tried until free,
		// e.g. "item3", then "item4" if taken.
		if(name != null && FindItem(name) == null) return name;
		string candidate;
		do {
			candidate = prefix + uniqueCounter++;
		} while(FindItem(candidate) != null);
		return candidate;
	}

	public void RegisterItem(Node node, string name)
	{
		int hash = NameRegistry.GetId(name);
		if(node != null) {
			// A null node unregisters the name instead of storing null.
			itemsById[hash] = node;
		} else {
			itemsById.Remove(hash);
		}
	}

	public Node FindItem(string name)
	{
		int hash = NameRegistry.GetId(name);
		if(itemsById.Contains(hash)) return (Node)itemsById[hash];
		else return null;
	}

	protected override void ClearChildren()
	{
		if(itemsById != null) {
			itemsById.Clear();
		}
		if(rootItems != null) {
			rootItems.Clear();
		}
		// The next GetItems call rebuilds the layer list from the remaining children.
		isBuilt = false;
		base.ClearChildren();
	}

	protected override void OnChildInserted(Node child, Node parent)
	{
		// Any inserted, removed or moved child makes the cached layer list stale.
		isBuilt = false;
		base.OnChildInserted(child, parent);
	}

	protected override void OnChildRemoved(Node child, Node parent)
	{
		isBuilt = false;
		base.OnChildRemoved(child, parent);
	}

	protected override void OnChildMoved(Node child, Node from, Node into)
	{
		isBuilt = false;
		base.OnChildMoved(child, from, into);
	}
}
