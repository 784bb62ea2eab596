/// <summary>
/// Keeps a shared table from color names to System.Drawing.Color values and converts colors to and
/// from text; it also defines an element type whose marker, offset, scale, margin and background
/// settings come from text values or typed setters. HtmlColors2 fills its name table once in the
/// static constructor. TryParseColor accepts either a prefixed seven-character hex form or an exact
/// table key, and ToHex formats the red, green and blue channels with a format string taken from
/// StringTable. StyledElement reads eight named XML attributes, then calls style.diy() and then the
/// base ReadChildren. SetCodedValue parses eight numeric codes into fields and falls back to fixed
/// values when parsing fails. Each public setter returns early on its own comparison and otherwise
/// stores the value and calls RaiseChanged, while SetCodedValue and ResetTreeCore write fields
/// directly without that notification.
/// </summary>
internal sealed class HtmlColors2
{
    /// <summary>
    /// Static, so every caller shares one table, and nothing outside the static constructor writes
    /// to it. The dictionary uses the default string comparer, which is ordinal and case-sensitive,
    /// so a lookup must match a key's exact case.
    /// </summary>
    private static System.Collections.Generic.Dictionary<string, System.Drawing.Color> namedColors;
    /// <summary>
    /// Runs once, before the type is first used, so namedColors is complete before TryParseColor
    /// reads it.
    /// </summary>
    static HtmlColors2()
    {
        namedColors = new System.Collections.Generic.Dictionary<string, System.Drawing.Color>();
        // Entries are stored through the indexer rather than Add. If two keys resolve to the same
        // string, the later entry replaces the earlier one instead of throwing. The first entry
        // uses Color.Transparent. The single-int FromArgb overload takes alpha, red, green and
        // blue from the four bytes of the argument, from the high byte down.
        namedColors[StringTable.ResolveString(-1508991760)] = System.Drawing.Color.Transparent;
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
    /// Instances carry no state of their own; all data lives in the static table and every method
    /// is static.
    /// </summary>
    public HtmlColors2()
    {
    }

    /// <summary>
    /// Only R, G and B are passed to string.Format, as arguments 0, 1 and 2, so the alpha channel
    /// never reaches the result. The exact text layout depends on the format string held in
    /// StringTable.
    /// </summary>
    public static string ToHex(System.Drawing.Color color)
    {
        string format = StringTable.ResolveString(-1508991791);
        return string.Format(format, color.R, color.G, color.B);
    }

    /// <summary>
    /// Returns true and writes color only on success. On every false path, color keeps whatever the
    /// caller passed in, because the parameter is ref rather than out. A null text throws
    /// NullReferenceException at the first StartsWith call.
    /// </summary>
    public static bool TryParseColor(string text, ref System.Drawing.Color color)
    {
        // The hex branch needs the prefix and exactly seven characters. Substring(1) drops only
        // the first character, so the remaining six are parsed as hexadecimal.
        if (text.StartsWith(StringTable.ResolveString(-1508991800)) && text.Length == 7)
        {
            try
            {
                // Convert.ToInt32 with base 16 throws FormatException on a character that is not a
                // hex digit, and the catch turns that into false. Example: if the six characters
                // are 1A2B3C, value is 0x1A2B3C, which is 1715004. Six hex digits never set the
                // sign bit, so value is never negative.
                int value = System.Convert.ToInt32(text.Substring(1), 16);
                // The >> operator binds tighter than &, so each line shifts first and then masks
                // one byte. For 0x1A2B3C, red = 0x1A = 26, green = 0x2B = 43 and blue = 0x3C = 60.
                int red = value >> 16 & 255;
                int green = value >> 8 & 255;
                int blue = value & 255;
                // The three-argument FromArgb sets alpha to 255, so a hex string always yields a
                // fully opaque color.
                color = System.Drawing.Color.FromArgb(red, green, blue);
                return true;
            }
            catch
            {
                // Any exception thrown by the conversion ends here. Color has not been assigned
                // yet, so the caller's value survives.
                return false;
            }
        }

        // A name lookup happens only when the text lacks the prefix and is at least three
        // characters long. Prefixed text of any length other than seven skips both branches.
        // ContainsKey followed by the indexer performs two lookups for a hit.
        if (!text.StartsWith(StringTable.ResolveString(-1508991800)) && text.Length >= 3 && namedColors.ContainsKey(text))
        {
            color = namedColors[text];
            return true;
        }

        // Reached for prefixed text that is not seven characters long, for text shorter than three
        // characters, and for names missing from the table.
        return false;
    }
}

/// <summary>
/// Extends GroupElement3 with two markers, four length values, a margin, a background and an
/// optional outline curve. Values arrive either as text through SetCodedValue or as typed values
/// through the public setters. Only the setters call RaiseChanged.
/// </summary>
internal class StyledElement : GroupElement3
{
    /// <summary>
    /// Child curve that this element resets and then drops in ResetTreeCore. It is null until a
    /// caller sets one.
    /// </summary>
    private CurveElement outline;
    /// <summary>
    /// Both markers are given parsed defaults by the constructor. SetCodedValue restores those same
    /// defaults when a new value fails to parse.
    /// </summary>
    private VersionPair startMarker;
    private VersionPair endMarker;
    private Opacity margin;
    private ParsedFlags background;
    /// <summary>
    /// The four LengthValue fields start at their type default. SetCodedValue sets them to
    /// (LengthValue)0f when their text fails to parse.
    /// </summary>
    private LengthValue scaleX;
    private LengthValue scaleY;
    private LengthValue offsetX;
    private LengthValue offsetY;

    /// <summary>
    /// Parses the same default strings that SetCodedValue reuses after a failed marker parse, so a
    /// new element and one reset by bad input hold the same markers. The other fields keep their
    /// type defaults.
    /// </summary>
    public StyledElement()
    {
        Parsers.TryParseLength(StringTable.ResolveString(-1508993202), ref startMarker);
        Parsers.TryParseLength(StringTable.ResolveString(-1508993168), ref endMarker);
    }

    public CurveElement GetOutline()
    {
        return outline;
    }

    /// <summary>
    /// Uses reference equality. Assigning the same instance again raises no change, but a different
    /// instance with equal content does. The outline being replaced is not reset here, unlike in
    /// ResetTreeCore.
    /// </summary>
    public void SetOutline(CurveElement value)
    {
        if (object.ReferenceEquals(value, outline))
        {
            return;
        }

        outline = value;
        RaiseChanged();
    }

    public VersionPair GetStartMarker()
    {
        return startMarker;
    }

    public void SetStartMarker(VersionPair value)
    {
        // Relies on the VersionPair != operator. RaiseChanged fires only when that operator
        // reports a difference.
        if (value != startMarker)
        {
            startMarker = value;
            RaiseChanged();
        }
    }

    public VersionPair GetEndMarker()
    {
        return endMarker;
    }

    public void SetEndMarker(VersionPair value)
    {
        // Same rule as SetStartMarker: no notification unless the != operator reports a
        // difference.
        if (value != endMarker)
        {
            endMarker = value;
            RaiseChanged();
        }
    }

    public Opacity GetMargin()
    {
        return margin;
    }

    public void SetMargin(Opacity value)
    {
        // Returns early, with no RaiseChanged, when value.uh(margin) returns true. Otherwise it
        // stores the value and notifies.
        if (value.uh(margin))
        {
            return;
        }

        margin = value;
        RaiseChanged();
    }

    public ParsedFlags GetBackground()
    {
        return background;
    }

    public void SetBackground(ParsedFlags value)
    {
        // Returns early, with no RaiseChanged, when value.ept(background) returns true. Otherwise
        // it stores the value and notifies.
        if (value.ept(background))
        {
            return;
        }

        background = value;
        RaiseChanged();
    }

    public LengthValue GetScaleX()
    {
        return scaleX;
    }

    public void SetScaleX(LengthValue value)
    {
        // Both sides are converted to float before comparing, so any two values that convert to
        // the same float count as unchanged. If the conversion yields NaN, the comparison is false
        // even against a NaN already stored, so RaiseChanged runs on every such call.
        if ((float)value == (float)scaleX)
        {
            return;
        }

        scaleX = value;
        RaiseChanged();
    }

    public LengthValue GetScaleY()
    {
        return scaleY;
    }

    public void SetScaleY(LengthValue value)
    {
        // Same float comparison as SetScaleX, with the same NaN behavior.
        if ((float)value == (float)scaleY)
        {
            return;
        }

        scaleY = value;
        RaiseChanged();
    }

    public LengthValue GetOffsetX()
    {
        return offsetX;
    }

    public void SetOffsetX(LengthValue value)
    {
        // Same float comparison as SetScaleX; only a change visible as a float triggers
        // RaiseChanged.
        if ((float)value == (float)offsetX)
        {
            return;
        }

        offsetX = value;
        RaiseChanged();
    }

    public LengthValue GetOffsetY()
    {
        return offsetY;
    }

    public void SetOffsetY(LengthValue value)
    {
        // Same float comparison as the other length setters.
        if ((float)value == (float)offsetY)
        {
            return;
        }

        offsetY = value;
        RaiseChanged();
    }

    public override ElementKind GetElementKind()
    {
        return ElementKind.Styled;
    }

    /// <summary>
    /// Reads the eight attributes by name first, then calls style.diy(), and only then runs the
    /// base ReadChildren. Moving the base call earlier would let the base process the node before
    /// these values are read. XmlAttributeCollection returns null for a missing name, and that null
    /// is passed to ReadAttribute unchanged.
    /// </summary>
    protected override void ReadChildren(System.Xml.XmlNode node)
    {
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993158)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993176)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993276)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993268)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993228)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993224)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508993233)]);
        ReadAttribute(node.Attributes[StringTable.ResolveString(-1508994851)]);
        style.diy();
        base.ReadChildren(node);
    }

    /// <summary>
    /// Handles codes 41 to 46, 72 and 73. Each case writes its field directly, without
    /// RaiseChanged. After a failed parse, each case overwrites the field with a fixed fallback, so
    /// bad text resets the setting instead of keeping the previous value.
    /// </summary>
    protected override void SetCodedValue(int code, string value)
    {
        switch (code)
        {
            // The marker cases re-parse the same default strings the constructor uses, so a
            // rejected marker matches a freshly built element.
            case 41:
                if (!Parsers.TryParseLength(value, ref startMarker))
                {
                    Parsers.TryParseLength(StringTable.ResolveString(-1508993202), ref startMarker);
                }

                return;
            case 42:
                if (!Parsers.TryParseLength(value, ref endMarker))
                {
                    Parsers.TryParseLength(StringTable.ResolveString(-1508993168), ref endMarker);
                }

                return;
            case 43:
                // Codes 43, 44, 72 and 73 parse with TryParsePaint into LengthValue fields and
                // fall back to (LengthValue)0f. The fallback overwrites whatever the failed parse
                // may have left in the ref field.
                if (!Parsers.TryParsePaint(value, ref offsetX))
                {
                    offsetX = (LengthValue)0f;
                }

                return;
            case 44:
                if (!Parsers.TryParsePaint(value, ref offsetY))
                {
                    offsetY = (LengthValue)0f;
                }

                return;
            case 45:
                // Unlike the marker cases, the margin and background fallbacks are literal values
                // rather than re-parsed default strings. Margin becomes an Opacity built from
                // false and four zeros.
                if (!Parsers.TryParseOpacity(value, ref margin))
                {
                    margin = new Opacity(false, 0f, 0f, 0f, 0f);
                }

                return;
            case 46:
                if (!Parsers.TryParseFontFamily(value, ref background))
                {
                    // Background falls back to false with the default DashStyle and FillMode. No
                    // change notification is raised, even though the value may differ from before.
                    background = new ParsedFlags(false, default(DashStyle), default(FillMode));
                }

                return;
            case 72:
                if (!Parsers.TryParsePaint(value, ref scaleX))
                {
                    scaleX = (LengthValue)0f;
                }

                return;
            case 73:
                if (!Parsers.TryParsePaint(value, ref scaleY))
                {
                    scaleY = (LengthValue)0f;
                }

                return;
            default:
                // Every other code goes to the base implementation with its value unchanged.
                base.SetCodedValue(code, value);
                return;
        }
    }

    /// <summary>
    /// Resets the outline subtree before dropping the reference, then lets the base class reset its
    /// own state. Clearing outline here bypasses SetOutline, so RaiseChanged is not called for it.
    /// </summary>
    protected override void ResetTreeCore()
    {
        if (outline != null)
        {
            outline.ResetTree();
            outline = null;
        }

        base.ResetTreeCore();
    }
}
