/*
 * Defines several node types that are built from XML nodes, plus two static helpers. The shape
 * classes follow one pattern: a children-reading override pulls named attributes off the XmlNode,
 * an override keyed by an integer code stores the values it knows and hands every other code to
 * its base class, and an update or load hook later turns the stored values into a graphics path.
 * CaptureSession is a group node that keeps a source name and finds the topmost child under a
 * point. PerformanceTimer3 keeps named high-resolution timings in static state, and ColorTable
 * converts between color names, #rrggbb text and Color values.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Xml;
using Syteren.HtmlCaptureNet;

internal sealed class LabelShape : PathShape2
{
    /// <summary>
    /// Rebuilds the path from the stored path text each time it runs, then lets the base class
    /// finish its own update on the finished path.
    /// </summary>
    protected override void UpdatePath()
    {
        // Clearing first stops a second update from appending the parsed figures onto the ones
        // from the previous run.
        this.Path.Reset();
        // The returned success flag is ignored, so the closing and base steps below run whether or
        // not the text parsed.
        InputParser.TryParsePath(this.pathData, this.Path);
        // Closes the last open figure so that the shape ends where its current figure began.
        this.Path.CloseFigure();
        base.UpdatePath();
    }

    protected override void LoadChildren(XmlNode node)
    {
        // The "d" attribute is handed over before the base class reads its own attributes.
        LoadAttribute(node.Attributes["d"]);

        base.LoadChildren(node);
    }

    string pathData;
    /// <summary>
    /// Keeps the raw text for code 84 and defers parsing to UpdatePath, so setting the value does
    /// not rebuild the path by itself. Every other code goes to the base class.
    /// </summary>
    protected override void OnAttributeSet(int code, string value)
    {
        switch (code)
        {
            case 84:
                this.pathData = value;
                break;

            default:
                base.OnAttributeSet(code, value);
                break;
        }
    }

    #region Property
    public override ShapeKind GetKind()
    {
        return ShapeKind.Path;
    }
    #endregion
}

internal sealed class OutlineShape : ElementBase
{
    /// <summary>
    /// Does the same rebuild as LabelShape.UpdatePath, but from the load hook: reset, parse the
    /// stored text, close the figure, then run the base load step.
    /// </summary>
    protected override void OnLoaded()
    {
        // Reset before parsing so a repeated load does not add the same figures twice.
        this.path.Reset();
        Parsers.TryParsePath(this.pathData, this.path);
        this.path.CloseFigure();
        base.OnLoaded();
    }
    protected override void ReadChildren(XmlNode node)
    {
        // Reads "d" first, then lets the base class read the attributes it handles.
        ReadAttribute(node.Attributes["d"]);

        base.ReadChildren(node);
    }
    string pathData;
    /// <summary>
    /// Code 84 only stores the text, which OnLoaded parses later. Any other code is passed on
    /// unchanged.
    /// </summary>
    protected override void SetCodedValue(int code, string value)
    {
        switch (code)
        {
            case 84:
                this.pathData = value;
                break;
            default:
                base.SetCodedValue(code, value);
                break;
        }
    }
    #region Property
    public override ElementKind GetElementKind()
    {
        return ElementKind.Path;
    }
    #endregion
}

internal static class PlaceholderHelpers
{
    public static void DoNothingFirst()
    {
    }
    public static void DoNothingSecond()
    {
    }
}

internal sealed class CaptureSession : GroupElement3
{
    IBrowser browser;
    CaptureSettings settings = new CaptureSettings();
    ThumbnailOptions thumbnailOptions = new ThumbnailOptions();
    Syteren.HtmlCaptureNet.Status status;
    Bitmap firstBitmap;
    Bitmap secondBitmap;
    /// <summary>
    /// The given name is stored as-is, and null is not rejected.
    /// </summary>
    public CaptureSession(String sourceName)
    {
        this.sourceName = sourceName;
    }
    /// <summary>
    /// The default name "transparent" is also a key in ColorTable, where it maps to
    /// Color.Transparent.
    /// </summary>
    public CaptureSession()
    {
        this.sourceName = "transparent";
    }
    public String GetSourceName()
    {
        return this.sourceName;
    }
    public void SetSourceName(String sourceName)
    {
        this.sourceName = sourceName;
    }
    /// <summary>
    /// Walks the children from last to first and returns the first Element2 whose clip contains the
    /// point. Later children therefore win over earlier ones where they overlap. Children that are
    /// not Element2 are skipped, and null is returned when nothing matches or there are no
    /// children.
    /// </summary>
    public Element2 HitTest(PointF point)
    {
        for (ConfigElement node = GetLastChild(); node != null; node = node.GetPreviousSibling())
        {
            Element2 element = node as Element2;

            if (element != null && element.GetClip().IsVisible(point))
            {
                return element;
            }

        }
        return null;
    }

    protected override void ReadChildren(XmlNode node)
    {
        // Handles the "background-color" attribute before the base class reads the rest of the
        // node.
        ReadAttribute(node.Attributes["background-color"]);

        base.ReadChildren(node);
    }
    String sourceName;

    /// <summary>
    /// Code 32 overwrites the source name, including any name given to a constructor. All other
    /// codes go to the base class.
    /// </summary>
    protected override void SetCodedValue(int code, string value)
    {
        switch (code)
        {
            case 32:
                this.sourceName = value;
                break;

            default:
                base.SetCodedValue(code, value);
                break;
        }
    }
}

internal sealed class PlainSurface
{
}

internal sealed class PerformanceTimer3
{
    /// <summary>
    /// Counter ticks per second, read once in the static constructor and used to turn tick
    /// differences into milliseconds.
    /// </summary>
    private static long frequency;
    /// <summary>
    /// Named timers, shared by all callers for the life of the process. Entries are created by
    /// StartTimer and are never removed, only zeroed by ResetTimer.
    /// </summary>
    private static Dictionary<string, TimerEntry> timers;

    [System.Runtime.InteropServices.DllImport("KERNEL32")]
    extern static bool QueryPerformanceCounter(out long p0);
    [System.Runtime.InteropServices.DllImport("Kernel32.dll")]
    extern static bool QueryPerformanceFrequency(out long p0);

    /// <summary>
    /// If the frequency cannot be read, the exception here is raised during type initialization, so
    /// the first use of any member fails with a TypeInitializationException.
    /// </summary>
    static PerformanceTimer3()
    {
        timers = new Dictionary<string, TimerEntry>();
        if (!QueryPerformanceFrequency(out frequency))
        {
            throw (new Exception("Error in calling QueryPerformanceFrequency"));
        }
    }

    /// <summary>
    /// Records the current counter value as the start of the named timer, creating the entry the
    /// first time the name is used. Calling it again before StopTimer simply moves the start
    /// forward.
    /// </summary>
    public static void StartTimer(string name)
    {
        long ticks;
        QueryPerformanceCounter(out ticks);

        if (!timers.ContainsKey(name))
        {
            TimerEntry entry = new TimerEntry();
            entry.startTicks = ticks;
            timers.Add(name, entry);
        }
        else
        {
            // TimerEntry is a class, so changing the instance taken from the dictionary updates
            // the stored entry and nothing needs to be written back.
            TimerEntry entry = timers[name];
            entry.startTicks = ticks;
        }
    }

    /// <summary>
    /// Closes one timing interval: increments the hit count, saves the stop value and adds stop
    /// minus start to the running total. A name that was never started is ignored. Because the
    /// start is not cleared, a second stop without a new start adds the time since that same start
    /// again.
    /// </summary>
    public static void StopTimer(string name)
    {
        long ticks;
        QueryPerformanceCounter(out ticks);

        if (!timers.ContainsKey(name))
        {
            return;
        }

        TimerEntry entry = timers[name];
        entry.hitCount++;
        entry.stopTicks = ticks;
        entry.totalTicks += entry.stopTicks - entry.startTicks;
    }

    /// <summary>
    /// Returns the most recent interval in milliseconds. For example, with a frequency of
    /// 10,000,000 and an interval of 25,000 ticks, this gives 25,000 / 10,000,000 * 1000 = 2.5 ms.
    /// Unknown names return 0.
    /// </summary>
    public static double GetLastMilliseconds(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return 0;
        }

        TimerEntry entry = timers[name];
        return ((double)(entry.stopTicks - entry.startTicks) / (double)frequency) * 1000;
    }
    /// <summary>
    /// Sums every interval since creation or the last reset. Using the same frequency as above, a
    /// total of 100,000 ticks gives 10 ms.
    /// </summary>
    public static double GetTotalMilliseconds(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return 0;
        }

        TimerEntry entry = timers[name];
        return ((double)(entry.totalTicks) / (double)frequency) * 1000;
    }
    /// <summary>
    /// Averages the total over the hit count and returns 0 when there are no hits, which avoids
    /// division by zero.
    /// </summary>
    public static double GetAverageMilliseconds(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return 0;
        }

        TimerEntry entry = timers[name];
        if (entry.hitCount == 0)
        {
            return 0;
        }
        // The division is done on long values, so the average is cut to whole ticks before it is
        // converted. For example, 10 total ticks over 3 hits gives 3 ticks, not 3.33.
        return ((double)(entry.totalTicks / entry.hitCount) / (double)frequency) * 1000;
    }

    public static int GetHitCount(string name)
    {
        if (!timers.ContainsKey(name))
        {
            return 0;
        }

        TimerEntry entry = timers[name];
        return entry.hitCount;
    }

    /// <summary>
    /// Zeroes every field but keeps the entry, so the name stays known and all getters return 0
    /// until the next start and stop.
    /// </summary>
    public static void ResetTimer(string name)
    {
        if (timers.ContainsKey(name))
        {
            TimerEntry entry = timers[name];
            entry.hitCount = 0;
            entry.startTicks = 0;
            entry.stopTicks = 0;
            entry.totalTicks = 0;
        }
    }
    /// <summary>
    /// Mutable per-name record. The total and the hit count only grow between resets.
    /// </summary>
    private sealed class TimerEntry
    {
        public long startTicks;
        public long stopTicks;
        public int hitCount;
        public long totalTicks;
    }
}

internal sealed class ColorTable
{
    /// <summary>
    /// Color names mapped to Color values, filled once by the static constructor. Lookups use the
    /// default string comparer, so they are case-sensitive and need the exact lowercase key.
    /// </summary>
    private static Dictionary<string, Color> colors = null;
    static ColorTable()
    {
        colors = new Dictionary<string, Color>();
        colors["transparent"] = Color.Transparent;
        colors["aliceblue"] = Color.FromArgb(-984833);       // #F0F8FF
        colors["antiquewhite"] = Color.FromArgb(-332841);       // #FAEBD7
        colors["aqua"] = Color.FromArgb(-16711681);       // #00FFFF
        colors["aquamarine"] = Color.FromArgb(-8388652);       // #7FFFD4
        colors["azure"] = Color.FromArgb(-983041);       // #F0FFFF
        colors["beige"] = Color.FromArgb(-657956);       // #F5F5DC
        colors["bisque"] = Color.FromArgb(-6972);       // #FFE4C4
        colors["black"] = Color.FromArgb(-16777216);       // #000000
        colors["blanchedalmond"] = Color.FromArgb(-5171);       // #FFEBCD
        colors["blue"] = Color.FromArgb(-16776961);       // #0000FF
        colors["blueviolet"] = Color.FromArgb(-7722014);       // #8A2BE2
        colors["brown"] = Color.FromArgb(-5952982);       // #A52A2A
        colors["burlywood"] = Color.FromArgb(-2180985);       // #DEB887
        colors["cadetblue"] = Color.FromArgb(-10510688);       // #5F9EA0
        colors["chartreuse"] = Color.FromArgb(-8388864);       // #7FFF00
        colors["chocolate"] = Color.FromArgb(-2987746);       // #D2691E
        colors["coral"] = Color.FromArgb(-32944);       // #FF7F50
        colors["cornflowerblue"] = Color.FromArgb(-10185235);       // #6495ED
        colors["cornsilk"] = Color.FromArgb(-1828);       // #FFF8DC
        colors["crimson"] = Color.FromArgb(-2354116);       // #DC143C
        colors["cyan"] = Color.FromArgb(-16711681);       // #00FFFF
        colors["darkblue"] = Color.FromArgb(-16777077);       // #00008B
        colors["darkcyan"] = Color.FromArgb(-16741493);       // #008B8B
        colors["darkgoldenrod"] = Color.FromArgb(-4684277);       // #B8860B
        colors["darkgray"] = Color.FromArgb(-5658199);       // #A9A9A9
        colors["darkgreen"] = Color.FromArgb(-16751616);       // #006400
        colors["darkkhaki"] = Color.FromArgb(-4343957);       // #BDB76B
        colors["darkmagenta"] = Color.FromArgb(-7667573);       // #8B008B
        colors["darkolivegreen"] = Color.FromArgb(-11179217);       // #556B2F
        colors["darkorange"] = Color.FromArgb(-29696);       // #FF8C00
        colors["darkorchid"] = Color.FromArgb(-6737204);       // #9932CC
        colors["darkred"] = Color.FromArgb(-7667712);       // #8B0000
        colors["darksalmon"] = Color.FromArgb(-1468806);       // #E9967A
        colors["darkseagreen"] = Color.FromArgb(-7357297);       // #8FBC8F
        colors["darkslateblue"] = Color.FromArgb(-12042869);       // #483D8B
        colors["darkslategray"] = Color.FromArgb(-13676721);       // #2F4F4F
        colors["darkturquoise"] = Color.FromArgb(-16724271);       // #00CED1
        colors["darkviolet"] = Color.FromArgb(-7077677);       // #9400D3
        colors["deeppink"] = Color.FromArgb(-60269);       // #FF1493
        colors["deepskyblue"] = Color.FromArgb(-16728065);       // #00BFFF
        colors["dimgray"] = Color.FromArgb(-9868951);       // #696969
        colors["dodgerblue"] = Color.FromArgb(-14774017);       // #1E90FF
        colors["firebrick"] = Color.FromArgb(-5103070);       // #B22222
        colors["floralwhite"] = Color.FromArgb(-1296);       // #FFFAF0
        colors["forestgreen"] = Color.FromArgb(-14513374);       // #228B22
        colors["fuchsia"] = Color.FromArgb(-65281);       // #FF00FF
        colors["gainsboro"] = Color.FromArgb(-2302756);       // #DCDCDC
        colors["ghostwhite"] = Color.FromArgb(-460545);       // #F8F8FF
        colors["gold"] = Color.FromArgb(-10496);       // #FFD700
        colors["goldenrod"] = Color.FromArgb(-2448096);       // #DAA520
        colors["gray"] = Color.FromArgb(-8355712);       // #808080
        colors["green"] = Color.FromArgb(-16744448);       // #008000
        colors["greenyellow"] = Color.FromArgb(-5374161);       // #ADFF2F
        colors["honeydew"] = Color.FromArgb(-983056);       // #F0FFF0
        colors["hotpink"] = Color.FromArgb(-38476);       // #FF69B4
        colors["indianred"] = Color.FromArgb(-3318692);       // #CD5C5C
        colors["indigo"] = Color.FromArgb(-11861886);       // #4B0082
        colors["ivory"] = Color.FromArgb(-16);       // #FFFFF0
        colors["khaki"] = Color.FromArgb(-989556);       // #F0E68C
        colors["lavender"] = Color.FromArgb(-1644806);       // #E6E6FA
        colors["lavenderblush"] = Color.FromArgb(-3851);       // #FFF0F5
        colors["lawngreen"] = Color.FromArgb(-8586240);       // #7CFC00
        colors["lemonchiffon"] = Color.FromArgb(-1331);       // #FFFACD
        colors["lightblue"] = Color.FromArgb(-5383962);       // #ADD8E6
        colors["lightcoral"] = Color.FromArgb(-1015680);       // #F08080
        colors["lightcyan"] = Color.FromArgb(-2031617);       // #E0FFFF
        colors["lightgoldenrodyellow"] = Color.FromArgb(-329006);       // #FAFAD2
        colors["lightgray"] = Color.FromArgb(-2894893);       // #D3D3D3
        colors["lightgreen"] = Color.FromArgb(-7278960);       // #90EE90
        colors["lightpink"] = Color.FromArgb(-18751);       // #FFB6C1
        colors["lightsalmon"] = Color.FromArgb(-24454);       // #FFA07A
        colors["lightseagreen"] = Color.FromArgb(-14634326);       // #20B2AA
        colors["lightskyblue"] = Color.FromArgb(-7876870);       // #87CEFA
        colors["lightslateblue"] = Color.FromArgb(-8097537);       // #8470FF
        colors["lightslategray"] = Color.FromArgb(-8943463);       // #778899
        colors["lightsteelblue"] = Color.FromArgb(-5192482);       // #B0C4DE
        colors["lightyellow"] = Color.FromArgb(-32);       // #FFFFE0
        colors["lime"] = Color.FromArgb(-16711936);       // #00FF00
        colors["limegreen"] = Color.FromArgb(-13447886);       // #32CD32
        colors["linen"] = Color.FromArgb(-331546);       // #FAF0E6
        colors["magenta"] = Color.FromArgb(-65281);       // #FF00FF
        colors["maroon"] = Color.FromArgb(-8388608);       // #800000
        colors["mediumaquamarine"] = Color.FromArgb(-10039894);       // #66CDAA
        colors["mediumblue"] = Color.FromArgb(-16777011);       // #0000CD
        colors["mediumorchid"] = Color.FromArgb(-4565549);       // #BA55D3
        colors["mediumpurple"] = Color.FromArgb(-7114536);       // #9370D8
        colors["mediumseagreen"] = Color.FromArgb(-12799119);       // #3CB371
        colors["mediumslateblue"] = Color.FromArgb(-8689426);       // #7B68EE
        colors["mediumspringgreen"] = Color.FromArgb(-16713062);       // #00FA9A
        colors["mediumturquoise"] = Color.FromArgb(-12004916);       // #48D1CC
        colors["mediumvioletred"] = Color.FromArgb(-3730043);       // #C71585
        colors["midnightblue"] = Color.FromArgb(-15132304);       // #191970
        colors["mintcream"] = Color.FromArgb(-655366);       // #F5FFFA
        colors["mistyrose"] = Color.FromArgb(-6943);       // #FFE4E1
        colors["moccasin"] = Color.FromArgb(-6987);       // #FFE4B5
        colors["navajowhite"] = Color.FromArgb(-8531);       // #FFDEAD
        colors["navy"] = Color.FromArgb(-16777088);       // #000080
        colors["oldlace"] = Color.FromArgb(-133658);       // #FDF5E6
        colors["olive"] = Color.FromArgb(-8355840);       // #808000
        colors["olivedrab"] = Color.FromArgb(-9728477);       // #6B8E23
        colors["orange"] = Color.FromArgb(-23296);       // #FFA500
        colors["orangered"] = Color.FromArgb(-47872);       // #FF4500
        colors["orchid"] = Color.FromArgb(-2461482);       // #DA70D6
        colors["palegoldenrod"] = Color.FromArgb(-1120086);       // #EEE8AA
        colors["palegreen"] = Color.FromArgb(-6751336);       // #98FB98
        colors["paleturquoise"] = Color.FromArgb(-5247250);       // #AFEEEE
        colors["palevioletred"] = Color.FromArgb(-2592621);       // #DB7093
        colors["papayawhip"] = Color.FromArgb(-4139);       // #FFEFD5
        colors["peachpuff"] = Color.FromArgb(-9543);       // #FFDAB9
        colors["peru"] = Color.FromArgb(-3308225);       // #CD853F
        colors["pink"] = Color.FromArgb(-16181);       // #FFC0CB
        colors["plum"] = Color.FromArgb(-2252579);       // #DDA0DD
        colors["powderblue"] = Color.FromArgb(-5185306);       // #B0E0E6
        colors["purple"] = Color.FromArgb(-8388480);       // #800080
        colors["red"] = Color.FromArgb(-65536);       // #FF0000
        colors["rosybrown"] = Color.FromArgb(-4419697);       // #BC8F8F
        colors["royalblue"] = Color.FromArgb(-12490271);       // #4169E1
        colors["saddlebrown"] = Color.FromArgb(-7650029);       // #8B4513
        colors["salmon"] = Color.FromArgb(-360334);       // #FA8072
        colors["sandybrown"] = Color.FromArgb(-744352);       // #F4A460
        colors["seagreen"] = Color.FromArgb(-13726889);       // #2E8B57
        colors["seashell"] = Color.FromArgb(-2578);       // #FFF5EE
        colors["sienna"] = Color.FromArgb(-6270419);       // #A0522D
        colors["silver"] = Color.FromArgb(-4144960);       // #C0C0C0
        colors["skyblue"] = Color.FromArgb(-7876885);       // #87CEEB
        colors["slateblue"] = Color.FromArgb(-9807155);       // #6A5ACD
        colors["slategray"] = Color.FromArgb(-9404272);       // #708090
        colors["snow"] = Color.FromArgb(-1286);       // #FFFAFA
        colors["springgreen"] = Color.FromArgb(-16711809);       // #00FF7F
        colors["steelblue"] = Color.FromArgb(-12156236);       // #4682B4
        colors["tan"] = Color.FromArgb(-2968436);       // #D2B48C
        colors["teal"] = Color.FromArgb(-16744320);       // #008080
        colors["thistle"] = Color.FromArgb(-2572328);       // #D8BFD8
        colors["tomato"] = Color.FromArgb(-40121);       // #FF6347
        colors["turquoise"] = Color.FromArgb(-12525360);       // #40E0D0
        colors["violet"] = Color.FromArgb(-1146130);       // #EE82EE
        colors["violetred"] = Color.FromArgb(-3137392);       // #D02090
        colors["wheat"] = Color.FromArgb(-663885);       // #F5DEB3
        colors["white"] = Color.FromArgb(-1);       // #FFFFFF
        colors["whitesmoke"] = Color.FromArgb(-657931);       // #F5F5F5
        colors["yellow"] = Color.FromArgb(-256);       // #FFFF00
        colors["yellowgreen"] = Color.FromArgb(-6632142);       // #9ACD32
    }

    /// <summary>
    /// Writes the red, green and blue parts as lowercase two-digit hex and drops alpha. For
    /// example, red 255, green 0 and blue 128 give "#ff0080", and a semi-transparent color loses
    /// its transparency.
    /// </summary>
    public static string ToHexString(Color color)
    {
        byte r = color.R;
        byte g = color.G;
        byte b = color.B;
        return String.Format("#{0:x2}{1:x2}{2:x2}", r, g, b);
    }

    /// <summary>
    /// Accepts either exactly "#" plus six hex digits or an exact name from the table. On success
    /// it sets color and returns true. On any failure it returns false and leaves color unchanged.
    /// A null text throws at the first StartsWith call.
    /// </summary>
    public static bool TryParseColor(string text, ref Color color)
    {
        if (text.StartsWith("#"))
        {
            if (text.Length == 7)
            {
                try
                {
                    // Parses the six digits as one base-16 number. Non-hex text throws inside
                    // Convert, the empty catch swallows it, and the method falls through to return
                    // false.
                    int num = Convert.ToInt32(text.Substring(1), 16);
                    // Shifting and masking split out the bytes. For "#102030", num is 0x102030, so
                    // red is 0x10 (16), green is 0x20 (32) and blue is 0x30 (48).
                    int red = num >> 0x10 & 255;
                    int green = num >> 8 & 255;
                    int blue = num & 255;
                    // The three-argument FromArgb always gives an opaque color, so hex input
                    // cannot express transparency.
                    color = Color.FromArgb(red, green, blue);
                    return true;
                }
                catch
                {
                }

            }
        }
        else if (!text.StartsWith("#") && text.Length >= 3 && colors.ContainsKey(text))
        {
            // Named colors keep the alpha stored in the table, so "transparent" is the only entry
            // here that can produce a non-opaque result.
            color = colors[text];
            return true;
        }

        return false;
    }
}

internal sealed class LineShape : ElementLoader
{
    /// <summary>
    /// Endpoint coordinates. Each is read through its float conversion both when the path is built
    /// and when a new value is compared in a setter.
    /// </summary>
    CssLength startX;
    CssLength startY;
    CssLength endX;
    CssLength endY;

    #region Property
    public override ElementKind2 GetNodeKind()
    {
        return ElementKind2.Line;
    }

    public CssLength GetStartX()
    {
        return this.startX;
    }
    /// <summary>
    /// The value is stored and a change is raised only when its float value differs. Setting the
    /// same number again is a no-op, so listeners are not notified needlessly.
    /// </summary>
    public void SetStartX(CssLength value)
    {
        if ((float)value != (float)this.startX)
        {
            this.startX = value;
            RaiseChanged();
        }
    }
    public CssLength GetStartY()
    {
        return this.startY;
    }
    public void SetStartY(CssLength value)
    {
        if ((float)value != (float)this.startY)
        {
            this.startY = value;
            RaiseChanged();
        }
    }

    public CssLength GetEndX()
    {
        return this.endX;
    }
    public void SetEndX(CssLength value)
    {
        if ((float)value != (float)this.endX)
        {
            this.endX = value;
            RaiseChanged();
        }
    }

    public CssLength GetEndY()
    {
        return this.endY;
    }
    public void SetEndY(CssLength value)
    {
        if ((float)value != (float)this.endY)
        {
            this.endY = value;
            RaiseChanged();
        }
    }

    #endregion


    /// <summary>
    /// Replaces the clip path with one straight segment from the start point to the end point,
    /// using the float value of each stored length.
    /// </summary>
    protected override void OnLoaded()
    {
        this.clipPath.Reset();
        this.clipPath.AddLine((float)this.startX, (float)this.startY, (float)this.endX, (float)this.endY);
    }
    /// <summary>
    /// Reads the four endpoint attributes before the opacity step and the base class, so the
    /// coordinate codes are applied before anything that follows.
    /// </summary>
    protected override void LoadChildren(XmlNode self)
    {
        ReadAttribute(self.Attributes["x1"]);
        ReadAttribute(self.Attributes["y1"]);
        ReadAttribute(self.Attributes["x2"]);
        ReadAttribute(self.Attributes["y2"]);
        NavigateTo("opacity");
        base.LoadChildren(self);
    }

    /// <summary>
    /// Codes 80 to 83 parse into the start and end fields. If parsing fails, the field is set to 0,
    /// so a bad value gives the coordinate 0 rather than an unknown state. Other codes go to the
    /// base class.
    /// </summary>
    protected override void ApplyAttribute(int type, string buffer)
    {
        switch (type)
        {
            case 80:
                if (!ValueParser.TryParseNoValue(buffer, ref this.startX))
                {
                    this.startX = (CssLength)0f;
                    break;
                }
                break;
            case 81:
                if (!ValueParser.TryParseNoValue(buffer, ref this.startY))
                {
                    this.startY = (CssLength)0f;
                    break;
                }
                break;
            case 82:
                if (!ValueParser.TryParseNoValue(buffer, ref this.endX))
                {
                    this.endX = (CssLength)0f;
                    break;
                }
                break;
            case 83:
                if (!ValueParser.TryParseNoValue(buffer, ref this.endY))
                {
                    this.endY = (CssLength)0f;
                    break;
                }
                break;
            default:
                base.ApplyAttribute(type, buffer);
                break;
        }

    }
}

internal sealed class GroupShape : TreeNode
{
    #region Property
    public override NodeKind GetKind()
    {
        return NodeKind.Group;
    }
    #endregion
}
