/*
 * Parses four numbers into a rectangle of x, y, width and height.
 */
using System;
using System.Drawing;

internal struct ViewBox
{
    public bool IsSet;
    public System.Drawing.RectangleF Bounds;

    /// <summary>
    /// Tokens split on spaces, tabs, line breaks and commas, and empty tokens are skipped. Exactly
    /// four numbers are needed: fewer returns false, and a fifth overruns data, which is caught, as
    /// are parse errors. On failure viewBox is left untouched.
    /// </summary>
    public static bool TryParse(string text, ref ViewBox viewBox)
    {
        if (text == null)
        {
            return false;
        }

        try
        {
            float[] data = new float[4];
            int num = 0;

            foreach (string str in text.Split(new char[] { ' ', '\r', '\n', '\t', ',' }))
            {
                if (str != string.Empty) data[num++] = float.Parse(str, System.Globalization.CultureInfo.InvariantCulture);
            }

            if (num != 4)
            {
                return false;
            }

            viewBox.Bounds = new System.Drawing.RectangleF(data[0], data[1], data[2], data[3]);
            viewBox.IsSet = true;
            return true;
        }
        catch
        {
            return false;
        }
    }
}
