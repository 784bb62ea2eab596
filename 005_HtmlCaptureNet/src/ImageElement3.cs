/*
 * Node that renders its inner markup to a bitmap. It loads one attribute, passes the node's inner
 * XML and settings to the browser, stores the captured image and then continues loading through
 * the base class.
 */
using System.Drawing;
using System.Xml;
using Syteren.HtmlCaptureNet;

internal sealed class ImageElement3: HtmlCaptureBrowser {
	private HtmlCaptureBrowser browser;
	private CaptureSettings settings;
	private Bitmap image;
	private float width;
	private float height;

	public ImageElement3(): base()
	{
	}
	protected override void LoadChildren(XmlNode value)
	{
		LoadAttribute(value.Attributes[StringTable.ResolveString(-1508994584)]);
		IBrowser fill;
		fill = browser;
		fill.ApplySettings(settings);
		fill.LoadHtml(value.InnerXml);
		image = fill.CaptureImage();
		base.LoadChildren(value);
	}
	protected override void ApplyAttributeId(int x1, string x2)
	{
		// A new browser and settings object replace the previous ones on every call, whatever the
		// attribute id.
		browser = new HtmlCaptureBrowser();
		settings = new CaptureSettings();
		int x;
		x = x1;
		if (x != 74)
		{
			base.ApplyAttributeId(x1, x2);
			return;
		}
		// The outline is cleared before parsing, so a repeated value replaces it rather than
		// adding to it.
		outlinePath.Reset();
		AttributeParser.TryParsePathData(x2, outlinePath);
		return;
	}
	public override NodeKind GetKind()
	{
		return NodeKind.Image;
	}
}
