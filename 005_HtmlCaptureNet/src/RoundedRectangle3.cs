/// <summary>
/// Describes a rectangle with optional rounded corners whose position, size and corner radii are
/// length values read from attributes. Coded attribute ids map onto the six fields, and each setter
/// raises a change notification only when the float value differs. OnLoaded turns the fields into
/// an outline in the inherited path, clamping the radii to half the width and height and falling
/// back to a plain rectangle when either radius is zero.
/// </summary>
internal sealed class RoundedRectangle3 : ElementBase
{
    private LengthValue x;

    private LengthValue y;

    private LengthValue width;

    private LengthValue height;

    private LengthValue radiusY;

    private LengthValue radiusX;

    public RoundedRectangle3()
    {
    }

    public LengthValue GetX()
    {
        return this.x;
    }

    public void SetX(LengthValue value)
    {
        float f;
        // Values are compared as floats, so setting an equal value raises no change notification.
        f = (float)value;
        if (f == (float)this.x)
        {
            return;
        }
        this.x = value;
        this.RaiseChanged();
    }

    public LengthValue GetY()
    {
        return this.y;
    }

    public void SetY(LengthValue value)
    {
        float f;
        f = (float)value;
        if (f == (float)this.y)
        {
            return;
        }
        this.y = value;
        this.RaiseChanged();
    }

    public LengthValue GetWidth()
    {
        return this.width;
    }

    public void SetWidth(LengthValue value)
    {
        float f;
        f = (float)value;
        if (f == (float)this.width)
        {
            return;
        }
        this.width = value;
        this.RaiseChanged();
    }

    public LengthValue GetHeight()
    {
        return this.height;
    }

    public void SetHeight(LengthValue value)
    {
        float f;
        f = (float)value;
        if (f == (float)this.height)
        {
            return;
        }
        this.height = value;
        this.RaiseChanged();
    }

    public LengthValue GetRadiusY()
    {
        return this.radiusY;
    }

    public void SetRadiusY(LengthValue value)
    {
        float f;
        f = (float)value;
        if (f == (float)this.radiusY)
        {
            return;
        }
        this.radiusY = value;
        this.RaiseChanged();
    }

    public LengthValue GetRadiusX()
    {
        return this.radiusX;
    }

    public void SetRadiusX(LengthValue value)
    {
        float f;
        f = (float)value;
        if (f == (float)this.radiusX)
        {
            return;
        }
        this.radiusX = value;
        this.RaiseChanged();
    }

    public override ElementKind GetElementKind()
    {
        return ElementKind.Rectangle;
    }

    protected override void OnLoaded()
    {
        this.path.Reset();
        float horizontalRadius;
        // The horizontal radius prefers radiusY and falls back to radiusX, and the vertical radius
        // does the reverse, so one set radius rounds both directions and neither set gives 0.
        horizontalRadius = this.radiusY.IsSet ? this.radiusY.Points : (this.radiusX.IsSet ? this.radiusX.Points : 0f);
        float cornerWidth;
        // Radii are clamped to half the side; e.g. width 100, height 40 and both radii 30 give
        // cornerWidth 30 and cornerHeight 20.
        cornerWidth = System.Math.Min(horizontalRadius, this.width.Points / 2f);
        float verticalRadius;
        verticalRadius = this.radiusX.IsSet ? this.radiusX.Points : (this.radiusY.IsSet ? this.radiusY.Points : 0f);
        float cornerHeight;
        cornerHeight = System.Math.Min(verticalRadius, this.height.Points / 2f);
        float halfWidth;
        halfWidth = this.width.Points / 2f;
        float halfHeight;
        halfHeight = this.height.Points / 2f;
        // If either clamped radius is not positive, the corners are square and a plain rectangle
        // is added instead.
        if (cornerWidth > 1e-18 && cornerHeight > 1e-18)
        {
            // Corners go clockwise from the top-left, each arc sweeping 90 degrees starting at
            // 180, 270, 0 and 90 in turn, with a straight edge between arcs.
            this.path.AddArc((float)this.x, (float)this.y, 2f * cornerWidth, 2f * cornerHeight, 180f, 90f);
            // A straight edge is added only when the corners do not meet; in the 100 by 40 example
            // the side edges are skipped because cornerHeight equals half the height.
            if (cornerWidth < halfWidth)
            {
                this.path.AddLine((float)this.x + cornerWidth, (float)this.y, (float)this.x + (float)this.width - cornerWidth, (float)this.y);
            }
            this.path.AddArc((float)this.x + (float)this.width - 2f * cornerWidth, (float)this.y, 2f * cornerWidth, 2f * cornerHeight, 270f, 90f);
            if (cornerHeight < halfHeight)
            {
                this.path.AddLine((float)this.x + (float)this.width, (float)this.y + cornerHeight, (float)this.x + (float)this.width, (float)this.y + (float)this.height - cornerHeight);
            }
            this.path.AddArc((float)this.x + (float)this.width - 2f * cornerWidth, (float)this.y + (float)this.height - 2f * cornerHeight, 2f * cornerWidth, 2f * cornerHeight, 0f, 90f);
            if (cornerWidth < halfWidth)
            {
                this.path.AddLine((float)this.x + (float)this.width - cornerWidth, (float)this.y + (float)this.height, (float)this.x + cornerWidth, (float)this.y + (float)this.height);
            }
            this.path.AddArc((float)this.x, (float)this.y + (float)this.height - 2f * cornerHeight, 2f * cornerWidth, 2f * cornerHeight, 90f, 90f);
            if (cornerHeight < halfHeight)
            {
                this.path.AddLine((float)this.x, (float)this.y + (float)this.height - cornerHeight, (float)this.x, (float)this.y + cornerHeight);
            }
        }
        else
        {
            this.path.AddRectangle(new System.Drawing.RectangleF((float)this.x, (float)this.y, (float)this.width, (float)this.height));
        }
    }

    protected override void ReadChildren(System.Xml.XmlNode node)
    {
        // Each attribute is looked up by name, and the collection indexer hands ReadAttribute null
        // when it is absent.
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993276)]);
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993268)]);
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993228)]);
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993224)]);
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508995057)]);
        this.ReadAttribute(node.Attributes[StringTable.ResolveString(-1508995018)]);
        base.ReadChildren(node);
    }

    protected override void SetCodedValue(int id, string value)
    {
        // Each known id parses into its own field; text that fails to parse sets the field to 0
        // rather than keeping the old value, and other ids go to the base.
        switch (id)
        {
        case 72:
            if (!Parsers.TryParsePaint(value, ref this.x))
            {
                this.x = (LengthValue)0f;
            }
            break;
        case 73:
            if (!Parsers.TryParsePaint(value, ref this.y))
            {
                this.y = (LengthValue)0f;
            }
            break;
        case 43:
            if (!Parsers.TryParsePaint(value, ref this.width))
            {
                this.width = (LengthValue)0f;
            }
            break;
        case 44:
            if (!Parsers.TryParsePaint(value, ref this.height))
            {
                this.height = (LengthValue)0f;
            }
            break;
        case 75:
            if (!Parsers.TryParsePaint(value, ref this.radiusY))
            {
                this.radiusY = (LengthValue)0f;
            }
            break;
        case 76:
            if (!Parsers.TryParsePaint(value, ref this.radiusX))
            {
                this.radiusX = (LengthValue)0f;
            }
            break;
        default:
            base.SetCodedValue(id, value);
            break;
        }
    }
}
