/*
 * Converts attribute strings into typed values: booleans, invariant-culture floats, transform
 * lists composed into a Matrix, and point lists drawn as connected lines into a GraphicsPath. The
 * remaining methods forward to the parse methods of other value types, and path data goes to
 * PathDataParserCompat. The methods written out here return false on null input. A ref target is
 * written only once parsing reaches it, so callers should put a default in the variable before the
 * call.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;

sealed class AttributeParser2 : Object
{
    /// <summary>
    /// Parse any boolean string into the corresponding bool value.
    /// Possible values: true, false.
    /// </summary>
    public static bool TryParseBool(string booleanAttr, ref bool attr)
    {
        // Matching is case-sensitive after trimming, so "True" or "1" is rejected and attr keeps
        // its previous value.
        if (booleanAttr == null)
            return false;

        booleanAttr = booleanAttr.Trim();

        if (booleanAttr == "true")
            attr = true;
        else if (booleanAttr == "false")
            attr = false;
        else // Invalid value!
            return false;

        return true;
    }

    /// <summary>
    /// Parse any valid float in .Net framework.
    /// </summary>
    public static bool TryParseFloat(string floatAttr, ref float attr)
    {
        if (floatAttr == null)
            return false;

        floatAttr = floatAttr.Trim();

        try
        {
            // The decimal separator is always the dot, whatever the thread culture. On failure
            // attr keeps its old value.
            attr = float.Parse(floatAttr, System.Globalization.CultureInfo.InvariantCulture);
        }
        catch
        {
            return false;
        }

        return true;
    }

    /// <summary>
    /// Parse any valid transform attribute.
    /// </summary>
    public static bool TryParseTransform(string transformAttr, ref Matrix attr)
    {
        if (transformAttr == null)
            return false;

        // The string is scanned left to right as a list of name(args) commands. Each command is
        // applied to attr with the Matrix default prepend order, so points are moved by the last
        // command first, then by earlier ones, then by the matrix attr held on entry. An empty
        // string leaves attr untouched and returns true. A whitespace-only string fails because it
        // yields an empty command name. Commands applied before a failing one stay in attr.
        int i = 0;
        // Shared by every command in the string and never cleared, which is why translate and
        // scale fill the second slot themselves when given one number.
        float[] transformParams = new float[6];
        while (i < transformAttr.Length)
        {
            // Skip starting whitespace in the attribute string.
            while (i < transformAttr.Length && Char.IsWhiteSpace(transformAttr[i]))
                i++;

            int starti = i;
            // Command names are made of letters, digits and '-'. A name of 32 or more characters
            // is rejected here, and an empty name is rejected either by the '(' check or by the
            // final else.
            while (i < transformAttr.Length && (Char.IsLetterOrDigit(transformAttr[i]) || transformAttr[i] == '-'))
                i++;

            if (i - starti >= 32)
                return false;

            string transformCommand = transformAttr.Substring(starti, i - starti);

            while (i < transformAttr.Length && Char.IsWhiteSpace(transformAttr[i]))
                i++;

            // The name must be followed, after optional whitespace, by '('. A comma placed between
            // two commands fails here, because it leaves an empty name with no '(' after it.
            if (i >= transformAttr.Length || transformAttr[i] != '(')
                return false;

            i++;

            // endIndex <= i rejects both a missing ')' (IndexOf gives -1) and empty parentheses
            // such as "rotate()".
            int endIndex = transformAttr.IndexOf(')', i);
            if (endIndex <= i)
                return false;

            // Numbers may be separated by spaces, commas or line breaks in any mix, and empty
            // pieces from repeated separators are skipped. For example, "translate(10, 20)" splits
            // into "10", "" and "20", giving a count of 2. A seventh number overruns the six-slot
            // buffer, and the catch turns that into false as well.
            string[] parameters = transformAttr.Substring(i, endIndex - i).
                Split(new char[] { ' ', '\r', '\n', '\t', ',' });
            int paramCount = 0;
            try
            {
                foreach (string param in parameters)
                {
                    if (param != String.Empty)
                        transformParams[paramCount++] = float.Parse(param, System.Globalization.CultureInfo.InvariantCulture);
                }
            }
            catch // Not a number error received.
            {
                return false;
            }

            i = endIndex + 1;

            if (transformCommand == "matrix")
            {
                // matrix is composed with any commands before it in the same string.
                if (paramCount != 6)
                    return false;
                attr.Multiply(new Matrix(transformParams[0], transformParams[1], transformParams[2],
                    transformParams[3], transformParams[4], transformParams[5]));
            }
            else if (transformCommand == "translate")
            {
                // One number means no y offset: translate(5) becomes translate(5, 0).
                if (paramCount == 1)
                    transformParams[1] = 0;
                else if (paramCount != 2)
                    return false;
                attr.Translate(transformParams[0], transformParams[1]);
            }
            else if (transformCommand == "scale")
            {
                // A single factor scales both axes: scale(2) becomes scale(2, 2).
                if (paramCount == 1)
                    transformParams[1] = transformParams[0];
                else if (paramCount != 2)
                    return false;
                attr.Scale(transformParams[0], transformParams[1]);
            }
            else if (transformCommand == "rotate")
            {
                // Exactly one or three numbers are accepted. Matrix.Rotate and RotateAt read the
                // angle in degrees.
                if (paramCount != 1 && paramCount != 3)
                    return false;
                // rotate(<rotate-angle> <cx> <cy>) is equivalent to:
                // translate(<cx>, <cy>) rotate(<rotate-angle>) translate(-<cx>, -<cy>).
                if (paramCount == 3)
                    attr.RotateAt(transformParams[0], new PointF(transformParams[1], transformParams[2]));
                else
                    attr.Rotate(transformParams[0]);
            }
            else if (transformCommand == "skewX")
            {
                if (paramCount != 1)
                    return false;
                // The number goes straight to Matrix.Shear as the x shear factor, with no y shear;
                // skewY below does the reverse.
                attr.Shear(transformParams[0], 0);
            }
            else if (transformCommand == "skewY")
            {
                if (paramCount != 1)
                    return false;
                attr.Shear(0, transformParams[0]);
            }
            else // Invalid transform value.
                return false;

            // Skip ending whitespace in the attribute string.
            while (i < transformAttr.Length && Char.IsWhiteSpace(transformAttr[i]))
                i++;
        }

        return true;
    }
    /// <summary>
    /// Parse a valid polygon points string.
    /// </summary>
    public static bool TryParsePoints(string polygonAttr, GraphicsPath attr)
    {
        if (polygonAttr == null)
            return false;

        if (attr == null)
            return false;
        
        // hasX alternates between reading an x and a y. firstDot stays true until the first
        // complete pair, which only sets the start point. Every later pair adds a line from the
        // previous pair, so "0,0 10,0 10,10" adds (0,0)-(10,0) and (10,0)-(10,10). A single pair
        // draws nothing, a trailing unpaired x is ignored, and the figure is left open.
        bool hasX = true;
        bool firstDot = true;

        float x = 0;
        float y = 0;
        float start_x = 0;
        float start_y = 0;

        TimingStats.Start("ParsePoly");
        try
        {
            string[] parameters = polygonAttr.Split(new char[] { ' ', '\n', '\r', '\t', ',' });
            foreach (string param in parameters)
            {
                if (param != String.Empty)
                {
                    if (hasX)
                    {
                        x = float.Parse(param, System.Globalization.CultureInfo.InvariantCulture);
                        hasX = false;
                    }
                    else
                    {
                        y = float.Parse(param, System.Globalization.CultureInfo.InvariantCulture);

                        if (!firstDot)
                            attr.AddLine(start_x, start_y, x, y);
                        else
                            firstDot = false;

                        start_x = x;
                        start_y = y;

                        hasX = true;
                    }
                }
            }
        }
        catch // Not a number error received.
        {
            // A piece that is not a number makes the whole call return false, but lines added for
            // earlier pairs stay in attr.
            return false;
        }
        TimingStats.Stop("ParsePoly");

        return true;
    }

    /// <summary>
    /// This method and the three that follow only forward to the TryParse method of the target
    /// type, so null and error handling is whatever that type does.
    /// </summary>
    public static bool TryParseFyValue(string valueAttr, ref SemanticVersion attr)
    {
        return SemanticVersion.TryParse(valueAttr, ref attr);
    }

    public static bool TryParseUValue(string valueAttr, ref UnitValue attr)
    {
        return UnitValue.TryParse(valueAttr, ref attr);
    }

    public static bool TryParseHmValue(string valueAttr, ref RectangleValue attr)
    {
        return RectangleValue.TryParse(valueAttr, ref attr);
    }

    public static bool TryParseFtValue(string valueAttr, ref LayoutSpec attr)
    {
        return LayoutSpec.TryParse(valueAttr, ref attr);
    }

    /// <summary>
    /// Parse a valid path data string.
    /// </summary>
    public static bool TryParsePathData(string pathString, GraphicsPath m_path)
    {
        // A null string returns false. An unknown command letter makes PathDataParserCompat throw
        // ArgumentException instead of returning false, so callers must be ready for both
        // outcomes.
        return PathDataParserCompat.ParsePathData(pathString, m_path);
    }

    public static bool TryParseBoValue(string colorAttr, ref ColorSpec color)
    {
        return ColorSpec.TryParseColorSpec(colorAttr, ref color);
    }
}
