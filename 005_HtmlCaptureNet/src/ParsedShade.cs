/// <summary>
/// Holds a colour parsed from text. Null text returns false, and HasValue is set only when
/// NamedColors parses successfully.
/// </summary>
internal struct ParsedShade
{
	public bool HasValue;

	public ColorSource2 Source;

	public System.Drawing.Color Shade;

	public static bool TryParseShade(string text, ref ParsedShade result)
	{
		if (text == null)
		{
			return false;
		}
		bool parsed = NamedColors.TryParseColor(text, ref result.Shade);
		if (parsed)
		{
			result.HasValue = true;
		}
		return parsed;
	}
}
