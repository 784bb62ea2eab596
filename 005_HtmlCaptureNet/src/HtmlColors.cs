/*
 * Converts between Color values and text. A static table maps names resolved through StringTable
 * to fixed colors. ToHtmlString formats a color's red, green and blue bytes through a format
 * string from the same table. TryParseColor accepts either a prefixed seven-character hex value or
 * one of the table's names. The static constructor fills the table once before either method can
 * run, and nothing writes to it afterwards, so every call reads the same shared map. Parsing never
 * reports why it failed: callers only get false and an unchanged color.
 */
using System.Collections.Generic;
using System.Drawing;

internal sealed class HtmlColors
{
    /// <summary>
    /// Keyed by exact text. The dictionary uses the default string comparer, which is ordinal and
    /// case-sensitive, so a name that differs from a key only in letter case is not found. The
    /// field is assigned only in the static constructor.
    /// </summary>
    private static Dictionary<string, Color> namedColors;

    /// <summary>
    /// The runtime runs this once, before the first access to any member of the class, so
    /// TryParseColor can read namedColors without a null check. If a ResolveString call throws
    /// here, the type fails to initialize and every later use of HtmlColors raises
    /// TypeInitializationException.
    /// </summary>
    static HtmlColors()
    {
        namedColors = new Dictionary<string, Color>();
        // Entries use the indexer rather than Add. If two ResolveString calls ever returned the
        // same text, the later assignment would replace the earlier one instead of throwing
        // ArgumentException. Color.Transparent has an alpha of zero. Every packed value below is
        // negative, so each of those has an alpha byte of at least 128.
        namedColors[StringTable.ResolveString(-1508991760)] = Color.Transparent;
        // Color.FromArgb(int) reads one packed 32-bit value as alpha in the top byte, then red,
        // green and blue. A value with the top bit set is negative as an int: for example
        // 0xFF102030 is -15720400 and unpacks to alpha 255, red 16, green 32, blue 48.
        namedColors[StringTable.ResolveString(-1508991771)] = Color.FromArgb(-984833);
        namedColors[StringTable.ResolveString(-1508991851)] = Color.FromArgb(-332841);
        namedColors[StringTable.ResolveString(-1508991866)] = Color.FromArgb(-16711681);
        namedColors[StringTable.ResolveString(-1508991861)] = Color.FromArgb(-8388652);
        namedColors[StringTable.ResolveString(-1508991814)] = Color.FromArgb(-983041);
        namedColors[StringTable.ResolveString(-1508991826)] = Color.FromArgb(-657956);
        namedColors[StringTable.ResolveString(-1508991918)] = Color.FromArgb(-6972);
        namedColors[StringTable.ResolveString(-1508991935)] = Color.FromArgb(-16777216);
        namedColors[StringTable.ResolveString(-1508991883)] = Color.FromArgb(-5171);
        namedColors[StringTable.ResolveString(-1508991904)] = Color.FromArgb(-16776961);
        namedColors[StringTable.ResolveString(-1508991979)] = Color.FromArgb(-7722014);
        namedColors[StringTable.ResolveString(-1508991996)] = Color.FromArgb(-5952982);
        namedColors[StringTable.ResolveString(-1508991992)] = Color.FromArgb(-2180985);
        namedColors[StringTable.ResolveString(-1508991944)] = Color.FromArgb(-10510688);
        namedColors[StringTable.ResolveString(-1508991960)] = Color.FromArgb(-8388864);
        namedColors[StringTable.ResolveString(-1508991525)] = Color.FromArgb(-2987746);
        namedColors[StringTable.ResolveString(-1508991541)] = Color.FromArgb(-32944);
        namedColors[StringTable.ResolveString(-1508991492)] = Color.FromArgb(-10185235);
        namedColors[StringTable.ResolveString(-1508991509)] = Color.FromArgb(-1828);
        namedColors[StringTable.ResolveString(-1508991592)] = Color.FromArgb(-2354116);
        // This packed value also appears under an earlier key, and another pair further down
        // shares a value too. Lookup by name is therefore one-way, and nothing in this class maps
        // a color back to a name.
        namedColors[StringTable.ResolveString(-1508991602)] = Color.FromArgb(-16711681);
        namedColors[StringTable.ResolveString(-1508991565)] = Color.FromArgb(-16777077);
        namedColors[StringTable.ResolveString(-1508991584)] = Color.FromArgb(-16741493);
        namedColors[StringTable.ResolveString(-1508991663)] = Color.FromArgb(-4684277);
        namedColors[StringTable.ResolveString(-1508991667)] = Color.FromArgb(-5658199);
        namedColors[StringTable.ResolveString(-1508991630)] = Color.FromArgb(-16751616);
        namedColors[StringTable.ResolveString(-1508991646)] = Color.FromArgb(-4343957);
        namedColors[StringTable.ResolveString(-1508991726)] = Color.FromArgb(-7667573);
        namedColors[StringTable.ResolveString(-1508991732)] = Color.FromArgb(-11179217);
        namedColors[StringTable.ResolveString(-1508991685)] = Color.FromArgb(-29696);
        namedColors[StringTable.ResolveString(-1508991702)] = Color.FromArgb(-6737204);
        namedColors[StringTable.ResolveString(-1508991291)] = Color.FromArgb(-7667712);
        namedColors[StringTable.ResolveString(-1508991285)] = Color.FromArgb(-1468806);
        namedColors[StringTable.ResolveString(-1508991238)] = Color.FromArgb(-7357297);
        namedColors[StringTable.ResolveString(-1508991337)] = Color.FromArgb(-12042869);
        namedColors[StringTable.ResolveString(-1508991357)] = Color.FromArgb(-13676721);
        namedColors[StringTable.ResolveString(-1508991297)] = Color.FromArgb(-16724271);
        namedColors[StringTable.ResolveString(-1508991317)] = Color.FromArgb(-7077677);
        namedColors[StringTable.ResolveString(-1508991398)] = Color.FromArgb(-60269);
        namedColors[StringTable.ResolveString(-1508991413)] = Color.FromArgb(-16728065);
        namedColors[StringTable.ResolveString(-1508991387)] = Color.FromArgb(-9868951);
        namedColors[StringTable.ResolveString(-1508991381)] = Color.FromArgb(-14774017);
        namedColors[StringTable.ResolveString(-1508991462)] = Color.FromArgb(-5103070);
        namedColors[StringTable.ResolveString(-1508991478)] = Color.FromArgb(-1296);
        namedColors[StringTable.ResolveString(-1508991452)] = Color.FromArgb(-14513374);
        namedColors[StringTable.ResolveString(-1508991018)] = Color.FromArgb(-65281);
        namedColors[StringTable.ResolveString(-1508991036)] = Color.FromArgb(-2302756);
        namedColors[StringTable.ResolveString(-1508990988)] = Color.FromArgb(-460545);
        namedColors[StringTable.ResolveString(-1508991001)] = Color.FromArgb(-10496);
        namedColors[StringTable.ResolveString(-1508991000)] = Color.FromArgb(-2448096);
        namedColors[StringTable.ResolveString(-1508991080)] = Color.FromArgb(-8355712);
        namedColors[StringTable.ResolveString(-1508991091)] = Color.FromArgb(-16744448);
        namedColors[StringTable.ResolveString(-1508991055)] = Color.FromArgb(-5374161);
        namedColors[StringTable.ResolveString(-1508991069)] = Color.FromArgb(-983056);
        namedColors[StringTable.ResolveString(-1508991152)] = Color.FromArgb(-38476);
        namedColors[StringTable.ResolveString(-1508991162)] = Color.FromArgb(-3318692);
        namedColors[StringTable.ResolveString(-1508991114)] = Color.FromArgb(-11861886);
        namedColors[StringTable.ResolveString(-1508991131)] = Color.FromArgb(-16);
        namedColors[StringTable.ResolveString(-1508991127)] = Color.FromArgb(-989556);
        namedColors[StringTable.ResolveString(-1508991203)] = Color.FromArgb(-1644806);
        namedColors[StringTable.ResolveString(-1508991230)] = Color.FromArgb(-3851);
        namedColors[StringTable.ResolveString(-1508991170)] = Color.FromArgb(-8586240);
        namedColors[StringTable.ResolveString(-1508991186)] = Color.FromArgb(-1331);
        namedColors[StringTable.ResolveString(-1508992805)] = Color.FromArgb(-5383962);
        namedColors[StringTable.ResolveString(-1508992821)] = Color.FromArgb(-1015680);
        namedColors[StringTable.ResolveString(-1508992773)] = Color.FromArgb(-2031617);
        namedColors[StringTable.ResolveString(-1508992789)] = Color.FromArgb(-329006);
        namedColors[StringTable.ResolveString(-1508992884)] = Color.FromArgb(-2894893);
        namedColors[StringTable.ResolveString(-1508992836)] = Color.FromArgb(-7278960);
        namedColors[StringTable.ResolveString(-1508992849)] = Color.FromArgb(-18751);
        namedColors[StringTable.ResolveString(-1508992929)] = Color.FromArgb(-24454);
        namedColors[StringTable.ResolveString(-1508992951)] = Color.FromArgb(-14634326);
        namedColors[StringTable.ResolveString(-1508992923)] = Color.FromArgb(-7876870);
        namedColors[StringTable.ResolveString(-1508993002)] = Color.FromArgb(-8097537);
        namedColors[StringTable.ResolveString(-1508993011)] = Color.FromArgb(-8943463);
        namedColors[StringTable.ResolveString(-1508992968)] = Color.FromArgb(-5192482);
        namedColors[StringTable.ResolveString(-1508992553)] = Color.FromArgb(-32);
        namedColors[StringTable.ResolveString(-1508992575)] = Color.FromArgb(-16711936);
        namedColors[StringTable.ResolveString(-1508992566)] = Color.FromArgb(-13447886);
        namedColors[StringTable.ResolveString(-1508992518)] = Color.FromArgb(-331546);
        namedColors[StringTable.ResolveString(-1508992530)] = Color.FromArgb(-65281);
        namedColors[StringTable.ResolveString(-1508992612)] = Color.FromArgb(-8388608);
        namedColors[StringTable.ResolveString(-1508992637)] = Color.FromArgb(-10039894);
        namedColors[StringTable.ResolveString(-1508992584)] = Color.FromArgb(-16777011);
        namedColors[StringTable.ResolveString(-1508992597)] = Color.FromArgb(-4565549);
        namedColors[StringTable.ResolveString(-1508992700)] = Color.FromArgb(-7114536);
        namedColors[StringTable.ResolveString(-1508992655)] = Color.FromArgb(-12799119);
        namedColors[StringTable.ResolveString(-1508992660)] = Color.FromArgb(-8689426);
        namedColors[StringTable.ResolveString(-1508992742)] = Color.FromArgb(-16713062);
        namedColors[StringTable.ResolveString(-1508992718)] = Color.FromArgb(-12004916);
        namedColors[StringTable.ResolveString(-1508992728)] = Color.FromArgb(-3730043);
        namedColors[StringTable.ResolveString(-1508992314)] = Color.FromArgb(-15132304);
        namedColors[StringTable.ResolveString(-1508992269)] = Color.FromArgb(-655366);
        namedColors[StringTable.ResolveString(-1508992285)] = Color.FromArgb(-6943);
        namedColors[StringTable.ResolveString(-1508992365)] = Color.FromArgb(-6987);
        namedColors[StringTable.ResolveString(-1508992384)] = Color.FromArgb(-8531);
        namedColors[StringTable.ResolveString(-1508992334)] = Color.FromArgb(-16777088);
        namedColors[StringTable.ResolveString(-1508992345)] = Color.FromArgb(-133658);
        namedColors[StringTable.ResolveString(-1508992427)] = Color.FromArgb(-8355840);
        namedColors[StringTable.ResolveString(-1508992423)] = Color.FromArgb(-9728477);
        namedColors[StringTable.ResolveString(-1508992439)] = Color.FromArgb(-23296);
        namedColors[StringTable.ResolveString(-1508992388)] = Color.FromArgb(-47872);
        namedColors[StringTable.ResolveString(-1508992404)] = Color.FromArgb(-2461482);
        namedColors[StringTable.ResolveString(-1508992493)] = Color.FromArgb(-1120086);
        namedColors[StringTable.ResolveString(-1508992497)] = Color.FromArgb(-6751336);
        namedColors[StringTable.ResolveString(-1508992449)] = Color.FromArgb(-5247250);
        namedColors[StringTable.ResolveString(-1508992469)] = Color.FromArgb(-2592621);
        namedColors[StringTable.ResolveString(-1508992057)] = Color.FromArgb(-4139);
        namedColors[StringTable.ResolveString(-1508992010)] = Color.FromArgb(-9543);
        namedColors[StringTable.ResolveString(-1508992026)] = Color.FromArgb(-3308225);
        namedColors[StringTable.ResolveString(-1508992021)] = Color.FromArgb(-16181);
        namedColors[StringTable.ResolveString(-1508992100)] = Color.FromArgb(-2252579);
        namedColors[StringTable.ResolveString(-1508992127)] = Color.FromArgb(-5185306);
        namedColors[StringTable.ResolveString(-1508992080)] = Color.FromArgb(-8388480);
        namedColors[StringTable.ResolveString(-1508992089)] = Color.FromArgb(-65536);
        namedColors[StringTable.ResolveString(-1508992087)] = Color.FromArgb(-4419697);
        namedColors[StringTable.ResolveString(-1508992167)] = Color.FromArgb(-12490271);
        namedColors[StringTable.ResolveString(-1508992183)] = Color.FromArgb(-7650029);
        namedColors[StringTable.ResolveString(-1508992133)] = Color.FromArgb(-360334);
        namedColors[StringTable.ResolveString(-1508992146)] = Color.FromArgb(-744352);
        namedColors[StringTable.ResolveString(-1508992231)] = Color.FromArgb(-13726889);
        namedColors[StringTable.ResolveString(-1508992242)] = Color.FromArgb(-2578);
        namedColors[StringTable.ResolveString(-1508992196)] = Color.FromArgb(-6270419);
        namedColors[StringTable.ResolveString(-1508992221)] = Color.FromArgb(-4144960);
        namedColors[StringTable.ResolveString(-1508993834)] = Color.FromArgb(-7876885);
        namedColors[StringTable.ResolveString(-1508993852)] = Color.FromArgb(-9807155);
        namedColors[StringTable.ResolveString(-1508993804)] = Color.FromArgb(-9404272);
        namedColors[StringTable.ResolveString(-1508993820)] = Color.FromArgb(-1286);
        namedColors[StringTable.ResolveString(-1508993815)] = Color.FromArgb(-16711809);
        namedColors[StringTable.ResolveString(-1508993893)] = Color.FromArgb(-12156236);
        namedColors[StringTable.ResolveString(-1508993909)] = Color.FromArgb(-2968436);
        namedColors[StringTable.ResolveString(-1508993859)] = Color.FromArgb(-16744320);
        namedColors[StringTable.ResolveString(-1508993881)] = Color.FromArgb(-2572328);
        namedColors[StringTable.ResolveString(-1508993963)] = Color.FromArgb(-40121);
        namedColors[StringTable.ResolveString(-1508993960)] = Color.FromArgb(-12525360);
        namedColors[StringTable.ResolveString(-1508993976)] = Color.FromArgb(-1146130);
        namedColors[StringTable.ResolveString(-1508993921)] = Color.FromArgb(-3137392);
        namedColors[StringTable.ResolveString(-1508993937)] = Color.FromArgb(-663885);
        namedColors[StringTable.ResolveString(-1508994029)] = Color.FromArgb(-1);
        namedColors[StringTable.ResolveString(-1508994041)] = Color.FromArgb(-657931);
        namedColors[StringTable.ResolveString(-1508993994)] = Color.FromArgb(-256);
        namedColors[StringTable.ResolveString(-1508994011)] = Color.FromArgb(-6632142);
    }

    /// <summary>
    /// Only the red, green and blue bytes reach the format string, so alpha is dropped. A
    /// translucent color and its opaque counterpart produce the same text, and the Transparent
    /// entry yields only its RGB part.
    /// </summary>
    public static string ToHtmlString(Color color)
    {
        byte red = color.R;
        byte green = color.G;
        byte blue = color.B;
        return string.Format(StringTable.ResolveString(-1508991791), red, green, blue);
    }

    /// <summary>
    /// Returns true and writes color only on success. On every false path, color keeps whatever the
    /// caller passed in, so a caller can preload a default. text must not be null, because
    /// StartsWith is called on it before any other check.
    /// </summary>
    public static bool TryParseColor(string text, ref Color color)
    {
        // Hex branch: the text must start with the prefix and be exactly seven characters long.
        // Prefixed text of any other length, such as a shorter three-digit form, fails here. The
        // name branch below also excludes it, so it ends at return false.
        if (text.StartsWith(StringTable.ResolveString(-1508991800)) && text.Length == 7)
        {
            try
            {
                // Drops the first character and parses the rest as base 16. Non-hex characters
                // make Convert throw FormatException, which the catch turns into false. Six hex
                // digits are at most 0xFFFFFF, so the result fits in an int.
                int value = System.Convert.ToInt32(text.Substring(1), 16);
                // The shifts and masks split the 24-bit value into bytes. For a remainder of
                // 1A2B3C, value is 0x1A2B3C, so red is 0x1A (26), green 0x2B (43) and blue 0x3C
                // (60).
                int red = (value >> 16) & 0xff;
                int green = (value >> 8) & 0xff;
                int blue = value & 0xff;
                // The three-argument FromArgb sets alpha to 255, so parsed hex colors are opaque.
                color = System.Drawing.Color.FromArgb(red, green, blue);
                return true;
            }
            catch
            {
                // Reached only from a parse failure in Convert. color has not been written yet, so
                // the caller's value is untouched.
                return false;
            }
        }
        // Name branch: prefixed text never reaches the lookup. Texts shorter than three characters
        // are rejected even if such a key existed. The match is exact and case-sensitive because
        // of the dictionary's comparer.
        if (!text.StartsWith(StringTable.ResolveString(-1508991800)) && text.Length >= 3 && namedColors.ContainsKey(text))
        {
            color = namedColors[text];
            return true;
        }
        return false;
    }
}
