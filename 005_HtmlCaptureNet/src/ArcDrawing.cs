/*
 * Turns an SVG-style endpoint elliptical arc into cubic Bezier curves on a GDI+ GraphicsPath.
 * AddArc maps both endpoints into the space where the rotated ellipse is a unit circle, finds the
 * center and the start and sweep angles there, splits the sweep into pieces of at most about a
 * quarter turn, and passes each piece to AddBezierArcSegment. That method maps unit-circle control
 * points back through the radii and rotation. Each piece starts at the path's last point, so the
 * path is expected to already end at the arc's start.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

internal sealed class ArcDrawing
{
	public ArcDrawing()
	{
	}

	/// <summary>
	/// Bezier helper drawing function.
	/// </summary>
	public static void AddBezierArcSegment (GraphicsPath path, float startX, float startY, float xc, float yc, float th0, float th1, float rx, float ry, float xAxisRotation)
	{
		float sin_th = (float)Math.Sin (xAxisRotation * (Math.PI / 180.0));
		float cos_th = (float)Math.Cos (xAxisRotation * (Math.PI / 180.0));

		// Rotation times radii maps a unit-circle point back to user space.
		float a00 = cos_th * rx;
		float a01 = -sin_th * ry;
		float a10 = sin_th * rx;
		float a11 = cos_th * ry;
		
		float th_half = 0.5f * (th1 - th0);
		// Equals (4/3)·tan(θ/4) for segment angle θ: a quarter turn gives t ≈ 0.552. A zero-length
		// segment divides by sin(0).
		float t = (float)((8.0/3.0) * Math.Sin (th_half * 0.5f) * Math.Sin (th_half * 0.5f) / Math.Sin (th_half));
		// The center is added before the transform because xc, yc are unit-space coordinates.
		float x1 = xc + (float)Math.Cos (th0) - t * (float)Math.Sin (th0);
		float y1 = yc + (float)Math.Sin (th0) + t * (float)Math.Cos (th0);
		float x3 = xc + (float)Math.Cos (th1);
		float y3 = yc + (float)Math.Sin (th1);
		float x2 = x3 + t * (float)Math.Sin (th1);
		float y2 = y3 - t * (float)Math.Cos (th1);

		path.AddBezier (
			startX, startY,
			a00 * x1 + a01 * y1, a10 * x1 + a11 * y1,
			a00 * x2 + a01 * y2, a10 * x2 + a11 * y2,
			a00 * x3 + a01 * y3, a10 * x3 + a11 * y3);
	}

	/// <summary>
	/// Point point arc for GDI+.
	/// </summary>
	public static void AddArc (GraphicsPath path, float startX, float startY, float rx, float ry, float xAxisRotation, int largeArc, int sweep, float x, float y)
	{
		float sin_th, cos_th;
		float a00, a01, a10, a11;
		float x0, y0, x1, y1, xc, yc;
		float d, sfactor, sfactor_sq;
		float th0, th1, th_arc;
		float dx2, dy2, lambda;
		int i, n_segs;
		
		sin_th = (float)Math.Sin (xAxisRotation * (Math.PI / 180.0));
		cos_th = (float)Math.Cos (xAxisRotation * (Math.PI / 180.0));

		if (rx < 0f)
			rx = -rx;
		if (ry < 0f)
			ry = -ry;

		// Half the chord, rotated into ellipse axes. A lambda above 1 means the radii cannot span
		// the endpoints, so both are scaled up evenly: with rx = ry = 1 and endpoints 4 apart on
		// x, dx2 = 2, lambda = 4 and the radii become 2.
		dx2 = cos_th * (startX - x) * 0.5f + sin_th * (startY - y) * 0.5f;
		dy2 = cos_th * (startY - y) * 0.5f - sin_th * (startX - x) * 0.5f;
		lambda = dx2 * dx2 / (rx * rx) + dy2 * dy2 / (ry * ry);
		if (lambda > 1f) {
			lambda = (float)Math.Sqrt (lambda);
			rx *= lambda;
			ry *= lambda;
		}
		
		// inverse transform
		a00 = cos_th / rx;
		a01 = sin_th / rx;
		a10 = -sin_th / ry;
		a11 = cos_th / ry;
		
		x0 = (a00 * startX) + (a01 * startY);
		y0 = (a10 * startX) + (a11 * startY);
		x1 = (a00 * x) + (a01 * y);
		y1 = (a10 * x) + (a11 * y);
		
		d = (x1 - x0) * (x1 - x0) + (y1 - y0) * (y1 - y0);
		
		// For a unit circle, the distance from the chord midpoint to the center, divided by the
		// chord length, is sqrt(1/d − 1/4). The clamp absorbs rounding when the chord is a
		// diameter.
		sfactor_sq = 1f / d - 0.25f;
		
		if (sfactor_sq < 0f)
			sfactor_sq = 0f;
		
		sfactor = (float)Math.Sqrt (sfactor_sq);
		
		// Picks which of the two possible centers is used.
		if (sweep == largeArc)
			sfactor = -sfactor;
		
		xc = 0.5f * (x0 + x1) - sfactor * (y1 - y0);
		yc = 0.5f * (y0 + y1) + sfactor * (x1 - x0);
		
		th0 = (float)Math.Atan2 (y0 - yc, x0 - xc);
		th1 = (float)Math.Atan2 (y1 - yc, x1 - xc);
		
		th_arc = th1 - th0;
		
		// A nonzero sweep forces a positive angle and a zero sweep forces a negative one.
		if (th_arc < 0f && sweep != 0)
			th_arc += 2f * (float)Math.PI;
		else if (th_arc > 0f && sweep == 0)
			th_arc -= 2f * (float)Math.PI;
		
		// A half-turn gives ceil(1.9987) = 2 pieces and a full turn gives 4. The 0.001 keeps an
		// exact quarter turn from rounding up to two pieces.
		n_segs = (int)Math.Ceiling (Math.Abs (th_arc / (float)(Math.PI * 0.5 + 0.001)));
		
		PointF pt = new PointF (startX, startY);
		
		for (i=0; i<n_segs; i++) {
			pt = path.GetLastPoint ();
			ArcDrawing.AddBezierArcSegment (path, pt.X, pt.Y, xc, yc, th0 + i * th_arc / n_segs, th0 + (i + 1) * th_arc / n_segs, rx, ry, xAxisRotation);
		}
	}
}
