/*
 * Holds an ellipse's centre and radii as Measure values and rebuilds its GDI+ path from them.
 * LoadChildren loads four attributes through LoadAttribute before the base loader runs.
 * OnAttributeSet parses the codes that belong to the four fields and hands every other code to the
 * base class. The setters raise a change notification, and UpdatePath turns the current values
 * into an ellipse inside its bounding box.
 */
using System.Xml;

internal sealed class EllipseElement : PathShape2
{
    private Measure iCx;
    private Measure iCy;
    private Measure iRx;
    private Measure iRy;

    public EllipseElement()
    {
    }

    public override ShapeKind GetKind()
    {
        return ShapeKind.Ellipse;
    }

    public Measure GetCenterX()
    {
        return this.iCx;
    }

    public void SetCenterX(Measure value)
    {
        // Values are compared by their float conversion. A new Measure with the same number is not
        // stored and raises no change.
        if ((float)value != (float)this.iCx)
        {
            this.iCx = value;
            this.RaiseChanged();
        }
    }

    public Measure GetCenterY()
    {
        return this.iCy;
    }

    public void SetCenterY(Measure value)
    {
        if ((float)value != (float)this.iCy)
        {
            this.iCy = value;
            this.RaiseChanged();
        }
    }

    public Measure GetRadiusX()
    {
        return this.iRx;
    }

    public void SetRadiusX(Measure value)
    {
        if ((float)value != (float)this.iRx)
        {
            this.iRx = value;
            this.RaiseChanged();
        }
    }

    public Measure GetRadiusY()
    {
        return this.iRy;
    }

    public void SetRadiusY(Measure value)
    {
        if ((float)value != (float)this.iRy)
        {
            this.iRy = value;
            this.RaiseChanged();
        }
    }

    protected override void UpdatePath()
    {
        base.Path.Reset();
        // AddEllipse takes the bounding rectangle. Centre 50,40 with radii 20,10 gives left 30,
        // top 30, width 40 and height 20.
        base.Path.AddEllipse((float)this.iCx - (float)this.iRx, (float)this.iCy - (float)this.iRy, 2f * (float)this.iRx, 2f * (float)this.iRy);
    }

    protected override void LoadChildren(XmlNode elem)
    {
        this.LoadAttribute(elem.Attributes[StringTable.ResolveString(-1508993196)]);
        this.LoadAttribute(elem.Attributes[StringTable.ResolveString(-1508993185)]);
        this.LoadAttribute(elem.Attributes[StringTable.ResolveString(-1508995057)]);
        this.LoadAttribute(elem.Attributes[StringTable.ResolveString(-1508995018)]);
        base.LoadChildren(elem);
    }

    protected override void OnAttributeSet(int at, string s)
    {
        switch (at)
        {
            case 0x4e:
                // A failed parse replaces the field with a new zero Measure instead of keeping the
                // old value. The other three cases follow the same rule.
                if (InputParser.TryParsePaintValue(s, ref this.iCx))
                {
                    break;
                }
                this.iCx = new Measure(false, Alignment2.None, 0f, 0f);
                break;

            case 0x4f:
                if (!InputParser.TryParsePaintValue(s, ref this.iCy))
                {
                    this.iCy = new Measure(false, Alignment2.None, 0f, 0f);
                }
                break;

            case 0x4b:
                if (!InputParser.TryParsePaintValue(s, ref this.iRx))
                {
                    this.iRx = new Measure(false, Alignment2.None, 0f, 0f);
                }
                break;

            case 0x4c:
                if (InputParser.TryParsePaintValue(s, ref this.iRy))
                {
                    break;
                }
                this.iRy = new Measure(false, Alignment2.None, 0f, 0f);
                break;

            // Codes other than the four handled here go to the base shape.
            default:
                base.OnAttributeSet(at, s);
                break;
        }
    }
}
