/// <summary>
/// A length value read from text with an optional unit suffix. TryParse strips the suffix, parses
/// the number with the invariant culture, divides percentages by 100 and multiplies by a per-unit
/// factor. Value holds the scaled number and amount holds the unscaled one. A float converts
/// implicitly to a unitless Measurement, and back to its Value.
/// </summary>
internal struct Measurement
{
    public bool HasValue;

    public LengthUnit2 Unit;

    /// <summary>
    /// The number as written, after the percent division but before unit scaling.
    /// </summary>
    public float amount;

    /// <summary>
    /// The number times the unit factor; the implicit float conversion returns this.
    /// </summary>
    public float Value;

    public static implicit operator Measurement(float value)
    {
        Measurement result = default(Measurement);
        result.HasValue = true;
        result.Unit = LengthUnit2.None;
        result.Value = value;
        result.amount = value;
        return result;
    }

    public static implicit operator float(Measurement measurement)
    {
        return measurement.Value;
    }

    public static bool TryParse(string text, ref Measurement result)
    {
        if (text == null)
        {
            return false;
        }

        LengthUnit2 unit = LengthUnit2.None;
        float number = 0f;
        float value = 0f;
        text = text.TrimEnd();
        float scale = 1f;
        // Every matched suffix except Percent drops the last two characters before parsing.
        // Percent drops one, and with no suffix the whole text is parsed.
        int numberLength = text.Length - 2;
        if (text.EndsWith(StringTable.ResolveString(-1508994681)))
        {
            unit = LengthUnit2.Pixels;
        }
        else if (text.EndsWith(StringTable.ResolveString(-1508994674)))
        {
            unit = LengthUnit2.Points;
            scale = 1.25f;
        }
        else if (text.EndsWith(StringTable.ResolveString(-1508994639)))
        {
            unit = LengthUnit2.Picas;
            scale = 15f;
        }
        else if (text.EndsWith(StringTable.ResolveString(-1508994632)))
        {
            unit = LengthUnit2.Millimeters;
            scale = 3.543307f;
        }
        else if (text.EndsWith(StringTable.ResolveString(-1508994653)))
        {
            unit = LengthUnit2.Centimeters;
            scale = 35.43307f;
        }
        else if (text.EndsWith(StringTable.ResolveString(-1508994646)))
        {
            unit = LengthUnit2.Inches;
            scale = 90f;
        }
        else if (text.EndsWith(StringTable.ResolveString(-1508994723)))
        {
            unit = LengthUnit2.Em;
        }
        else if (text.EndsWith(StringTable.ResolveString(-1508994748)))
        {
            unit = LengthUnit2.Ex;
        }
        else if (text.EndsWith(StringTable.ResolveString(-1508994737)))
        {
            unit = LengthUnit2.Percent;
            numberLength = text.Length - 1;
        }
        else
        {
            unit = LengthUnit2.None;
            numberLength = text.Length;
        }

        try
        {
            // float.Parse uses the invariant culture, so the decimal separator is always a period;
            // any parse failure returns false and leaves result unchanged.
            number = float.Parse(text.Substring(0, numberLength), System.Globalization.CultureInfo.InvariantCulture);
        }
        catch
        {
            return false;
        }

        if (unit == LengthUnit2.Percent)
        {
            number *= .01f;
        }

        // Example: 3 followed by the Inches suffix parses 3, giving amount 3 and Value 270. A 50
        // with the Percent suffix gives amount and Value 0.5. Em and Ex keep scale 1.
        value = number * scale;
        result.Value = value;
        result.amount = number;
        result.Unit = unit;
        result.HasValue = true;
        return true;
    }
}
