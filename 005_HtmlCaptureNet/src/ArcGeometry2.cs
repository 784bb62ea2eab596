/*
 * Converts an arc given by two endpoints, two radii, a rotation in degrees and the large-arc and
 * sweep flags into cubic Bézier curves appended to a GraphicsPath. AddArcPath rotates and scales
 * both endpoints into a space where the ellipse is a unit circle. It finds the circle centre and
 * the start and end angles there, then splits the sweep into pieces of at most about a quarter
 * turn. AddBezierArc builds one curve per piece on that unit circle and maps its control points
 * back through the inverse rotation and scaling.
 */
using System.Drawing.Drawing2D;

internal sealed class ArcGeometry2
{
	/// <summary>
	/// startX/startY are used as given, but the angles (in radians) and the centre are in
	/// AddArcPath's unit-circle space. The matrix m11..m22 scales by the radii and then rotates by
	/// rotation degrees, undoing AddArcPath's mapping.
	/// </summary>
	public static void AddBezierArc(GraphicsPath path, float startX, float startY, float centerX, float centerY, float startAngle, float endAngle, float radiusX, float radiusY, float rotation)
	{
		float sin = (float)global::System.Math.Sin((double)rotation * 0.017453292519943295);
		float cos = (float)global::System.Math.Cos((double)rotation * 0.017453292519943295);
		float m11 = cos * radiusX;
		float m12 = -sin * radiusY;
		float m21 = sin * radiusX;
		float m22 = cos * radiusY;
		float halfSweep = 0.5f * (endAngle - startAngle);
		// This equals 4/3·tan(sweep/4), the handle length of a circular Bézier segment; for a
		// quarter-turn piece halfSweep is π/4 and control is about 0.5523.
		float control = (float)(2.6666666666666665 * global::System.Math.Sin((double)(halfSweep * 0.5f)) * global::System.Math.Sin((double)(halfSweep * 0.5f)) / global::System.Math.Sin((double)halfSweep));
		// First control point: the start point on the unit circle plus the tangent (-sin, cos)
		// scaled by control; the second control point steps back from the end point along its
		// tangent.
		float x1 = centerX + (float)global::System.Math.Cos((double)startAngle) - control * (float)global::System.Math.Sin((double)startAngle);
		float y1 = centerY + (float)global::System.Math.Sin((double)startAngle) + control * (float)global::System.Math.Cos((double)startAngle);
		float x3 = centerX + (float)global::System.Math.Cos((double)endAngle);
		float y3 = centerY + (float)global::System.Math.Sin((double)endAngle);
		float x2 = x3 + control * (float)global::System.Math.Sin((double)endAngle);
		float y2 = y3 - control * (float)global::System.Math.Cos((double)endAngle);
		// The curve starts at the given point rather than the mapped start, so each segment joins
		// the previous one exactly.
		path.AddBezier(startX, startY, m11 * x1 + m12 * y1, m21 * x1 + m22 * y1, m11 * x2 + m12 * y2, m21 * x2 + m22 * y2, m11 * x3 + m12 * y3, m21 * x3 + m22 * y3);
	}

	public static void AddArcPath(GraphicsPath path, float startX, float startY, float radiusX, float radiusY, float rotation, int largeArc, int sweep, float endX, float endY)
	{
		float sin = (float)global::System.Math.Sin((double)rotation * 0.017453292519943295);
		float cos = (float)global::System.Math.Cos((double)rotation * 0.017453292519943295);
		if ((double)radiusX < 0.0)
		{
			radiusX = -radiusX;
		}
		if ((double)radiusY < 0.0)
		{
			radiusY = -radiusY;
		}
		// dx, dy are half the start-to-end difference rotated by -rotation, i.e. the midpoint
		// offset in the ellipse's own axes.
		float dx = cos * (startX - endX) * 0.5f + sin * (startY - endY) * 0.5f;
		float dy = cos * (startY - endY) * 0.5f - sin * (startX - endX) * 0.5f;
		float scale = dx * dx / (radiusX * radiusX) + dy * dy / (radiusY * radiusY);
		// Radii too small to reach both endpoints are enlarged just enough: radii 1, rotation 0
		// and endpoints 4 apart on x give dx = -2, scale = 4, so both radii become 2.
		if ((double)scale > 1.0)
		{
			scale = (float)global::System.Math.Sqrt((double)scale);
			radiusX *= scale;
			radiusY *= scale;
		}
		// Inverse mapping: rotate by -rotation and divide by the radii, so the ellipse becomes a
		// unit circle.
		float m11 = cos / radiusX;
		float m12 = sin / radiusX;
		float m21 = -sin / radiusY;
		float m22 = cos / radiusY;
		float x0 = m11 * startX + m12 * startY;
		float y0 = m21 * startX + m22 * startY;
		float x1 = m11 * endX + m12 * endY;
		float y1 = m21 * endX + m22 * endY;
		float distance = (x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0);
		// For a unit circle through two points d apart, the centre lies sqrt(1 - d²/4) from the
		// chord midpoint; root times the perpendicular (length d) gives that offset. A negative
		// factor (d over 2, e.g. from rounding after enlargement) is clamped to 0, putting the
		// centre on the midpoint.
		float factor = 1f / distance - 0.25f;
		if (factor < 0f)
		{
			factor = 0f;
		}
		float root = (float)global::System.Math.Sqrt((double)factor);
		// Of the two possible centres, equal flags pick the one on the other side of the chord.
		if (sweep == largeArc)
		{
			root = -root;
		}
		float centerX = 0.5f * (x0 + x1) - root * (y1 - y0);
		float centerY = 0.5f * (y0 + y1) + root * (x1 - x0);
		float theta0 = (float)global::System.Math.Atan2((double)(y0 - centerY), (double)(x0 - centerX));
		float theta1 = (float)global::System.Math.Atan2((double)(y1 - centerY), (double)(x1 - centerX));
		float sweepAngle = theta1 - theta0;
		// A nonzero sweep flag forces a positive sweep, zero forces a negative one; e.g. a raw
		// -π/2 with sweep 1 becomes 3π/2.
		if (sweepAngle < 0f && sweep != 0)
		{
			sweepAngle += 6.2831855f;
		}
		else if (sweepAngle > 0f && sweep == 0)
		{
			sweepAngle -= 6.2831855f;
		}
		// A sweep of π gives ceil(1.9987) = 2 segments and 3π/2 gives 3; a zero sweep gives 0 and
		// adds nothing.
		int segments = (int)global::System.Math.Ceiling((double)global::System.Math.Abs(sweepAngle / 1.5717964f));
		global::System.Drawing.PointF point = new global::System.Drawing.PointF(startX, startY);
		for (int i = 0; i < segments; i++)
		{
			// Each piece starts from the path's current last point, so the path must already end
			// at the arc start before this call.
			point = path.GetLastPoint();
			ArcGeometry2.AddBezierArc(path, point.X, point.Y, centerX, centerY, theta0 + (float)i * sweepAngle / (float)segments, theta0 + (float)(i + 1) * sweepAngle / (float)segments, radiusX, radiusY, rotation);
		}
	}
}
