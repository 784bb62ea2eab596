/*
 * Two shape classes each turn one coded attribute's text into a path. PaletteItem resets its path
 * and parses the text as soon as the attribute is set. TextPathItem only stores the text, then
 * parses and closes the figure once loading finishes.
 */
using System.Xml;

internal sealed class PaletteItem : PathShape2
{
	protected override void LoadChildren(XmlNode node)
	{
		// The "name" attribute is read before the base class loads the rest of the node.
		LoadAttribute(node.Attributes["name"]);
		base.LoadChildren(node);
	}

	protected override void OnAttributeSet(int type, string s)
	{
		switch (type)
		{
			case 74:
				Path.Reset();
				InputParser.TryParsePathValue(s, Path);
				break;
			default:
				base.OnAttributeSet(type, s);
				break;
		}
	}

	public override ShapeKind GetKind() => ShapeKind.Palette;
}
internal sealed class TextPathItem : ElementBase
{
	private string hs;

	protected override void OnLoaded()
	{
		// Parsing is deferred to here, so the path reflects the last value stored under code 84,
		// whatever order the attributes came in.
		path.Reset();
		Parsers.TryParsePath(hs, path);
		path.CloseFigure();
		base.OnLoaded();
	}

	protected override void ReadChildren(XmlNode node)
	{
		ReadAttribute(node.Attributes["left"]);
		base.ReadChildren(node);
	}

	protected override void SetCodedValue(int type, string s)
	{
		switch (type)
		{
			case 84:
				hs = s;
				break;
			default:
				base.SetCodedValue(type, s);
				break;
		}
	}

	public override ElementKind GetElementKind() => ElementKind.TextPath;
}
