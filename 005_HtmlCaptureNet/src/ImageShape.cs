/*
 * An image-kind shape that, while loading from XML, applies capture settings to a capture
 * component, loads the node's inner XML as HTML and keeps the captured bitmap. Applying an
 * attribute recreates the capture component and its settings.
 */
using Syteren.HtmlCaptureNet;

internal sealed class ImageShape : CaptureComponent
{
    private CaptureComponent browser;

    private CaptureSettings settings;

    private System.Drawing.Bitmap image;

    private float imageWidth;

    private float imageHeight;

    public ImageShape()
    {
    }

    protected override void LoadChildNodes(System.Xml.XmlNode node)
    {
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994584)]);
        IBrowser capture;
        capture = browser;
        capture.ApplySettings(settings);
        capture.LoadHtml(node.InnerXml);
        image = capture.CaptureImage();
        base.LoadChildNodes(node);
    }

    protected override void ApplyAttribute(int key, string value)
    {
        browser = new CaptureComponent();
        settings = new CaptureSettings();
        // Key 74 clears the inherited path and refills it from the parsed path spec; every other
        // key goes to the base class.
        if (key == 74)
        {
            path.Reset();
            TextParsers.TryParsePathSpec(value, path);
        }
        else
        {
            base.ApplyAttribute(key, value);
        }
    }

    public override ShapeKind2 GetKind()
    {
        return ShapeKind2.Image;
    }
}
