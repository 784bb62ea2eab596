/*
 * Turns color text into System.Drawing.Color and back. A static table, built once in the type
 * initializer, maps lowercase names to colors. TryParseColor accepts either a '#' followed by six
 * hex digits or one of those names, and ToRgbString writes a color out as an rgb(r, g, b) string.
 * The table is only written while the type initializer runs, so afterwards every call just reads
 * this shared state.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

internal sealed class NamedColors
{
    /// <summary>
    /// Keys are lowercase and use the default comparer, so lookups are exact and case-sensitive:
    /// "Red" or " red" is not found. Entries are set through the indexer, so a repeated name would
    /// overwrite the earlier value instead of throwing.
    /// </summary>
    static Dictionary<string, Color> s_nameColor;

    /// <summary>
    /// Runs once, before the first use of any static member, so TryParseColor never sees a partly
    /// filled table.
    /// </summary>
    static NamedColors()
    {
        s_nameColor = new Dictionary<string, Color>();
        // This is the only entry not built with FromArgb(r, g, b). Color.Transparent carries an
        // alpha of zero, while every other entry gets full alpha from the three-argument overload.
        s_nameColor["transparent"] = Color.Transparent;
        s_nameColor["aliceblue"] = Color.FromArgb(0xF0, 0xF8, 0xFF);
        s_nameColor["antiquewhite"] = Color.FromArgb(0xFA, 0xEB, 0xD7);
        s_nameColor["aqua"] = Color.FromArgb(0x0, 0xFF, 0xFF);
        s_nameColor["aquamarine"] = Color.FromArgb(0x7F, 0xFF, 0xD4);
        s_nameColor["azure"] = Color.FromArgb(0xF0, 0xFF, 0xFF);
        s_nameColor["beige"] = Color.FromArgb(0xF5, 0xF5, 0xDC);
        s_nameColor["bisque"] = Color.FromArgb(0xFF, 0xE4, 0xC4);
        s_nameColor["black"] = Color.FromArgb(0x0, 0x0, 0x0);
        s_nameColor["blanchedalmond"] = Color.FromArgb(0xFF, 0xEB, 0xCD);
        s_nameColor["blue"] = Color.FromArgb(0x0, 0x0, 0xFF);
        s_nameColor["blueviolet"] = Color.FromArgb(0x8A, 0x2B, 0xE2);
        s_nameColor["brown"] = Color.FromArgb(0xA5, 0x2A, 0x2A);
        s_nameColor["burlywood"] = Color.FromArgb(0xDE, 0xB8, 0x87);
        s_nameColor["cadetblue"] = Color.FromArgb(0x5F, 0x9E, 0xA0);
        s_nameColor["chartreuse"] = Color.FromArgb(0x7F, 0xFF, 0x0);
        s_nameColor["chocolate"] = Color.FromArgb(0xD2, 0x69, 0x1E);
        s_nameColor["coral"] = Color.FromArgb(0xFF, 0x7F, 0x50);
        s_nameColor["cornflowerblue"] = Color.FromArgb(0x64, 0x95, 0xED);
        s_nameColor["cornsilk"] = Color.FromArgb(0xFF, 0xF8, 0xDC);
        s_nameColor["crimson"] = Color.FromArgb(0xDC, 0x14, 0x3C);
        // This entry has the same arguments as "aqua", as "magenta" does with "fuchsia", so both
        // names parse to equal colors and a color can't be mapped back to a single name.
        s_nameColor["cyan"] = Color.FromArgb(0x0, 0xFF, 0xFF);
        s_nameColor["darkblue"] = Color.FromArgb(0x0, 0x0, 0x8B);
        s_nameColor["darkcyan"] = Color.FromArgb(0x0, 0x8B, 0x8B);
        s_nameColor["darkgoldenrod"] = Color.FromArgb(0xB8, 0x86, 0xB);
        s_nameColor["darkgray"] = Color.FromArgb(0xA9, 0xA9, 0xA9);
        s_nameColor["darkgreen"] = Color.FromArgb(0x0, 0x64, 0x0);
        s_nameColor["darkkhaki"] = Color.FromArgb(0xBD, 0xB7, 0x6B);
        s_nameColor["darkmagenta"] = Color.FromArgb(0x8B, 0x0, 0x8B);
        s_nameColor["darkolivegreen"] = Color.FromArgb(0x55, 0x6B, 0x2F);
        s_nameColor["darkorange"] = Color.FromArgb(0xFF, 0x8C, 0x0);
        s_nameColor["darkorchid"] = Color.FromArgb(0x99, 0x32, 0xCC);
        s_nameColor["darkred"] = Color.FromArgb(0x8B, 0x0, 0x0);
        s_nameColor["darksalmon"] = Color.FromArgb(0xE9, 0x96, 0x7A);
        s_nameColor["darkseagreen"] = Color.FromArgb(0x8F, 0xBC, 0x8F);
        s_nameColor["darkslateblue"] = Color.FromArgb(0x48, 0x3D, 0x8B);
        s_nameColor["darkslategray"] = Color.FromArgb(0x2F, 0x4F, 0x4F);
        s_nameColor["darkturquoise"] = Color.FromArgb(0x0, 0xCE, 0xD1);
        s_nameColor["darkviolet"] = Color.FromArgb(0x94, 0x0, 0xD3);
        s_nameColor["deeppink"] = Color.FromArgb(0xFF, 0x14, 0x93);
        s_nameColor["deepskyblue"] = Color.FromArgb(0x0, 0xBF, 0xFF);
        s_nameColor["dimgray"] = Color.FromArgb(0x69, 0x69, 0x69);
        s_nameColor["dodgerblue"] = Color.FromArgb(0x1E, 0x90, 0xFF);
        s_nameColor["firebrick"] = Color.FromArgb(0xB2, 0x22, 0x22);
        s_nameColor["floralwhite"] = Color.FromArgb(0xFF, 0xFA, 0xF0);
        s_nameColor["forestgreen"] = Color.FromArgb(0x22, 0x8B, 0x22);
        s_nameColor["fuchsia"] = Color.FromArgb(0xFF, 0x0, 0xFF);
        s_nameColor["gainsboro"] = Color.FromArgb(0xDC, 0xDC, 0xDC);
        s_nameColor["ghostwhite"] = Color.FromArgb(0xF8, 0xF8, 0xFF);
        s_nameColor["gold"] = Color.FromArgb(0xFF, 0xD7, 0x0);
        s_nameColor["goldenrod"] = Color.FromArgb(0xDA, 0xA5, 0x20);
        // Only the "gray" spellings are keys here and in the other gray entries, so "grey",
        // "darkgrey" and the like fail the lookup.
        s_nameColor["gray"] = Color.FromArgb(0x80, 0x80, 0x80);
        s_nameColor["green"] = Color.FromArgb(0x0, 0x80, 0x0);
        s_nameColor["greenyellow"] = Color.FromArgb(0xAD, 0xFF, 0x2F);
        s_nameColor["honeydew"] = Color.FromArgb(0xF0, 0xFF, 0xF0);
        s_nameColor["hotpink"] = Color.FromArgb(0xFF, 0x69, 0xB4);
        s_nameColor["indianred"] = Color.FromArgb(0xCD, 0x5C, 0x5C);
        s_nameColor["indigo"] = Color.FromArgb(0x4B, 0x0, 0x82);
        s_nameColor["ivory"] = Color.FromArgb(0xFF, 0xFF, 0xF0);
        s_nameColor["khaki"] = Color.FromArgb(0xF0, 0xE6, 0x8C);
        s_nameColor["lavender"] = Color.FromArgb(0xE6, 0xE6, 0xFA);
        s_nameColor["lavenderblush"] = Color.FromArgb(0xFF, 0xF0, 0xF5);
        s_nameColor["lawngreen"] = Color.FromArgb(0x7C, 0xFC, 0x0);
        s_nameColor["lemonchiffon"] = Color.FromArgb(0xFF, 0xFA, 0xCD);
        s_nameColor["lightblue"] = Color.FromArgb(0xAD, 0xD8, 0xE6);
        s_nameColor["lightcoral"] = Color.FromArgb(0xF0, 0x80, 0x80);
        s_nameColor["lightcyan"] = Color.FromArgb(0xE0, 0xFF, 0xFF);
        s_nameColor["lightgoldenrodyellow"] = Color.FromArgb(0xFA, 0xFA, 0xD2);
        s_nameColor["lightgray"] = Color.FromArgb(0xD3, 0xD3, 0xD3);
        s_nameColor["lightgreen"] = Color.FromArgb(0x90, 0xEE, 0x90);
        s_nameColor["lightpink"] = Color.FromArgb(0xFF, 0xB6, 0xC1);
        s_nameColor["lightsalmon"] = Color.FromArgb(0xFF, 0xA0, 0x7A);
        s_nameColor["lightseagreen"] = Color.FromArgb(0x20, 0xB2, 0xAA);
        s_nameColor["lightskyblue"] = Color.FromArgb(0x87, 0xCE, 0xFA);
        s_nameColor["lightslategray"] = Color.FromArgb(0x77, 0x88, 0x99);
        s_nameColor["lightsteelblue"] = Color.FromArgb(0xB0, 0xC4, 0xDE);
        s_nameColor["lightyellow"] = Color.FromArgb(0xFF, 0xFF, 0xE0);
        s_nameColor["lime"] = Color.FromArgb(0x0, 0xFF, 0x0);
        s_nameColor["limegreen"] = Color.FromArgb(0x32, 0xCD, 0x32);
        s_nameColor["linen"] = Color.FromArgb(0xFA, 0xF0, 0xE6);
        s_nameColor["magenta"] = Color.FromArgb(0xFF, 0x0, 0xFF);
        s_nameColor["maroon"] = Color.FromArgb(0x80, 0x0, 0x0);
        s_nameColor["mediumaquamarine"] = Color.FromArgb(0x66, 0xCD, 0xAA);
        s_nameColor["mediumblue"] = Color.FromArgb(0x0, 0x0, 0xCD);
        s_nameColor["mediumorchid"] = Color.FromArgb(0xBA, 0x55, 0xD3);
        s_nameColor["mediumpurple"] = Color.FromArgb(0x93, 0x70, 0xD8);
        s_nameColor["mediumseagreen"] = Color.FromArgb(0x3C, 0xB3, 0x71);
        s_nameColor["mediumslateblue"] = Color.FromArgb(0x7B, 0x68, 0xEE);
        s_nameColor["mediumspringgreen"] = Color.FromArgb(0x0, 0xFA, 0x9A);
        s_nameColor["mediumturquoise"] = Color.FromArgb(0x48, 0xD1, 0xCC);
        s_nameColor["mediumvioletred"] = Color.FromArgb(0xC7, 0x15, 0x85);
        s_nameColor["midnightblue"] = Color.FromArgb(0x19, 0x19, 0x70);
        s_nameColor["mintcream"] = Color.FromArgb(0xF5, 0xFF, 0xFA);
        s_nameColor["mistyrose"] = Color.FromArgb(0xFF, 0xE4, 0xE1);
        s_nameColor["moccasin"] = Color.FromArgb(0xFF, 0xE4, 0xB5);
        s_nameColor["navajowhite"] = Color.FromArgb(0xFF, 0xDE, 0xAD);
        s_nameColor["navy"] = Color.FromArgb(0x0, 0x0, 0x80);
        s_nameColor["oldlace"] = Color.FromArgb(0xFD, 0xF5, 0xE6);
        s_nameColor["olive"] = Color.FromArgb(0x80, 0x80, 0x0);
        s_nameColor["olivedrab"] = Color.FromArgb(0x6B, 0x8E, 0x23);
        s_nameColor["orange"] = Color.FromArgb(0xFF, 0xA5, 0x0);
        s_nameColor["orangered"] = Color.FromArgb(0xFF, 0x45, 0x0);
        s_nameColor["orchid"] = Color.FromArgb(0xDA, 0x70, 0xD6);
        s_nameColor["palegoldenrod"] = Color.FromArgb(0xEE, 0xE8, 0xAA);
        s_nameColor["palegreen"] = Color.FromArgb(0x98, 0xFB, 0x98);
        s_nameColor["paleturquoise"] = Color.FromArgb(0xAF, 0xEE, 0xEE);
        s_nameColor["palevioletred"] = Color.FromArgb(0xD8, 0x70, 0x93);
        s_nameColor["papayawhip"] = Color.FromArgb(0xFF, 0xEF, 0xD5);
        s_nameColor["peachpuff"] = Color.FromArgb(0xFF, 0xDA, 0xB9);
        s_nameColor["peru"] = Color.FromArgb(0xCD, 0x85, 0x3F);
        s_nameColor["pink"] = Color.FromArgb(0xFF, 0xC0, 0xCB);
        s_nameColor["plum"] = Color.FromArgb(0xDD, 0xA0, 0xDD);
        s_nameColor["powderblue"] = Color.FromArgb(0xB0, 0xE0, 0xE6);
        s_nameColor["purple"] = Color.FromArgb(0x80, 0x0, 0x80);
        s_nameColor["red"] = Color.FromArgb(0xFF, 0x0, 0x0);
        s_nameColor["rosybrown"] = Color.FromArgb(0xBC, 0x8F, 0x8F);
        s_nameColor["royalblue"] = Color.FromArgb(0x41, 0x69, 0xE1);
        s_nameColor["saddlebrown"] = Color.FromArgb(0x8B, 0x45, 0x13);
        s_nameColor["salmon"] = Color.FromArgb(0xFA, 0x80, 0x72);
        s_nameColor["sandybrown"] = Color.FromArgb(0xF4, 0xA4, 0x60);
        s_nameColor["seagreen"] = Color.FromArgb(0x2E, 0x8B, 0x57);
        s_nameColor["seashell"] = Color.FromArgb(0xFF, 0xF5, 0xEE);
        s_nameColor["sienna"] = Color.FromArgb(0xA0, 0x52, 0x2D);
        s_nameColor["silver"] = Color.FromArgb(0xC0, 0xC0, 0xC0);
        s_nameColor["skyblue"] = Color.FromArgb(0x87, 0xCE, 0xEB);
        s_nameColor["slateblue"] = Color.FromArgb(0x6A, 0x5A, 0xCD);
        s_nameColor["slategray"] = Color.FromArgb(0x70, 0x80, 0x90);
        s_nameColor["snow"] = Color.FromArgb(0xFF, 0xFA, 0xFA);
        s_nameColor["springgreen"] = Color.FromArgb(0x0, 0xFF, 0x7F);
        s_nameColor["steelblue"] = Color.FromArgb(0x46, 0x82, 0xB4);
        s_nameColor["tan"] = Color.FromArgb(0xD2, 0xB4, 0x8C);
        s_nameColor["teal"] = Color.FromArgb(0x0, 0x80, 0x80);
        s_nameColor["thistle"] = Color.FromArgb(0xD8, 0xBF, 0xD8);
        s_nameColor["tomato"] = Color.FromArgb(0xFF, 0x63, 0x47);
        s_nameColor["turquoise"] = Color.FromArgb(0x40, 0xE0, 0xD0);
        s_nameColor["violet"] = Color.FromArgb(0xEE, 0x82, 0xEE);
        s_nameColor["wheat"] = Color.FromArgb(0xF5, 0xDE, 0xB3);
        s_nameColor["white"] = Color.FromArgb(0xFF, 0xFF, 0xFF);
        s_nameColor["whitesmoke"] = Color.FromArgb(0xF5, 0xF5, 0xF5);
        s_nameColor["yellow"] = Color.FromArgb(0xFF, 0xFF, 0x0);
        s_nameColor["yellowgreen"] = Color.FromArgb(0x9A, 0xCD, 0x32);
    }

    /// <summary>
    /// Writes only the red, green and blue bytes in decimal, so alpha is lost and the output never
    /// uses a name or the '#' form. For example, red 26, green 43 and blue 60 give "rgb(26, 43,
    /// 60)", with a space after each comma.
    /// </summary>
    public static string ToRgbString(Color c)
    {
        byte r = c.R;
        byte g = c.G;
        byte b = c.B;
       return string.Format("rgb({0}, {1}, {2})",r,g,b);  
    }

    /// <summary>
    /// Returns false and leaves color untouched when the input isn't recognized, so callers should
    /// preset a fallback in the ref argument. The input must not be null: StartsWith is called on
    /// it with no check, so null throws instead of returning false.
    /// </summary>
    public static bool TryParseColor(string input, ref Color color)
    {
        // Only the six-digit form is handled. Inputs such as "#abc" (length 4) or "#11223344"
        // (length 9) skip this branch and then fail the name check as well, because that check
        // rejects a leading '#'.
        if (input.StartsWith("#") && input.Length == 7)
        {
            try
            {
                // Reads the six characters after '#' as base 16. A string such as "#12zz56" makes
                // Convert.ToInt32 throw, and the catch turns that into false. Six hex characters
                // can't exceed 0xFFFFFF, so the value always fits an int.
                int nColor = Convert.ToInt32(input.Substring(1), 16);
                // Bits 16 to 23 are red, bits 8 to 15 are green and bits 0 to 7 are blue. For
                // example, "#1A2B3C" gives 0x1A2B3C, so r is 0x1A (26), g is 0x2B (43) and b is
                // 0x3C (60).
                int r = ((nColor >> 16) & 0xFF);
                int g = ((nColor >> 8) & 0xFF);
                int b = ((nColor) & 0xFF);
                // The three-argument FromArgb sets alpha to 255, so hex input always yields an
                // opaque color.
                color = Color.FromArgb(r, g, b);
                return true;
            }
            catch
            {
                // Reached on bad hex digits; color still holds whatever the caller passed in,
                // since it is assigned only after parsing succeeds.
                return false;
            }
        }
        // A name must be at least three characters and match a key exactly, including case and
        // surrounding spaces. For example, "red" succeeds, while "Red" and "red " return false.
        if (!input.StartsWith("#") && input.Length >= 3 && s_nameColor.ContainsKey(input))
        {
            color = s_nameColor[input];
            return true;
        }
        // Every other input ends here with color unchanged, including the empty string, which
        // fails both the '#' test and the length test.
        return false;
    }
}
