/*
 * A path shape whose outline comes from a stored path-data string, set by attribute id 0x54.
 * UpdatePath rebuilds the figure from that string each time, closes it and then lets the base
 * class continue.
 */
using System.Xml;

internal sealed class PathElement3 : PathShape2
{
    private string pathData;

    protected override void UpdatePath()
    {
        this.Path.Reset();
        InputParser.TryParsePath(this.pathData, this.Path);
        // Closing the figure joins the last point back to the first.
        this.Path.CloseFigure();
        base.UpdatePath();
    }

    protected override void LoadChildren(XmlNode node)
    {
        base.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508994672)]);
        base.LoadChildren(node);
    }

    protected override void OnAttributeSet(int id, string val)
    {
        switch (id)
        {
            case 0x54:
                this.pathData = val;
                break;

            default:
                base.OnAttributeSet(id, val);
                break;
        }
    }

    public override ShapeKind GetKind()
    {
        return ShapeKind.Path;
    }

}
