using System;
using System.Drawing;
using System.Text;
using System.Globalization;
using System.Drawing.Drawing2D;

/// <summary>
/// Parsers is a collection of static methods used to simplify and unify 
/// the logic used to convert between various types as well as parsing certain
/// strings commonly used by shared values in the HtmlCapture library.
/// </summary>
internal sealed class Parsers
{
    /// <summary>
    /// Parses the given string as a boolean true/false.
    /// </summary>
    /// <param name="str">string to parse</param>
    /// <param name="flag">flag of the boolean value parsed, false otherwise</param>
    /// <returns>true if string was successfully parsed as a boolean, false otherwise</returns>
    public static bool TryParseBool(string str, ref bool flag)
    {
        if (str == null)
        {
            return false;
        }
        else
        {
            // Surrounding whitespace is ignored, but the comparison below is case-sensitive, so
            // "True" and "TRUE" are rejected.
            str = str.Trim();
        }

        if (str == "true")
        {
            flag = true;
        }
        else if (str == "false")
        {
            flag = false;
        }
        else
        {
            // On failure, flag is left unchanged rather than being set to false.
            return false;
        }

        return true;
    }


    /// <summary>
    /// Parses the given string as a single floating point value.
    /// </summary>
    /// <param name="str">string to parse</param>
    /// <param name="number">float parsed from the string, 0.0f otherwise</param>
    /// <returns>true if string was successfully parsed as a float, false otherwise</returns>
    public static bool TryParseFloat(string str, ref float number)
    {
        if (str == null)
        {
            return false;
        }
        else
        {
            str = str.Trim();
        }

        try
        {
            // The decimal separator is always the dot, whatever the machine's settings. On
            // failure, number keeps its previous value.
            number = float.Parse(str, CultureInfo.InvariantCulture);
        }
        catch
        {
            return false;
        }

        return true;
    }


    /// <summary>
    /// Parses the given string as a transformation string.
    /// </summary>
    /// <param name="str">transform string to parse</param>
    /// <param name="matrix">matrix that was created from the transform string</param>
    /// <returns>true if transform was parsed</returns>
    public static bool TryParseTransform(string str, ref Matrix matrix)
    {
        // An empty or all-whitespace string skips the loop and returns true, leaving matrix
        // untouched.
        if (str == null)
        {
            return false;
        }

        int i = 0;
        // At most six arguments fit here. A seventh makes the indexer throw, and the catch below
        // returns false.
        float[] arguments = new float[6];

        while (i < str.Length)
        {
            while (i < str.Length && Char.IsWhiteSpace(str[i]))
            {
                i++;
            }

            StringBuilder sb = new StringBuilder();
            int letters = 0;

            // Letters, digits and '-' make up the command name, and the comparisons further down
            // are case-sensitive.
            while (i < str.Length && (Char.IsLetterOrDigit(str[i]) || str[i] == '-'))
            {
                sb.Append(str[i++]);
                letters++;
            }

            // Ignore the transform command if it has too many letters (most likely not a valid command)
            if (sb.Length >= 32)
            {
                return false;
            }

            while (i < str.Length && Char.IsWhiteSpace(str[i]))
            {
                i++;
            }

            if (i >= str.Length || str[i] != '(')
            {
                return false;
            }

            i++;
            int closeIndex = str.IndexOf(')', i);

            // This also rejects empty parentheses "()", because the closing bracket would sit
            // exactly at i.
            if (closeIndex <= i)
            {
                return false;
            }

            string[] argumentStrings = str.Substring(i, closeIndex - i).Split(' ', '\r', '\n', '\t', ',');
            int argumentCount = 0;

            try
            {
                // NOTE: handles sets of parameters that are prefixed by spaces (which is supported in SVG)
                foreach (string argString in argumentStrings)
                {
                    if (argString != string.Empty)
                    {
                        // Empty entries come from repeated separators such as ", " and are
                        // skipped. Only real numbers advance argumentCount.
                        arguments[argumentCount++] = float.Parse(argString, CultureInfo.InvariantCulture);
                    }
                }
            }
            catch
            {
                return false;
            }

            i = closeIndex + 1;

            // Check if its the "matrix(a, b, c, d, e, f)" command
            if (sb.ToString() == "matrix")
            {
                if (argumentCount != 6)
                {
                    return false;
                }

                // matrix() is composed with any commands applied before it in the same string. Every
                // command modifies the existing matrix, so a non-null matrix must be passed in.
                matrix.Multiply(new Matrix(arguments[0], arguments[1], arguments[2], arguments[3], arguments[4], arguments[5]));
            }
            else if (sb.ToString() == "translate")
            {
                if (argumentCount == 1)
                {
                    // A single translate value moves along x only. For example, "translate(5)"
                    // becomes a translation of (5, 0).
                    arguments[1] = 0.0f;
                }
                else if (argumentCount != 2)
                {
                    return false;
                }

                matrix.Translate(arguments[0], arguments[1]);
            }
            else if (sb.ToString() == "scale")
            {
                if (argumentCount == 1)
                {
                    // A single scale value is applied to both axes. For example, "scale(2)"
                    // becomes (2, 2).
                    arguments[1] = arguments[0];
                }
                else if (argumentCount != 2)
                {
                    return false;
                }

                matrix.Scale(arguments[0], arguments[1]);
            }
            else if (sb.ToString() == "rotate")
            {
                switch (argumentCount)
                {
                    case 1:
                    case 3:

                        if (argumentCount == 3)
                        {
                            // The three-argument form rotates by the angle in degrees around the
                            // point given by the second and third values.
                            matrix.RotateAt(arguments[0], new PointF(arguments[1], arguments[2]));
                        }
                        else
                        {
                            matrix.Rotate(arguments[0]);
                        }

                        break;

                    default:
                        return false;
                }
            }
            else if (sb.ToString() == "skewX")
            {
                if (argumentCount != 1)
                {
                    return false;
                }

                // The angle in degrees is converted to a shear factor via its tangent.
                matrix.Shear((float)Math.Tan(arguments[0] * Math.PI / 180.0), 0.0f);
            }
            else if (sb.ToString() == "skewY")
            {
                if (argumentCount != 1)
                {
                    return false;
                }

                matrix.Shear(0.0f, (float)Math.Tan(arguments[0] * Math.PI / 180.0));
            }
            else
            {
                // An unknown command name rejects the whole string. Commands already applied to
                // matrix stay applied.
                return false;
            }

            // Move past any whitespace columns
            while (i < str.Length && Char.IsWhiteSpace(str[i]))
            {
                i++;
            }
        }

        return true;
    }


    /// <summary>
    /// Parses the given string as a path that is appended into the given graphic path object.
    /// </summary>
    /// <param name="str">string that contains path</param>
    /// <param name="path">graphics path that will contain path</param>
    /// <returns>true if conversion was successful, false otherwise</returns>
    public static bool TryParsePath(string str, GraphicsPath path)
    {
        if (str == null)
        {
            return false;
        }

        if (path == null)
        {
            return false;
        }

        // Numbers are consumed in pairs to form points. resetPosition marks that the next number
        // is an x coordinate.
        bool resetPosition = true;
        bool closePath = true;
        float param1 = 0.0f;
        float param2 = 0.0f;
        float initialX = 0.0f;
        float initialY = 0.0f;

        PerformanceTimer2.Start(@"Debug.Static.SVG.Unimplemented.PathConvert");

        try
        {
            // Any mix of spaces, commas and line breaks separates the numbers. For example, "0,0
            // 10,0 10,10" yields three points.
            string[] paramArray = str.Split(new char[] { ' ', '\n', '\r', '\t', ',' });

            foreach (string currParam in paramArray)
            {
                if (currParam == string.Empty)
                {
                    continue;
                }

                if (resetPosition)
                {
                    param1 = Single.Parse(currParam, CultureInfo.InvariantCulture);
                    resetPosition = false;
                }
                else
                {
                    param2 = Single.Parse(currParam, CultureInfo.InvariantCulture);

                    // The first point only sets the start position. Each later point adds a line
                    // from the previous point, so three points add two lines.
                    if (!closePath)
                    {
                        path.AddLine(initialX, initialY, param1, param2);
                    }
                    else
                    {
                        closePath = false;
                    }

                    initialX = param1;
                    initialY = param2;
                    resetPosition = true;
                }
            }
        }
        catch
        {
            // Lines added before a bad number stay in path even though false is returned. A
            // trailing unpaired number is parsed but never drawn.
            return false;
        }

        PerformanceTimer2.Stop(@"Debug.Static.SVG.Unimplemented.PathConvert");
        return true;
    }


    /// <summary>
    /// Parses the given string as a version pair.
    /// </summary>
    /// <param name="str">string to parse</param>
    /// <param name="pair">value that was parsed</param>
    /// <returns>true if string was parsed</returns>
    public static bool TryParseLength(string str, ref VersionPair pair)
    {
        return VersionPair.TryParse(str, ref pair);
    }


    /// <summary>
    /// Parses the given string as a length value.
    /// </summary>
    /// <param name="str">string to parse</param>
    /// <param name="m">value that was parsed</param>
    /// <returns>true if string was parsed</returns>
    public static bool TryParsePaint(string str, ref LengthValue m)
    {
        return LengthValue.TryParseLength(str, ref m);
    }


    /// <summary>
    /// Parses the given string as an opacity.
    /// </summary>
    /// <param name="str">string to parse</param>
    /// <param name="opacity">opacity that was parsed</param>
    /// <returns>true if string was parsed</returns>
    public static bool TryParseOpacity(string str, ref Opacity opacity)
    {
        return Opacity.TryParse(str, ref opacity);
    }


    /// <summary>
    /// Parses the given string as a set of flags.
    /// </summary>
    /// <param name="str">string to parse</param>
    /// <param name="flags">flags that were parsed</param>
    /// <returns>true if string was parsed</returns>
    public static bool TryParseFontFamily(string str, ref ParsedFlags flags)
    {
        return ParsedFlags.TryParseFlags(str, ref flags);
    }


    /// <summary>
    /// Parses the given string as a "d" drawing attribute.
    /// </summary>
    /// <param name="str">string to parse</param>
    /// <param name="path">path that was parsed</param>
    /// <returns>true if string was parsed as a "d" attribute</returns>
    public static bool TryParsePathData(string str, GraphicsPath path)
    {
        return SvgPathParserFallback.ParseSvgPathData(str, path);
    }
    
    
    /// <summary>
    /// Parses the given string as a color.
    /// </summary>
    /// <param name="str">string to parse</param>
    /// <param name="result">color that was parsed</param>
    /// <returns>true if string was parsed as a color</returns>
    public static bool TryParseStroke(string str, ref ColorParseResult result)
    {
        return ColorParseResult.TryParseColor(str, ref result);
    }
}
