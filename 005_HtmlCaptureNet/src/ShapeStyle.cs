/*
 * Elliptical element, described by a center (cx, cy) and radii (rx, ry) that are read from XML
 * attributes. Each of the four setters stores a new value and raises a change only when its float
 * value differs from the current one. After loading, OnLoaded rebuilds the inherited path as the
 * ellipse. It also captures an image, which GetThumbnail then returns.
 */
using System.Drawing;
using System.Xml;

internal sealed class ShapeStyle : ElementBase
{
    // Fields
    private Bitmap backfaceImage;
    private LengthValue cx;
    private LengthValue cy;
    private LengthValue rx;
    private LengthValue ry;

    // Methods
    public ShapeStyle()
    {
    }

    public override ElementKind GetElementKind()
    {
        return ElementKind.Ellipse;
    }

    public Bitmap GetThumbnail()
    {
        return this.backfaceImage;
    }

    public LengthValue GetFillMarker()
    {
        return this.cx;
    }

    public void SetFillMarker(LengthValue value)
    {
        // Comparing the float values means that assigning an equal length raises no change
        // notification.
        if ((float)value != (float)this.cx)
        {
            this.cx = value;
            RaiseChanged();
        }
    }

    public LengthValue GetStrokeMarker()
    {
        return this.cy;
    }

    public void SetStrokeMarker(LengthValue value)
    {
        if ((float)value != (float)this.cy)
        {
            this.cy = value;
            RaiseChanged();
        }
    }

    public LengthValue GetStartMarker()
    {
        return this.rx;
    }

    public void SetStartMarker(LengthValue value)
    {
        if ((float)value != (float)this.rx)
        {
            this.rx = value;
            RaiseChanged();
        }
    }

    public LengthValue GetEndMarker()
    {
        return this.ry;
    }

    public void SetEndMarker(LengthValue value)
    {
        if ((float)value != (float)this.ry)
        {
            this.ry = value;
            RaiseChanged();
        }
    }

    protected override void OnLoaded()
    {
        this.path.Reset();
        // The bounding box of the ellipse spans from center minus radius, with a size of twice
        // each radius. Example: cx=50, rx=20 gives left 30 and width 40.
        this.path.AddEllipse((float)this.cx - (float)this.rx, (float)this.cy - (float)this.ry, 2f * (float)this.rx, 2f * (float)this.ry);
        this.backfaceImage = CaptureImage();
    }

    protected override void ReadChildren(XmlNode node)
    {
        // The four coordinate attributes are read before the inner XML and the base children, so
        // their values are in place before later steps run.
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993196)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993185)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508995057)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508995018)]);
        LoadHtml(node.InnerXml);
        base.ReadChildren(node);
    }

    protected override void SetCodedValue(int attrNameId, string value)
    {
        switch (attrNameId)
        {
            // If an attribute value fails to parse, the field is reset to a zero LengthValue
            // instead of keeping a partial result. Any ID not handled here goes to the base class.
            case 0x4e:
                if (!Parsers.TryParsePaint(value, ref cx))
                {
                    cx = new LengthValue(false, default(LengthUnit), 0f, 0f);
                }
                break;

            case 0x4f:
                if (!Parsers.TryParsePaint(value, ref cy))
                {
                    cy = new LengthValue(false, default(LengthUnit), 0f, 0f);
                }
                break;

            case 0x4b:
                if (!Parsers.TryParsePaint(value, ref rx))
                {
                    rx = new LengthValue(false, default(LengthUnit), 0f, 0f);
                }
                break;

            case 0x4c:
                if (!Parsers.TryParsePaint(value, ref ry))
                {
                    ry = new LengthValue(false, default(LengthUnit), 0f, 0f);
                }
                break;

            default:
                base.SetCodedValue(attrNameId, value);
                break;
        }
    }
}
