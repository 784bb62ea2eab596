/*
 * Parses an inline string of name:value pairs separated by ';' into fill, stroke and strokeWidth,
 * using the interned ids 175, 183 and 190. A field is filled only while it is still unset, so the
 * first occurrence wins and any value set before the call is kept.
 */
using System;

internal struct StyleDeclaration
{
	public CookieSession fill;
	public CookieSession stroke;
	public Measurement strokeWidth;
	public bool ParseDeclarations(string text)
	{
		if (text == null)
		{
			return false;
		}
		text = text.Trim();
		if (text.EndsWith(StringTable.ResolveString(-1508997728)))
		{
			text = text.Substring(0, text.Length - 1);
		}
		foreach (string declaration in text.Split(new char[] { ';' }))
		{
			string[] parts = declaration.Split(new char[] { ':' });
			// A pair without exactly one ':' or with an empty name stops parsing with false and
			// leaves earlier fields set. For example, "fill:red;;stroke:blue" stops at the empty
			// middle item.
			if (parts.Length != 2 || parts[0].Trim() == string.Empty)
			{
				return false;
			}
			int id = StringInterner.GetOrAddId(parts[0].Trim());
			string value = parts[1].Trim();
			if (value == string.Empty)
			{
				continue;
			}
			switch (id)
			{
			case 175:
				if (!this.fill.cookieSet)
				{
					AttributeParser.TryParseStyle(value, ref this.fill);
				}
				break;
			case 183:
				if (!this.stroke.cookieSet)
				{
					AttributeParser.TryParseStyle(value, ref this.stroke);
				}
				break;
			case 190:
				if (!this.strokeWidth.HasValue)
				{
					AttributeParser.TryParseStroke(value, ref this.strokeWidth);
				}
				break;
			}
		}
		return true;
	}
}
