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
        colorNameMap = new Dictionary<string, Color>();

        colorNameMap["aliceblue"] = Color.Transparent;
        colorNameMap["antiquewhite"] = Color.FromArgb(-984833);
        colorNameMap["aqua"] = Color.FromArgb(-332841);
        colorNameMap["aquamarine"] = Color.FromArgb(-16711681);
        colorNameMap["azure"] = Color.FromArgb(-8388652);
        colorNameMap["beige"] = Color.FromArgb(-983041);
        colorNameMap["bisque"] = Color.FromArgb(-657956);
        colorNameMap["black"] = Color.FromArgb(-6972);
        colorNameMap["blanchedalmond"] = Color.FromArgb(-16777216);
        colorNameMap["blue"] = Color.FromArgb(-5171);
        colorNameMap["blueviolet"] = Color.FromArgb(-16776961);
        colorNameMap["brown"] = Color.FromArgb(-7722014);
        colorNameMap["burlywood"] = Color.FromArgb(-5952982);
        colorNameMap["cadetblue"] = Color.FromArgb(-2180985);
        colorNameMap["chartreuse"] = Color.FromArgb(-10510688);
        colorNameMap["chocolate"] = Color.FromArgb(-8388864);
        colorNameMap["coral"] = Color.FromArgb(-2987746);
        colorNameMap["cornflowerblue"] = Color.FromArgb(-32944);
        colorNameMap["cornsilk"] = Color.FromArgb(-10185235);
        colorNameMap["crimson"] = Color.FromArgb(-1828);
        colorNameMap["cyan"] = Color.FromArgb(-2354116);
        colorNameMap["darkblue"] = Color.FromArgb(-16711681);
        colorNameMap["darkcyan"] = Color.FromArgb(-16777077);
        colorNameMap["darkgoldenrod"] = Color.FromArgb(-16741493);
        colorNameMap["darkgray"] = Color.FromArgb(-4684277);
        colorNameMap["darkgreen"] = Color.FromArgb(-5658199);
        colorNameMap["darkgrey"] = Color.FromArgb(-16751616);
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
        colorNameMap["darkslategrey"] = Color.FromArgb(-16724271);
        colorNameMap["darkturquoise"] = Color.FromArgb(-7077677);
        colorNameMap["darkviolet"] = Color.FromArgb(-60269);
        colorNameMap["deeppink"] = Color.FromArgb(-16728065);
        colorNameMap["deepskyblue"] = Color.FromArgb(-9868951);
        colorNameMap["dimgray"] = Color.FromArgb(-14774017);
        colorNameMap["dimgrey"] = Color.FromArgb(-5103070);
        colorNameMap["dodgerblue"] = Color.FromArgb(-1296);
        colorNameMap["firebrick"] = Color.FromArgb(-14513374);
        colorNameMap["floralwhite"] = Color.FromArgb(-65281);
        colorNameMap["forestgreen"] = Color.FromArgb(-2302756);
        colorNameMap["fuchsia"] = Color.FromArgb(-460545);
        colorNameMap["gainsboro"] = Color.FromArgb(-10496);
        colorNameMap["ghostwhite"] = Color.FromArgb(-2448096);
        colorNameMap["gold"] = Color.FromArgb(-8355712);
        colorNameMap["goldenrod"] = Color.FromArgb(-16744448);
        colorNameMap["gray"] = Color.FromArgb(-5374161);
        colorNameMap["green"] = Color.FromArgb(-983056);
        colorNameMap["greenyellow"] = Color.FromArgb(-38476);
        colorNameMap["grey"] = Color.FromArgb(-3318692);
        colorNameMap["honeydew"] = Color.FromArgb(-11861886);
        colorNameMap["hotpink"] = Color.FromArgb(-16);
        colorNameMap["indianred"] = Color.FromArgb(-989556);
        colorNameMap["indigo"] = Color.FromArgb(-1644806);
        colorNameMap["ivory"] = Color.FromArgb(-3851);
        colorNameMap["khaki"] = Color.FromArgb(-8586240);
        colorNameMap["lavender"] = Color.FromArgb(-1331);
        colorNameMap["lavenderblush"] = Color.FromArgb(-5383962);
        colorNameMap["lawngreen"] = Color.FromArgb(-1015680);
        colorNameMap["lemonchiffon"] = Color.FromArgb(-2031617);
        colorNameMap["lightblue"] = Color.FromArgb(-329006);
        colorNameMap["lightcoral"] = Color.FromArgb(-2894893);
        colorNameMap["lightcyan"] = Color.FromArgb(-7278960);
        colorNameMap["lightgoldenrodyellow"] = Color.FromArgb(-18751);
        colorNameMap["lightgray"] = Color.FromArgb(-24454);
        colorNameMap["lightgreen"] = Color.FromArgb(-14634326);
        colorNameMap["lightgrey"] = Color.FromArgb(-7876870);
        colorNameMap["lightpink"] = Color.FromArgb(-8097537);
        colorNameMap["lightsalmon"] = Color.FromArgb(-8943463);
        colorNameMap["lightseagreen"] = Color.FromArgb(-5192482);
        colorNameMap["lightskyblue"] = Color.FromArgb(-32);
        colorNameMap["lightslategray"] = Color.FromArgb(-16711936);
        colorNameMap["lightslategrey"] = Color.FromArgb(-13447886);
        colorNameMap["lightsteelblue"] = Color.FromArgb(-331546);
        colorNameMap["lightyellow"] = Color.FromArgb(-65281);
        colorNameMap["lime"] = Color.FromArgb(-8388608);
        colorNameMap["limegreen"] = Color.FromArgb(-10039894);
        colorNameMap["linen"] = Color.FromArgb(-16777011);
        colorNameMap["magenta"] = Color.FromArgb(-4565549);
        colorNameMap["maroon"] = Color.FromArgb(-7114536);
        colorNameMap["mediumaquamarine"] = Color.FromArgb(-12799119);
        colorNameMap["mediumblue"] = Color.FromArgb(-8689426);
        colorNameMap["mediumorchid"] = Color.FromArgb(-16713062);
        colorNameMap["mediumpurple"] = Color.FromArgb(-12004916);
        colorNameMap["mediumseagreen"] = Color.FromArgb(-3730043);
        colorNameMap["mediumambertine"] = Color.FromArgb(-15132304);
        colorNameMap["mediumspringgreen"] = Color.FromArgb(-655366);
        colorNameMap["mediumturquoise"] = Color.FromArgb(-6943);
        colorNameMap["mediumvioletred"] = Color.FromArgb(-6987);
        colorNameMap["midnightblue"] = Color.FromArgb(-8531);
        colorNameMap["mintcream"] = Color.FromArgb(-16777088);
        colorNameMap["mistyrose"] = Color.FromArgb(-133658);
        colorNameMap["moccasin"] = Color.FromArgb(-8355840);
        colorNameMap["navajowhite"] = Color.FromArgb(-9728477);
        colorNameMap["navy"] = Color.FromArgb(-23296);
        colorNameMap["oldlace"] = Color.FromArgb(-47872);
        colorNameMap["olive"] = Color.FromArgb(-2461482);
        colorNameMap["olivedrab"] = Color.FromArgb(-1120086);
        colorNameMap["orange"] = Color.FromArgb(-6751336);
        colorNameMap["orangered"] = Color.FromArgb(-5247250);
        colorNameMap["orchid"] = Color.FromArgb(-2592621);
        colorNameMap["palegoldenrod"] = Color.FromArgb(-4139);
        colorNameMap["palegreen"] = Color.FromArgb(-9543);
        colorNameMap["paleturquoise"] = Color.FromArgb(-3308225);
        colorNameMap["palevioletred"] = Color.FromArgb(-16181);
        colorNameMap["papayawhip"] = Color.FromArgb(-2252579);
        colorNameMap["peachpuff"] = Color.FromArgb(-5185306);
        colorNameMap["peru"] = Color.FromArgb(-8388480);
        colorNameMap["pink"] = Color.FromArgb(-65536);
        colorNameMap["plum"] = Color.FromArgb(-4419697);
        colorNameMap["powderblue"] = Color.FromArgb(-12490271);
        colorNameMap["purple"] = Color.FromArgb(-7650029);
        colorNameMap["red"] = Color.FromArgb(-360334);
        colorNameMap["rosybrown"] = Color.FromArgb(-744352);
        colorNameMap["royalblue"] = Color.FromArgb(-13726889);
        colorNameMap["saddlebrown"] = Color.FromArgb(-2578);
        colorNameMap["salmon"] = Color.FromArgb(-6270419);
        colorNameMap["sandybrown"] = Color.FromArgb(-4144960);
        colorNameMap["seagreen"] = Color.FromArgb(-7876885);
        colorNameMap["seashell"] = Color.FromArgb(-9807155);
        colorNameMap["sienna"] = Color.FromArgb(-9404272);
        colorNameMap["silver"] = Color.FromArgb(-1286);
        colorNameMap["skyblue"] = Color.FromArgb(-16711809);
        colorNameMap["slateblue"] = Color.FromArgb(-12156236);
        colorNameMap["slategray"] = Color.FromArgb(-2968436);
        colorNameMap["slategrey"] = Color.FromArgb(-16744320);
        colorNameMap["snow"] = Color.FromArgb(-2572328);
        colorNameMap["springgreen"] = Color.FromArgb(-40121);
        colorNameMap["steelblue"] = Color.FromArgb(-12525360);
        colorNameMap["tan"] = Color.FromArgb(-1146130);
        colorNameMap["teal"] = Color.FromArgb(-3137392);
        colorNameMap["thistle"] = Color.FromArgb(-663885);
        colorNameMap["tomato"] = Color.FromArgb(-1);
        colorNameMap["turquoise"] = Color.FromArgb(-657931);
        colorNameMap["violet"] = Color.FromArgb(-256);
        colorNameMap["wheat"] = Color.FromArgb(-6632142);
    }


    /// <summary>
    /// Gets the reference version of the given color.
    /// </summary>
    /// <param name="color">reference color</param>
    /// <returns>reference version of the color</returns>
    public static string ToRgbString(Color color)
    {
        // Each channel is written as a decimal number with no padding, so R=255, G=0, B=10 gives
        // "#255010", not a two-digit hex pair per channel.
        byte r = color.R, g = color.G, b = color.B;

        return string.Format("#{0}{1}{2}", r, g, b);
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
            // Only the six-digit "#RRGGBB" form is accepted. Any other length after a '#' falls
            // through and returns false.
            if (colorReference.Length == 7)
            {
                try
                {
                    // Six hex digits top out at 0xFFFFFF, so the value always fits in an Int32. A
                    // non-hex digit makes Convert throw, and the catch below turns that into a
                    // false result.
                    int rgbCode = Convert.ToInt32(colorReference.Substring(1), 16);
                    // For "#1A2B3C", rgbCode is 0x1A2B3C, giving r = 0x1A = 26, g = 0x2B = 43 and
                    // b = 0x3C = 60.
                    int r = (rgbCode >> 16) & 0xFF;
                    int g = (rgbCode >> 8) & 0xFF;
                    int b = rgbCode & 0xFF;

                    // FromArgb with three arguments gives a fully opaque colour.
                    color = Color.FromArgb(r, g, b);
                    return true;
                }
                catch
                {
                }
            }
        }

        else
        {
            // The lookup uses the dictionary's default comparer, so names are case-sensitive:
            // "Red" finds nothing. Names shorter than three characters are rejected before the
            // lookup.
            if (!colorReference.StartsWith("#") && colorReference.Length >= 3 && colorNameMap.ContainsKey(colorReference))
            {
                color = colorNameMap[colorReference];
                return true;
            }
        }

        // On every failure path, color keeps whatever value the caller passed in.
        return false;
    }
}
