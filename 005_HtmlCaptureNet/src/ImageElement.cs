/*
 * Element that renders its XML node's inner XML as HTML in a browser and keeps the captured
 * bitmap; its kind is Image.
 */
using System.Drawing;
using System.Xml;

internal sealed class ImageElement : HtmlCaptureBrowser2
{
	private HtmlCaptureBrowser2 browser;
	private CaptureSettings settings;
	private Bitmap image;
	private float firstValue;
	private float secondValue;

	protected override void LoadChildren(XmlNode e)
	{
		LoadAttribute(e.Attributes[StringTable.ResolveString(-1508994584)]);
		// browser and settings are assigned only in ApplyValue, so ApplyValue must run before this
		// point. The settings are applied before the HTML is loaded and the image captured.
		IBrowser target = browser;
		target.ApplySettings(settings);
		target.LoadHtml(e.InnerXml);
		image = target.CaptureImage();
		base.LoadChildren(e);
	}

	protected override void ApplyValue(int c, string v)
	{
		// Each call replaces both the browser and the settings with fresh instances, whatever c
		// is.
		browser = new HtmlCaptureBrowser2();
		settings = new CaptureSettings();
		if (c == 74)
		{
			// Code 74 clears the path before parsing, so data from an earlier value does not
			// remain.
			pagePath.Reset();
			AttributeParser2.TryParsePathData(v, pagePath);
		}
		else
		{
			base.ApplyValue(c, v);
		}
	}

	public override ElementKind3 GetKind()
	{
		return ElementKind3.Image;
	}
}
