using System.Xml;
using System.Drawing;
using Syteren.HtmlCaptureNet;

/// <summary>
/// Html source document node.
/// </summary>
internal sealed class PageCapture : CompositeElement
{
	private IBrowser browser;
	private CaptureSettings settings = new CaptureSettings();
	private ThumbnailOptions thumbnailOptions = new ThumbnailOptions();
	private Status status;
	private Bitmap image = null;
	private Bitmap thumbnail = null;
	private string pageName;

	public PageCapture(string pageName)
	{
		this.pageName = pageName;
	}
	/// <summary>
	/// Creates an empty document.
	/// </summary>
	public PageCapture() : base()
	{
		pageName = StringTable.ResolveString(-1508995015);
	}
	public string GetPageName()
	{
		return pageName;
	}
	/// <summary>
	/// Sets the page name.
	/// </summary>
	/// <param name="name">Page name.</param>
	public void SetPageName(string name)
	{
		pageName = name;
	}
	/// <summary>
	/// Finds the item whose clip region contains the point.
	/// </summary>
	/// <param name="point">A <see cref="PointF"/>.</param>
	/// <returns></returns>
	public CanvasItem FindElementAt(PointF point)
	{
		// Walks from the last child backwards, so the topmost-drawn item wins when items overlap.
		for (XmlNodeBase child = GetLastChild(); child != null; child = child.GetPreviousSibling())
		{
			if (child is CanvasItem)
			{
				CanvasItem item = child as CanvasItem;
				item.Navigate(StringTable.ResolveString(-1508988890));
				// The null check runs after Navigate has already been called on the item.
				if (item != null && item.GetClipRegion().IsVisible(point))
				{
					return item;
				}
			}
		}
		return null;
	}
	/// <summary>
	/// Loads the node's attribute before its children.
	/// </summary>
	/// <param name="node"><see cref="XmlNode"/></param>
	protected override void LoadChildren(XmlNode node)
	{
		// The attribute is loaded first so children are read with it already applied.
		LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993594)]);
		base.LoadChildren(node);
	}
	/// <summary>
	/// Applies a value; the page name is kept here.
	/// </summary>
	/// <param name="id"></param>
	/// <param name="value"></param>
	protected override void ApplyValue(int id, string value)
	{
		switch (id)
		{
			// Id 32 is kept here and not passed to the base class.
			case 32:
				pageName = value;
				return;
		}
		base.ApplyValue(id, value);
	}
}
