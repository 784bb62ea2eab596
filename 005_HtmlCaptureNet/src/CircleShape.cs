/*
 * Represents an ellipse node whose center and radii come from four attributes. LoadChildren feeds
 * each attribute through ApplyAttributeId, which parses it into a Measurement or falls back to
 * zero pixels, and then hands the inner markup and the node to the base loader. OnLoaded then
 * rebuilds outlinePath from the parsed values and captures the preview bitmap.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Xml;

internal sealed class CircleShape : HtmlCaptureBrowser
{
    private Bitmap preview;
    private Measurement centerX;
    private Measurement centerY;
    private Measurement radiusX;
    private Measurement radiusY;

    public override NodeKind GetKind()
    {
        return NodeKind.Circle;
    }

    /// <summary>
    /// Returns null until OnLoaded has run, because that is the only place the field is assigned.
    /// </summary>
    public Bitmap Preview
    {
        get
        {
            return preview;
        }
    }

    public Measurement CenterX
    {
        get
        {
            return centerX;
        }
        set
        {
            // The comparison uses the float conversion, so a value numerically equal to the
            // current one is neither stored nor reported as a change.
            if ((float)value != (float)centerX)
            {
                centerX = value;
                RaiseChanged();
            }
        }
    }

    public Measurement CenterY
    {
        get
        {
            return centerY;
        }
        set
        {
            if ((float)value != (float)centerY)
            {
                centerY = value;
                RaiseChanged();
            }
        }
    }

    public Measurement RadiusX
    {
        get
        {
            return radiusX;
        }
        set
        {
            if ((float)value != (float)radiusX)
            {
                radiusX = value;
                RaiseChanged();
            }
        }
    }

    public Measurement RadiusY
    {
        get
        {
            return radiusY;
        }
        set
        {
            if ((float)value != (float)radiusY)
            {
                radiusY = value;
                RaiseChanged();
            }
        }
    }

    protected override void OnLoaded()
    {
        outlinePath.Reset();
        // The bounding box is the center minus the radii, with the doubled radii as its size. For
        // example, center (50,40) with radii (20,10) gives x 30, y 30, width 40 and height 20.
        outlinePath.AddEllipse((float)centerX - (float)radiusX, (float)centerY - (float)radiusY, 2f * (float)radiusX, 2f * (float)radiusY);
        preview = CaptureImage();
    }

    protected override void LoadChildren(XmlNode node)
    {
        LoadAttribute(node.Attributes["x"]);
        LoadAttribute(node.Attributes["y"]);
        LoadAttribute(node.Attributes["rx"]);
        LoadAttribute(node.Attributes["ry"]);
        LoadHtml(node.InnerXml);
        base.LoadChildren(node);
    }

    protected override void ApplyAttributeId(int id, string value)
    {
        switch (id)
        {
            case 78:
                // Unparseable text resets the field to a zero pixel measurement instead of keeping
                // the earlier value, and any id not matched here goes to the base class.
                if (!AttributeParser.TryParseStroke(value, ref centerX))
                {
                    centerX = new Measurement(false, LengthUnit2.Pixel, 0f, 0f);
                }
                break;
            case 79:
                if (!AttributeParser.TryParseStroke(value, ref centerY))
                {
                    centerY = new Measurement(false, LengthUnit2.Pixel, 0f, 0f);
                }
                break;
            case 75:
                if (!AttributeParser.TryParseStroke(value, ref radiusX))
                {
                    radiusX = new Measurement(false, LengthUnit2.Pixel, 0f, 0f);
                }
                break;
            case 76:
                if (!AttributeParser.TryParseStroke(value, ref radiusY))
                {
                    radiusY = new Measurement(false, LengthUnit2.Pixel, 0f, 0f);
                }
                break;
            default:
                base.ApplyAttributeId(id, value);
                break;
        }
    }
}
