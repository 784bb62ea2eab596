using System;
using System.Drawing;

/// <summary>
/// Wrapper of <see cref="RectangleF"/> with additional validation field.
/// </summary>
internal struct RectangleValue
{
	/// <summary>
	/// Whether the value was parsed.
	/// </summary>
	public bool IsValid;
	/// <summary>
	/// Parsed rectangle.
	/// </summary>
	public RectangleF Bounds;
	/// <summary>
	/// Parse string to <see cref="RectangleF"/>, with additional validation.
	/// </summary>
	/// <param name="text">Space delimited quadruple string e.g. left top width height.</param>
	/// <param name="result">Result.</param>
	/// <returns>False in case of syntax error.</returns>
	public static bool TryParse(string text, ref RectangleValue result)
	{
		if (text != null)
		{
			float[] arr = new float[4];
			int count = 0;
			try
			{
				// Commas and any whitespace both separate values; empty pieces from repeated
				// separators are skipped.
				string[] split = text.Split(new char[] {' ', '\r', '\n', '\t', ','});
				foreach (string i in split)
				{
					if (i != string.Empty)
					{
						// A fifth value overflows the array and, like a bad number, is caught and
						// returns false. The decimal separator is always the dot.
						arr[count++] = float.Parse(i, System.Globalization.CultureInfo.InvariantCulture);
					}
				}
			}
			catch
			{
				return false;
			}
			// Fewer than four values returns false and leaves result unchanged.
			if (count == 4)
			{
				result.Bounds = new RectangleF(arr[0], arr[1], arr[2], arr[3]);
				result.IsValid = true;
				return true;
			}
		}
		return false;
	}
}
