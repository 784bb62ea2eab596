/*
 * A component for a closed outline built from a point list. ApplyAttribute stores the raw points
 * string. ResetState rebuilds the inherited path from that string and closes the figure before the
 * base reset runs. GetKind reports the component as Polypoints.
 */
using Syteren.HtmlCaptureNet;
using System;
using System.Xml;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

/// <summary>
/// This element defines a closed outline given by a list of points.
/// </summary>
internal sealed class PathElement4 : CaptureComponent
{
    private const int PointsAttributeId = 84;

    private string m_polygonPoints;

    public PathElement4()
        : base()
    {
    }

    protected override void ResetState()
    {
        path.Reset();

        // The parse result isn't checked, so the figure is closed whatever the parse added.
        TextParsers.TryParsePolyline(m_polygonPoints, path);
        path.CloseFigure();

        base.ResetState();
    }

    #region Attribute handling.

    protected override void LoadChildNodes(XmlNode attr)
    {
        // clip-path is loaded before the base class handles the node.
        LoadAttribute(attr.Attributes["clip-path"]);

        base.LoadChildNodes(attr);
    }
    protected override void ApplyAttribute(int id, string val)
    {
        switch (id)
        {
            case PointsAttributeId:
                m_polygonPoints = val;
                break;
            default:
                base.ApplyAttribute(id, val);
                break;
        }
    }
    #endregion

    #region Properties.

    public override ShapeKind2 GetKind()
    {
        return ShapeKind2.Polypoints;
    }
    #endregion
}
