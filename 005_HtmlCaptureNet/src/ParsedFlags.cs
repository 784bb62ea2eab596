/// <summary>
/// Parses a list of keywords separated by whitespace or commas into a dash style and a fill mode,
/// writing to the ParsedFlags only when every token is recognized.
/// </summary>
internal struct ParsedFlags
{
    public bool Parsed;
    public DashStyle Style;
    public FillMode Fill;
    public static bool TryParseFlags(string text, ref ParsedFlags flags)
    {
        // Null text fails; an empty string succeeds with the defaults Solid and Alternate, because
        // its one empty token is skipped.
        if (text == null)
        {
            return false;
        }
        DashStyle style;
        style = DashStyle.Solid;
        FillMode fill;
        fill = FillMode.Alternate;
        {
            string[] tokens;
            // Consecutive separators produce empty tokens, which are skipped below.
            tokens = text.Split(new char[] { ' ', '\r', '\n', '\t', ',' });
            for (int i = 0; i < tokens.Length; i++)
            {
                string token;
                token = tokens[i];
                {
                    {
                        if (token == string.Empty)
                        {
                            continue;
                        }
                        // Each known token overwrites the style or fill chosen so far, so the last
                        // one of each kind wins; any other token returns false and leaves flags
                        // untouched.
                        if (token == StringTable.ResolveString(-1508991760)) style = DashStyle.Solid;
                        else if (token == StringTable.ResolveString(-1508997796)) style = DashStyle.Dash;
                        else if (token == StringTable.ResolveString(-1508997811)) style = DashStyle.Dot;
                        else if (token == StringTable.ResolveString(-1508997774)) style = DashStyle.DashDot;
                        else if (token == StringTable.ResolveString(-1508997789)) style = DashStyle.DashDotDot;
                        else if (token == StringTable.ResolveString(-1508997872)) style = DashStyle.LongDash;
                        else if (token == StringTable.ResolveString(-1508997774)) style = DashStyle.LongDashDot;
                        else if (token == StringTable.ResolveString(-1508997887)) style = DashStyle.LongDashDotDot;
                        else if (token == StringTable.ResolveString(-1508997834)) style = DashStyle.ShortDash;
                        else if (token == StringTable.ResolveString(-1508997849)) style = DashStyle.ShortDot;
                        else if (token == StringTable.ResolveString(-1508997420)) fill = FillMode.Alternate;
                        else if (token == StringTable.ResolveString(-1508997415)) fill = FillMode.Winding;
                        else return false;
                    }
                }
            }
        }
        // Parsed is set only on success, so callers can tell a parsed value from a default struct.
        flags.Style = style;
        flags.Fill = fill;
        flags.Parsed = true;
        return true;
    }
}
