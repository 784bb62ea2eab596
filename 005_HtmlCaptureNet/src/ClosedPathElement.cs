/*
 * Loads a polygon element. The one attribute read in LoadChildren reaches ApplyAttribute as key 84
 * and is stored as raw text, and any other key goes to the base class. OnLoaded then rebuilds
 * clipPath from that text with ValueParser.TryParsePath and closes the figure.
 */
using System.Xml;

internal sealed class ClosedPathElement : ElementLoader
{
	private string m_strPoints;
	public ClosedPathElement()
	{
	}
	protected override void OnLoaded()
	{
		this.clipPath.Reset();
		ValueParser.TryParsePath(this.m_strPoints, this.clipPath);
		this.clipPath.CloseFigure();
		base.OnLoaded();
	}
	protected override void LoadChildren(XmlNode oNode)
	{
		this.ReadAttribute(oNode.Attributes[StringTable.ResolveString(-1508994672)]);
		base.LoadChildren(oNode);
	}
	protected override void ApplyAttribute(int key, string value)
	{
		if (key != 84)
		{
			base.ApplyAttribute(key, value);
			return;
		}
		this.m_strPoints = value;
	}
	public override ElementKind2 GetNodeKind()
	{
		return ElementKind2.Polygon;
	}
}
