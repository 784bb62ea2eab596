using System;

/// <summary>
/// Вспомогательная структура для описания версии.
/// </summary>
internal struct VersionNumber
{
	/// <summary>
	/// Старший разряд версии.
	/// </summary>
	public UInt32 Major;
	/// <summary>
	/// Младший разряд версии.
	/// </summary>
	public UInt32 Minor;

	/// <summary>
	/// Сравнение &gt;.
	/// </summary>
	public static Boolean operator >(VersionNumber vta1, VersionNumber vta2)
	{
		// Major is compared first; Minor matters only when majors are equal, so 2.0 is greater
		// than 1.9.
		return (vta1.Major > vta2.Major) || ((vta1.Major == vta2.Major) && (vta1.Minor > vta2.Minor));
	}

	/// <summary>
	/// Сравнение &lt;.
	/// </summary>
	public static Boolean operator <(VersionNumber vta1, VersionNumber vta2)
	{
		// Less-than is derived as neither equal nor greater, keeping the three operators
		// consistent.
		return !((vta1 == vta2) || (vta1 > vta2));
	}

	/// <summary>
	/// Сравнение ==.
	/// </summary>
	public static Boolean operator ==(VersionNumber vta1, VersionNumber vta2)
	{
		return (vta1.Major == vta2.Major) && (vta1.Minor == vta2.Minor);
	}

	/// <summary>
	/// Сравнение !=.
	/// </summary>
	public static Boolean operator !=(VersionNumber vta1, VersionNumber vta2)
	{
		return !(vta1 == vta2);
	}

	/// <summary>
	/// Заполнение структуры из строки 1.0.
	/// </summary>
	public static Boolean TryParse(String str, ref VersionNumber vta)
	{
		unchecked
		{
			if (str == null)
				return false;

			UInt32 hub = 0;
			UInt32 lsw = 0;
			Int32 dotPos;
			try
			{
				dotPos = str.IndexOf('.');
				// A string without a dot gives Minor 0, so "3" parses like "3.0".
				if (dotPos == -1)
					hub = UInt32.Parse(str);
				else
				{
					hub = UInt32.Parse(str.Substring(0, dotPos));
					// Everything after the first dot is parsed as Minor, so "1.2.3" fails and
					// returns false.
					lsw = UInt32.Parse(str.Substring(dotPos + 1));
				}

			}
			catch
			{
				return false;
			}

			// The target is written only after both parts parse, so a failed parse leaves it
			// unchanged.
			vta.Major = hub;
			vta.Minor = lsw;

			return true;
		}
	}
}
