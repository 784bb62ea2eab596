using System.Drawing;
using System.Drawing.Drawing2D;
using System;

/// <summary>
///     Elliptical arc geometry.
/// </summary>
internal sealed class ArcGeometry {
    /// <summary>
    ///     Draw an arc segment as a Bezier curve.
    /// </summary>
    /// <param name="p">
    ///     Path.
    /// </param>
    /// <param name="cx">
    ///     Start point.
    /// </param>
    /// <param name="cy">
    ///     Start point.
    /// </param>
    /// <param name="x">
    ///     Centre in unit space.
    /// </param>
    /// <param name="y">
    ///     Centre in unit space.
    /// </param>
    /// <param name="from">
    ///     Start angle.
    /// </param>
    /// <param name="to">
    ///     End angle.
    /// </param>
    /// <param name="rx">
    ///     Horizontal radius.
    /// </param>
    /// <param name="ry">
    ///     Vertical radius.
    /// </param>
    /// <param name="rotation">
    ///     Rotation in degrees.
    /// </param>
    public static void AddBezierSegment(GraphicsPath p, float cx, float cy, float x, float y, float from, float to, float rx, float ry, float rotation) {
        // The degree value is converted to radians for the rotation matrix.
        float c0 = (float)Math.Sin(rotation * (double)0.017453292519943295);
        float c1 = (float)Math.Cos(rotation * (double)0.017453292519943295);
        float c2 = c1 * rx;
        float c3 = -c0 * ry;
        float c4 = c0 * rx;
        float c5 = c1 * ry;

        // half of angle between to and from
        float angle = 0.5f * (to - from);
        // Control-point distance for a unit-circle arc; for a quarter turn it is about 0.5523. A
        // zero sweep divides zero by zero.
        float k = (float)(8.0 / 3.0 * Math.Sin(angle * 0.5f) * Math.Sin(angle * 0.5f) / Math.Sin(angle));

        // The unit-circle points lie around the centre and are then scaled by the radii and
        // rotated by the matrix above.
        float cpx1 = x + (float)Math.Cos(from) - k * (float)Math.Sin(from);
        float cpy1 = y + (float)Math.Sin(from) + k * (float)Math.Cos(from);
        float cpx4 = x + (float)Math.Cos(to);
        float cpy4 = y + (float)Math.Sin(to);
        float cpx3 = cpx4 + k * (float)Math.Sin(to);
        float cpy3 = cpy4 - k * (float)Math.Cos(to);

        // The curve starts at the given point rather than the computed one, so it joins the end of
        // the path exactly.
        p.AddBezier(
            cx, cy,
            c2 * cpx1 + c3 * cpy1,
            c4 * cpx1 + c5 * cpy1,
            c2 * cpx3 + c3 * cpy3,
            c4 * cpx3 + c5 * cpy3,
            c2 * cpx4 + c3 * cpy4,
            c4 * cpx4 + c5 * cpy4);
    }

    /// <summary>
    ///     Draw an elliptical arc.
    /// </summary>
    /// <param name="p">
    ///     Path.
    /// </param>
    /// <param name="cx">
    ///     Start point.
    /// </param>
    /// <param name="cy">
    ///     Start point.
    /// </param>
    /// <param name="x">
    ///     Horizontal radius.
    /// </param>
    /// <param name="y">
    ///     Vertical radius.
    /// </param>
    /// <param name="rotation">
    ///     Rotation.
    /// </param>
    /// <param name="large">
    ///     Draw the larger arc?
    /// </param>
    /// <param name="sweep">
    ///     Draw clockwise?
    /// </param>
    /// <param name="cx1">
    ///     End point.
    /// </param>
    /// <param name="cy1">
    ///     End point.
    /// </param>
    public static void AddArc(GraphicsPath p, float cx, float cy, float x, float y, float rotation, int large, int sweep, float cx1, float cy1) {
        float c0 = (float)Math.Sin(rotation * 0.017453292519943295);
        float c1 = (float)Math.Cos(rotation * 0.017453292519943295);
        // Only the magnitude of each radius is used.
        if (x < 0) {
            x = -x;
        }
        if (y < 0) {
            y = -y;
        }

        float dx = c1 * (cx - cx1) * 0.5f + c0 * (cy - cy1) * 0.5f;
        float dy = c1 * (cy - cy1) * 0.5f - c0 * (cx - cx1) * 0.5f;
        // Above 1 the radii are too small to reach the end point, so both are scaled up by the
        // square root until the end point lies on the ellipse.
        float lambda = dx * dx / (x * x) + dy * dy / (y * y);
        if (lambda > 1) {
            lambda = (float)Math.Sqrt(lambda);
            x *= lambda;
            y *= lambda;
        }

        float c2 = c1;
        float c3 = c0;
        float c4 = -c0;
        float c5 = c1;

        // These map points into a space where the ellipse is a unit circle.
        float x1 = c2 / x;
        float y1 = c3 / x;
        float x2 = c4 / y;
        float y2 = c5 / y;

        float cx2 = x1 * cx + y1 * cy;
        float cy2 = x2 * cx + y2 * cy;
        float cx22 = x1 * cx1 + y1 * cy1;
        float cy22 = x2 * cx1 + y2 * cy1;

        float sd = (cx22 - cx2) * (cx22 - cx2) + (cy22 - cy2) * (cy22 - cy2);
        // The inverse squared chord minus a quarter gives the squared distance from the chord
        // midpoint to the centre; it is clamped at zero when the points are a diameter apart.
        float sqrd = (1 / sd) - 0.25f;
        if (sqrd < 0) {
            sqrd = 0;
        }
        float scale = (float)Math.Sqrt(sqrd);
        // Equal large-arc and sweep flags place the centre on the other side of the chord.
        if (sweep == large)
            scale = -scale;

        float centerx = 0.5f * (cx2 + cx22) - scale * (cy22 - cy2);
        float centery = 0.5f * (cy2 + cy22) + scale * (cx22 - cx2);

        // to find the angle from the center of the ellipse to the start point
        float a1 = (float)Math.Atan2(cy2 - centery, cx2 - centerx);
        // to find the angle from the center of the ellipse to the end point
        float a2 = (float)Math.Atan2(cy22 - centery, cx22 - centerx);
        float angle = a2 - a1;
        // The angle is wrapped so its sign matches the sweep direction.
        if (angle < 0 && sweep != 0)
            angle += 6.2831855f;
        else if (angle > 0 && sweep == 0)
            angle -= 6.2831855f;

        // Each segment covers at most about a quarter turn, which keeps the cubic close to the
        // arc; a full turn gives four segments.
        int segments = (int)Math.Ceiling(Math.Abs(angle / 1.5717964f));
        PointF last = new PointF(cx, cy);
        for (int s = 0; s < segments; s++) {
            // Each segment starts from the path's current last point, so the path must already
            // hold the start point.
            last = p.GetLastPoint();
            AddBezierSegment(p, last.X, last.Y,
                centerx, centery, a1 + s * angle / segments, a1 + (s + 1) * angle / segments, x, y, rotation);
        }
    }
}
