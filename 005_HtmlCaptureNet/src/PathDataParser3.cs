/*
 * Builds a GraphicsPath from a path-data string. A NumberParser2 supplies one command letter and
 * its numbers at a time, and ParsePathData turns each command into lines, cubic or quadratic
 * curves, arcs, figure starts or closes. Uppercase commands use the numbers as absolute
 * coordinates, while lowercase ones add them to the current point. The current point is kept
 * locally and refreshed from the path's last point whenever the point count changes. The
 * smooth-curve helpers read the path's stored points back and use the static s_firstPoint flag,
 * set by the curve helpers, to decide whether the previous control point can be mirrored.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

internal sealed class PathDataParser3
{
    // with this variable to identify bezier cubic curves for use with
    // relative smooth curve commands
    private static bool s_firstPoint;

    /// <summary>
    /// Fill the GraphicsPath based on the path string.
    /// </summary>
    public static bool ParsePathData(string pathString, GraphicsPath m_path)
    {
        NumberParser2 pathParser;
        char c;

        if (pathString == null)
            return false;

        // Eight slots cover the longest command, the seven numbers of an arc.
        float[] buf = new float[8];

        pathParser = new NumberParser2(pathString);

        // lastPoint is the current point and startPoint the start of the current figure, restored
        // by Z. lastCount is the PointCount seen when lastPoint was last synced with the path.
        PointF lastPoint = new PointF(0, 0);
        PointF startPoint = lastPoint;
        int lastCount = 0;

        // Each pass handles one command: GetSuffix gives its letter and GetNumber its first
        // number, and ReadExpected is called once for each further number the command takes.
        while (pathParser.TryReadNumber())
        {
            // The current point is re-read from the path whenever something new has been drawn.
            // Until something is drawn it starts at (0,0).
            if (m_path.PointCount != lastCount)
            {
                // Comparing counts, instead of reading on every pass, keeps a point set by M, m or
                // Z, which add no points, until a drawing command changes the path.
                lastPoint = m_path.GetLastPoint();
                lastCount = m_path.PointCount;
            }

            c = pathParser.GetSuffix();
            switch (c)
            {
                case 'M':
                    {
                        // M and m move the local current point and start a new figure; no point is added.
                        lastPoint.X = pathParser.GetNumber();
                        // Both coordinates are absolute: M 10 20 makes (10,20) the current point
                        // and the figure start.
                        lastPoint.Y = pathParser.ReadExpected(c);
                        m_path.StartFigure();
                        startPoint = lastPoint;
                    }
                    break;

                case 'L':
                    {
                        buf[0] = pathParser.GetNumber();
                        buf[1] = pathParser.ReadExpected(c);

                        m_path.AddLine(lastPoint.X, lastPoint.Y, buf[0], buf[1]);
                    }
                    break;

                case 'V':
                    {
                        buf[0] = pathParser.GetNumber();

                        // V keeps x and takes only a new y. From (10,10), V 40 draws to (10,40).
                        m_path.AddLine(lastPoint.X, lastPoint.Y, lastPoint.X, buf[0]);
                    }
                    break;

                case 'C':
                    {
                        buf[0] = pathParser.GetNumber();
                        for (int i = 1; i < 6; i++)
                            buf[i] = pathParser.ReadExpected(c);

                        // Six numbers are read: first control point, second control point, end
                        // point.
                        AddCurveToGraphicsPath(m_path, lastPoint.X, lastPoint.Y,
                            buf[0], buf[1], buf[2], buf[3], buf[4], buf[5]);
                    }
                    break;

                case 'A':
                    {
                        buf[0] = pathParser.GetNumber();
                        for (int i = 1; i < 7; i++)
                            buf[i] = pathParser.ReadExpected(c);

                        // The fourth and fifth numbers are cast to int, so 1.0 becomes 1 and 0.5
                        // becomes 0. The last two are the end point.
                        ArcDrawing.AddArc(m_path, lastPoint.X, lastPoint.Y, buf[0], buf[1], buf[2],
                            (int)buf[3], (int)buf[4], buf[5], buf[6]);
                    }
                    break;

                case 'm':
                    {
                        // Relative move: from (10,10), m 5 -5 moves to (15,5).
                        lastPoint.X += pathParser.GetNumber();
                        lastPoint.Y += pathParser.ReadExpected(c);    
                        m_path.StartFigure();
                        startPoint = lastPoint;
                    }
                    break;

                case 'l':
                    {
                        buf[0] = pathParser.GetNumber();
                        buf[1] = pathParser.ReadExpected(c);
                       
                        // Both numbers are offsets from the current point: from (10,10), l 5 0
                        // draws to (15,10).
                        m_path.AddLine(lastPoint.X, lastPoint.Y, lastPoint.X + buf[0],
                            lastPoint.Y + buf[1]);
                    }
                    break;

                case 'v':
                    {
                        buf[0] = pathParser.GetNumber();
                        m_path.AddLine(lastPoint.X, lastPoint.Y, lastPoint.X, lastPoint.Y + buf[0]);
                    }
                    break;

                case 'c':
                    {
                        buf[0] = pathParser.GetNumber();
                        for (int i = 1; i < 6; i++)
                            buf[i] = pathParser.ReadExpected(c);
                        
                        // All three points are offsets from the same current point, not from one
                        // another.
                        AddCurveToGraphicsPath(m_path, lastPoint.X, lastPoint.Y, 
                            lastPoint.X + buf[0], lastPoint.Y + buf[1], lastPoint.X + buf[2],
                                lastPoint.Y + buf[3], lastPoint.X + buf[4], lastPoint.Y + buf[5]);
                        
                    }
                    break;

                case 'a':
                    {
                        buf[0] = pathParser.GetNumber();
                        for (int i = 1; i < 7; i++)
                            buf[i] = pathParser.ReadExpected(c);

                        // Only the last two numbers, the end point, are made relative. The other
                        // five are passed unchanged.
                        ArcDrawing.AddArc(m_path, lastPoint.X, lastPoint.Y, buf[0], buf[1], buf[2],
                            (int)buf[3], (int)buf[4], lastPoint.X + buf[5],
                                lastPoint.Y + buf[6]);
                    }
                    break;

                case 'H':
                    {
                        buf[0] = pathParser.GetNumber();
                        
                        // H changes only x: from (10,10), H 30 draws to (30,10).
                        m_path.AddLine(lastPoint.X, lastPoint.Y, buf[0], lastPoint.Y);
                    }
                    break;

                case 'h':
                    {
                        buf[0] = pathParser.GetNumber();

                        m_path.AddLine(lastPoint.X, lastPoint.Y, lastPoint.X + buf[0], lastPoint.Y);
                    }
                    break;

                case 'Q':
                    {
                        buf[0] = pathParser.GetNumber();
                        for (int i = 1; i < 4; i++)
                            buf[i] = pathParser.ReadExpected(c);
                    
                        // The control point and end point go through m_quadCurveTo so that the
                        // flag records a quadratic curve.
                        m_quadCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            buf[0], buf[1], buf[2], buf[3]);
                    }
                    break;

                case 'T':
                    {
                        buf[0] = pathParser.GetNumber();
                        buf[1] = pathParser.ReadExpected(c);

                        // Only the end point is given, and m_quadShorCurveTo derives the control
                        // point from the previous curve.
                        m_quadShorCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            buf[0], buf[1]);
                    }
                    break;

                case 'S':
                    {
                        buf[0] = pathParser.GetNumber();
                        for (int i = 1; i < 4; i++)
                            buf[i] = pathParser.ReadExpected(c);
                        
                        // The second control point and end point are given, and m_shorCurveTo
                        // derives the first control point.
                        m_shorCurveTo(m_path, lastPoint.X, lastPoint.Y, 
                            buf[0], buf[1], buf[2], buf[3]);
                    }
                    break;

                case 'q':
                    {
                        buf[0] = pathParser.GetNumber();
                        for (int i = 1; i < 4; i++)
                            buf[i] = pathParser.ReadExpected(c);

                        m_quadCurveTo(m_path, lastPoint.X, lastPoint.Y,
                            lastPoint.X + buf[0], lastPoint.Y + buf[1], lastPoint.X + buf[2],
                                lastPoint.Y + buf[3]);
                    }
                    break;

                case 't':
                    {
                        buf[0] = pathParser.GetNumber();
                        buf[1] = pathParser.ReadExpected(c);

                        m_quadShorCurveTo(m_path, lastPoint.X, lastPoint.Y, 
                            lastPoint.X + buf[0], lastPoint.Y + buf[1]);
                    }
                    break;

                case 's':
                    {
                        buf[0] = pathParser.GetNumber();
                        for (int i = 1; i < 4; i++)
                            buf[i] = pathParser.ReadExpected(c);

                        m_shorCurveTo(m_path, lastPoint.X, lastPoint.Y, 
                            lastPoint.X + buf[0], lastPoint.Y + buf[1], lastPoint.X + buf[2],
                                lastPoint.Y + buf[3]);
                    }
                    break;

                case 'Z':
                case 'z':
                    {
                        // CloseFigure adds no point, so lastCount still matches and the figure
                        // start set here stays the current point for the next command.
                        m_path.CloseFigure();
                        lastPoint = startPoint;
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
                // The listed letters share the default branch and, like any other unknown
                // character, throw ArgumentException. Segments added before the bad command remain
                // in m_path.
                default:
                    {
                        // Unknown command character, throw exception.
                        throw new ArgumentException("Invalid argument supplied to ParsePathData()\n");
                    }
            }
        }

        // Returns true once the parser reports no further command; only a null string returns
        // false.
        return true;
    }

    // Add a bezier curve to graphics path object.
    private static void AddCurveToGraphicsPath(GraphicsPath path, float x0, float y0, float x1,
        float y1, float x2, float y2, float x3, float y3)
    {
        path.AddBezier(x0, y0, x1, y1, x2, y2, x3, y3);
        // Marks the last curve as cubic so that a following S or s may mirror its second control
        // point. The flag is static, so every call and every path this class fills shares it. Its
        // value at the start of a parse is left over from the last curve added anywhere.
        s_firstPoint = true;
    }

    /// <summary>
    /// Smooth cubic: the first control point defaults to the current point (x0,y0). When the last
    /// curve was cubic, it becomes the mirror of that curve's second control point instead.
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
            // Type 3 is a curve point with no flags. After CloseFigure, the last type also carries
            // the close-subpath bit and no longer equals 3, so no mirroring follows a Z.
            if (pathData.Types[pathData.Points.Length - 1] == 3) // bezier
            {
                // Points[Length-2] is the second control point of that curve. Mirroring it through
                // the current point turns control (8,0) about (10,0) into (12,0).
                buf_x = 2 * x0 - pathData.Points[pathData.Points.Length - 2].X;
                buf_y = 2 * y0 - pathData.Points[pathData.Points.Length - 2].Y;
            }
        }
        AddCurveToGraphicsPath(path, x0, y0, buf_x, buf_y, x1, y1, x2, y2);
    }

    private static void m_quadCurveTo(GraphicsPath path, float x0, float y0, float x1,
        float y1, float x2, float y2) 
    {
        ArcDrawing.AddQuadraticCurve(path, x0, y0, x1, y1, x2, y2);
        // Clearing the flag marks the last curve as quadratic, which is what a following T or t
        // checks for.
        s_firstPoint = false;
    }

    /// <summary>
    /// Smooth quadratic: the control point defaults to the current point. When the previous curve
    /// was quadratic, it becomes the mirror of that curve's control point, rebuilt from the stored
    /// points.
    /// </summary>
    private static void m_quadShorCurveTo(GraphicsPath path, float x0, float y0, float x1,
        float y1) 
    {
        float buf_x, buf_y;

        buf_x=x0;
        buf_y = y0;

        PathData pathData = path.PathData;

        if (!s_firstPoint && pathData.Points.Length > 0)
        {
            if (pathData.Types[pathData.Points.Length - 1] == 3) // bezier
            {
                PointF p1 = pathData.Points[pathData.Points.Length - 1];
                PointF p2 = pathData.Points[pathData.Points.Length - 2];

                // The stored curve is read as a cubic. If its second control point is (end +
                // 2·Q)/3, then (3·p2 − p1)/2 gives back Q. For a curve from (0,0) with Q (5,10)
                // ending at (10,0), p2 ≈ (6.67, 6.67), which gives (5,10). That point is then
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
