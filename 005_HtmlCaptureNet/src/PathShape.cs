/*
 * Polygon shape. The attribute read in LoadChildren arrives in ApplyAttributeId as key 84 and is
 * kept as text. OnLoaded rebuilds outlinePath from it with AttributeParser.TryParsePoints and
 * closes the figure, so the last point joins the first.
 */
using System.Xml;

internal sealed class PathShape : HtmlCaptureBrowser
{
	private string m_strPoints;
	public PathShape()
	{
	}
	protected override void OnLoaded()
	{
		this.outlinePath.Reset();
		AttributeParser.TryParsePoints(this.m_strPoints, this.outlinePath);
		this.outlinePath.CloseFigure();
		base.OnLoaded();
	}
	protected override void LoadChildren(XmlNode oNode)
	{
		this.LoadAttribute(oNode.Attributes[StringTable.ResolveString(-1508994672)]);
		base.LoadChildren(oNode);
	}
	protected override void ApplyAttributeId(int key, string value)
	{
		if (key != 84)
		{
			base.ApplyAttributeId(key, value);
			return;
		}
		this.m_strPoints = value;
	}
	public override NodeKind GetKind()
	{
		return NodeKind.Polygon;
	}
}
