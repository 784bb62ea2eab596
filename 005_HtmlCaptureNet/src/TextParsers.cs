using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Text;

internal sealed class TextParsers
{
    /// <summary>
    /// Only the exact lowercase words "true" and "false" are accepted, after trimming; on failure
    /// value is left as it was.
    /// </summary>
    public static bool TryParseBool(string input, ref bool value)
    {
        if (input == null)
        {
            return false;
        }

        input = input.Trim();
        if (input == "true")
        {
            value = true;
        }
        else if (input == "false")
        {
            value = false;
        }
        else
        {
            return false;
        }
        return true;
    }

    //Returns the value of the parse, returns true if succesful.
    public static bool TryParseFloat(string input, ref float value)
    {
        if (input == null)
        {
            return false;
        }

        input = input.Trim();
        try
        {
            value = float.Parse(input, CultureInfo.InvariantCulture);
        }
        catch
        {
            return false;
        }
        return true;
    }
    /// <summary>
    /// Converts a transformation into a matrix.
    /// </summary>
    public static bool TryParseTransform(string input, ref Matrix matrix)
    {
        if (input == null)
        {
            return false;
        }

        //values is an maximum array large enough to fit any of the transform numbers inside.
        float[] values = new float[6];
        int valuesAt = 0;

        int i = 0;
        while (i < input.Length)
        {
            //find the transform type...assume correct syntax (for order and characters)
            while (i < input.Length && char.IsWhiteSpace(input[i]))
                ++i;

            StringBuilder type = new StringBuilder();
            int transformLength = 0;
            while (i < input.Length && (char.IsLetterOrDigit(input[i]) || input[i] == '-'))
            {
                //Keep adding letters on ;)
                type.Append(input[i++]);
                ++transformLength;
            }

            if (type.Length >= 32)
            {
                //Sanity check...no known transform name is this long
                return false;
            }
            
            while (i < input.Length && char.IsWhiteSpace(input[i]))
                ++i; //jump whitespaces

            // Every transform name must be followed by "(", possibly after whitespace.
            if (i >= input.Length || input[i] != '(')
            {
                //error...all transforms are made of the form "transformer(inputs)"
                return false;
            }
            ++i; //goto next character

            // The first ")" after the "(" ends the argument list; nested parentheses are not
            // supported.
            int parenEnd = input.IndexOf(')', i); //get end of the "transformer(" string
            
            //if the parenthesis end is less than or equal to the start, or the parenthesis 
            //has no matching value...invalid syntax.
            if (parenEnd <= i)
            {
                return false;
            }

            //find substring of what's inside the parenthesis 
            string seperator = input.Substring(i, parenEnd - i);
            int floatAt = 0;

            try
            {
                //seperate the float inputs by spaces, \r \n, \t, or commas
                string[] seperators = seperator.Split(' ', '\r', '\n', '\t', ',');
                foreach (string s in seperators)
                {
                    // Splitting on several separators leaves empty entries, for example "1, 2"
                    // gives "1", "" and "2"; these are skipped.
                    if (s == string.Empty)
                    {
                        continue;
                    }

                    values[floatAt++] = float.Parse(s, CultureInfo.InvariantCulture);
                }
            }
            catch
            {
                //invalid number or too many numbers...the transform can't be read.
                return false;
            }

            //goto next transform...after the parenthesis
            i = parenEnd + 1;
            string typeString = type.ToString();
            // "matrix" is composed with the transforms before it in the same list, like the others.
            if (typeString == "matrix")
            {
                if (floatAt != 6) return false; //Matrix form is defined as a 6 float 2d transformation matrix
                matrix.Multiply(new Matrix(values[0], values[1], values[2], values[3], values[4], values[5]));
            }
            else if (typeString == "translate")
            {
                // translate(5) is read as translate(5, 0).
                if (floatAt == 1)
                    values[1] = 0; //if only one input is given, assume y translation is 0
                else if (floatAt != 2)
                    return false; //error...2 floats for x,y translation

                // Matrix.Translate, Scale, Rotate and Shear prepend by default, so each later
                // transform applies before the earlier ones, in the order a nested list of
                // transforms needs.
                matrix.Translate(values[0], values[1]);
            }
            else if (typeString == "scale")
            {
                // scale(2) is read as scale(2, 2).
                if (floatAt == 1)
                    values[1] = values[0]; //assume uniform scaling
                else if (floatAt != 2)
                    return false;//error...needs 2 floats for x,y scale

                matrix.Scale(values[0], values[1]);
            }
            else if (typeString == "rotate")
            {
                // rotate takes either an angle, or an angle plus a centre point, as in rotate(90
                // 10 20).
                if (floatAt != 1 && floatAt != 3)
                    return false; //error...wrong number of floats

                // RotateAt rotates about (values[1], values[2]) rather than the origin.
                bool rotateAt = floatAt == 3; //if we have more than 1 input, we need to rotate at the values specified
                if (rotateAt)
                    matrix.RotateAt(values[0], new PointF(values[1], values[2])); //rotate at a specified point
                else
                    matrix.Rotate(values[0]); //just normally rotate
            }
            else if (typeString == "skewX")
            {
                if (floatAt != 1) return false; //error...needs 1 float number
                matrix.Shear((float)Math.Tan(values[0] * Math.PI / 180.0), 0);
            }
            else if (typeString  == "skewY")
            {
                if (floatAt != 1) return false; //error...needs 1 float number
                matrix.Shear(0.0f, (float)Math.Tan(values[0] * Math.PI / 180.0));
            }
            else
            {
                return false; //invalid transform type
            }

            //goto next transformation...the function starts again from here and scans for each transformation.
            while (i < input.Length && char.IsWhiteSpace(input[i]))
                ++i;
        } //end of while loop...

        return true; //parsed correctly!
    }

    /// <summary>
    /// Reads "x,y x,y ..." pairs and adds a line between each pair of consecutive points to result.
    /// With a single point nothing is added; a trailing unpaired x is ignored.
    /// </summary>
    public static bool TryParsePolyline(string input, GraphicsPath result)
    {
        if (input == null)
        {
            return false;
        }
        if (result == null)
        {
            return false;
        }

        bool first = true; /*next number is the x of a point*/
        bool firstLine = true; /*has the first point been read*/

        float x1 = 0;
        float y1 = 0;

        float lastX = 0;
        float lastY = 0;

        ProfileTimer.Start("ParsePath");

        try
        {
            // Any mix of spaces, commas and line breaks separates numbers, so "0,10 10,10" and "0
            // 10 10 10" give the same points.
            string[] splits = input.Split(new char[] {' ', '\n', '\r', '\t', ','});
            foreach (string number in splits)
                {
                	if(number == string.Empty)
                        continue;

                    if (first) //x coordinate of the next point
                    {
                        lastX = float.Parse(number, CultureInfo.InvariantCulture);
                        first = false;
                    }
                    else
                    {
                        //multiple points can be given one after another
                        //example: 0,10 10,10 10,20...
                        //first iteration evaluates line from 0,10 to 10,10
                        //second iteration evaluates line from 10,10 to 10,20

                        //get y point
                        lastY = float.Parse(number, CultureInfo.InvariantCulture);

                        //connect to the previous point, if there is one
                        if (!firstLine)
                        {
                            // Lines already added stay in result even if a later number fails to
                            // parse and the method returns false.
                            result.AddLine(x1, y1, lastX, lastY);
                        }
                        else
                        {
                            firstLine = false; //just continue if we only have 1 point
                        }

                        x1 = lastX;
                        y1 = lastY;

                        first = true; //need more points for another line
                    }
                }
        }
        catch
        {
            return false;
        }

        ProfileTimer.Stop("ParsePath");

        return true;
    }

    public static bool TryParseValueSpec(string input, ref VersionNumber2 value)
    {
        return VersionNumber2.TryParse(input, ref value);
    }

    public static bool TryParsePenSpec(string input, ref LengthValue2 value)
    {
        return LengthValue2.TryParse(input, ref value);
    }

    public static bool TryParseNumericSpec(string input, ref ViewBox value)
    {
        return ViewBox.TryParse(input, ref value);
    }

    public static bool TryParseIconSpec(string input, ref BorderSpec value)
    {
        return BorderSpec.TryParse(input, ref value);
    }

    public static bool TryParsePathSpec(string input, GraphicsPath result)
    {
        return PathDataParser2.ParsePath(input, result);
    }

    public static bool TryParseDimensionSpec(string input, ref ParsedShade value)
    {
        return ParsedShade.TryParseShade(input, ref value);
    }
}
