/*
 * Holds a length as parsed from text: the number as written, its unit kind and the same length
 * converted to pixels. TryParse reads a unit suffix, parses the rest as an invariant-culture float
 * and multiplies it by the unit's factor. The implicit conversions let a plain float stand for a
 * pixel length, and let the struct be used wherever a float is expected.
 */
using System;

internal struct LengthValue2
{
    public bool hasValue;
    public HandleKind unit;
    public float number;
    public float pixels;

    public LengthValue2(bool hasValue, HandleKind unit, float number, float pixels)
    {
        this.hasValue = hasValue;
        this.unit = unit;
        this.number = number;
        this.pixels = pixels;
    }

    /// <summary>
    /// A float becomes a value with unit None whose number and pixels are equal.
    /// </summary>
    public static implicit operator LengthValue2(float px)
    {           
        return new LengthValue2
        {
            hasValue = true,
            unit = HandleKind.None,
            number = px,
            pixels = px
        };
    }

    /// <summary>
    /// Only the pixel amount survives; the unit and number are dropped.
    /// </summary>
    public static implicit operator float(LengthValue2 v)
    {
        return v.pixels;
    }

    public static bool TryParse(string str, ref LengthValue2 v)
    {
        if (str == null)
        {
            return false;
        }
        HandleKind value = HandleKind.None;
        float num = 0f;
        float num2 = 0f;
        // TrimEnd with an empty array strips trailing white space before the suffix checks.
        str = str.TrimEnd(new char[0]);
        float num3 = 1f;
        // Every matched suffix except the Percent one is cut as two characters. Percent cuts one,
        // and no match keeps the whole string.
        int length = str.Length - 2;
        if (str.EndsWith(StringTable.ResolveString(-1508994681)))
        {
            value = HandleKind.Pixels;
        }
        else if (str.EndsWith(StringTable.ResolveString(-1508994674)))
        {
            value = HandleKind.Points;
            // The factors convert to pixels: 12 in Points gives 12 × 1.25 = 15 pixels, and 2 in
            // Inches gives 180. Em and Ex keep factor 1, so their pixels equal the number.
            num3 = 1.25f;
        }
        else if (str.EndsWith(StringTable.ResolveString(-1508994639)))
        {
            value = HandleKind.Picas;
            num3 = 15f;
        }
        else if (str.EndsWith(StringTable.ResolveString(-1508994632)))
        {
            value = HandleKind.Millimeters;
            num3 = 3.543307f;
        }
        else if (str.EndsWith(StringTable.ResolveString(-1508994653)))
        {
            value = HandleKind.Centimeters;
            num3 = 35.43307f;
        }
        else if (str.EndsWith(StringTable.ResolveString(-1508994646)))
        {
            value = HandleKind.Inches;
            num3 = 90f;
        }
        else if (str.EndsWith(StringTable.ResolveString(-1508994723)))
        {
            value = HandleKind.Em;
        }
        else if (str.EndsWith(StringTable.ResolveString(-1508994748)))
        {
            value = HandleKind.Ex;
        }
        else if (str.EndsWith(StringTable.ResolveString(-1508994737)))
        {
            value = HandleKind.Percent;
            length = str.Length - 1;
        }
        else
        {
            value = HandleKind.None;
            length = str.Length;
        }
        // A number that fails to parse returns false and leaves v unchanged.
        try
        {
            num = float.Parse(str.Substring(0, length), System.Globalization.CultureInfo.InvariantCulture);
        }
        catch
        {
            return false;
        }
        if (value == HandleKind.Percent)
        {
            // Percent is stored as a fraction with factor 1, so 50 in Percent gives number 0.5 and
            // pixels 0.5.
            num *= 0.01f;
        }
        num2 = num * num3;
        v.pixels = num2;
        v.number = num;
        v.unit = value;
        v.hasValue = true;
        return true;
    }
}
