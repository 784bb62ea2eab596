/*
 * Renders a node's inner XML as HTML through a browser object and keeps the captured bitmap as the
 * element's image. LoadChildren uses the browser and settings fields, which ApplyAttribute creates
 * anew on every call.
 */
using System.Drawing;
using System.Xml;

internal sealed class ImageElementLoader : ElementLoader
{
	private ElementLoader browser;

	private CaptureSettings settings;

	private Bitmap image;

	protected override void LoadChildren(XmlNode node)
	{
		this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508994584)]);
		IBrowser browser = this.browser;
		browser.ApplySettings(this.settings);
		browser.LoadHtml(node.InnerXml);
		this.image = browser.CaptureImage();
		base.LoadChildren(node);
	}

	protected override void ApplyAttribute(int attribute, string value)
	{
		this.browser = new ElementLoader();
		this.settings = new CaptureSettings();
		// Attribute 74 clears the clip path before parsing into it, so earlier segments never
		// carry over.
		if (attribute == 74)
		{
			this.clipPath.Reset();
			ValueParser.TryParsePathValue(value, this.clipPath);
			return;
		}
		base.ApplyAttribute(attribute, value);
	}

	public override ElementKind2 GetNodeKind()
	{
		return ElementKind2.Image;
	}
}
