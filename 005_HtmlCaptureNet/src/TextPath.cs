/// <summary>
/// Shape whose outline is rebuilt on load from a point list kept as raw attribute text, then
/// closed.
/// </summary>
internal sealed class TextPath : HtmlCaptureBrowser
{
    private string pathData;
    public TextPath()
    {
    }

    protected override void OnLoaded()
    {
        this.outlinePath.Reset();
        AttributeParser.TryParsePoints(this.pathData, this.outlinePath);
        this.outlinePath.CloseFigure();
        base.OnLoaded();
    }

    protected override void LoadChildren(System.Xml.XmlNode node)
    {
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994672)]);
        base.LoadChildren(node);
    }

    protected override void ApplyAttributeId(int id, string value)
    {
        switch (id)
        {
        case 84:
            // Stored unparsed; OnLoaded parses it each time the outline is rebuilt.
            this.pathData = value;
            break;
        default:
            base.ApplyAttributeId(id, value);
            break;
        }
    }

    public override NodeKind GetKind()
    {
        return NodeKind.Path;
    }
}
