/*
 * Turns SVG path data into GraphicsPath figures. ParsePathData walks the tokens, tracks the
 * current point and the figure start, and sends each command to a helper that appends lines,
 * Béziers, quadratics or arcs. The smooth-curve helpers derive their first control point from the
 * path's stored points and from lastWasCubic, a static flag that the curve helpers update.
 */
using System.Drawing.Drawing2D;

internal sealed class SvgPathParser
{
	/// <summary>
	/// Static, so its value survives between ParsePathData calls and is shared by every caller. It
	/// tells the smooth helpers whether the last curve came from a cubic or a quadratic command.
	/// </summary>
	private static bool lastWasCubic;

	/// <summary>
	/// Returns false only for null data and true otherwise; an unknown command letter throws
	/// ArgumentException. Each command reads its first number with CurrentValue and the rest with
	/// ReadFloatAfter, and lower-case drawing commands add their numbers to the current point.
	/// </summary>
	public static bool ParsePathData(string data, GraphicsPath path)
	{
		if (data == null)
		{
			return false;
		}
		float[] values = new float[8];
		FloatParser parser = new FloatParser(data);
		System.Drawing.PointF current = new System.Drawing.PointF(0f, 0f);
		System.Drawing.PointF start = current;
		bool keepCurrent = false;
		while (parser.MoveNext())
		{
			// The current point is re-read from the path after each drawing command; after a move
			// or close it is kept as that command set it.
			if (path.PointCount > 0 && !keepCurrent)
			{
				current = path.GetLastPoint();
			}
			keepCurrent = false;
			char command = parser.CurrentChar();
			switch (command)
			{
				// A move adds no point to the path, so StartFigure opens the next figure and the
				// current point is taken from the command itself.
				case 'M':
					current.X = parser.CurrentValue();
					current.Y = parser.ReadFloatAfter(command);
					path.StartFigure();
					start = current;
					keepCurrent = true;
					break;

				case 'm':
					current.X += parser.CurrentValue();
					current.Y += parser.ReadFloatAfter(command);
					path.StartFigure();
					start = current;
					keepCurrent = true;
					break;

				case 'L':
					values[0] = parser.CurrentValue();
					values[1] = parser.ReadFloatAfter(command);
					path.AddLine(current.X, current.Y, values[0], values[1]);
					break;

				case 'l':
					values[0] = parser.CurrentValue();
					values[1] = parser.ReadFloatAfter(command);
					path.AddLine(current.X, current.Y, current.X + values[0], current.Y + values[1]);
					break;

				case 'H':
					values[0] = parser.CurrentValue();
					path.AddLine(current.X, current.Y, values[0], current.Y);
					break;

				case 'h':
					values[0] = parser.CurrentValue();
					path.AddLine(current.X, current.Y, current.X + values[0], current.Y);
					break;

				case 'V':
					values[0] = parser.CurrentValue();
					path.AddLine(current.X, current.Y, current.X, values[0]);
					break;

				case 'v':
					values[0] = parser.CurrentValue();
					path.AddLine(current.X, current.Y, current.X, current.Y + values[0]);
					break;

				case 'C':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 6; i++)
					{
						values[i] = parser.ReadFloatAfter(command);
					}
					AddCubic(path, current.X, current.Y, values[0], values[1], values[2], values[3], values[4], values[5]);
					break;

				case 'c':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 6; i++)
					{
						values[i] = parser.ReadFloatAfter(command);
					}
					AddCubic(path, current.X, current.Y, current.X + values[0], current.Y + values[1], current.X + values[2], current.Y + values[3], current.X + values[4], current.Y + values[5]);
					break;

				case 'S':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 4; i++)
					{
						values[i] = parser.ReadFloatAfter(command);
					}
					AddSmoothCubic(path, current.X, current.Y, values[0], values[1], values[2], values[3]);
					break;

				case 's':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 4; i++)
					{
						values[i] = parser.ReadFloatAfter(command);
					}
					AddSmoothCubic(path, current.X, current.Y, current.X + values[0], current.Y + values[1], current.X + values[2], current.Y + values[3]);
					break;

				case 'Q':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 4; i++)
					{
						values[i] = parser.ReadFloatAfter(command);
					}
					AddQuadratic(path, current.X, current.Y, values[0], values[1], values[2], values[3]);
					break;

				case 'q':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 4; i++)
					{
						values[i] = parser.ReadFloatAfter(command);
					}
					AddQuadratic(path, current.X, current.Y, current.X + values[0], current.Y + values[1], current.X + values[2], current.Y + values[3]);
					break;

				case 'T':
					values[0] = parser.CurrentValue();
					values[1] = parser.ReadFloatAfter(command);
					AddSmoothQuadratic(path, current.X, current.Y, values[0], values[1]);
					break;

				case 't':
					values[0] = parser.CurrentValue();
					values[1] = parser.ReadFloatAfter(command);
					AddSmoothQuadratic(path, current.X, current.Y, current.X + values[0], current.Y + values[1]);
					break;

				case 'A':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 7; i++)
					{
						values[i] = parser.ReadFloatAfter(command);
					}
					// The arc flags are truncated to int, so a value like 0.9 counts as 0.
					ArcPathBuilder3.AddArc(path, current.X, current.Y, values[0], values[1], values[2], (int)values[3], (int)values[4], values[5], values[6]);
					break;

				case 'a':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 7; i++)
					{
						values[i] = parser.ReadFloatAfter(command);
					}
					ArcPathBuilder3.AddArc(path, current.X, current.Y, values[0], values[1], values[2], (int)values[3], (int)values[4], current.X + values[5], current.Y + values[6]);
					break;

				case 'Z':
				case 'z':
					// Closing moves current back to the figure start.
					path.CloseFigure();
					current = start;
					keepCurrent = true;
					break;

				default:
					throw new System.ArgumentException(StringTable.ResolveString(-1508994350));
			}
		}
		return true;
	}

	private static void AddCubic(GraphicsPath path, float x0, float y0, float x1, float y1, float x2, float y2, float x3, float y3)
	{
		path.AddBezier(x0, y0, x1, y1, x2, y2, x3, y3);
		lastWasCubic = true;
	}

	/// <summary>
	/// Reflects the previous cubic's second control point, which is the path's second-to-last
	/// point, through the current point: current (10,10) and previous control (8,6) give (12,14).
	/// Without a preceding cubic Bézier, the control point is the current point.
	/// </summary>
	private static void AddSmoothCubic(GraphicsPath path, float x0, float y0, float x2, float y2, float x3, float y3)
	{
		PathData pathData = path.PathData;
		float controlX = x0;
		float controlY = y0;
		if (lastWasCubic && pathData.Points.Length > 0 && pathData.Types[pathData.Points.Length - 1] == (byte)PathPointType.Bezier)
		{
			controlX = 2f * x0 - pathData.Points[pathData.Points.Length - 2].X;
			controlY = 2f * y0 - pathData.Points[pathData.Points.Length - 2].Y;
		}
		AddCubic(path, x0, y0, controlX, controlY, x2, y2, x3, y3);
	}

	private static void AddQuadratic(GraphicsPath path, float x0, float y0, float x1, float y1, float x2, float y2)
	{
		// Clearing the flag means a following S will not reflect this curve, while a following T
		// will.
		ArcPathBuilder3.AddQuadraticCurve(path, x0, y0, x1, y1, x2, y2);
		lastWasCubic = false;
	}

	private static void AddSmoothQuadratic(GraphicsPath path, float x0, float y0, float x2, float y2)
	{
		float controlX = x0;
		float controlY = y0;
		PathData pathData = path.PathData;
		// Treats the previous segment as a quadratic raised to a cubic, whose second control point
		// is (end + 2 × control) / 3. Solving gives control = (3 × previous − last) / 2, which is
		// then mirrored through the current point; e.g. stored control (8,8) and end (10,10) give
		// (7,7), mirrored to (13,13).
		if (!lastWasCubic && pathData.Points.Length > 0 && pathData.Types[pathData.Points.Length - 1] == (byte)PathPointType.Bezier)
		{
			System.Drawing.PointF lastPoint = pathData.Points[pathData.Points.Length - 1];
			System.Drawing.PointF previousPoint = pathData.Points[pathData.Points.Length - 2];
			controlX = (3f * previousPoint.X - lastPoint.X) / 2f;
			controlY = (3f * previousPoint.Y - lastPoint.Y) / 2f;
			controlX = 2f * x0 - controlX;
			controlY = 2f * y0 - controlY;
		}
		AddQuadratic(path, x0, y0, controlX, controlY, x2, y2);
	}
}
