using System;
using System.Globalization;

/// <summary>
/// Reads SVG path data for PathDataParser2: command letters and the numbers after them, with
/// white space and commas between. A number may follow the previous one with no separator when it
/// starts with a sign or a second decimal point ("10-5", "0.5.5").
/// </summary>
internal sealed class PathReader
{
	private readonly string text;
	private int index;
	private char lastCommand;

	public PathReader(string text)
	{
		this.text = text ?? string.Empty;
	}

	public bool HasMore()
	{
		SkipSeparators();
		return index < text.Length;
	}

	/// <summary>
	/// Returns the next command letter. Where numbers follow without one, the previous command
	/// repeats, and a repeated moveto becomes a lineto (M to L, m to l).
	/// </summary>
	public char ReadCommand()
	{
		SkipSeparators();
		if (index < text.Length && char.IsLetter(text[index]))
		{
			lastCommand = text[index++];
			return lastCommand;
		}
		if (lastCommand == '\0')
		{
			throw new FormatException("Path data must start with a command.");
		}
		if (lastCommand == 'M') lastCommand = 'L';
		else if (lastCommand == 'm') lastCommand = 'l';
		return lastCommand;
	}

	public float ReadNumber()
	{
		SkipSeparators();
		int start = index;
		if (index < text.Length && (text[index] == '+' || text[index] == '-')) index++;
		bool point = false;
		while (index < text.Length)
		{
			char c = text[index];
			if (char.IsDigit(c)) { index++; continue; }
			if (c == '.' && !point) { point = true; index++; continue; }
			if ((c == 'e' || c == 'E') && index + 1 < text.Length && (char.IsDigit(text[index + 1]) || text[index + 1] == '-' || text[index + 1] == '+'))
			{
				index += 2;
				while (index < text.Length && char.IsDigit(text[index])) index++;
			}
			break;
		}
		if (index == start)
		{
			throw new FormatException("A number was expected in the path data at position " + start + ".");
		}
		return float.Parse(text.Substring(start, index - start), NumberStyles.Float, CultureInfo.InvariantCulture);
	}

	/// <summary>
	/// Reads a further number of the command op; a missing one is reported with the command.
	/// </summary>
	public float ReadNextNumber(char op)
	{
		if (!HasMore() || char.IsLetter(text[index]))
		{
			throw new FormatException("Command '" + op + "' is missing a number.");
		}
		return ReadNumber();
	}

	private void SkipSeparators()
	{
		while (index < text.Length && (char.IsWhiteSpace(text[index]) || text[index] == ','))
		{
			index++;
		}
	}
}
