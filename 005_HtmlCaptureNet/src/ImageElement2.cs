/// <summary>
/// Turns an XML element into a captured image. Reading its children applies one attribute, hands
/// the capture settings to the browser object, loads the node's inner XML as HTML, keeps the
/// captured bitmap and then lets the base class read the rest.
/// </summary>
internal sealed class ImageElement2 : ElementBase
{
  private ElementBase browser;
  private CaptureSettings settings;
  private System.Drawing.Bitmap image;
  private float offsetX;
  private float offsetY;
  public ImageElement2()
  {
  }

  protected override void ReadChildren(System.Xml.XmlNode node)
  {
    this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508994584)]);
    IBrowser capture = this.browser;
    capture.ApplySettings(this.settings);
    capture.LoadHtml(node.InnerXml);
    this.image = capture.CaptureImage();
    base.ReadChildren(node);
    return;
  }

  protected override void SetCodedValue(int code, string value)
  {
    this.browser = new ElementBase();
    this.settings = new CaptureSettings();
    if (code == 74)
    {
      // The path is cleared first, so parsed path data replaces earlier geometry instead of adding
      // to it.
      this.path.Reset();
      Parsers.TryParsePathData(value, this.path);
      return;
    }

    base.SetCodedValue(code, value);
    return;
  }

  public override ElementKind GetElementKind()
  {
    return ElementKind.Image;
  }
}
