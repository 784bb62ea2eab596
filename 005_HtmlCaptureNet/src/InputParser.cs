using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;

/// <summary>
/// Supporting low-level parsing of attribute values.
/// </summary>
internal sealed class InputParser
{
	/// <summary>
	/// Constructor.
	/// </summary>
	public InputParser ()
	{
	}
	
	/// <summary>
	/// Parse a boolean attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParseBool (string val, ref bool parsed_val)
	{
		if (val == null)
			return false;
		val = val.Trim ();
		// The value is trimmed first, so surrounding whitespace is ignored; any other text fails
		// and leaves parsed_val unchanged.
		if (val == StringTable.ResolveString (-1508994697))
			parsed_val = true;
		else if (val == StringTable.ResolveString (-1508994696))
			parsed_val = false;
		else
			return false;
		return true;
	}
	
	/// <summary>
	/// Parse a float attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParseFloat (string val, ref float parsed_val)
	{
		if (val == null)
			return false;
		val = val.Trim ();
		try {
			// The decimal separator is always the dot, whatever the thread culture.
			parsed_val = Single.Parse (val, System.Globalization.CultureInfo.InvariantCulture);
		} catch {
			return false;
		}
		return true;
	}
	
	/// <summary>
	/// Parse a transformation string attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParseTransform (string val, ref Matrix parsed_val)
	{
		if (val == null)
			return false;
		// Commands are read in sequence and each one is applied to parsed_val, so the order of
		// commands in the string sets the order of the transforms.
		int i = 0;
		float[] args = new float[6];
		while (i < val.Length) {
			while (i < val.Length && Char.IsWhiteSpace (val[i]))
				i++;
			StringBuilder cmd = new StringBuilder();
			// A command name is a run of letters, digits and '-'; an empty name still reaches the
			// '(' check below.
			for (int ac = 0; i < val.Length && (Char.IsLetterOrDigit (val [i]) || val [i] == '-'); ++ac) {
				cmd.Append(val[i++]);
			}
			// Command names of 32 or more characters are rejected.
			if (cmd.Length >= 32)
				return false;
			
			while (i < val.Length && Char.IsWhiteSpace (val [i]))
				i++;
			if (i >= val.Length || val[i] != '(')
				return false;
			i++;
			
			int j = val.IndexOf (')', i);
			// j <= i rejects empty argument lists such as "()" as well as a missing ')'.
			if (j <= i)
				return false;
			
			string argsBuf = val.Substring(i, j - i);
			
			int argsCount = 0;
			try {
				foreach (var a in argsBuf.Split(new char[] { ' ', '\r', '\n', '\t', ',' })) {
					if (a == String.Empty)
						continue;
					// More than six arguments overflow args, and the exception makes the whole
					// parse return false.
					args [argsCount++] = Single.Parse (a, System.Globalization.CultureInfo.InvariantCulture);
				}
			} catch {
				return false;
			}

			i = j + 1;
			if (cmd.ToString () == StringTable.ResolveString (-1508994708)) {
				if (argsCount != 6)
					return false;
				// This command is composed with every transform built so far in the string.
				parsed_val.Multiply (new Matrix (args [0], args [1], args [2], args [3], args [4], args [5]));
			} else if (cmd.ToString () == StringTable.ResolveString (-1508994797)) {
				if (argsCount == 1) {
					// With one argument the second is 0, so "(5)" moves by 5 and 0.
					args [1] = 0;
				} else if (argsCount != 2)
					return false;
				parsed_val.Translate (args [0], args [1]);
			} else if (cmd.ToString () == StringTable.ResolveString (-1508994813)) {
				if (argsCount == 1) {
					// With one argument the second copies the first, so "(2)" scales both axes by
					// 2.
					args [1] = args [0];
				} else if (argsCount != 2)
					return false;
				parsed_val.Scale (args [0], args [1]);
			} else if (cmd.ToString () == StringTable.ResolveString (-1508994761)) {
				switch (argsCount) {
				case 1:
				case 3:
					// Three arguments turn about the point given by args 1 and 2; one argument
					// turns about the origin.
					if (argsCount == 3)
						parsed_val.RotateAt (args [0], new PointF (args [1], args [2]));
					else
						parsed_val.Rotate (args [0]);
					break;
				default:
					return false;
				}
			} else if (cmd.ToString () == StringTable.ResolveString (-1508994758)) {
				if (argsCount != 1)
					return false;
				// Only the horizontal shear factor is set; the next branch sets only the vertical
				// one.
				parsed_val.Shear (args [0], 0);
			} else if (cmd.ToString () == StringTable.ResolveString (-1508994770)) {
				if (argsCount != 1)
					return false;
				parsed_val.Shear (0, args [0]);
			} else
				return false;

			while (i < val.Length && Char.IsWhiteSpace (val [i]))
				i++;
		}
		
		// An empty or all-whitespace string applies nothing and still returns true.
		return true;
	}
	
	/// <summary>
	/// Parse a points attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value. As GraphicsPath because this allows a line to be terminated and restarted.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParsePath (string val, GraphicsPath parsed_val)
	{
		if (val == null)
			return false;
		if (parsed_val == null)
			return false;
		// Numbers alternate x then y; a trailing lone x is read but never used.
		bool pointToggle = true;
		bool prev0 = true;
		float x = 0;
		float y = 0;
		float prevX = 0;
		float prevY = 0;
		PerformanceTimer3.StartTimer (StringTable.ResolveString (-1508994834));
		try {
			foreach (var a in val.Split(new char[] { ' ', '\n', '\r', '\t', ',' })) {
				if (a == String.Empty)
					continue;
				// A non-numeric token throws inside the try and the parse returns false; the timer
				// started above is then never stopped.
				if (pointToggle) {
					x = Single.Parse (a, System.Globalization.CultureInfo.InvariantCulture);
					pointToggle = false;
				} else {
					y = Single.Parse (a, System.Globalization.CultureInfo.InvariantCulture);
					// The first point only sets the start; each later point adds a segment from
					// the previous one, so three points give two lines.
					if (!prev0) {
						parsed_val.AddLine (prevX, prevY, x, y);
					} else {
						prev0 = false;
					}
					prevX = x;
					prevY = y;
					pointToggle = true;
				}
			}
		} catch {
			return false;
		}
		PerformanceTimer3.StopTimer (StringTable.ResolveString (-1508994834));
		return true;
	}

	/// <summary>
	/// Parse a color attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParseColorValue (string val, ref BuildVersion parsed_val)
	{
		// The remaining parsers hand the work straight to their value types and return their
		// result unchanged.
		return BuildVersion.TryParse (val, ref parsed_val);
	}
	
	/// <summary>
	/// Parse a paint attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParsePaintValue (string val, ref Measure parsed_val)
	{
		return Measure.TryParseMeasure (val, ref parsed_val);
	}
	
	/// <summary>
	/// Parse a brush attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParseBrushValue (string val, ref BoundsValue parsed_val)
	{
		return BoundsValue.TryParse (val, ref parsed_val);
	}
	
	/// <summary>
	/// Parse a pen attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParsePenValue (string val, ref Layout parsed_val)
	{
		return Layout.TryParseFlags (val, ref parsed_val);
	}
	
	/// <summary>
	/// Parse a path-data attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// The path the parsed data is appended to.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParsePathValue (string val, GraphicsPath parsed_val)
	{
		return SvgPathParser2.AppendSvgPath (val, parsed_val);
	}
	
	/// <summary>
	/// Parse a dimension attribute.
	/// </summary>
	/// <param name='val'>
	/// The attribute value.
	/// </param>
	/// <param name='parsed_val'>
	/// Returns the parsed variant of the attribute value.
	/// </param>
	/// <returns>
	/// True, if parsing was successful.
	/// </returns>
	public static bool TryParseDimension (string val, ref ColorParseState parsed_val)
	{
		return ColorParseState.TryParseColor (val, ref parsed_val);
	}
}
