using System.Drawing;
using System.Xml;

/// <summary>
/// Represents a page of the document
/// </summary>
sealed class Page : ShapeGroup
{
    //================================ Data Members ================================
    string name;

    //================================ Public Members ================================
    public Page(string name)
    {
        this.name = name;
    }

    public Page()
    {
        // A parameterless page, as made by CreateByType, starts with this default name until a
        // name attribute is loaded.
        name = "div";
    }

    public string GetName()
    {
        return name;
    }

    public void SetName(string v)
    {
        name = v;
    }

    /// <summary>
    /// Find the shape at the given point in the page using hit test.<br/>
    /// The children are searched from the last to the first.
    /// </summary>
    /// <param name="point">The location to hit test</param>
    /// <returns>The shape or null if no shape at location</returns>
    public TransformableShape HitTest(PointF point)
    {
        // Children are searched from the last one, which is painted on top, so the visible shape
        // wins; children that are not shapes are skipped.
        DocumentNode node = GetLastChild();
        while (node != null)
        {
            TransformableShape shape = node as TransformableShape;
            if (shape != null && shape.GetRegion().IsVisible(point))
            {
                return shape;
            }
            node = node.FindPrevious();
        }

        return null;
    }

    //================================ Protected Members ================================

    /// <summary>
    /// On loading the element node.
    /// </summary>
    /// <param name="node"></param>
    protected override void LoadChildren(XmlNode node)
    {
        // The page's name attribute is applied before the children load.
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993594)]);

        base.LoadChildren(node);
    }

    /// <summary>
    /// On setting an attribute.
    /// </summary>
    /// <param name="key"></param>
    /// <param name="value"></param>
    protected override void OnAttributeSet(int key, string value)
    { 
        switch(key)
        {
            // Key 32 is the attribute that holds the page name; other keys fall through to the
            // base handler.
            case 32:
            {
                this.name = value;
                break;
            }
            default:
            {
                base.OnAttributeSet(key, value);
                break; 
            }
        }
    }        
}
