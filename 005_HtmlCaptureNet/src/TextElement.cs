/// <summary>
/// Builds a closed polygon from a stored points string. ApplyValue keeps the text for code 84, and
/// before each capture the path is cleared, refilled from those points and closed, so the last
/// point joins back to the first.
/// </summary>
internal sealed class TextElement : HtmlCaptureBrowser2
{
  private string points;
  public TextElement()
  {
  }

  protected override void OnBeforeCapture()
  {
    this.pagePath.Reset();
    string pointData = this.points;
    AttributeParser2.TryParsePoints(pointData, this.pagePath);
    this.pagePath.CloseFigure();
    base.OnBeforeCapture();
    return;
  }

  protected override void LoadChildren(System.Xml.XmlNode node)
  {
    this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994672)]);
    base.LoadChildren(node);
    return;
  }

  protected override void ApplyValue(int code, string value)
  {
    switch (code)
    {
      case 84:
      {
        this.points = value;
        return;
      }
    }

    base.ApplyValue(code, value);
    return;
  }

  public override ElementKind3 GetKind()
  {
    return ElementKind3.Polygon;
  }
}
