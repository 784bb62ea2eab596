/*
 * Holds a color parse result. TryParseColor fills Value through HtmlColors2, sets IsParsed on
 * success, and never sets Origin.
 */
using System.Drawing;

internal struct ColorParseResult
{
	public bool IsParsed;
	public ColorOrigin Origin;
	public Color Value;
	
	public static bool TryParseColor (string s, ref ColorParseResult result)
	{
		if (s == null)
			return false;

		if (HtmlColors2.TryParseColor (s, ref result.Value)) {
			result.IsParsed = true;
			return true;
		}
		
		return false;
	}
}
