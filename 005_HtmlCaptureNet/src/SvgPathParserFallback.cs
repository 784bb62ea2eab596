/*
 * Builds GraphicsPath figures from SVG path data, using PathDataParser for tokens and ArcGeometry
 * for arcs and quadratic curves. ParseSvgPathData keeps the current point and the start of the
 * open figure, and hands each command to helpers that append segments. Smooth curves take their
 * first control point from points already in the path, guided by the static lastWasCubic flag,
 * which AddCubic sets and AddQuadratic clears.
 */
using System.Drawing.Drawing2D;

internal sealed class SvgPathParserFallback
{
	/// <summary>
	/// Shared static state that carries over from one parse to the next and between callers. It
	/// marks whether the newest curve came from the cubic or the quadratic helper.
	/// </summary>
	private static bool lastWasCubic;

	/// <summary>
	/// Yields false for null input and true once all commands are consumed; an unrecognised command
	/// letter throws ArgumentException. Absolute commands use the numbers as given, and relative
	/// ones offset them by the current point, e.g. 'l 5 0' from (10,10) ends at (15,10).
	/// </summary>
	public static bool ParseSvgPathData(string data, GraphicsPath path)
	{
		if (data == null)
		{
			return false;
		}
		float[] values = new float[8];
		PathDataParser parser = new PathDataParser(data);
		System.Drawing.PointF current = new System.Drawing.PointF(0f, 0f);
		System.Drawing.PointF start = current;
		bool keepCurrent = false;
		while (parser.TryAdvance())
		{
			// Current point comes from the path's last point, unless the previous command was a
			// move or close, which set it directly.
			if (path.PointCount > 0 && !keepCurrent)
			{
				current = path.GetLastPoint();
			}
			keepCurrent = false;
			char command = parser.CurrentCommand();
			switch (command)
			{
				// Moving appends nothing, so the new figure is only opened with StartFigure, and
				// the point is taken from the command.
				case 'M':
					current.X = parser.CurrentValue();
					current.Y = parser.ReadExpected(command);
					path.StartFigure();
					start = current;
					keepCurrent = true;
					break;

				case 'm':
					current.X += parser.CurrentValue();
					current.Y += parser.ReadExpected(command);
					path.StartFigure();
					start = current;
					keepCurrent = true;
					break;

				case 'L':
					values[0] = parser.CurrentValue();
					values[1] = parser.ReadExpected(command);
					path.AddLine(current.X, current.Y, values[0], values[1]);
					break;

				case 'l':
					values[0] = parser.CurrentValue();
					values[1] = parser.ReadExpected(command);
					path.AddLine(current.X, current.Y, current.X + values[0], current.Y + values[1]);
					break;

				// H and V change one coordinate and keep the other from the current point.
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
						values[i] = parser.ReadExpected(command);
					}
					AddCubic(path, current.X, current.Y, values[0], values[1], values[2], values[3], values[4], values[5]);
					break;

				case 'c':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 6; i++)
					{
						values[i] = parser.ReadExpected(command);
					}
					AddCubic(path, current.X, current.Y, current.X + values[0], current.Y + values[1], current.X + values[2], current.Y + values[3], current.X + values[4], current.Y + values[5]);
					break;

				case 'S':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 4; i++)
					{
						values[i] = parser.ReadExpected(command);
					}
					AddSmoothCubic(path, current.X, current.Y, values[0], values[1], values[2], values[3]);
					break;

				case 's':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 4; i++)
					{
						values[i] = parser.ReadExpected(command);
					}
					AddSmoothCubic(path, current.X, current.Y, current.X + values[0], current.Y + values[1], current.X + values[2], current.Y + values[3]);
					break;

				case 'Q':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 4; i++)
					{
						values[i] = parser.ReadExpected(command);
					}
					AddQuadratic(path, current.X, current.Y, values[0], values[1], values[2], values[3]);
					break;

				case 'q':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 4; i++)
					{
						values[i] = parser.ReadExpected(command);
					}
					AddQuadratic(path, current.X, current.Y, current.X + values[0], current.Y + values[1], current.X + values[2], current.Y + values[3]);
					break;

				case 'T':
					values[0] = parser.CurrentValue();
					values[1] = parser.ReadExpected(command);
					AddSmoothQuadratic(path, current.X, current.Y, values[0], values[1]);
					break;

				case 't':
					values[0] = parser.CurrentValue();
					values[1] = parser.ReadExpected(command);
					AddSmoothQuadratic(path, current.X, current.Y, current.X + values[0], current.Y + values[1]);
					break;

				case 'A':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 7; i++)
					{
						values[i] = parser.ReadExpected(command);
					}
					// Both arc flags are cast to int, truncating fractions toward zero.
					ArcGeometry.AddArc(path, current.X, current.Y, values[0], values[1], values[2], (int)values[3], (int)values[4], values[5], values[6]);
					break;

				case 'a':
					values[0] = parser.CurrentValue();
					for (int i = 1; i < 7; i++)
					{
						values[i] = parser.ReadExpected(command);
					}
					ArcGeometry.AddArc(path, current.X, current.Y, values[0], values[1], values[2], (int)values[3], (int)values[4], current.X + values[5], current.Y + values[6]);
					break;

				case 'Z':
				case 'z':
					// Current returns to the figure start after closing.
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

	private static void AddSmoothCubic(GraphicsPath path, float x0, float y0, float x2, float y2, float x3, float y3)
	{
		PathData pathData = path.PathData;
		float controlX = x0;
		float controlY = y0;
		// S mirrors the prior cubic's second control point about the current point, e.g. current
		// (4,0) with control (2,2) gives (6,-2). After a quadratic, or with no Bézier point last,
		// it falls back to the current point.
		if (lastWasCubic && pathData.Points.Length > 0 && pathData.Types[pathData.Points.Length - 1] == (byte)PathPointType.Bezier)
		{
			controlX = 2f * x0 - pathData.Points[pathData.Points.Length - 2].X;
			controlY = 2f * y0 - pathData.Points[pathData.Points.Length - 2].Y;
		}
		AddCubic(path, x0, y0, controlX, controlY, x2, y2, x3, y3);
	}

	private static void AddQuadratic(GraphicsPath path, float x0, float y0, float x1, float y1, float x2, float y2)
	{
		ArcGeometry.AddQuadraticCurve(path, x0, y0, x1, y1, x2, y2);
		// Clearing the flag lets a later T reflect this curve, while a later S ignores it.
		lastWasCubic = false;
	}

	private static void AddSmoothQuadratic(GraphicsPath path, float x0, float y0, float x2, float y2)
	{
		float controlX = x0;
		float controlY = y0;
		PathData pathData = path.PathData;
		// Reverses the quadratic-to-cubic raise, where the stored second control is (end + 2 ×
		// control) / 3, to get control = (3 × previous − last) / 2, then mirrors it about the
		// current point. For example, stored (5,2) and end (6,0) give (4.5,3), which mirrors to
		// (7.5,-3).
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
