/// <summary>
/// Parses keywords separated by spaces, tabs, line breaks or commas into an Alignment mode and an
/// Alignment5 wrap, and sets parsed on success. Each token is compared with resolved keyword
/// strings: the alignment keywords set mode, and two others set wrap to Meet or Slice. A later
/// keyword overrides an earlier one of the same kind. Any unrecognized token makes TryParse return
/// false, leaving result as it was.
/// </summary>
internal struct BorderSpec
{
	public bool parsed;

	public Alignment mode;

	public Alignment5 wrap;

	public static bool TryParse(string text, ref BorderSpec result)
	{
		if (text == null)
		{
			return false;
		}
		Alignment alignment = Alignment.None;
		Alignment5 wrap = Alignment5.Meet;
		string[] array = text.Split(new char[]
		{
			' ',
			'\r',
			'\n',
			'\t',
			','
		});
		// Consecutive separators produce empty tokens, which are skipped, so empty or blank text
		// succeeds with the defaults None and Meet.
		int i = 0;
		while (i < array.Length)
		{
			string token = array[i];
			if (!(token == string.Empty))
			{
				if (token == StringTable.ResolveString(-1508991760))
				{
					alignment = Alignment.None;
				}
				else if (token == StringTable.ResolveString(-1508997796))
				{
					alignment = Alignment.XMinYMin;
				}
				else if (token == StringTable.ResolveString(-1508997811))
				{
					alignment = Alignment.XMidYMin;
				}
				else if (token == StringTable.ResolveString(-1508997774))
				{
					alignment = Alignment.XMaxYMin;
				}
				else if (token == StringTable.ResolveString(-1508997789))
				{
					alignment = Alignment.XMinYMid;
				}
				else if (token == StringTable.ResolveString(-1508997872))
				{
					alignment = Alignment.XMidYMid;
				}
				else if (token == StringTable.ResolveString(-1508997774))
				{
					alignment = Alignment.XMaxYMid;
				}
				else if (token == StringTable.ResolveString(-1508997887))
				{
					alignment = Alignment.XMinYMax;
				}
				else if (token == StringTable.ResolveString(-1508997834))
				{
					alignment = Alignment.XMidYMax;
				}
				else if (token == StringTable.ResolveString(-1508997849))
				{
					alignment = Alignment.XMaxYMax;
				}
				else if (token == StringTable.ResolveString(-1508997420))
				{
					wrap = Alignment5.Meet;
				}
				else if (token == StringTable.ResolveString(-1508997415))
				{
					wrap = Alignment5.Slice;
				}
				else
				{
					return false;
				}
			}
			i++;
		}
		// result is only written after every token has matched, so a failed parse leaves earlier
		// values untouched.
		result.mode = alignment;
		result.wrap = wrap;
		result.parsed = true;
		return true;
	}
}
