/// <summary>
/// Converts between System.Drawing.Color values and text. A static constructor fills one shared
/// dictionary that maps resolved string keys to fixed colors. TryParseColor accepts two forms. The
/// first is text that begins with the resolved prefix and is seven characters long; the characters
/// after the first are read as hexadecimal. The second is a key from the table. FormatColor writes
/// a color's red, green and blue bytes into a resolved format string. All members are static, and
/// the dictionary is only read after the static constructor has filled it, so callers need no
/// setup.
/// </summary>
internal sealed class ColorText {
    /// <summary>
    /// Keys use the dictionary's default string comparer, which is ordinal and case-sensitive, so a
    /// lookup matches only the exact spelling stored here. The field is assigned in the static
    /// constructor and read in TryParseColor; no shown code adds or removes entries later.
    /// </summary>
    private static System.Collections.Generic.Dictionary<string, System.Drawing.Color> namedColors;

    /// <summary>
    /// The runtime runs this once, before the first access to any static member, so the table is
    /// fully built before TryParseColor reads it. If any ResolveString call here throws, the type
    /// fails to initialize, and every later use of ColorText throws TypeInitializationException.
    /// </summary>
    static ColorText() {
        namedColors = new System.Collections.Generic.Dictionary<string, System.Drawing.Color>();
        // Entries are stored through the indexer, not Add. If two calls ever resolve to the same
        // key, the later assignment replaces the earlier color instead of throwing. This first
        // entry is the only one set from a named Color property; all the others come from packed
        // integers.
        namedColors[StringTable.ResolveString(-1508991760)] = System.Drawing.Color.Transparent;
        // Color.FromArgb(int) reads its argument as one packed 32-bit value, with alpha in the top
        // byte, then red, green and blue. A negative int is one whose top bit is set, so its alpha
        // byte is at least 0x80. For example, the packed value 0xFF102030 is the int -15720400,
        // which yields alpha 255, red 16, green 32 and blue 48.
        namedColors[StringTable.ResolveString(-1508991771)] = System.Drawing.Color.FromArgb(-984833);
        namedColors[StringTable.ResolveString(-1508991851)] = System.Drawing.Color.FromArgb(-332841);
        namedColors[StringTable.ResolveString(-1508991866)] = System.Drawing.Color.FromArgb(-16711681);
        namedColors[StringTable.ResolveString(-1508991861)] = System.Drawing.Color.FromArgb(-8388652);
        namedColors[StringTable.ResolveString(-1508991814)] = System.Drawing.Color.FromArgb(-983041);
        namedColors[StringTable.ResolveString(-1508991826)] = System.Drawing.Color.FromArgb(-657956);
        namedColors[StringTable.ResolveString(-1508991918)] = System.Drawing.Color.FromArgb(-6972);
        namedColors[StringTable.ResolveString(-1508991935)] = System.Drawing.Color.FromArgb(-16777216);
        namedColors[StringTable.ResolveString(-1508991883)] = System.Drawing.Color.FromArgb(-5171);
        namedColors[StringTable.ResolveString(-1508991904)] = System.Drawing.Color.FromArgb(-16776961);
        namedColors[StringTable.ResolveString(-1508991979)] = System.Drawing.Color.FromArgb(-7722014);
        namedColors[StringTable.ResolveString(-1508991996)] = System.Drawing.Color.FromArgb(-5952982);
        namedColors[StringTable.ResolveString(-1508991992)] = System.Drawing.Color.FromArgb(-2180985);
        namedColors[StringTable.ResolveString(-1508991944)] = System.Drawing.Color.FromArgb(-10510688);
        namedColors[StringTable.ResolveString(-1508991960)] = System.Drawing.Color.FromArgb(-8388864);
        namedColors[StringTable.ResolveString(-1508991525)] = System.Drawing.Color.FromArgb(-2987746);
        namedColors[StringTable.ResolveString(-1508991541)] = System.Drawing.Color.FromArgb(-32944);
        namedColors[StringTable.ResolveString(-1508991492)] = System.Drawing.Color.FromArgb(-10185235);
        namedColors[StringTable.ResolveString(-1508991509)] = System.Drawing.Color.FromArgb(-1828);
        namedColors[StringTable.ResolveString(-1508991592)] = System.Drawing.Color.FromArgb(-2354116);
        namedColors[StringTable.ResolveString(-1508991602)] = System.Drawing.Color.FromArgb(-16711681);
        namedColors[StringTable.ResolveString(-1508991565)] = System.Drawing.Color.FromArgb(-16777077);
        namedColors[StringTable.ResolveString(-1508991584)] = System.Drawing.Color.FromArgb(-16741493);
        namedColors[StringTable.ResolveString(-1508991663)] = System.Drawing.Color.FromArgb(-4684277);
        namedColors[StringTable.ResolveString(-1508991667)] = System.Drawing.Color.FromArgb(-5658199);
        namedColors[StringTable.ResolveString(-1508991630)] = System.Drawing.Color.FromArgb(-16751616);
        namedColors[StringTable.ResolveString(-1508991646)] = System.Drawing.Color.FromArgb(-4343957);
        namedColors[StringTable.ResolveString(-1508991726)] = System.Drawing.Color.FromArgb(-7667573);
        namedColors[StringTable.ResolveString(-1508991732)] = System.Drawing.Color.FromArgb(-11179217);
        namedColors[StringTable.ResolveString(-1508991685)] = System.Drawing.Color.FromArgb(-29696);
        namedColors[StringTable.ResolveString(-1508991702)] = System.Drawing.Color.FromArgb(-6737204);
        namedColors[StringTable.ResolveString(-1508991291)] = System.Drawing.Color.FromArgb(-7667712);
        namedColors[StringTable.ResolveString(-1508991285)] = System.Drawing.Color.FromArgb(-1468806);
        namedColors[StringTable.ResolveString(-1508991238)] = System.Drawing.Color.FromArgb(-7357297);
        namedColors[StringTable.ResolveString(-1508991337)] = System.Drawing.Color.FromArgb(-12042869);
        namedColors[StringTable.ResolveString(-1508991357)] = System.Drawing.Color.FromArgb(-13676721);
        namedColors[StringTable.ResolveString(-1508991297)] = System.Drawing.Color.FromArgb(-16724271);
        namedColors[StringTable.ResolveString(-1508991317)] = System.Drawing.Color.FromArgb(-7077677);
        namedColors[StringTable.ResolveString(-1508991398)] = System.Drawing.Color.FromArgb(-60269);
        namedColors[StringTable.ResolveString(-1508991413)] = System.Drawing.Color.FromArgb(-16728065);
        namedColors[StringTable.ResolveString(-1508991387)] = System.Drawing.Color.FromArgb(-9868951);
        namedColors[StringTable.ResolveString(-1508991381)] = System.Drawing.Color.FromArgb(-14774017);
        namedColors[StringTable.ResolveString(-1508991462)] = System.Drawing.Color.FromArgb(-5103070);
        namedColors[StringTable.ResolveString(-1508991478)] = System.Drawing.Color.FromArgb(-1296);
        namedColors[StringTable.ResolveString(-1508991452)] = System.Drawing.Color.FromArgb(-14513374);
        namedColors[StringTable.ResolveString(-1508991018)] = System.Drawing.Color.FromArgb(-65281);
        namedColors[StringTable.ResolveString(-1508991036)] = System.Drawing.Color.FromArgb(-2302756);
        namedColors[StringTable.ResolveString(-1508990988)] = System.Drawing.Color.FromArgb(-460545);
        namedColors[StringTable.ResolveString(-1508991001)] = System.Drawing.Color.FromArgb(-10496);
        namedColors[StringTable.ResolveString(-1508991000)] = System.Drawing.Color.FromArgb(-2448096);
        namedColors[StringTable.ResolveString(-1508991080)] = System.Drawing.Color.FromArgb(-8355712);
        namedColors[StringTable.ResolveString(-1508991091)] = System.Drawing.Color.FromArgb(-16744448);
        namedColors[StringTable.ResolveString(-1508991055)] = System.Drawing.Color.FromArgb(-5374161);
        namedColors[StringTable.ResolveString(-1508991069)] = System.Drawing.Color.FromArgb(-983056);
        namedColors[StringTable.ResolveString(-1508991152)] = System.Drawing.Color.FromArgb(-38476);
        namedColors[StringTable.ResolveString(-1508991162)] = System.Drawing.Color.FromArgb(-3318692);
        namedColors[StringTable.ResolveString(-1508991114)] = System.Drawing.Color.FromArgb(-11861886);
        namedColors[StringTable.ResolveString(-1508991131)] = System.Drawing.Color.FromArgb(-16);
        namedColors[StringTable.ResolveString(-1508991127)] = System.Drawing.Color.FromArgb(-989556);
        namedColors[StringTable.ResolveString(-1508991203)] = System.Drawing.Color.FromArgb(-1644806);
        namedColors[StringTable.ResolveString(-1508991230)] = System.Drawing.Color.FromArgb(-3851);
        namedColors[StringTable.ResolveString(-1508991170)] = System.Drawing.Color.FromArgb(-8586240);
        namedColors[StringTable.ResolveString(-1508991186)] = System.Drawing.Color.FromArgb(-1331);
        namedColors[StringTable.ResolveString(-1508992805)] = System.Drawing.Color.FromArgb(-5383962);
        namedColors[StringTable.ResolveString(-1508992821)] = System.Drawing.Color.FromArgb(-1015680);
        namedColors[StringTable.ResolveString(-1508992773)] = System.Drawing.Color.FromArgb(-2031617);
        namedColors[StringTable.ResolveString(-1508992789)] = System.Drawing.Color.FromArgb(-329006);
        namedColors[StringTable.ResolveString(-1508992884)] = System.Drawing.Color.FromArgb(-2894893);
        namedColors[StringTable.ResolveString(-1508992836)] = System.Drawing.Color.FromArgb(-7278960);
        namedColors[StringTable.ResolveString(-1508992849)] = System.Drawing.Color.FromArgb(-18751);
        namedColors[StringTable.ResolveString(-1508992929)] = System.Drawing.Color.FromArgb(-24454);
        namedColors[StringTable.ResolveString(-1508992951)] = System.Drawing.Color.FromArgb(-14634326);
        namedColors[StringTable.ResolveString(-1508992923)] = System.Drawing.Color.FromArgb(-7876870);
        namedColors[StringTable.ResolveString(-1508993002)] = System.Drawing.Color.FromArgb(-8097537);
        namedColors[StringTable.ResolveString(-1508993011)] = System.Drawing.Color.FromArgb(-8943463);
        namedColors[StringTable.ResolveString(-1508992968)] = System.Drawing.Color.FromArgb(-5192482);
        namedColors[StringTable.ResolveString(-1508992553)] = System.Drawing.Color.FromArgb(-32);
        namedColors[StringTable.ResolveString(-1508992575)] = System.Drawing.Color.FromArgb(-16711936);
        namedColors[StringTable.ResolveString(-1508992566)] = System.Drawing.Color.FromArgb(-13447886);
        namedColors[StringTable.ResolveString(-1508992518)] = System.Drawing.Color.FromArgb(-331546);
        namedColors[StringTable.ResolveString(-1508992530)] = System.Drawing.Color.FromArgb(-65281);
        namedColors[StringTable.ResolveString(-1508992612)] = System.Drawing.Color.FromArgb(-8388608);
        namedColors[StringTable.ResolveString(-1508992637)] = System.Drawing.Color.FromArgb(-10039894);
        namedColors[StringTable.ResolveString(-1508992584)] = System.Drawing.Color.FromArgb(-16777011);
        namedColors[StringTable.ResolveString(-1508992597)] = System.Drawing.Color.FromArgb(-4565549);
        namedColors[StringTable.ResolveString(-1508992700)] = System.Drawing.Color.FromArgb(-7114536);
        namedColors[StringTable.ResolveString(-1508992655)] = System.Drawing.Color.FromArgb(-12799119);
        namedColors[StringTable.ResolveString(-1508992660)] = System.Drawing.Color.FromArgb(-8689426);
        namedColors[StringTable.ResolveString(-1508992742)] = System.Drawing.Color.FromArgb(-16713062);
        namedColors[StringTable.ResolveString(-1508992718)] = System.Drawing.Color.FromArgb(-12004916);
        namedColors[StringTable.ResolveString(-1508992728)] = System.Drawing.Color.FromArgb(-3730043);
        namedColors[StringTable.ResolveString(-1508992314)] = System.Drawing.Color.FromArgb(-15132304);
        namedColors[StringTable.ResolveString(-1508992269)] = System.Drawing.Color.FromArgb(-655366);
        namedColors[StringTable.ResolveString(-1508992285)] = System.Drawing.Color.FromArgb(-6943);
        namedColors[StringTable.ResolveString(-1508992365)] = System.Drawing.Color.FromArgb(-6987);
        namedColors[StringTable.ResolveString(-1508992384)] = System.Drawing.Color.FromArgb(-8531);
        namedColors[StringTable.ResolveString(-1508992334)] = System.Drawing.Color.FromArgb(-16777088);
        namedColors[StringTable.ResolveString(-1508992345)] = System.Drawing.Color.FromArgb(-133658);
        namedColors[StringTable.ResolveString(-1508992427)] = System.Drawing.Color.FromArgb(-8355840);
        namedColors[StringTable.ResolveString(-1508992423)] = System.Drawing.Color.FromArgb(-9728477);
        namedColors[StringTable.ResolveString(-1508992439)] = System.Drawing.Color.FromArgb(-23296);
        namedColors[StringTable.ResolveString(-1508992388)] = System.Drawing.Color.FromArgb(-47872);
        namedColors[StringTable.ResolveString(-1508992404)] = System.Drawing.Color.FromArgb(-2461482);
        namedColors[StringTable.ResolveString(-1508992493)] = System.Drawing.Color.FromArgb(-1120086);
        namedColors[StringTable.ResolveString(-1508992497)] = System.Drawing.Color.FromArgb(-6751336);
        namedColors[StringTable.ResolveString(-1508992449)] = System.Drawing.Color.FromArgb(-5247250);
        namedColors[StringTable.ResolveString(-1508992469)] = System.Drawing.Color.FromArgb(-2592621);
        namedColors[StringTable.ResolveString(-1508992057)] = System.Drawing.Color.FromArgb(-4139);
        namedColors[StringTable.ResolveString(-1508992010)] = System.Drawing.Color.FromArgb(-9543);
        namedColors[StringTable.ResolveString(-1508992026)] = System.Drawing.Color.FromArgb(-3308225);
        namedColors[StringTable.ResolveString(-1508992021)] = System.Drawing.Color.FromArgb(-16181);
        namedColors[StringTable.ResolveString(-1508992100)] = System.Drawing.Color.FromArgb(-2252579);
        namedColors[StringTable.ResolveString(-1508992127)] = System.Drawing.Color.FromArgb(-5185306);
        namedColors[StringTable.ResolveString(-1508992080)] = System.Drawing.Color.FromArgb(-8388480);
        namedColors[StringTable.ResolveString(-1508992089)] = System.Drawing.Color.FromArgb(-65536);
        namedColors[StringTable.ResolveString(-1508992087)] = System.Drawing.Color.FromArgb(-4419697);
        namedColors[StringTable.ResolveString(-1508992167)] = System.Drawing.Color.FromArgb(-12490271);
        namedColors[StringTable.ResolveString(-1508992183)] = System.Drawing.Color.FromArgb(-7650029);
        namedColors[StringTable.ResolveString(-1508992133)] = System.Drawing.Color.FromArgb(-360334);
        namedColors[StringTable.ResolveString(-1508992146)] = System.Drawing.Color.FromArgb(-744352);
        namedColors[StringTable.ResolveString(-1508992231)] = System.Drawing.Color.FromArgb(-13726889);
        namedColors[StringTable.ResolveString(-1508992242)] = System.Drawing.Color.FromArgb(-2578);
        namedColors[StringTable.ResolveString(-1508992196)] = System.Drawing.Color.FromArgb(-6270419);
        namedColors[StringTable.ResolveString(-1508992221)] = System.Drawing.Color.FromArgb(-4144960);
        namedColors[StringTable.ResolveString(-1508993834)] = System.Drawing.Color.FromArgb(-7876885);
        namedColors[StringTable.ResolveString(-1508993852)] = System.Drawing.Color.FromArgb(-9807155);
        namedColors[StringTable.ResolveString(-1508993804)] = System.Drawing.Color.FromArgb(-9404272);
        namedColors[StringTable.ResolveString(-1508993820)] = System.Drawing.Color.FromArgb(-1286);
        namedColors[StringTable.ResolveString(-1508993815)] = System.Drawing.Color.FromArgb(-16711809);
        namedColors[StringTable.ResolveString(-1508993893)] = System.Drawing.Color.FromArgb(-12156236);
        namedColors[StringTable.ResolveString(-1508993909)] = System.Drawing.Color.FromArgb(-2968436);
        namedColors[StringTable.ResolveString(-1508993859)] = System.Drawing.Color.FromArgb(-16744320);
        namedColors[StringTable.ResolveString(-1508993881)] = System.Drawing.Color.FromArgb(-2572328);
        namedColors[StringTable.ResolveString(-1508993963)] = System.Drawing.Color.FromArgb(-40121);
        namedColors[StringTable.ResolveString(-1508993960)] = System.Drawing.Color.FromArgb(-12525360);
        namedColors[StringTable.ResolveString(-1508993976)] = System.Drawing.Color.FromArgb(-1146130);
        namedColors[StringTable.ResolveString(-1508993921)] = System.Drawing.Color.FromArgb(-3137392);
        namedColors[StringTable.ResolveString(-1508993937)] = System.Drawing.Color.FromArgb(-663885);
        namedColors[StringTable.ResolveString(-1508994029)] = System.Drawing.Color.FromArgb(-1);
        namedColors[StringTable.ResolveString(-1508994041)] = System.Drawing.Color.FromArgb(-657931);
        namedColors[StringTable.ResolveString(-1508993994)] = System.Drawing.Color.FromArgb(-256);
        namedColors[StringTable.ResolveString(-1508994011)] = System.Drawing.Color.FromArgb(-6632142);
    }

    /// <summary>
    /// Instances carry no state. Creating one triggers the static constructor on first use, just
    /// like any other first access to the type.
    /// </summary>
    public ColorText() {
    }

    /// <summary>
    /// The color's R, G and B bytes are passed as format arguments 0, 1 and 2; alpha is never
    /// passed. As a result, a transparent color and an opaque color with the same channels produce
    /// identical text. No format provider is given, so the current culture applies.
    /// </summary>
    public static string FormatColor(System.Drawing.Color color) {
        byte red = color.R;
        byte green = color.G;
        byte blue = color.B;
        // The format string is resolved again on every call. Its contents decide the output's
        // shape, and a placeholder index above 2 would make string.Format throw FormatException.
        string format = StringTable.ResolveString(-1508991791);
        return string.Format(format, red, green, blue);
    }

    /// <summary>
    /// On success the method writes color and returns true. On any failure it returns false and
    /// leaves color as the caller passed it, because the ref argument is assigned only on the two
    /// success paths. text must not be null, since StartsWith is called on it first.
    /// </summary>
    public static bool TryParseColor(string text, ref System.Drawing.Color color) {
        // Text that begins with the prefix is only ever treated as hex. If it has the wrong length
        // or is not valid hex, control falls through to return false, and the named table is never
        // consulted for it.
        if (text.StartsWith(StringTable.ResolveString(-1508991800))) {
            // A length of exactly 7 leaves six characters after the first, which is two hex digits
            // per channel. Shorter or longer prefixed text, such as five or eight characters, is
            // rejected.
            if (text.Length == 7) {
                try {
                    // Substring(1) drops the first character. Base-16 Convert.ToInt32 throws
                    // FormatException on a character that is not a hex digit, and the empty catch
                    // swallows that and any other exception, so the method returns false instead.
                    int value = System.Convert.ToInt32(text.Substring(1), 16);
                    // Six hex digits give a value from 0 to 0xFFFFFF, and each shift-and-mask
                    // extracts one byte. For example, a remainder of 1A2B3C gives 0x1A2B3C, so red
                    // = 0x1A = 26, green = 0x2B = 43 and blue = 0x3C = 60.
                    int red = (value >> 16) & 0xff;
                    int green = (value >> 8) & 0xff;
                    int blue = value & 0xff;
                    // The three-argument FromArgb sets alpha to 255, so a color parsed from hex is
                    // always fully opaque, unlike table entries such as Color.Transparent.
                    color = System.Drawing.Color.FromArgb(red, green, blue);
                    return true;
                } catch {}
            }
        } else if (!text.StartsWith(StringTable.ResolveString(-1508991800)) && text.Length >= 3 && namedColors.ContainsKey(text)) {
            // This runs only when text lacks the prefix, has at least three characters and is an
            // exact key. A table key shorter than three characters can therefore never be returned
            // here. Color is a struct, so the caller receives a copy and cannot change the stored
            // entry through it.
            color = namedColors[text];
            return true;
        }
        // Reached for prefixed text of the wrong length, prefixed text whose hex parse threw, or a
        // name that is too short or not in the table.
        return false;
    }
}
