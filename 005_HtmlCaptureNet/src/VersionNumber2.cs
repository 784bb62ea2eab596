/// <summary>
/// Major.minor version pair with comparison operators and a parser. Less-than is derived from
/// greater-than and equality.
/// </summary>
internal struct VersionNumber2
{
	public uint Major;

	public uint Minor;

	public static bool operator >(VersionNumber2 e, VersionNumber2 m)
	{
		return e.Major > m.Major || (e.Major == m.Major && e.Minor > m.Minor);
	}

	public static bool operator <(VersionNumber2 e, VersionNumber2 m)
	{
		if (e > m)
		{
			return false;
		}
		return !(e == m);
	}

	public static bool operator ==(VersionNumber2 e, VersionNumber2 m)
	{
		return e.Major == m.Major && e.Minor == m.Minor;
	}

	public static bool operator !=(VersionNumber2 e, VersionNumber2 m)
	{
		return !(e == m);
	}

	public static bool TryParse(string e, ref VersionNumber2 m)
	{
		if (e == null)
		{
			return false;
		}
		uint major = 0u;
		uint minor = 0u;
		try
		{
			// Only the first dot splits the input: "1.2.3" fails because "2.3" is not a uint, and
			// input without a dot leaves Minor at 0.
			int dot = e.IndexOf('.');
			if (dot == -1)
			{
				major = uint.Parse(e);
			}
			else
			{
				major = uint.Parse(e.Substring(0, dot));
				minor = uint.Parse(e.Substring(dot + 1));
			}
		}
		catch
		{
			return false;
		}
		// m is written only on success.
		m.Major = major;
		m.Minor = minor;
		return true;
	}
}
