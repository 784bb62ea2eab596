/*
 * Parses an inline style string of semicolon-separated name:value declarations into three fields.
 * Each trimmed name is mapped to an index through StringIndex, and values for the three known
 * indexes are handed to ValueParser. A field that already holds a value is not overwritten, so the
 * first declaration for each property wins and later ones are ignored.
 */
using System;

internal struct InlineStyle
{
	public ColorSpec2 Primary;
	public ColorSpec2 Secondary;
	public CssLength Extra;

	public bool ParseStyle(string style)
	{
		if (style == null) return false;

		style = style.Trim();
		if (style.EndsWith(StringTable.ResolveString(-1508997728)))
		{
			style = style.Substring(0, style.Length - 1);
		}

		foreach (string declaration in style.Split(new char[] { ';' }))
		{
			string[] parts = declaration.Split(new char[] { ':' });
			// A declaration with no colon, several colons or an empty name aborts the whole parse
			// with false, though fields filled by earlier declarations stay set. An empty style
			// string fails here too.
			if (parts.Length != 2 || parts[0].Trim() == string.Empty)
			{
				return false;
			}

			int property = StringIndex.GetIndex(parts[0].Trim());
			string value = parts[1].Trim();
			if (value == string.Empty) continue;

			switch (property)
			{
				case 183:
					if (!Secondary.hasValue)
					{
						ValueParser.TryParseBuValue(value, ref Secondary);
					}
					break;
				case 190:
					if (!Extra.HasValue)
					{
						ValueParser.TryParseNoValue(value, ref Extra);
					}
					break;
				case 175:
					if (!Primary.hasValue)
					{
						ValueParser.TryParseBuValue(value, ref Primary);
					}
					break;
			}
		}

		return true;
	}
}
