/// <summary>
/// Parses declarations exactly as ElementStyle does, but looks names up through
/// StringTable2.GetIndex and passes values to InputParser, filling declared for 183, visibility for
/// 190 and computed for 175.
/// </summary>
internal struct ElementStyleInfo
{
	public ColorParseState computed;

	public ColorParseState declared;

	public Measure visibility;

	public bool ParseDeclarations(string declarations)
	{
		if (declarations == null)
		{
			return false;
		}
		declarations = declarations.Trim();
		if (declarations.EndsWith(StringTable.ResolveString(-1508997728)))
		{
			declarations = declarations.Substring(0, declarations.Length - 1);
		}
		string[] array = declarations.Split(new char[]
		{
			';'
		});
		for (int i = 0; i < array.Length; i++)
		{
			string declaration = array[i];
			string[] parts = declaration.Split(new char[]
			{
				':'
			});
			// The whole parse stops with false on the first malformed pair; fields set before it
			// stay set.
			if (parts.Length != 2 || parts[0].Trim() == string.Empty)
			{
				return false;
			}
			// A name not already registered in StringTable2 is appended there and gets a new code,
			// which matches no case below, so the pair is ignored.
			int code = StringTable2.GetIndex(parts[0].Trim(null));
			string value = parts[1].Trim(null);
			if (!(value == string.Empty))
			{
				switch (code)
				{
				case 183:
					// Each field is filled only while still empty, so the first value given for a
					// property wins.
					if (!this.declared.HasColor)
					{
						InputParser.TryParseDimension(value, ref this.declared);
					}
					break;
				case 190:
					if (!this.visibility.HasValue)
					{
						InputParser.TryParsePaintValue(value, ref this.visibility);
					}
					break;
				case 175:
					if (!this.computed.HasColor)
					{
						InputParser.TryParseDimension(value, ref this.computed);
					}
					break;
				}
			}
		}
		return true;
	}
}
