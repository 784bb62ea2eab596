/*
 * Holds a two-part version number parsed from text like major.minor and compares pairs field by
 * field, Major first, with Minor only breaking ties.
 */
using System;

internal struct VersionPair
{
	public uint Major;
	public uint Minor;

	public static bool operator >(VersionPair me, VersionPair other)
	{
		return me.Major > other.Major || (me.Major == other.Major && me.Minor > other.Minor);
	}

	public static bool operator <(VersionPair me, VersionPair other)
	{
		// True only when strictly lower, meaning neither equal nor greater. For example, 1.9 <
		// 1.10 because the minor parts compare as the integers 9 and 10.
		return !(me == other || me > other);
	}

	public static bool operator ==(VersionPair me, VersionPair other)
	{
		return me.Major == other.Major && me.Minor == other.Minor;
	}

	public static bool operator !=(VersionPair me, VersionPair other)
	{
		return !(me == other);
	}

	public static bool TryParse(string text, ref VersionPair result)
	{
		if (text == null) return false;
		try
		{
			UInt32 whole = 0;
			UInt32 fractional = 0;

			int dot = text.IndexOf('.');
			if (dot == -1)
			{
				whole = UInt32.Parse(text);
			}
			else
			{
				whole = UInt32.Parse(text.Substring(0, dot));
				fractional = UInt32.Parse(text.Substring(dot + 1));
			}

			// Fields are assigned only after both parses succeed. On failure, such as an extra
			// dot, an empty part, a negative number or overflow, result stays untouched and false
			// is returned.
			result.Major = whole;
			result.Minor = fractional;
			return true;
		}
		catch
		{
			return false;
		}
	}
}
