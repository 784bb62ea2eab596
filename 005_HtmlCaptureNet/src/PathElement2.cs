/*
 * Loads a path element. ApplyAttribute keeps the raw text of attribute id 84 and passes every
 * other id to the base class. OnLoaded then rebuilds clipPath from that text and closes the figure
 * before the base processing runs.
 */
using System.Xml;

internal sealed class PathElement2 : ElementLoader
{
    private string pathData;
    public PathElement2()
    {
    }
    protected override void OnLoaded()
    {
        // Clearing first makes a repeated load replace the earlier figure instead of appending to
        // it.
        this.clipPath.Reset();
        ValueParser.TryParsePath(this.pathData, this.clipPath);
        clipPath.CloseFigure();
        base.OnLoaded();
    }

    protected override void LoadChildren(XmlNode node)
    {
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508994672)]);
        base.LoadChildren(node);
    }
    protected override void ApplyAttribute(int attribute, string value)
    {
        int id = attribute;
        if (id != 84)
        {
            base.ApplyAttribute(attribute, value);
            return;
        }
        this.pathData = value;
    }
    public override ElementKind2 GetNodeKind()
    {
        return ElementKind2.Path;
    }
}
