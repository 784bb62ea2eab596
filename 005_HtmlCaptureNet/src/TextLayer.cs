/*
 * Implements a named group layer whose name is set by the constructor, a resolved default string,
 * SetName, or attribute id 32 during loading. HitTest searches the children for the one whose clip
 * region contains a point.
 */
#pragma warning disable 1591

using Syteren.HtmlCaptureNet;
using System.Drawing;

internal sealed class TextLayer : GroupElement
{
	private CaptureSettings settings = new CaptureSettings();
	private IBrowser browser;
	private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();
	private Syteren.HtmlCaptureNet.Status status;
	private System.Drawing.Bitmap image;
	private System.Drawing.Bitmap thumbnail;
	private string name;
	public TextLayer(string name)
	{
		this.name = name;
	}

	public TextLayer()
	{
		name = StringTable.ResolveString(-1508995015);
	}

	public string GetName() {
		return name;
	}

	public void SetName(string name) {
		this.name = name;
	}

	public VisualElement HitTest(System.Drawing.PointF point) {
		// Children are visited from last to first, so the later sibling wins when regions overlap;
		// null is returned if none match.
		for (TreeNode node = GetLastChild(); node != null; node = node.GetPreviousSibling()) {
			VisualElement element = node as VisualElement;
			if (element != null) {
				// The command runs on every VisualElement that is examined, including the one
				// finally returned, but not on earlier siblings once a hit is found.
				element.ExecuteCommand(StringTable.ResolveString(-1508995025));
			}
			if (element != null && element.GetClipRegion().IsVisible(point)) {
				return element;
			}
		}
		return null;
	}

	protected override void LoadChildren(System.Xml.XmlNode node) {
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993594)]);
		base.LoadChildren(node);
	}

	protected override void ApplyAttributeId(int id, string value) {
		// Id 32 sets the name; other ids are handled by the base class.
		if (id != 32) {
			base.ApplyAttributeId(id, value);
		} else {
			name = value;
		}
	}
}
