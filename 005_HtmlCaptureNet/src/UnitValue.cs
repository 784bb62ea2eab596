/*
 * Length with a unit. TryParse strips a unit suffix, parses the number and stores both the
 * unscaled value and a pixels value multiplied by the unit's factor. The float conversions treat a
 * plain float as already in pixels and read pixels back out.
 */
using System;
using System.Globalization;
using Syteren.HtmlCaptureNet;

internal struct UnitValue {
	public bool hasValue;
	public UnitKind unit;
	public float value;
	public float pixels;
	/// <summary>
	/// A converted float has no unit, and pixels equals value; for example, 3f gives value 3 and
	/// pixels 3.
	/// </summary>
	public static implicit operator UnitValue(float x)
	{
		UnitValue result1;
		result1 = default(UnitValue);
		result1.hasValue = true;
		result1.unit = UnitKind.Unknown;
		float f;
		f = x;
		result1.pixels = f;
		result1.value = x;
		return result1;
	}
	public static implicit operator float(UnitValue value)
	{
		return value.pixels;
	}
	public static bool TryParse(string x1, ref UnitValue x2)
	{
		if (x1 == null)
			return false;
		UnitKind x;
		float r;
		float r2;
		int y;
		x = UnitKind.Unknown;
		r = 0f;
		r2 = 0f;
		x1 = x1.TrimEnd();
		r2 = 1f;
		// y is the length of the numeric part. Every unit branch below assumes two trailing
		// characters, the percentage branch assumes one, and the no-suffix branch keeps the whole
		// string.
		y = (x1.Length) - (2);
		// The first matching suffix wins, so the order of these tests decides the unit. The factor
		// stays 1 for Px, In and Pt.
		if ((x1.EndsWith(StringTable.ResolveString(-1508994681))))
		{
			x = UnitKind.Px;
		}
		else if ((x1.EndsWith(StringTable.ResolveString(-1508994674))))
		{
			x = UnitKind.Ex;
			r2 = 1.25f;
		}
		else if ((x1.EndsWith(StringTable.ResolveString(-1508994639))))
		{
			x = UnitKind.Em;
			r2 = 15f;
		}
		else if ((x1.EndsWith(StringTable.ResolveString(-1508994632))))
		{
			x = UnitKind.Pc;
			r2 = (float)3.543307;
		}
		else if ((x1.EndsWith(StringTable.ResolveString(-1508994653))))
		{
			x = UnitKind.Mm;
			r2 = (float)35.43307;
		}
		else if ((x1.EndsWith(StringTable.ResolveString(-1508994646))))
		{
			x = UnitKind.Cm;
			// Example: a Cm string whose number is 2 gives value 2 and pixels 2 * 90 = 180.
			r2 = 90f;
		}
		else if ((x1.EndsWith(StringTable.ResolveString(-1508994723))))
		{
			x = UnitKind.In;
		}
		else if ((x1.EndsWith(StringTable.ResolveString(-1508994748))))
		{
			x = UnitKind.Pt;
		}
		else if ((x1.EndsWith(StringTable.ResolveString(-1508994737))))
		{
			x = UnitKind.OXPercentage;
			y = (x1.Length) - (1);
		}
		else
		{
			x = UnitKind.Unknown;
			y = x1.Length;
		}
		try
		{
			// Uses the invariant number format; any text that does not parse makes the
			// method return false and leaves the target unchanged.
			r = float.Parse(x1.Substring(0, y), CultureInfo.InvariantCulture);
		}
		catch
		{
			bool result1;
			result1 = false;
			return result1;
		}
		if (x == UnitKind.OXPercentage)
		{
			// Percentages are stored as fractions, so a number of 50 gives value 0.5 and pixels
			// 0.5, because the factor stays 1.
			r = r * 0.01f;
		}
		// From here r2 holds the scaled result instead of the factor, while value keeps the
		// unscaled number.
		r2 = r * r2;
		x2.pixels = (float)r2;
		x2.value = r;
		x2.unit = x;
		x2.hasValue = true;
		return true;
	}
}
