/// <summary>
/// A rounded-rectangle element holding its position, size and corner radii as UnitValues; each
/// setter calls OnChanged only when the float value differs. Loading reads six attributes, and
/// ApplyValue parses them by key, falling back to zero when parsing fails. OnBeforeCapture rebuilds
/// pagePath from these values. A missing radius borrows the other one, and each radius is capped at
/// half the matching side. With both radii positive it traces four quarter arcs joined by straight
/// sides; otherwise it adds a plain rectangle.
/// </summary>
internal sealed class RoundedRectangleShape2 : HtmlCaptureBrowser2
{
    private UnitValue x;

    private UnitValue y;

    private UnitValue width;

    private UnitValue height;

    private UnitValue radiusX;

    private UnitValue radiusY;

    public RoundedRectangleShape2()
    {
    }

    public UnitValue GetX()
    {
        return this.x;
    }

    public void SetX(UnitValue value)
    {
        // Values that convert to the same float count as equal, so such an assignment neither
        // stores the new value nor raises OnChanged.
        if ((float)value != (float)this.x)
        {
            this.x = value;
            this.OnChanged();
        }
    }

    public UnitValue GetY()
    {
        return this.y;
    }

    public void SetY(UnitValue value)
    {
        if ((float)value != (float)this.y)
        {
            this.y = value;
            this.OnChanged();
        }
    }

    public UnitValue GetWidth()
    {
        return this.width;
    }

    public void SetWidth(UnitValue value)
    {
        if ((float)value != (float)this.width)
        {
            this.width = value;
            this.OnChanged();
        }
    }

    public UnitValue GetHeight()
    {
        return this.height;
    }

    public void SetHeight(UnitValue value)
    {
        if ((float)value != (float)this.height)
        {
            this.height = value;
            this.OnChanged();
        }
    }

    public UnitValue GetRadiusX()
    {
        return this.radiusX;
    }

    public void SetRadiusX(UnitValue value)
    {
        if ((float)value != (float)this.radiusX)
        {
            this.radiusX = value;
            this.OnChanged();
        }
    }

    public UnitValue GetRadiusY()
    {
        return this.radiusY;
    }

    public void SetRadiusY(UnitValue value)
    {
        if ((float)value != (float)this.radiusY)
        {
            this.radiusY = value;
            this.OnChanged();
        }
    }

    public override ElementKind3 GetKind()
    {
        return ElementKind3.RoundedRectangle;
    }

    protected override void OnBeforeCapture()
    {
        // Reset comes first so repeated captures don't pile figures onto the same path.
        pagePath.Reset();
        float requestedX;
        // The horizontal radius uses radiusX, then radiusY if radiusX has no value, then 0; the
        // vertical radius mirrors this below.
        if (radiusX.hasValue)
        {
            requestedX = radiusX.pixels;
        }
        else if (radiusY.hasValue)
        {
            requestedX = radiusY.pixels;
        }
        else
        {
            requestedX = 0f;
        }

        // Capping at half the side keeps opposite arcs from overlapping. Example: width 40 pixels
        // with radiusX 30 gives rx 20.
        float rx = System.Math.Min(requestedX, width.pixels / 2f);
        float requestedY;
        if (radiusY.hasValue)
        {
            requestedY = radiusY.pixels;
        }
        else if (radiusX.hasValue)
        {
            requestedY = radiusX.pixels;
        }
        else
        {
            requestedY = 0f;
        }

        float ry = System.Math.Min(requestedY, this.height.pixels / 2f);
        float halfWidth = this.width.pixels / 2f;
        float halfHeight = this.height.pixels / 2f;
        // Both radii must be positive for rounded corners; a zero on either axis gives a plain
        // rectangle. The arcs go top-left (180°), top-right (270°), bottom-right (0°) and
        // bottom-left (90°). A straight side is skipped when its radius equals half that side,
        // because the two arcs already meet there.
        if (rx > 1e-18 && ry > 1e-18)
        {
            pagePath.AddArc((float)x, (float)y, 2f * rx, 2f * ry, 180f, 90f);
            if (rx < halfWidth)
            {
                pagePath.AddLine((float)x + rx, (float)y, (float)x + (float)width - rx, (float)y);
            }

            pagePath.AddArc((float)x + (float)width - 2f * rx, (float)y, 2f * rx, 2f * ry, 270f, 90f);
            if (ry < halfHeight)
            {
                pagePath.AddLine((float)x + (float)width, (float)y + ry, (float)x + (float)width, (float)y + (float)height - ry);
            }

            pagePath.AddArc((float)x + (float)width - 2f * rx, (float)y + (float)height - 2f * ry, 2f * rx, 2f * ry, 0f, 90f);
            if (rx < halfWidth)
            {
                pagePath.AddLine((float)x + (float)width - rx, (float)y + (float)height, (float)x + rx, (float)y + (float)height);
            }

            pagePath.AddArc((float)x, (float)y + (float)height - 2f * ry, 2f * rx, 2f * ry, 90f, 90f);
            if (ry < halfHeight)
            {
                pagePath.AddLine((float)x, (float)y + (float)height - ry, (float)x, (float)y + ry);
            }
        }
        else
        {
            pagePath.AddRectangle(new System.Drawing.RectangleF((float)x, (float)y, (float)width, (float)height));
        }
    }

    /// <summary>
    /// All six geometry attributes are loaded before the base reads its own.
    /// </summary>
    protected override void LoadChildren(System.Xml.XmlNode node)
    {
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993276)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993268)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993228)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993224)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508995057)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508995018)]);
        base.LoadChildren(node);
    }

    protected override void ApplyValue(int key, string value)
    {
        // Width (43) and height (44) return from the first switch, so they never reach the base.
        // Keys 72, 73, 75 and 76 set x, y, radiusX and radiusY. Any key that fails to parse sets
        // its field to zero, and unknown keys go to base.ApplyValue.
        switch (key)
        {

            case 43:
                {
                    if (!AttributeParser2.TryParseUValue(value, ref width))
                    {
                        width = (UnitValue)0f;
                    }

                    return;
                }


            case 44:
                {
                    if (!AttributeParser2.TryParseUValue(value, ref height))
                    {
                        height = (UnitValue)0f;
                    }

                    return;
                }

        }

        switch (key)
        {

            case 72:
                {
                    if (!AttributeParser2.TryParseUValue(value, ref x))
                    {
                        x = (UnitValue)0f;
                    }

                    break;
                }


            case 73:
                {
                    if (!AttributeParser2.TryParseUValue(value, ref y))
                    {
                        y = (UnitValue)0f;
                    }

                    break;
                }


            case 75:
                {
                    if (!AttributeParser2.TryParseUValue(value, ref radiusX))
                    {
                        radiusX = (UnitValue)0f;
                    }

                    break;
                }


            case 76:
                {
                    if (!AttributeParser2.TryParseUValue(value, ref radiusY))
                    {
                        radiusY = (UnitValue)0f;
                    }

                    break;
                }


            default:
                {
                    base.ApplyValue(key, value);
                    break;
                }

        }
    }
}
