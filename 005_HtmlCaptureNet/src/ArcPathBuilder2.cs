/*
 * Turns an elliptical arc, given by its end points, radii, rotation and the large-arc and sweep
 * flags, into cubic Bezier curves on a GraphicsPath. It also turns a quadratic curve into a single
 * cubic. AddEllipticalArc maps the end points into a space where the ellipse is a unit circle,
 * finds the center and angles there, and splits the sweep into pieces of at most about a quarter
 * turn. AddArcSegment builds each piece on the unit circle and maps it back with the inverse
 * matrix.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

internal sealed class ArcPathBuilder2
{
    public ArcPathBuilder2()
    {
    }

    public static void AddArcSegment(GraphicsPath path, float startX, float startY, float centerX, float centerY, float startAngle, float endAngle, float radiusX, float radiusY, float rotation)
    {
        // The rotation arrives in degrees and is turned into radians here; startAngle and endAngle
        // are already radians in unit-circle space.
        float sinRotation = (float)Math.Sin(rotation * 0.017453292519943295);
        float cosRotation = (float)Math.Cos(rotation * 0.017453292519943295);
        // These four terms scale by the radii and rotate, undoing the mapping AddEllipticalArc
        // applies.
        float m11 = cosRotation * radiusX;
        float m12 = sinRotation * radiusX;
        float m21 = -sinRotation * radiusY;
        float m22 = cosRotation * radiusY;

        float halfSweep = 0.5f * (endAngle - startAngle);
        // This is the handle length for a unit-circle arc, equal to 4/3 · tan(sweep/4); a quarter
        // turn gives halfSweep π/4 and control about 0.552.
        float control = (float)(8.0 / 3.0 * Math.Sin(halfSweep * 0.5) * Math.Sin(halfSweep * 0.5) / Math.Sin(halfSweep));
        float x1 = centerX + (float)Math.Cos(startAngle) - control * (float)Math.Sin(startAngle);
        float y1 = centerY + (float)Math.Sin(startAngle) + control * (float)Math.Cos(startAngle);
        float x3 = centerX + (float)Math.Cos(endAngle);
        float y3 = centerY + (float)Math.Sin(endAngle);
        float x2 = x3 + control * (float)Math.Sin(endAngle);
        float y2 = y3 - control * (float)Math.Cos(endAngle);

        // The start point is used as given, not mapped, so it coincides with where the path
        // already ends.
        path.AddBezier(startX, startY, m11 * x1 + m21 * y1, m12 * x1 + m22 * y1, m11 * x2 + m21 * y2, m12 * x2 + m22 * y2, m11 * x3 + m21 * y3, m12 * x3 + m22 * y3);
    }

    public static void AddEllipticalArc(GraphicsPath path, float startX, float startY, float radiusX, float radiusY, float rotation, int largeArc, int sweep, float endX, float endY)
    {
        float sinRotation = (float)Math.Sin(rotation * 0.017453292519943295);
        float cosRotation = (float)Math.Cos(rotation * 0.017453292519943295);

        if (radiusX < 0)
        {
            radiusX = -radiusX;
        }

        if (radiusY < 0)
        {
            radiusY = -radiusY;
        }

        // Half the start-to-end difference, rotated into the ellipse's own axes.
        float dx = cosRotation * (startX - endX) * 0.5f + sinRotation * (startY - endY) * 0.5f;
        float dy = cosRotation * (startY - endY) * 0.5f - sinRotation * (startX - endX) * 0.5f;
        // A value above 1 means the radii cannot reach both points, so both grow by its square
        // root; rx = ry = 1 with dx = 2, dy = 0 gives 4, and the radii become 2.
        float scale = dx * dx / (radiusX * radiusX) + dy * dy / (radiusY * radiusY);
        if (scale > 1)
        {
            scale = (float)Math.Sqrt(scale);
            radiusX = radiusX * scale;
            radiusY = radiusY * scale;
        }

        // Rotates by the negative rotation and divides by the radii, so the ellipse becomes a unit
        // circle.
        float a00 = cosRotation / radiusX;
        float a01 = sinRotation / radiusX;
        float a10 = -sinRotation / radiusY;
        float a11 = cosRotation / radiusY;

        float x0 = a00 * startX + a01 * startY;
        float y0 = a10 * startX + a11 * startY;
        float x1 = a00 * endX + a01 * endY;
        float y1 = a10 * endX + a11 * endY;

        float dis = (x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0);
        // sqrt(1/dis − 1/4) times the chord length is the distance from the chord midpoint to the
        // center; a negative value from rounding on a diameter is clamped to zero.
        float div = 1 / dis - 0.25f;

        if (div < 0)
        {
            div = 0;
        }

        float dir = (float)Math.Sqrt(div);
        if (sweep == largeArc)
        {
            dir = -dir;
        }

        float centerX = 0.5f * (x0 + x1) - dir * (y1 - y0);
        float centerY = 0.5f * (y0 + y1) + dir * (x1 - x0);

        float startAngle = (float)Math.Atan2(y0 - centerY, x0 - centerX);
        float endAngle = (float)Math.Atan2(y1 - centerY, x1 - centerX);

        // A nonzero sweep flag needs a positive sweep and a zero flag a negative one; a full turn
        // is added or removed to get it.
        float sweepAngle = endAngle - startAngle;
        if (sweepAngle < 0f && sweep != 0)
        {
            sweepAngle += (float)Math.PI * 2;
        }
        else if (sweepAngle > 0 && sweep == 0)
        {
            sweepAngle -= (float)Math.PI * 2;
        }

        int segment;
        // The divisor is just above π/2, so a half turn gives 1.999 and two pieces, and a full
        // turn gives four.
        int segments = (int)Math.Ceiling(Math.Abs(sweepAngle / 1.5717964f));
        PointF last = new PointF(startX, startY);
        for (segment = 0; segment < segments; segment++)
        {
            // The first piece starts at the given start point and each later one from the path's
            // last point, so the pieces join without gaps.
            if (segment > 0) last = path.GetLastPoint();
            AddArcSegment(path, last.X, last.Y, centerX, centerY, startAngle + segment * sweepAngle / segments, startAngle + (segment + 1) * sweepAngle / segments, radiusX, radiusY, rotation);
        }
    }

    /// <summary>
    /// Adds a quadratic curve as the cubic Bezier that traces it: each cubic control point lies two
    /// thirds of the way from an end point to the quadratic control point.
    /// </summary>
    public static void AddQuadraticBezier(GraphicsPath path, float startX, float startY, float controlX, float controlY, float endX, float endY)
    {
        float c1x = startX + (2f / 3f) * (controlX - startX);
        float c1y = startY + (2f / 3f) * (controlY - startY);
        float c2x = endX + (2f / 3f) * (controlX - endX);
        float c2y = endY + (2f / 3f) * (controlY - endY);
        path.AddBezier(startX, startY, c1x, c1y, c2x, c2y, endX, endY);
    }
}
