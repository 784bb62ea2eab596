/*
 * Maps color references to System.Drawing colors and back. A static table, filled once by the type
 * initializer, holds lowercase color names. TryParseColor accepts either a seven-character
 * "#RRGGBB" string or an exact name from that table, and writes the result through its ref
 * parameter. ToRgbString turns a color into the same "#RRGGBB" form. No call order is needed,
 * because the runtime fills the table before either static method first runs.
 */
using System;
using System.Drawing;
using System.Collections.Generic;


/// <summary>
/// This class handles the color references that are defined by the standard and maps them to their
/// corresponding colors.
/// </summary>
internal sealed class ColorParser
{
    /// <summary>
    /// Dictionary containing all the standard color names mapped to their equivalent colors.
    /// </summary>
    private static Dictionary<string, Color> colorNameMap;


    /// <summary>
    /// Static constructor - initialize the color name map with all the standard color mappings.
    /// </summary>
    static ColorParser()
    {
        // The type initializer runs once per application domain, before the first static member is
        // used. No shown code adds to or removes from the table afterwards, so every later call
        // only reads it.
        colorNameMap = new Dictionary<string, Color>();

        // Keys are lowercase, and the dictionary uses the default ordinal, case-sensitive
        // comparer, so only names written exactly this way are found. The other entries go through
        // Color.FromArgb(int), which takes a single packed 32-bit ARGB value; that is why each one
        // is a single signed integer literal.
        colorNameMap["transparent"] = Color.Transparent;
        colorNameMap["aliceblue"] = Color.FromArgb(-984833);
        colorNameMap["antiquewhite"] = Color.FromArgb(-332841);
        // "aqua" and "cyan" below are stored with the identical integer, so both names yield equal
        // colors.
        colorNameMap["aqua"] = Color.FromArgb(-16711681);
        colorNameMap["aquamarine"] = Color.FromArgb(-8388652);
        colorNameMap["azure"] = Color.FromArgb(-983041);
        colorNameMap["beige"] = Color.FromArgb(-657956);
        colorNameMap["bisque"] = Color.FromArgb(-6972);
        colorNameMap["black"] = Color.FromArgb(-16777216);
        colorNameMap["blanchedalmond"] = Color.FromArgb(-5171);
        colorNameMap["blue"] = Color.FromArgb(-16776961);
        colorNameMap["blueviolet"] = Color.FromArgb(-7722014);
        colorNameMap["brown"] = Color.FromArgb(-5952982);
        colorNameMap["burlywood"] = Color.FromArgb(-2180985);
        colorNameMap["cadetblue"] = Color.FromArgb(-10510688);
        colorNameMap["chartreuse"] = Color.FromArgb(-8388864);
        colorNameMap["chocolate"] = Color.FromArgb(-2987746);
        colorNameMap["coral"] = Color.FromArgb(-32944);
        colorNameMap["cornflowerblue"] = Color.FromArgb(-10185235);
        colorNameMap["cornsilk"] = Color.FromArgb(-1828);
        colorNameMap["crimson"] = Color.FromArgb(-2354116);
        colorNameMap["cyan"] = Color.FromArgb(-16711681);
        colorNameMap["darkblue"] = Color.FromArgb(-16777077);
        colorNameMap["darkcyan"] = Color.FromArgb(-16741493);
        colorNameMap["darkgoldenrod"] = Color.FromArgb(-4684277);
        // The "gray" and "grey" spellings are both listed, here and in the other gray entries, and
        // each pair shares one integer. Both spellings are therefore accepted and give the same
        // color.
        colorNameMap["darkgray"] = Color.FromArgb(-5658199);
        colorNameMap["darkgreen"] = Color.FromArgb(-16751616);
        colorNameMap["darkgrey"] = Color.FromArgb(-5658199);
        colorNameMap["darkkhaki"] = Color.FromArgb(-4343957);
        colorNameMap["darkmagenta"] = Color.FromArgb(-7667573);
        colorNameMap["darkolivegreen"] = Color.FromArgb(-11179217);
        colorNameMap["darkorange"] = Color.FromArgb(-29696);
        colorNameMap["darkorchid"] = Color.FromArgb(-6737204);
        colorNameMap["darkred"] = Color.FromArgb(-7667712);
        colorNameMap["darksalmon"] = Color.FromArgb(-1468806);
        colorNameMap["darkseagreen"] = Color.FromArgb(-7357297);
        colorNameMap["darkslateblue"] = Color.FromArgb(-12042869);
        colorNameMap["darkslategray"] = Color.FromArgb(-13676721);
        colorNameMap["darkslategrey"] = Color.FromArgb(-13676721);
        colorNameMap["darkturquoise"] = Color.FromArgb(-16724271);
        colorNameMap["darkviolet"] = Color.FromArgb(-7077677);
        colorNameMap["deeppink"] = Color.FromArgb(-60269);
        colorNameMap["deepskyblue"] = Color.FromArgb(-16728065);
        colorNameMap["dimgray"] = Color.FromArgb(-9868951);
        colorNameMap["dimgrey"] = Color.FromArgb(-9868951);
        colorNameMap["dodgerblue"] = Color.FromArgb(-14774017);
        colorNameMap["firebrick"] = Color.FromArgb(-5103070);
        colorNameMap["floralwhite"] = Color.FromArgb(-1296);
        colorNameMap["forestgreen"] = Color.FromArgb(-14513374);
        // "fuchsia" carries the same integer as "magenta" further down, so the two names are
        // aliases.
        colorNameMap["fuchsia"] = Color.FromArgb(-65281);
        colorNameMap["gainsboro"] = Color.FromArgb(-2302756);
        colorNameMap["ghostwhite"] = Color.FromArgb(-460545);
        colorNameMap["gold"] = Color.FromArgb(-10496);
        colorNameMap["goldenrod"] = Color.FromArgb(-2448096);
        colorNameMap["gray"] = Color.FromArgb(-8355712);
        colorNameMap["green"] = Color.FromArgb(-16744448);
        colorNameMap["greenyellow"] = Color.FromArgb(-5374161);
        colorNameMap["grey"] = Color.FromArgb(-8355712);
        colorNameMap["honeydew"] = Color.FromArgb(-983056);
        colorNameMap["hotpink"] = Color.FromArgb(-38476);
        colorNameMap["indianred"] = Color.FromArgb(-3318692);
        colorNameMap["indigo"] = Color.FromArgb(-11861886);
        colorNameMap["ivory"] = Color.FromArgb(-16);
        colorNameMap["khaki"] = Color.FromArgb(-989556);
        colorNameMap["lavender"] = Color.FromArgb(-1644806);
        colorNameMap["lavenderblush"] = Color.FromArgb(-3851);
        colorNameMap["lawngreen"] = Color.FromArgb(-8586240);
        colorNameMap["lemonchiffon"] = Color.FromArgb(-1331);
        colorNameMap["lightblue"] = Color.FromArgb(-5383962);
        colorNameMap["lightcoral"] = Color.FromArgb(-1015680);
        colorNameMap["lightcyan"] = Color.FromArgb(-2031617);
        colorNameMap["lightgoldenrodyellow"] = Color.FromArgb(-329006);
        colorNameMap["lightgray"] = Color.FromArgb(-2894893);
        colorNameMap["lightgreen"] = Color.FromArgb(-7278960);
        colorNameMap["lightgrey"] = Color.FromArgb(-2894893);
        colorNameMap["lightpink"] = Color.FromArgb(-18751);
        colorNameMap["lightsalmon"] = Color.FromArgb(-24454);
        colorNameMap["lightseagreen"] = Color.FromArgb(-14634326);
        colorNameMap["lightskyblue"] = Color.FromArgb(-7876870);
        colorNameMap["lightslategray"] = Color.FromArgb(-8943463);
        colorNameMap["lightslategrey"] = Color.FromArgb(-8943463);
        colorNameMap["lightsteelblue"] = Color.FromArgb(-5192482);
        colorNameMap["lightyellow"] = Color.FromArgb(-32);
        colorNameMap["lime"] = Color.FromArgb(-16711936);
        colorNameMap["limegreen"] = Color.FromArgb(-13447886);
        colorNameMap["linen"] = Color.FromArgb(-331546);
        colorNameMap["magenta"] = Color.FromArgb(-65281);
        colorNameMap["maroon"] = Color.FromArgb(-8388608);
        colorNameMap["mediumaquamarine"] = Color.FromArgb(-10039894);
        colorNameMap["mediumblue"] = Color.FromArgb(-16777011);
        colorNameMap["mediumorchid"] = Color.FromArgb(-4565549);
        colorNameMap["mediumpurple"] = Color.FromArgb(-7114536);
        colorNameMap["mediumseagreen"] = Color.FromArgb(-12799119);
        colorNameMap["mediumslateblue"] = Color.FromArgb(-8689426);
        colorNameMap["mediumspringgreen"] = Color.FromArgb(-16713062);
        colorNameMap["mediumturquoise"] = Color.FromArgb(-12004916);
        colorNameMap["mediumvioletred"] = Color.FromArgb(-3730043);
        colorNameMap["midnightblue"] = Color.FromArgb(-15132304);
        colorNameMap["mintcream"] = Color.FromArgb(-655366);
        colorNameMap["mistyrose"] = Color.FromArgb(-6943);
        colorNameMap["moccasin"] = Color.FromArgb(-6987);
        colorNameMap["navajowhite"] = Color.FromArgb(-8531);
        colorNameMap["navy"] = Color.FromArgb(-16777088);
        colorNameMap["oldlace"] = Color.FromArgb(-133658);
        colorNameMap["olive"] = Color.FromArgb(-8355840);
        colorNameMap["olivedrab"] = Color.FromArgb(-9728477);
        colorNameMap["orange"] = Color.FromArgb(-23296);
        colorNameMap["orangered"] = Color.FromArgb(-47872);
        colorNameMap["orchid"] = Color.FromArgb(-2461482);
        colorNameMap["palegoldenrod"] = Color.FromArgb(-1120086);
        colorNameMap["palegreen"] = Color.FromArgb(-6751336);
        colorNameMap["paleturquoise"] = Color.FromArgb(-5247250);
        colorNameMap["palevioletred"] = Color.FromArgb(-2592621);
        colorNameMap["papayawhip"] = Color.FromArgb(-4139);
        colorNameMap["peachpuff"] = Color.FromArgb(-9543);
        colorNameMap["peru"] = Color.FromArgb(-3308225);
        colorNameMap["pink"] = Color.FromArgb(-16181);
        colorNameMap["plum"] = Color.FromArgb(-2252579);
        colorNameMap["powderblue"] = Color.FromArgb(-5185306);
        colorNameMap["purple"] = Color.FromArgb(-8388480);
        colorNameMap["red"] = Color.FromArgb(-65536);
        colorNameMap["rosybrown"] = Color.FromArgb(-4419697);
        colorNameMap["royalblue"] = Color.FromArgb(-12490271);
        colorNameMap["saddlebrown"] = Color.FromArgb(-7650029);
        colorNameMap["salmon"] = Color.FromArgb(-360334);
        colorNameMap["sandybrown"] = Color.FromArgb(-744352);
        colorNameMap["seagreen"] = Color.FromArgb(-13726889);
        colorNameMap["seashell"] = Color.FromArgb(-2578);
        colorNameMap["sienna"] = Color.FromArgb(-6270419);
        colorNameMap["silver"] = Color.FromArgb(-4144960);
        colorNameMap["skyblue"] = Color.FromArgb(-7876885);
        colorNameMap["slateblue"] = Color.FromArgb(-9807155);
        colorNameMap["slategray"] = Color.FromArgb(-9404272);
        colorNameMap["slategrey"] = Color.FromArgb(-9404272);
        colorNameMap["snow"] = Color.FromArgb(-1286);
        colorNameMap["springgreen"] = Color.FromArgb(-16711809);
        colorNameMap["steelblue"] = Color.FromArgb(-12156236);
        colorNameMap["tan"] = Color.FromArgb(-2968436);
        colorNameMap["teal"] = Color.FromArgb(-16744320);
        colorNameMap["thistle"] = Color.FromArgb(-2572328);
        colorNameMap["tomato"] = Color.FromArgb(-40121);
        colorNameMap["turquoise"] = Color.FromArgb(-12525360);
        colorNameMap["violet"] = Color.FromArgb(-1146130);
        colorNameMap["wheat"] = Color.FromArgb(-663885);
        // The assignments use the indexer rather than Add, so a repeated key would overwrite the
        // earlier entry instead of throwing during type initialization.
        colorNameMap["white"] = Color.FromArgb(-1);
        colorNameMap["whitesmoke"] = Color.FromArgb(-657931);
        colorNameMap["yellow"] = Color.FromArgb(-256);
        colorNameMap["yellowgreen"] = Color.FromArgb(-6632142);
    }


    /// <summary>
    /// Gets the reference version of the given color.
    /// </summary>
    /// <param name="color">reference color</param>
    /// <returns>reference version of the color</returns>
    public static string ToRgbString(Color color)
    {
        // Each channel is written as a two-digit hex pair, so R=255, G=0, B=10 gives "#FF000A".
        byte r = color.R, g = color.G, b = color.B;

        // The alpha channel is never read, so colors that differ only in transparency produce the
        // same string. Parsing that string back with TryParseColor yields a fully opaque color.
        return string.Format("#{0:X2}{1:X2}{2:X2}", r, g, b);
    }


    /// <summary>
    /// Parses the given color reference into a color.
    /// </summary>
    /// <param name="colorReference">color reference</param>
    /// <param name="color">color that was parse from reference</param>
    /// <returns>true if color was able to be parse, false otherwise</returns>
    public static bool TryParseColor(string colorReference, ref Color color)
    {
        // Check if it was specified using a "#RRGGBB" reference
        if (colorReference.StartsWith("#"))
        {
            // Only the full six-digit form is accepted. "#FFF" or an eight-digit "#RRGGBBAA" skips
            // this block and reaches the final return false.
            if (colorReference.Length == 7)
            {
                // Any exception raised while converting the digits is swallowed by the empty
                // catch. Control then falls to the final return false, and the ref color is left
                // untouched.
                try
                {
                    // Convert.ToInt32 with base 16 reads the six characters after '#' as one
                    // hexadecimal number. Six hex digits are at most 0xFFFFFF, which fits in an
                    // int, so valid input cannot overflow. Characters that are not hex digits make
                    // the call throw.
                    int rgbCode = Convert.ToInt32(colorReference.Substring(1), 16);
                    // The bytes are peeled off by shifting and masking. For "#1E90FF", rgbCode is
                    // 0x1E90FF, so r = 0x1E = 30, g = 0x90 = 144 and b = 0xFF = 255.
                    int r = (rgbCode >> 16) & 0xFF;
                    int g = (rgbCode >> 8) & 0xFF;
                    int b = rgbCode & 0xFF;

                    // The three-argument FromArgb sets alpha to 255, so every color parsed from a
                    // "#RRGGBB" reference is fully opaque.
                    color = Color.FromArgb(r, g, b);
                    // The ref parameter is assigned only on a successful path. Callers can preset
                    // it to a default that survives when parsing fails.
                    return true;
                }
                catch
                {
                }
            }
        }

        else
        {
            // Names are matched exactly as given, with no trimming or lowercasing, so "Red" or "
            // red" is not found. The shortest keys ("red", "tan") have three letters, so the
            // length test excludes no name in the table. A null reference fails at the StartsWith
            // call above rather than here, so callers must pass a non-null string.
            if (!colorReference.StartsWith("#") && colorReference.Length >= 3 && colorNameMap.ContainsKey(colorReference))
            {
                // The lookup result replaces whatever the caller passed in. For "transparent" this
                // is Color.Transparent, the only entry not built from a packed integer.
                color = colorNameMap[colorReference];
                return true;
            }
        }

        // This return covers an empty string, an unknown name, a '#' string that is not exactly
        // seven characters long, and digits that failed to convert. In each of these cases color
        // keeps its previous value.
        return false;
    }
}
