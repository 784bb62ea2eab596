/*
 * Reads path command letters and their numbers through PathReader and adds a matching GraphicsPath
 * segment for each. Uppercase commands take absolute coordinates and lowercase ones offsets from
 * the current point. Smooth cubic and quadratic commands rebuild the implied first control point
 * by reading the last Bezier points back out of the path. They use a static flag to tell whether
 * those points came from a cubic or a quadratic command. Parsing stops with an exception at the
 * first unknown command letter.
 */
using System;

/// <summary>
/// Turns vector path command text into GraphicsPath segments. The pen position is taken from the
/// path's last point before each command, except after a move or a close, which set it themselves.
/// </summary>
internal sealed class PathDataParser2
{
    /// <summary>
    /// Static, so it is shared by all calls and carries over from one ParsePath run to the next.
    /// AddCubic sets it and AddQuadratic clears it, because both smooth helpers test the same
    /// type-3 point.
    /// </summary>
    private static bool lastWasCubic;

    public static bool ParsePath(string text, System.Drawing.Drawing2D.GraphicsPath path)
    {
        if (text == null)
        {
            return false;
        }

        // Operand scratch space; an arc uses the most, seven values.
        float[] data = new float[8];
        PathReader parser = new PathReader(text);
        System.Drawing.PointF current = new System.Drawing.PointF(0f, 0f);
        System.Drawing.PointF subpathStart = current;
        // Set by M and Z so the next pass keeps current rather than taking the path's last point.
        // Example: in M 10 10 L 20 10 Z l 5 0, the l starts from (10,10), the figure start, and
        // ends at (15,10), not at (25,10).
        bool keepCurrent = false;
        
        char op;
        
        while (parser.HasMore())
        {

            // Sync with the path so prior segments set the start point.
            if (path.PointCount > 0 && !keepCurrent)
            {
                current = path.GetLastPoint();
            }
            keepCurrent = false;

            op = parser.ReadCommand();

            switch (op)
            {
                case 'M':
                case 'm':
                    {
                        // A relative move is offset from the current point. StartFigure keeps the
                        // new figure from being joined to the previous one by a line.
                        current.X = (op == 'm') ? (current.X + parser.ReadNumber()) : parser.ReadNumber();
                        current.Y = (op == 'm') ? (current.Y + parser.ReadNextNumber(op)) : parser.ReadNextNumber(op);
                        path.StartFigure();
                        subpathStart = current;
                        keepCurrent = true;
                        break;
                    }
                case 'L':
                case 'l':
                    {
                        data[0] = parser.ReadNumber();
                        data[1] = parser.ReadNextNumber(op);
                        // Example: l 5 -2 from (10,10) adds a line to (15,8), while L 5 -2 goes to
                        // (5,-2).
                        path.AddLine(current.X, current.Y, (op == 'l') ? (current.X + data[0]) : data[0], (op == 'l') ? (current.Y + data[1]) : data[1]);
                        break;
                    }
                case 'H':
                case 'h':
                    {
                        data[0] = parser.ReadNumber();
                        path.AddLine(current.X, current.Y, (op == 'h') ? (current.X + data[0]) : data[0], current.Y);
                        break;
                    }
                case 'V':
                case 'v':
                    {
                        data[0] = parser.ReadNumber();
                        path.AddLine(current.X, current.Y, current.X, (op == 'v') ? (current.Y + data[0]) : data[0]);
                        break;
                    }
                case 'C':
                case 'c':
                    {
                        data[0] = parser.ReadNumber();
                        for (int i = 1; i < 6; i++)
                        {
                            data[i] = parser.ReadNextNumber(op);
                        }

                        // Example: c 1 2 3 4 5 6 from (10,10) gives controls (11,12) and (13,14)
                        // and the end point (15,16); all three points are offset from the same
                        // start.
                        AddCubic(path, current.X, current.Y, (op == 'c') ? (current.X + data[0]) : data[0], (op == 'c') ? (current.Y + data[1]) : data[1], (op == 'c') ? (current.X + data[2]) : data[2], (op == 'c') ? (current.Y + data[3]) : data[3], (op == 'c') ? (current.X + data[4]) : data[4], (op == 'c') ? (current.Y + data[5]) : data[5]);
                        break;
                    }
                case 'S':
                case 's':
                    {
                        data[0] = parser.ReadNumber();

                        for (int i = 1; i < 4; i++)
                        {
                            data[i] = parser.ReadNextNumber(op);
                        }

                        // Only the second control point and the end point are read; AddSmoothCubic
                        // derives the first control point.
                        AddSmoothCubic(path, current.X, current.Y, (op == 's') ? (current.X + data[0]) : data[0], (op == 's') ? (current.Y + data[1]) : data[1], (op == 's') ? (current.X + data[2]) : data[2], (op == 's') ? (current.Y + data[3]) : data[3]);
                        break;
                    }
                case 'Q':
                case 'q':
                    {
                        data[0] = parser.ReadNumber();
                        for (int i = 1; i < 4; i++)
                        {
                            data[i] = parser.ReadNextNumber(op);
                        }
                        AddQuadratic(path, current.X, current.Y, (op == 'q') ? (current.X + data[0]) : data[0], (op == 'q') ? (current.Y + data[1]) : data[1], (op == 'q') ? (current.X + data[2]) : data[2], (op == 'q') ? (current.Y + data[3]) : data[3]);
                        break;
                    }
                case 'T':
                case 't':
                    {
                        data[0] = parser.ReadNumber();
                        data[1] = parser.ReadNextNumber(op);
                        AddSmoothQuadratic(path, current.X, current.Y, (op == 't') ? (current.X + data[0]) : data[0], (op == 't') ? (current.Y + data[1]) : data[1]);
                        break;
                    }
                case 'A':
                case 'a':
                    {
                        data[0] = parser.ReadNumber();
                        for (int i = 1; i < 7; i++)
                        {
                            data[i] = parser.ReadNextNumber(op);
                        }

                        // The first three numbers pass through as floats and the next two are cut
                        // to int; only the final end point is offset in the relative form.
                        ArcPathBuilder2.AddEllipticalArc(path, current.X, current.Y, data[0], data[1], data[2], (int)data[3], (int)data[4], (op == 'a') ? (current.X + data[5]) : data[5], (op == 'a') ? (current.Y + data[6]) : data[6]);
                        break;
                    }
                case 'Z':
                case 'z':
                    {
                        path.CloseFigure();
                        current = subpathStart;
                        keepCurrent = true;
                        break;
                    }
                default:
                    {
                        // Segments added before the bad command stay in the path when this throws.
                        throw new System.ArgumentException(StringTable.ResolveString(-1508994350));
                    }
            }
        }

        // Empty text adds nothing and still returns true.
        return true;
    }
    private static void AddCubic(System.Drawing.Drawing2D.GraphicsPath path, float startX, float startY, float control1X, float control1Y, float control2X, float control2Y, float endX, float endY)
    {
        path.AddBezier(startX, startY, control1X, control1Y, control2X, control2Y, endX, endY);
        lastWasCubic = true;
    }
    /// <summary>
    /// Reflects the previous cubic's second control point, Points[len-2], through the start point,
    /// which is that cubic's end point. Example: start (10,10) with a prior control (8,6) gives a
    /// first control of (12,14). Without a preceding cubic, the first control point is the start
    /// itself.
    /// </summary>
    private static void AddSmoothCubic(System.Drawing.Drawing2D.GraphicsPath path, float startX, float startY, float control2X, float control2Y, float endX, float endY)
    {
        float x1;
        float y1;
        System.Drawing.Drawing2D.PathData pathData = path.PathData;
        x1 = startX;
        y1 = startY;

        // A point type of 3 is the GDI+ Bezier point type, so the last segment must be a Bezier as
        // well as come from a cubic command.
        if (lastWasCubic && (pathData.Points.Length > 0) && (pathData.Types[pathData.Points.Length - 1] == 3))
        {
            x1 = (2f * startX) - pathData.Points[pathData.Points.Length - 2].X;
            y1 = (2f * startY) - pathData.Points[pathData.Points.Length - 2].Y;
        }

        AddCubic(path, startX, startY, x1, y1, control2X, control2Y, endX, endY);
    }
    private static void AddQuadratic(System.Drawing.Drawing2D.GraphicsPath path, float startX, float startY, float controlX, float controlY, float endX, float endY)
    {
        ArcPathBuilder2.AddQuadraticBezier(path, startX, startY, controlX, controlY, endX, endY);
        lastWasCubic = false;
    }
    /// <summary>
    /// Treats the last Bezier as a quadratic raised to a cubic and solves cp2 = end + 2/3(Q − end)
    /// for Q = (3·cp2 − end)/2, then reflects Q through the start. Example: end (10,0) with cp2
    /// (8,2) gives Q = (7,3), and the new control is (13,−3).
    /// </summary>
    private static void AddSmoothQuadratic(System.Drawing.Drawing2D.GraphicsPath path, float startX, float startY, float endX, float endY)
    {
        float x1;
        float y1;
        x1 = startX;
        y1 = startY;
        System.Drawing.Drawing2D.PathData pathData = path.PathData;

        if (!lastWasCubic && (pathData.Points.Length > 0) && (pathData.Types[pathData.Points.Length - 1] == 3))
        {
            System.Drawing.PointF ep1 = pathData.Points[pathData.Points.Length - 1];
            System.Drawing.PointF ep2 = pathData.Points[pathData.Points.Length - 2];
            x1 = ((3f * ep2.X) - ep1.X) / 2f;
            y1 = ((3f * ep2.Y) - ep1.Y) / 2f;
            x1 = (2f * startX) - x1;
            y1 = (2f * startY) - y1;
        }

        AddQuadratic(path, startX, startY, x1, y1, endX, endY);
    }
}
