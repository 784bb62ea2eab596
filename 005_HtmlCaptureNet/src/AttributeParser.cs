/*
 * Turns attribute text into typed values for shape elements: booleans, invariant-culture floats,
 * transform lists composed onto a GDI+ Matrix, and point lists drawn as connected lines into a
 * GraphicsPath. The remaining methods pass the string to parsers on other types. Every method
 * reports success through its bool result and writes through a ref argument or the passed path. A
 * false result can follow a partial write, because transforms and points are applied as they are
 * read.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;

internal sealed class AttributeParser
{
    public AttributeParser()
    {
    }

    /// <summary>
    /// Only the exact lowercase words true and false are accepted, after trimming. "True", "1" or
    /// null return false and leave bval as it was.
    /// </summary>
    public static bool TryParseBool(string sval, ref bool bval)
    {
        if (sval != null)
        {
            sval = sval.Trim();
            if (sval == "true")
            {
                bval = true;
            }
            else if (sval == "false")
            {
                bval = false;
            }
            else
            {
                return false;
            }
            return true;
        }
        return false;
    }

    public static bool TryParseFloat(string sval, ref float fVal)
    {
        if (sval != null)
        {
            sval = sval.Trim();
            try
            {
                // Culture-invariant parse. Overflowing or malformed text returns false without
                // changing fVal.
                fVal = float.Parse(sval, System.Globalization.CultureInfo.InvariantCulture);
            }
            catch
            {
                return false;
            }
            return true;
        }
        return false;
    }

    /// <summary>
    /// Applies each function in order onto the matrix passed in, so callers should pass an identity
    /// or existing matrix. A later "matrix(...)" is composed with the earlier steps. An empty or blank
    /// string returns true with mtx unchanged.
    /// </summary>
    public static bool TryParseTransform(string strTransform, ref Matrix mtx)
    {
        if (strTransform == null)
        {
            return false;
        }
        // startIndex walks the string once. Each pass of the outer loop consumes one name(args)
        // function and the whitespace after it.
        int startIndex = 0;
        // One buffer serves every function and is refilled from position 0 each time. A seventh
        // number inside one pair of parentheses overflows it, and the catch below turns that into
        // false.
        float[] args = new float[6];
        while (startIndex < strTransform.Length)
        {
            while (((startIndex < strTransform.Length) && char.IsWhiteSpace(strTransform[startIndex])) && char.IsWhiteSpace(strTransform[startIndex]))
            {
                startIndex++;
            }
            StringBuilder builder = new StringBuilder();
            int capacity = 0;
            while (startIndex < strTransform.Length)
            {
                char ch = strTransform[startIndex];
                if (!char.IsLetterOrDigit(ch) && (ch != '-'))
                {
                    break;
                }
                builder.Append(strTransform[startIndex++]);
                capacity++;
            }
            // Names of 32 or more characters are refused before the parenthesis is looked for.
            if (builder.Length >= 0x20)
            {
                return false;
            }
            while ((startIndex < strTransform.Length) && char.IsWhiteSpace(strTransform[startIndex]))
            {
                startIndex++;
            }
            if ((startIndex >= strTransform.Length) || (strTransform[startIndex] != '('))
            {
                return false;
            }
            startIndex++;
            // The arguments run to the first ')' after '('. A missing ')' gives -1 and empty
            // parentheses give num3 == startIndex, so both fail.
            int num3 = strTransform.IndexOf(')', startIndex);
            if (num3 <= startIndex)
            {
                return false;
            }
            string str = strTransform.Substring(startIndex, num3 - startIndex);
            int index = 0;
            try
            {
                // Spaces, line breaks, tabs and commas may be mixed, and empty pieces from
                // repeated separators are skipped, so "1, 2" and "1 2" both give two numbers.
                foreach (string str2 in str.Split(new char[] { ' ', '\r', '\n', '\t', ',' }))
                {
                    if (str2 != string.Empty)
                    {
                        args[index++] = float.Parse(str2, System.Globalization.CultureInfo.InvariantCulture);
                    }
                }
            }
            catch
            {
                return false;
            }
            startIndex = num3 + 1;
            // The GDI+ Matrix calls below use the default MatrixOrder.Prepend, so each later
            // function is applied to points before the earlier ones.
            if (builder.ToString() == "matrix")
            {
                if (index != 6)
                {
                    return false;
                }
                mtx.Multiply(new Matrix(args[0], args[1], args[2], args[3], args[4], args[5]));
            }
            else if (builder.ToString() == "translate")
            {
                // With one argument the shift is horizontal only, so translate(10) becomes
                // Translate(10, 0).
                if (index == 1)
                {
                    args[1] = 0f;
                }
                else if (index != 2)
                {
                    return false;
                }
                mtx.Translate(args[0], args[1]);
            }
            else if (builder.ToString() == "scale")
            {
                // With one argument both axes scale alike, so scale(2) becomes Scale(2, 2).
                if (index == 1)
                {
                    args[1] = args[0];
                }
                else if (index != 2)
                {
                    return false;
                }
                mtx.Scale(args[0], args[1]);
            }
            else if (builder.ToString() == "rotate")
            {
                // One argument rotates about the origin by that many degrees. Three rotate by the
                // first about the point given by the second and third, as in rotate(90 5 5).
                switch (index)
                {
                    case 1:
                    case 3:
                        if (index == 3)
                        {
                            mtx.RotateAt(args[0], new PointF(args[1], args[2]));
                        }
                        else
                        {
                            mtx.Rotate(args[0]);
                        }
                        break;

                    default:
                        return false;
                }
            }
            else if (builder.ToString() == "skewX")
            {
                // The value goes to Shear as the x factor with 0 for y. skewY below does the
                // reverse.
                if (index != 1)
                {
                    return false;
                }
                mtx.Shear(args[0], 0f);
            }
            else
            {
                // Any name not matched above ends here with false, including an empty name from
                // text such as "(1)".
                if (!(builder.ToString() == "skewY"))
                {
                    return false;
                }
                if (index != 1)
                {
                    return false;
                }
                mtx.Shear(0f, args[0]);
            }
            while ((startIndex < strTransform.Length) && char.IsWhiteSpace(strTransform[startIndex]))
            {
                startIndex++;
            }
        }
        return true;
    }

    /// <summary>
    /// Reads numbers in pairs as x,y points. From the second point on, each point adds a line from
    /// the previous one, so "0,0 10,0 10,10" adds (0,0)-(10,0) and (10,0)-(10,10). A single point
    /// adds nothing. A trailing unpaired number is read into x and not used. Both cases still
    /// return true.
    /// </summary>
    public static bool TryParsePoints(string strPath, GraphicsPath path)
    {
        if (strPath == null)
        {
            return false;
        }
        if (path == null)
        {
            return false;
        }
        string[] strArray;
        // flag is true while the next number is an x. flag2 stays true until the first full point
        // is read, so that point only sets the start.
        bool flag = true;
        bool flag2 = true;
        float x = 0f;
        float y = 0f;
        float num3 = 0f;
        float num4 = 0f;

        PerfTimer.StartTimer(StringTable.ResolveString(-1508994834));
        try
        {
            strArray = strPath.Split(new char[] { ' ', '\n', '\r', '\t', ',' });
        }
        catch
        {
            return false;
        }
        try
        {
            foreach (string str in strArray)
            {
                if (str != string.Empty)
                {
                    if (flag)
                    {
                        x = float.Parse(str, System.Globalization.CultureInfo.InvariantCulture);
                        flag = false;
                        continue;
                    }
                    y = float.Parse(str, System.Globalization.CultureInfo.InvariantCulture);
                    if (!flag2)
                    {
                        path.AddLine(num3, num4, x, y);
                    }
                    else
                    {
                        flag2 = false;
                    }
                    num3 = x;
                    num4 = y;
                    flag = true;
                }
            }
        }
        catch
        {
            return false;
        }
        PerfTimer.StopTimer(StringTable.ResolveString(-1508994834));
        return true;
    }

    /// <summary>
    /// This method and the wrappers below pass the text unchanged to parsers on the named types and
    /// return their result.
    /// </summary>
    public static bool TryParseFill(string strData, ref PatchVersion fill)
    {
        return PatchVersion.TryParse(strData, ref fill);
    }

    public static bool TryParseStroke(string strData, ref Measurement stroke)
    {
        return Measurement.TryParse(strData, ref stroke);
    }

    public static bool TryParseFont(string strData, ref BoundsValue2 font)
    {
        return BoundsValue2.TryParseBounds(strData, ref font);
    }

    public static bool TryParseDash(string strData, ref CaptureOptions dash)
    {
        return CaptureOptions.TryParse(strData, ref dash);
    }

    public static bool TryParsePathData(string strPath, GraphicsPath path)
    {
        return PathDataParser3.ParsePathData(strPath, path);
    }

    public static bool TryParseStyle(string strData, ref CookieSession style)
    {
        return CookieSession.TryLoadCookie(strData, ref style);
    }
}
