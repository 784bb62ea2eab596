/*
 * Pairs a color with a flag. TryParse returns false on null, fills the color through ColorTable,
 * and sets hasValue only on success, leaving font untouched.
 */
using System.Drawing;

internal struct ColorSpec2
{
    public bool hasValue;
    public FontSpec font;
    public Color color;
    public static bool TryParse(string text, ref ColorSpec2 spec)
    {
        if (text == null)
        {
            return false;
        }
        string A_2 = text;
        bool num = ColorTable.TryParseColor(A_2, ref spec.color);
        if (num)
        {
            spec.hasValue = true;
        }
        return num;
    }
}
