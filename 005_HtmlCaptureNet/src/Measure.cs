/// <summary>
/// Holds a length parsed from text: the number as written, its unit, and that number multiplied by
/// a per-unit scale. TryParseMeasure returns false for null or unparsable text. Otherwise it picks
/// the unit from the text's ending and parses the rest with the invariant culture, so '.' is the
/// decimal point regardless of locale. The implicit conversions let a plain float act as a unitless
/// measure and let a measure be used directly as its scaled value.
/// </summary>
internal struct Measure {
    public bool HasValue;
    public Alignment2 Unit;
    public float RawValue;
    public float PixelValue;

    public static implicit operator Measure(float value) {
        Measure measure = default(Measure);
        measure.HasValue = true;
        measure.Unit = Alignment2.None;
        measure.PixelValue = value;
        measure.RawValue = value;
        return measure;
    }

    public static implicit operator float(Measure measure) {
        return measure.PixelValue;
    }

    public static bool TryParseMeasure(string text, ref Measure measure) {
        if (text == null) {
            return false;
        }
        Alignment2 unit = Alignment2.None;
        float rawValue = 0f;
        float pixelValue = 0f;
        text = text.TrimEnd();
        float scale = 1f;
        // The default number length assumes a two-character suffix; only the percent branch (one
        // character) and the no-suffix branch (the whole text) change it. The branches are tried
        // in order, so the first suffix that matches wins.
        int numberLength = text.Length - 2;
        if (text.EndsWith(StringTable.ResolveString(-1508994681))) {
            unit = Alignment2.Px;
        } else if (text.EndsWith(StringTable.ResolveString(-1508994674))) {
            unit = Alignment2.Pt;
            // For example, a raw value of 12 in this unit gives PixelValue 12 * 1.25 = 15. Em and
            // Ex keep a scale of 1, so their PixelValue equals the raw number.
            scale = 1.25f;
        } else if (text.EndsWith(StringTable.ResolveString(-1508994639))) {
            unit = Alignment2.Pc;
            scale = 15f;
        } else if (text.EndsWith(StringTable.ResolveString(-1508994632))) {
            unit = Alignment2.Mm;
            scale = 3.543307f;
        } else if (text.EndsWith(StringTable.ResolveString(-1508994653))) {
            unit = Alignment2.Cm;
            scale = 35.43307f;
        } else if (text.EndsWith(StringTable.ResolveString(-1508994646))) {
            unit = Alignment2.In;
            scale = 90f;
        } else if (text.EndsWith(StringTable.ResolveString(-1508994723))) {
            unit = Alignment2.Em;
        } else if (text.EndsWith(StringTable.ResolveString(-1508994748))) {
            unit = Alignment2.Ex;
        } else if (text.EndsWith(StringTable.ResolveString(-1508994737))) {
            unit = Alignment2.Percent;
            numberLength = text.Length - 1;
        } else {
            unit = Alignment2.None;
            numberLength = text.Length;
        }
        try {
            rawValue = float.Parse(text.Substring(0, numberLength), System.Globalization.CultureInfo.InvariantCulture);
        } catch {
            return false;
        }
        if (unit == Alignment2.Percent) {
            // Percent values are stored as fractions: 50 becomes RawValue 0.5, and with a scale of
            // 1 the PixelValue is 0.5 as well.
            rawValue *= 0.01f;
        }
        pixelValue = rawValue * scale;
        measure.PixelValue = pixelValue;
        measure.RawValue = rawValue;
        measure.Unit = unit;
        measure.HasValue = true;
        return true;
    }
}
