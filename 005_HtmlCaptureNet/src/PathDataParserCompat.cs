/*
 * Fills a GraphicsPath from a path-data string; AttributeParser2.TryParsePathData hands path data
 * to it. A NumberParser yields one command letter with its first number at a time. ParsePathData
 * reads the remaining numbers, resolves lowercase commands against the current point, and adds
 * lines, cubic curves, and quadratic curves and arcs through ArcGeometry2. The keepPoint flag
 * decides whether the current point comes from the path or is kept from the previous move or
 * close. Smooth S/s and T/t commands rebuild their first control point from the path's stored
 * points, guided by the static s_firstPoint flag that the curve helpers set.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

internal sealed class PathDataParserCompat
{
    // with this variable to identify bezier cubic curves for use with
    // relative smooth curve commands
    private static bool s_firstPoint;

    /// <summary>
    /// Fill the GraphicsPath based on the path string.
    /// </summary>
    public static bool ParsePathData(string pathString, GraphicsPath m_path)
    {
        NumberParser pathParser;
        char c;

        if (pathString == null)
            return false;

        // Eight slots are enough for the longest command, an arc with seven numbers.
        float[] buf = new float[8];

        pathParser = new NumberParser(pathString);

        // lastPoint is the current point and subpathStart the start of the current figure,
        // restored by Z. keepPoint is set by M, m, Z and z so that the next command keeps
        // lastPoint instead of reading it from the path.
        PointF lastPoint = new PointF(0, 0);
        PointF subpathStart = lastPoint;
        bool keepPoint = false;

        // Each pass handles one command: GetCurrentChar gives its letter and GetCurrentValue its
        // first number, and ReadFloatAfter is called once for each further number the command
        // takes.
        while (pathParser.TryAdvance())
        {
            // The current point is taken from the path's last point before each command, except
            // right after a move or close. While the path is empty it starts at (0,0).
            if (m_path.PointCount > 0 && !keepPoint)
                lastPoint = m_path.GetLastPoint();
            // Cleared right away so that a kept point applies to one command only; after it,
            // lastPoint follows the path again.
            keepPoint = false;

            c = pathParser.GetCurrentChar();
            switch (c)
            {
                case 'M':
                    {
                        lastPoint.X = pathParser.GetCurrentValue();
                        // Absolute move: M 10 20 sets (10,20) as current point and figure start.
                        // Without keepPoint, the next command would read back the path's older
                        // last point instead.
                        lastPoint.Y = pathParser.ReadFloatAfter(c);
                        m_path.StartFigure();
                        subpathStart = lastPoint;
                        keepPoint = true;
                    }
                    break;

                case 'L':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        buf[1] = pathParser.ReadFloatAfter(c);

                        m_path.AddLine(lastPoint.X, lastPoint.Y, buf[0], buf[1]);
                    }
                    break;

                case 'V':
                    {
                        buf[0] = pathParser.GetCurrentValue();

                        // Only y changes: from (10,10), V 40 draws to (10,40).
                        m_path.AddLine(lastPoint.X, lastPoint.Y, lastPoint.X, buf[0]);
                    }
                    break;

                case 'C':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        for (int i = 1; i < 6; i++)
                            buf[i] = pathParser.ReadFloatAfter(c);

                        // The six numbers are the first control point, the second control point
                        // and the end point, all absolute.
                        AddCurveToGraphicsPath(m_path, lastPoint.X, lastPoint.Y,
                            buf[0], buf[1], buf[2], buf[3], buf[4], buf[5]);
                    }
                    break;

                case 'A':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        for (int i = 1; i < 7; i++)
                            buf[i] = pathParser.ReadFloatAfter(c);

                        // The fourth and fifth numbers are cast to int, so 1.0 becomes 1 and 0.5
                        // becomes 0. The last two numbers are the end point.
                        ArcGeometry2.AddArcPath(m_path, lastPoint.X, lastPoint.Y, buf[0], buf[1], buf[2],
                            (int)buf[3], (int)buf[4], buf[5], buf[6]);
                    }
                    break;

                case 'm':
                    {
                        // From (10,10), m 5 -5 moves to (15,5).
                        lastPoint.X += pathParser.GetCurrentValue();
                        lastPoint.Y += pathParser.ReadFloatAfter(c);
                        m_path.StartFigure();
                        subpathStart = lastPoint;
                        // Set here as in M, so two moves in a row add up: from (0,0), m 5 5 m 5 5
                        // ends at (10,10).
                        keepPoint = true;
                    }
                    break;

                case 'l':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        buf[1] = pathParser.ReadFloatAfter(c);

                        // From (10,10), l 5 0 draws to (15,10).
                        m_path.AddLine(lastPoint.X, lastPoint.Y, lastPoint.X + buf[0],
                            lastPoint.Y + buf[1]);
                    }
                    break;

                case 'v':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        m_path.AddLine(lastPoint.X, lastPoint.Y, lastPoint.X, lastPoint.Y + buf[0]);
                    }
                    break;

                case 'c':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        for (int i = 1; i < 6; i++)
                            buf[i] = pathParser.ReadFloatAfter(c);

                        // Each of the three points is offset from the same current point, not from
                        // the one before it.
                        AddCurveToGraphicsPath(m_path, lastPoint.X, lastPoint.Y,
                            lastPoint.X + buf[0], lastPoint.Y + buf[1], lastPoint.X + buf[2],
                                lastPoint.Y + buf[3], lastPoint.X + buf[4], lastPoint.Y + buf[5]);
                    }
                    break;

                case 'a':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        for (int i = 1; i < 7; i++)
                            buf[i] = pathParser.ReadFloatAfter(c);

                        // Only the end point, the last two numbers, is offset. Radii, rotation and
                        // flags pass through unchanged.
                        ArcGeometry2.AddArcPath(m_path, lastPoint.X, lastPoint.Y, buf[0], buf[1], buf[2],
                            (int)buf[3], (int)buf[4], lastPoint.X + buf[5],
                                lastPoint.Y + buf[6]);
                    }
                    break;

                case 'H':
                    {
                        buf[0] = pathParser.GetCurrentValue();

                        // From (10,10), H 30 draws to (30,10); the lowercase h adds to x instead.
                        m_path.AddLine(lastPoint.X, lastPoint.Y, buf[0], lastPoint.Y);
                    }
                    break;

                case 'h':
                    {
                        buf[0] = pathParser.GetCurrentValue();

                        m_path.AddLine(lastPoint.X, lastPoint.Y, lastPoint.X + buf[0], lastPoint.Y);
                    }
                    break;

                case 'Q':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        for (int i = 1; i < 4; i++)
                            buf[i] = pathParser.ReadFloatAfter(c);

                        // m_quadCurveTo is used instead of calling ArcGeometry2 directly so that
                        // s_firstPoint records a quadratic curve.
                        m_quadCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            buf[0], buf[1], buf[2], buf[3]);
                    }
                    break;

                case 'T':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        buf[1] = pathParser.ReadFloatAfter(c);

                        // Only the end point is read. The control point is derived in
                        // m_quadShorCurveTo.
                        m_quadShorCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            buf[0], buf[1]);
                    }
                    break;

                case 'S':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        for (int i = 1; i < 4; i++)
                            buf[i] = pathParser.ReadFloatAfter(c);

                        // The second control point and end point are read. The first control point
                        // is derived in m_shorCurveTo.
                        m_shorCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            buf[0], buf[1], buf[2], buf[3]);
                    }
                    break;

                case 'q':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        for (int i = 1; i < 4; i++)
                            buf[i] = pathParser.ReadFloatAfter(c);

                        m_quadCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            lastPoint.X + buf[0], lastPoint.Y + buf[1], lastPoint.X + buf[2],
                                lastPoint.Y + buf[3]);
                    }
                    break;

                case 't':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        buf[1] = pathParser.ReadFloatAfter(c);

                        m_quadShorCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            lastPoint.X + buf[0], lastPoint.Y + buf[1]);
                    }
                    break;

                case 's':
                    {
                        buf[0] = pathParser.GetCurrentValue();
                        for (int i = 1; i < 4; i++)
                            buf[i] = pathParser.ReadFloatAfter(c);

                        m_shorCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            lastPoint.X + buf[0], lastPoint.Y + buf[1], lastPoint.X + buf[2],
                                lastPoint.Y + buf[3]);
                    }
                    break;

                case 'Z':
                case 'z':
                    {
                        m_path.CloseFigure();
                        lastPoint = subpathStart;
                        // GetLastPoint after CloseFigure still returns the figure's final drawn
                        // point, so without keepPoint the restored figure start would be
                        // overwritten before the next command.
                        keepPoint = true;
                    }
                    break;

                case 'N':
                case 'n':
                case 'O':
                case 'o':
                case 'P':
                case 'p':
                case 'R':
                case 'r':
                case 'U':
                case 'u':
                // These letters share the default branch and throw ArgumentException like any
                // other unknown character. Segments already added remain in m_path.
                default:
                    {
                        // Unknown command character, throw exception.
                        throw new ArgumentException("Invalid argument supplied to ParsePathData()\n");
                    }
            }
        }

        // Reached once the parser reports no further command; only a null string returns false.
        return true;
    }

    // Add a bezier curve to graphics path object.
    private static void AddCurveToGraphicsPath(GraphicsPath path, float x0, float y0, float x1,
        float y1, float x2, float y2, float x3, float y3)
    {
        path.AddBezier(x0, y0, x1, y1, x2, y2, x3, y3);
        // Records that the last curve added was cubic. The flag is static, so it is shared by all
        // calls and all paths handled here, and it carries over from one parse to the next.
        s_firstPoint = true;
    }

    /// <summary>
    /// The first control point is the current point, unless the previous curve was cubic; in that
    /// case it is the mirror of that curve's second control point.
    /// </summary>
    private static void m_shorCurveTo(GraphicsPath path, float x0, float y0, float x1,
        float y1, float x2, float y2)
    {
        float buf_x, buf_y;

        buf_x = x0;
        buf_y = y0;

        PathData pathData = path.PathData;
        if (s_firstPoint && pathData.Points.Length > 0)
        {
            // A type equal to 3 means a curve point without flags. A figure closed by Z carries
            // the close-subpath bit, so it fails this test and the current point is used.
            if (pathData.Types[pathData.Points.Length - 1] == 3) // bezier
            {
                // Mirror through the current point: previous control (8,0) about current point
                // (10,0) gives (12,0).
                buf_x = 2 * x0 - pathData.Points[pathData.Points.Length - 2].X;
                buf_y = 2 * y0 - pathData.Points[pathData.Points.Length - 2].Y;
            }
        }
        AddCurveToGraphicsPath(path, x0, y0, buf_x, buf_y, x1, y1, x2, y2);
    }

    private static void m_quadCurveTo(GraphicsPath path, float x0, float y0, float x1,
        float y1, float x2, float y2)
    {
        ArcGeometry2.AddQuadraticCurve(path, x0, y0, x1, y1, x2, y2);
        // Clearing the flag marks the last curve as quadratic for a following T or t.
        s_firstPoint = false;
    }

    /// <summary>
    /// The control point is the current point, unless the previous curve was quadratic; in that
    /// case it is the mirror of that curve's control point.
    /// </summary>
    private static void m_quadShorCurveTo(GraphicsPath path, float x0, float y0, float x1,
        float y1)
    {
        float buf_x, buf_y;

        buf_x = x0;
        buf_y = y0;

        PathData pathData = path.PathData;

        if (!s_firstPoint && pathData.Points.Length > 0)
        {
            if (pathData.Types[pathData.Points.Length - 1] == 3) // bezier
            {
                PointF p1 = pathData.Points[pathData.Points.Length - 1];
                PointF p2 = pathData.Points[pathData.Points.Length - 2];

                // The quadratic is stored as a cubic. If its second control point equals (end +
                // 2·Q)/3, then (3·p2 − p1)/2 recovers Q. For example, a curve from (0,0) with Q
                // (5,10) to (10,0) gives p2 ≈ (6.67, 6.67) and back Q = (5,10), which is then
                // mirrored about (10,0) to (15,−10).
                buf_x = (3 * p2.X - p1.X) / 2;
                buf_y = (3 * p2.Y - p1.Y) / 2;

                buf_x = 2 * x0 - buf_x;
                buf_y = 2 * y0 - buf_y;
            }
        }
        m_quadCurveTo(path, x0, y0, buf_x, buf_y, x1, y1);
    }
}
