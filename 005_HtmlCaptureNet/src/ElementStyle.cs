/// <summary>
/// Holds three style values read from a declaration list, plus one shared default element built
/// once as a LineElement2. ParseDeclarations splits the text into name:value pairs and looks each
/// name up through ElementCatalog.GetId. Values for codes 183, 175 and 190 go to the Parsers
/// methods that fill ownStyle, computedStyle and listStyle.
/// </summary>
internal struct ElementStyle
{
	public ColorParseResult computedStyle;

	public ColorParseResult ownStyle;

	public LengthValue listStyle;

	private global::System.Drawing.Image image;

	private static Element2 defaultElement;

	public bool ParseDeclarations(string declarations)
	{
		if (declarations == null)
		{
			return false;
		}
		declarations = declarations.Trim();
		// When the trimmed text ends with this resolved string, its last character is removed
		// before splitting.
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
			// A pair with no colon, more than one colon or an empty name fails the whole parse:
			// "a:b:c" gives three parts and returns false. Fields set by earlier pairs keep their
			// values.
			if (parts.Length != 2 || parts[0].Trim() == string.Empty)
			{
				return false;
			}
			int code = ElementCatalog.GetId(parts[0].Trim(null));
			string value = parts[1].Trim(null);
			if (!(value == string.Empty))
			{
				switch (code)
				{
				case 183:
					// A field already parsed is not overwritten, so the first declaration of each
					// property wins.
					if (!this.ownStyle.IsParsed)
					{
						Parsers.TryParseStroke(value, ref this.ownStyle);
					}
					break;
				case 190:
					if (!this.listStyle.IsSet)
					{
						Parsers.TryParsePaint(value, ref this.listStyle);
					}
					break;
				case 175:
					if (!this.computedStyle.IsParsed)
					{
						Parsers.TryParseStroke(value, ref this.computedStyle);
					}
					break;
				}
			}
		}
		return true;
	}

	static ElementStyle()
	{
		ElementStyle.defaultElement = new LineElement2();
	}
}
