using Syteren.HtmlCaptureNet;
using System.Drawing;

/// <summary>
///     Ellipse element rendered to a bitmap.
/// </summary>
internal sealed class EllipseHandle : CaptureComponent {

    private Bitmap bitmap;

    private LengthValue2 centerX;

    private LengthValue2 centerY;

    private LengthValue2 radiusX;

    private LengthValue2 radiusY;

    /// <summary>
    ///     Type of element.
    /// </summary>
    public override ShapeKind2 GetKind() {
        return ShapeKind2.Ellipse;
    }

    /// <summary>
    ///     Cached bitmap.
    /// </summary>
    public Bitmap GetBitmap() {
        return bitmap;
    }

    /// <summary>
    ///     X coordinate of the centre.
    /// </summary>
    public LengthValue2 GetCenter3() {
        return centerX;
    }

    /// <summary>
    ///     Set the X coordinate of the centre.
    /// </summary>
    public void SetCenter(LengthValue2 value) {
        // Values are compared as floats, so an assignment that converts to the same length raises
        // no change notification.
        if ((float)value == (float)this.centerX) {
        } else {
            this.centerX = value;
            OnValueChanged();
        }
    }

    /// <summary>
    ///     Y coordinate of the centre.
    /// </summary>
    public LengthValue2 GetAnchor() {
        return centerY;
    }

    /// <summary>
    ///     Set the Y coordinate of the centre.
    /// </summary>
    public void SetAnchor(LengthValue2 value) {
        if ((float)value == (float)this.centerY) {
        } else {
            this.centerY = value;
            OnValueChanged();
        }
    }

    /// <summary>
    ///     Horizontal radius.
    /// </summary>
    public LengthValue2 GetRadiusX() {
        return radiusX;
    }

    /// <summary>
    ///     Set the horizontal radius.
    /// </summary>
    public void SetRadiusX(LengthValue2 value) {
        if ((float)value == (float)this.radiusX) {
        } else {
            this.radiusX = value;
            OnValueChanged();
        }
    }

    /// <summary>
    ///     Vertical radius.
    /// </summary>
    public LengthValue2 GetRadiusY() {
        return radiusY;
    }

    /// <summary>
    ///     Set the vertical radius.
    /// </summary>
    public void SetRadiusY(LengthValue2 value) {
        if ((float)value == (float)this.radiusY) {
        } else {
            this.radiusY = value;
            OnValueChanged();
        }
    }

    /// <summary>
    ///     Make the path of shape.
    /// </summary>
    protected override void ResetState() {
        // The path is rebuilt from scratch, so any earlier outline is discarded before the new
        // ellipse is added.
        path.Reset();
        // AddEllipse takes a bounding box, so the centre and radii become the top-left corner and
        // full width and height; centre 50 with radius 20 gives a box from 30, 40 wide.
        path.AddEllipse(
            (float)centerX - (float)radiusX, (float)centerY - (float)radiusY, 2f * (float)radiusX, 2f * (float)radiusY);
        // The bitmap is captured after the path is rebuilt, so the cached image matches the
        // current geometry.
        bitmap = CaptureImage();
    }

    /// <summary>
    ///     Parse attributes.
    /// </summary>
    /// <param name="node">
    ///     XML node.
    /// </param>
    protected override void LoadChildNodes(System.Xml.XmlNode node) {
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993196)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508993185)]);

        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508995057)]);
        LoadAttribute(node.Attributes[StringTable.ResolveString(-1508995018)]);

        // Attributes are loaded before the inner markup and before the base class handles the
        // node.
        LoadHtml(node.InnerXml);
        base.LoadChildNodes(node);
    }

    /// <summary>
    ///     Apply property change.
    /// </summary>
    /// <param name="code">
    ///     Property identifier.
    /// </param>
    /// <param name="val">
    ///     Property value.
    /// </param>
    protected override void ApplyAttribute(int code, System.String val) {
        switch (code) {
        // A value that fails to parse resets the coordinate to zero instead of keeping the earlier
        // value.
        case 78:
            if (false == TextParsers.TryParsePenSpec(
                    val, ref centerX)) {
                centerX = new LengthValue2(false, HandleKind.None, 0f, 0f);
            }
            break;
        case 79:
            if (false == TextParsers.TryParsePenSpec(
                    val, ref centerY)) {
                centerY = new LengthValue2(false, HandleKind.None, 0f, 0f);
            }
            break;
        case 75:
            if (false == TextParsers.TryParsePenSpec(
                    val, ref radiusX)) {
                radiusX = new LengthValue2(false, HandleKind.None, 0f, 0f);
            }
            break;
        case 76:
            if (false == TextParsers.TryParsePenSpec(
                    val, ref radiusY)) {
                radiusY = new LengthValue2(false, HandleKind.None, 0f, 0f);
            }
            break;

        // Codes not handled here go to the base class.
        default:
            base.ApplyAttribute(code, val);
            break;
        }
    }
}
