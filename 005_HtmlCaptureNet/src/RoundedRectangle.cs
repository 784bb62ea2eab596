/*
 * A rectangle shape whose position, size and two corner radii come from XML attributes; ResetState
 * rebuilds its outline into the inherited path. LoadChildNodes loads its six attributes before the
 * base class, and ApplyAttribute routes each attribute id to a field, falling back to zero when
 * parsing fails. The outline is four quarter-ellipse corners joined by straight edges, or a plain
 * rectangle when either radius is about zero. Each setter calls OnValueChanged only when the value
 * changes.
 */
using Syteren.HtmlCaptureNet;
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Xml;

internal sealed class RoundedRectangle : CaptureComponent
{
    private LengthValue2 left;
    private LengthValue2 top;
    private LengthValue2 width;
    private LengthValue2 height;
    private LengthValue2 cornerRadiusX;
    private LengthValue2 cornerRadiusY;

    public RoundedRectangle()
    {
    }

    public LengthValue2 GetLeft()
    {
        return this.left;
    }

    public void SetLeft(LengthValue2 value)
    {
        // Values are compared through their float conversion, as in every setter here, so a value
        // converting to the stored number raises no change.
        if ((float)value != (float)this.left)
        {
            this.left = value;
            this.OnValueChanged();
        }
    }

    public LengthValue2 GetTop()
    {
        return this.top;
    }

    public void SetTop(LengthValue2 value)
    {
        if ((float)value != (float)this.top)
        {
            this.top = value;
            this.OnValueChanged();
        }
    }

    public LengthValue2 GetWidth()
    {
        return this.width;
    }

    public void SetWidth(LengthValue2 value)
    {
        if ((float)value != (float)this.width)
        {
            this.width = value;
            this.OnValueChanged();
        }
    }

    public LengthValue2 GetHeight()
    {
        return this.height;
    }

    public void SetHeight(LengthValue2 value)
    {
        if ((float)value != (float)this.height)
        {
            this.height = value;
            this.OnValueChanged();
        }
    }

    public LengthValue2 GetCornerRadiusX()
    {
        return this.cornerRadiusX;
    }

    public void SetCornerRadiusX(LengthValue2 value)
    {
        if ((float)value != (float)this.cornerRadiusX)
        {
            this.cornerRadiusX = value;
            this.OnValueChanged();
        }
    }

    public LengthValue2 GetCornerRadiusY()
    {
        return this.cornerRadiusY;
    }

    public void SetCornerRadiusY(LengthValue2 value)
    {
        if ((float)value != (float)this.cornerRadiusY)
        {
            this.cornerRadiusY = value;
            this.OnValueChanged();
        }
    }

    public override ShapeKind2 GetKind()
    {
        return ShapeKind2.Rectangle;
    }

    protected override void ResetState()
    {
        this.path.Reset();
        // A radius that is not set takes the other one's value, and each is capped at half the
        // matching side. Width 100, height 40 and only an x radius of 30 give radiusX 30 and
        // radiusY min(30, 20) = 20.
        float radiusX = 0;
        if (this.cornerRadiusX.hasValue)
        {
            radiusX = this.cornerRadiusX.pixels;
        }
        else if (this.cornerRadiusY.hasValue)
        {
            radiusX = this.cornerRadiusY.pixels;
        }

        radiusX = Math.Min(radiusX, this.width.pixels / 2);

        float radiusY = 0;
        if (this.cornerRadiusY.hasValue)
        {
            radiusY = this.cornerRadiusY.pixels;
        }
        else if (this.cornerRadiusX.hasValue)
        {
            radiusY = this.cornerRadiusX.pixels;
        }

        radiusY = Math.Min(radiusY, this.height.pixels / 2);
        float halfWidth = this.width.pixels / 2;
        float halfHeight = this.height.pixels / 2;

        // With either radius at about zero the corners are square, and a plain rectangle is added
        // instead.
        if (radiusX > 1e-18 && radiusY > 1e-18)
        {
            // Corners go clockwise from top-left: the arcs start at 180, 270, 0 and 90 degrees and
            // each sweeps 90, with y pointing down.
            this.path.AddArc(this.left, this.top, 2 * radiusX, 2 * radiusY, 180, 90);
            // A straight edge is added only when the radius is below half the side; at exactly
            // half, the two corner arcs meet.
            if (radiusX < halfWidth)
            {
                this.path.AddLine(this.left + radiusX, this.top,
                    this.left + this.width - radiusX, this.top);
            }
            this.path.AddArc(this.left + this.width - 2 * radiusX, this.top, 2 * radiusX, 2 * radiusY, 270, 90);
            if (radiusY < halfHeight)
            {
                this.path.AddLine(this.left + this.width, this.top + radiusY,
                    this.left + this.width, this.top + this.height - radiusY);
            }
            this.path.AddArc(this.left + this.width - 2 * radiusX, this.top + this.height - 2 * radiusY, 2 * radiusX, 2 * radiusY, 0, 90);
            if (radiusX < halfWidth)
            {
                this.path.AddLine(this.left + this.width - radiusX, this.top + this.height,
                    this.left + radiusX, this.top + this.height);
            }
            this.path.AddArc(this.left, this.top + this.height - 2 * radiusY, 2 * radiusX, 2 * radiusY, 90, 90);
            if (radiusY < halfHeight)
            {
                this.path.AddLine(this.left, this.top + this.height - radiusY, this.left, this.top + radiusY);
            }
        }
        else
        {
            this.path.AddRectangle(new RectangleF(this.left, this.top, this.width, this.height));
        }
    }

    protected override void LoadChildNodes(XmlNode node)
    {
        // These six attributes are loaded before the base class loads its own.
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993276)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993268)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993228)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993224)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508995057)]);
        this.LoadAttribute(node.Attributes[StringTable.ResolveString(-1508995018)]);
        base.LoadChildNodes(node);
    }

    protected override void ApplyAttribute(int attribute, string value)
    {
        switch (attribute)
        {
            // Each id sets one field directly, so OnValueChanged is not raised as it is by the
            // setters; a failed TryParsePenSpec sets the field to zero.
            case 43:
                if (!TextParsers.TryParsePenSpec(value, ref this.width))
                {
                    this.width = 0;
                }
                break;
            case 44:
                if (!TextParsers.TryParsePenSpec(value, ref this.height))
                {
                    this.height = 0;
                }
                break;
            case 72:
                if (!TextParsers.TryParsePenSpec(value, ref this.left))
                {
                    this.left = 0;
                }
                break;
            case 73:
                if (!TextParsers.TryParsePenSpec(value, ref this.top))
                {
                    this.top = 0;
                }
                break;
            case 75:
                if (!TextParsers.TryParsePenSpec(value, ref this.cornerRadiusX))
                {
                    this.cornerRadiusX = 0;
                }
                break;
            case 76:
                if (!TextParsers.TryParsePenSpec(value, ref this.cornerRadiusY))
                {
                    this.cornerRadiusY = 0;
                }
                break;
            // Ids not handled here go to the base component.
            default:
                base.ApplyAttribute(attribute, value);
                break;
        }
    }
}
