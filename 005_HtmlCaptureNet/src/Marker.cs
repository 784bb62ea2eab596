using System;
using System.Xml;
using System.Drawing;
using System.Drawing.Drawing2D;

/// <summary>
/// Represents an ellipse element which renders as an elliptical shape on the canvas.
/// </summary>
internal sealed class Marker : HtmlCaptureBrowser2
{
    /// <summary>
    /// Buffer bitmap which is redrawn each time the shape is captured.
    /// </summary>
    private Bitmap buffered;

    private UnitValue centerX;

    private UnitValue centerY;

    private UnitValue radiusX;

    private UnitValue radiusY;


    /// <summary>
    /// Initializes the new instance of the Marker class.
    /// </summary>
    public Marker()
    {
    }


    /// <summary>
    /// Gets the element kind of the ellipse.
    /// </summary>
    public override ElementKind3 GetKind()
    {
        return ElementKind3.Ellipse;
    }


    /// <summary>
    /// Gets the bitmap buffer which contains the fully scaled vectors of element.
    /// </summary>
    /// <returns>bitmap containing vectors of the ellipse</returns>
    public Bitmap GetMarkerImage()
    {
        return this.buffered;
    }


    public UnitValue GetCenterX()
    {
        return this.centerX;
    }


    public void SetCenterX(UnitValue value)
    {
        // Values are compared after conversion to float, so a new value with the same numeric
        // result does not replace the stored one or raise OnChanged.
        if ((float)value != (float)this.centerX)
        {
            this.centerX = value;
            this.OnChanged();
        }
    }


    public UnitValue GetCenterY()
    {
        return this.centerY;
    }


    public void SetCenterY(UnitValue value)
    {
        if ((float)value != (float)this.centerY)
        {
            this.centerY = value;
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


    /// <summary>
    /// Rebuilds the ellipse path and captures it into the buffer bitmap.
    /// </summary>
    protected override void OnBeforeCapture()
    {
        // The path is cleared first so that repeated captures do not pile up outlines from earlier
        // sizes.
        this.pagePath.Reset();
        // The bounding box's corner is the centre minus the radii, and its size is twice each
        // radius. For example, cx=50 and rx=20 give x=30 and width=40.
        this.pagePath.AddEllipse((float)this.centerX - (float)this.radiusX, (float)this.centerY - (float)this.radiusY, 2.0f * (float)this.radiusX, 2.0f * (float)this.radiusY);
        // The capture runs after the path is rebuilt, so the buffer always reflects the current
        // centre and radii.
        this.buffered = this.CaptureImage();
    }


    /// <summary>
    /// Parses the the given Xml node into the attributes of the ellipse.
    /// </summary>
    /// <param name="xmlDocumentNode">xml document node containing attributes of the ellipse</param>
    protected override void LoadChildren(XmlNode xmlDocumentNode)
    {
        // The geometry attributes are applied before the inner markup and the base loader run.
        this.LoadAttribute(xmlDocumentNode.Attributes["cx"]);
        this.LoadAttribute(xmlDocumentNode.Attributes["cy"]);
        this.LoadAttribute(xmlDocumentNode.Attributes["rx"]);
        this.LoadAttribute(xmlDocumentNode.Attributes["ry"]);

        this.LoadHtml(xmlDocumentNode.InnerXml);

        base.LoadChildren(xmlDocumentNode);
    }


    /// <summary>
    /// Sets the specified drawing attribute for the ellipse.
    /// </summary>
    /// <param name="type">drawing attribute specifier</param>
    /// <param name="attribString">string representing attribute value</param>
    protected override void ApplyValue(int type, string attribString)
    {
        switch (type)
        {
            case 78:

                if (!AttributeParser2.TryParseUValue(attribString, ref this.centerX))
                {
                    // An unparsable value resets the field to a zero UnitValue rather than keeping
                    // the previous value, so the ellipse collapses instead of showing stale
                    // geometry.
                    this.centerX = new UnitValue(false, UnitKind.None, 0.0f, 0.0f);
                }

                break;

            case 79:

                if (!AttributeParser2.TryParseUValue(attribString, ref this.centerY))
                {
                    this.centerY = new UnitValue(false, UnitKind.None, 0.0f, 0.0f);
                }

                break;

            case 75:

                if (!AttributeParser2.TryParseUValue(attribString, ref this.radiusX))
                {
                    this.radiusX = new UnitValue(false, UnitKind.None, 0.0f, 0.0f);
                }

                break;

            case 76:

                if (!AttributeParser2.TryParseUValue(attribString, ref this.radiusY))
                {
                    this.radiusY = new UnitValue(false, UnitKind.None, 0.0f, 0.0f);
                }

                break;

            default:
                // Codes not handled here fall through to the base class for common attributes.
                base.ApplyValue(type, attribString);
                break;
        }
    }
}
