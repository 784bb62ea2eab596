/*
 * Path shape that keeps the attribute with code 84 as raw text. Whenever its state is reset, it
 * rebuilds path from that text as a closed polyline.
 */
using System.Xml;
using Syteren.HtmlCaptureNet;

internal sealed class TextPathElement: CaptureComponent {
	private string data;

	public TextPathElement(): base()
	{
	}
	protected override void ResetState()
	{
		path.Reset();
		// The path is cleared first and closed after parsing, so each reset yields one closed
		// figure built from the current data.
		TextParsers.TryParsePolyline(data, path);
		path.CloseFigure();
		base.ResetState();
		return;
	}
	protected override void LoadChildNodes(XmlNode value)
	{
		LoadAttribute(value.Attributes[StringTable.ResolveString(-1508994672)]);
		base.LoadChildNodes(value);
	}
	protected override void ApplyAttribute(int x1, string x2)
	{
		int x;
		x = x1;
		if (x != 84)
		{
			base.ApplyAttribute(x1, x2);
			return;
		}
		data = x2;
		return;
	}
	public override ShapeKind2 GetKind()
	{
		return ShapeKind2.Path;
	}
}
