/*
 * Tokenizer that walks a string once, splitting it into command characters and numbers with
 * separator characters between them. Static strings define the three character classes, and each
 * instance packs them into bit masks. TryReadNumber advances position, remembers the last command
 * and parses the next number. GetSuffix and GetNumber report those results, and ReadExpected
 * combines them, throwing if no token follows or the command is not the one expected.
 */
using System;

internal sealed class NumberParser2 {
	/// <summary>
	/// Each mask is 16 ushorts, which gives 256 bits: one bit for each value of a character's low
	/// byte.
	/// </summary>
	private ushort[] separatorMask = new ushort[16];
	private ushort[] commandMask = new ushort[16];
	private ushort[] numberMask = new ushort[16];
	private string text;
	private int position;
	private float number;
	private char command;
	public NumberParser2(string value)
	{
		text = value;
		position = 0;
		command = '\0';
		number = 0f;
		BuildMask(commandMask, commandChars);
		BuildMask(numberMask, numberChars);
		BuildMask(separatorMask, separatorChars);
	}
	/// <summary>
	/// Static initializers run before any constructor, so these strings are ready when the
	/// constructor passes them to BuildMask.
	/// </summary>
	private static string commandChars = StringTable.ResolveString(-1508994473);
	private static string numberChars = StringTable.ResolveString(-1508994442);
	private static string separatorChars = StringTable.ResolveString(-1508994462);
	private static void BuildMask(ushort[] value, string value2)
	{
		int x;
		x = 0;
		while ((x) < (value.Length))
		{
			value[x] = 0;
			x++;
		}
		foreach (var c in value2) {
			// For example, character 0x2C selects word 0x2C >> 4 = 2 and bit 0x2C & 0xF = 12, so
			// word 2 gets 1 << 12 set.
			var value3 = (int)c & 0xff;
			value[value3 >> 4] |= (ushort)(1 << (value3 & 0xf));
		}
		return;
	}
	private bool IsInMask(ushort[] value, uint value2)
	{
		// Only the low byte of the character selects the word and the bit, the same way BuildMask
		// stored them.
		return !(((char)(value[(value2 >> 4) & 0xf]) & (1 << (int)(value2 & 0xf))) == 0);
	}
	private bool IsCommand(char value)
	{
		return IsInMask(commandMask, (uint)value);
	}
	private bool IsNumberChar(char value)
	{
		return IsInMask(numberMask, (uint)value);
	}
	private bool IsSeparator(char value)
	{
		return IsInMask(separatorMask, (uint)value);
	}
	public bool TryReadNumber()
	{
		if (text == null)
		{
			return false;
		}
		// Skips separators before the next token. A character that belongs to none of the three
		// classes throws.
		while (((position) < (text.Length)) && (((!(IsCommand(text[position]))) && (!(IsNumberChar(text[position]))))))
		{
			if (!(IsSeparator(text[position])))
			{
				throw new ArgumentException(StringTable.ResolveString(-1508994360));
			}
			position++;
		}
		if ((position) == (text.Length))
		{
			return false;
		}
		if ((IsCommand(text[position])))
		{
			// A sign starts a number here, so it is left for ParseNumber and the stored command
			// does not change.
			switch (text[position])
			{
			case '-':
			case '+':
				return ParseNumber();
			}
			// The command stays set across later calls, so a number read without a new command
			// reports the previous command through GetSuffix.
			command = text[(position++)];
			while (((position) < (text.Length)) && (IsSeparator(text[position])))
			{
				position++;
			}
			// A command at the very end of the text returns true, and number still holds its
			// previous value.
			if ((position) == (text.Length))
			{
				return true;
			}
		}
		return ParseNumber();
	}
	/// <summary>
	/// Throws when no token is left and also when the current command differs from the one
	/// expected. The number is returned only when both checks pass.
	/// </summary>
	public float ReadExpected(char value)
	{
		if (!(TryReadNumber()))
		{
			throw new ArgumentException(StringTable.ResolveString(-1508994328));
		}
		char x;
		x = GetSuffix();
		if (x != (char)value)
		{
			throw new ArgumentException(StringTable.ResolveString(-1508994417));
		}
		return GetNumber();
	}
	public char GetSuffix()
	{
		return command;
	}
	public float GetNumber()
	{
		return number;
	}
	private bool ParseNumber()
	{
		int x;
		x = position;
		// Consumes any run of leading signs, then the number characters. Position moves past them
		// even if the parse below fails.
		while (((position) < (text.Length)) && (((text[position] == '-') || (text[position] == '+'))))
		{
			position++;
		}
		while (((position) < (text.Length)) && (IsNumberChar(text[position])))
		{
			position++;
		}
		string value;
		value = text.Substring(x, (position - x));
		// If parsing fails, number keeps its old value and the method returns false.
		try
		{
			number = float.Parse(value, System.Globalization.CultureInfo.InvariantCulture);
		}
		catch
		{
			bool result1;
			result1 = false;
			return result1;
		}
		return true;
	}
}
