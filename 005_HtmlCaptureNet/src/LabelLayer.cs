/*
 * Implements a named layer node whose name comes from the constructor argument, a resolved default
 * string, SetName, or attribute id 32 during loading. HitTest finds the child whose clip region
 * contains a given point.
 */
#pragma warning disable 1591

using Syteren.HtmlCaptureNet;
using System.Drawing;

internal sealed class LabelLayer : ElementBase2
{
	private CaptureSettings settings = new CaptureSettings();
	private IBrowser browser;
	private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();
	private Syteren.HtmlCaptureNet.Status status;
	private System.Drawing.Bitmap image;
	private System.Drawing.Bitmap thumbnail;
	private string name;
	public LabelLayer(string name)
	{
		this.name = name;
	}

	public LabelLayer()
	{
		name = StringTable.ResolveString(-1508995015);
	}

	public string GetName() {
		return name;
	}

	public void SetName(string name) {
		this.name = name;
	}

	public TransformableItem HitTest(System.Drawing.PointF point) {
		// Walks the children from last to first, so where clips overlap the later sibling wins.
		// Children that are not TransformableItem are skipped, and null is returned when nothing
		// contains the point.
		for (Node node = GetLastChild(); node != null; node = node.GetPreviousSibling()) {
			TransformableItem item = node as TransformableItem;
			if (item != null && item.GetClip().IsVisible(point)) {
				return item;
			}
		}
		return null;
	}

	protected override void LoadChildNodes(System.Xml.XmlNode node) {
		// One attribute is read before the base loads the child nodes; it reaches ApplyAttribute
		// by its id.
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993594)]);
		base.LoadChildNodes(node);
	}

	protected override void ApplyAttribute(int id, string value) {
		// Id 32 replaces the name; any other id is handled by the base class.
		if (id != 32) {
			base.ApplyAttribute(id, value);
		} else {
			name = value;
		}
	}
}
