using System;
using System.Globalization;

/// <summary>
/// Represents numeric string parser.
/// </summary>
internal sealed class FloatParser
{
    #region Private Fields
    // parsed number
    private float number;
    // source string
    private string s;
    // flags indicating character classes
    private ushort[] flag_value_type = new ushort[16];
    /// <summary>
    /// Each table is a 256-bit set stored as 16 words of 16 bits, indexed by the low byte of a
    /// character.
    /// </summary>
    private ushort[] flag_start_new = new ushort[16];
    private ushort[] flag_digit = new ushort[16];
    // current position in the source string
    private int pos;
    // value type character preceding the current number
    private char sgn;
    #endregion

    #region Constructors
    public FloatParser(string s)
    {
        this.s = s;
        this.pos = 0;
        this.sgn = '\x0000';
        this.number = 0f;
        // The tables are filled from the static strings, which must already be set when this
        // constructor runs.
        FloatParser.SetFlags(this.flag_start_new, FloatParser.STR_START_NEW);
        FloatParser.SetFlags(this.flag_digit, FloatParser.STR_DIGIT);
        FloatParser.SetFlags(this.flag_value_type, FloatParser.STR_VALUE_TYPE);
    }

    #endregion

    #region Static Fields

    private static string STR_START_NEW = StringTable.ResolveString(-1508994473);
    private static string STR_DIGIT = StringTable.ResolveString(-1508994442);
    private static string STR_VALUE_TYPE = StringTable.ResolveString(-1508994462);

    #endregion

    #region Static Methods
    /// <summary>
    /// Constructs a flags vector from a string.
    /// </summary>
    /// <param name="flags">target flags vector</param>
    /// <param name="s">string represents bits set (flag up)</param>
    private static void SetFlags(ushort[] flags, string s)
    {
        // Clears the table first, so a set holds only the characters of the given string.
        for (int i = 0; i < flags.Length; i++)
        {
            flags[i] = (ushort)0;
        }
        foreach (char ch in s)
        {
            // The high nibble picks the word and the low nibble picks the bit. For example, 0x41
            // sets bit 1 of word 4. Characters above 0xFF keep only their low byte.
            uint num = (uint)(ch & '\x00ff');
            flags[(int)(num >> 4)] |= (ushort)((int)1 << (int)(num & 15u));
        }
    }


    private bool IsSetInFlags(ushort[] flags, uint ch)
    {
        // The word index is masked to 0 to 15, so any char maps into the table, and characters
        // that share a low byte test the same.
        return ((flags[(int)((uint)((uint)(ch >> 4) & 15u))]) & (int)1 << (int)(ch & 15u)) != 0;
    }

    private bool IsStartNew(char ch)
    {
        return this.IsSetInFlags(this.flag_start_new, (uint)ch);
    }

    private bool IsDigit(char ch)
    {
        return this.IsSetInFlags(this.flag_digit, (uint)ch);
    }

    private bool IsValueType(char ch)
    {
        return this.IsSetInFlags(this.flag_value_type, (uint)ch);
    }

    #endregion

    #region Methods


    /// <summary>
    /// Proceeds to the next number and positions enumerator to the first character of it.
    /// </summary>
    /// <returns>true if success else otherwise.</returns>
    public bool MoveNext()
    {
        if (this.s == null)
        {
            return false;
        }
        // This skips separator characters. Any character that is not in the value-type, start or
        // digit sets throws.
        while (this.pos < this.s.Length && !this.IsStartNew(this.s[this.pos]) && !this.IsDigit(this.s[this.pos]))
        {
            if (!this.IsValueType(this.s[this.pos]))
            {
                throw new ArgumentException(StringTable.ResolveString(-1508994360));
            }
            this.pos++;
        }
        if (this.pos == this.s.Length)
        {
            return false;
        }

        if (this.IsStartNew(this.s[this.pos]))
        {
            // A sign starts the number directly and leaves the current type character unchanged.
            if (this.s[this.pos] == '-' || this.s[this.pos] == '+')
            {
                return this.Proceed2();
            }

            this.sgn = this.s[this.pos++];
            // Separators between a type character and its number are skipped. If the string ends
            // here, the result is true while CurrentValue still holds the previous number.
            while (this.pos < this.s.Length && this.IsValueType(this.s[this.pos]))
            {
                this.pos++;
            }
            if (this.pos == this.s.Length)
            {
                return true;
            }
        }
        return this.Proceed2();
    }

    /// <summary>
    /// Proceeds to the next number and checks the value type character preceding it.
    /// </summary>
    /// <param name="type">Type of number</param>
    /// <returns>value of a number parsed</returns>
    public float ReadFloatAfter(char type)
    {
        // Throws both when no number is left and when the number is not preceded by the expected
        // type character.
        if (!MoveNext())
        {
            throw new ArgumentException(StringTable.ResolveString(-1508994328));
        }
        char ch = this.CurrentChar();
        if (ch != type)
        {
            throw new ArgumentException(StringTable.ResolveString(-1508994417));
        }
        return this.CurrentValue();
    }

    /// <summary>
    /// Gets the value type character preceding the current number.
    /// </summary>
    /// <returns>value type character</returns>
    public char CurrentChar()
    {
        return this.sgn;
    }

    /// <summary>
    /// Gets the floating point number parsed by proceeding.
    /// </summary>
    /// <returns>number</returns>
    public float CurrentValue()
    {
        return this.number;
    }

    /// <summary>
    /// Reads optional signs followed by digit-set characters. float.Parse uses the invariant culture,
    /// and empty or malformed text returns false while keeping the previous number.
    /// </summary>
    private bool Proceed2()
    {
        int startAt = this.pos;
        while (this.pos < this.s.Length && (this.s[this.pos] == '-' || this.s[this.pos] == '+'))
        {
            this.pos++;
        }
        while (this.pos < this.s.Length && this.IsDigit(this.s[this.pos]))
        {
            this.pos++;
        }
        string text = this.s.Substring(startAt, this.pos - startAt);
        try
        {
            this.number = float.Parse(text, CultureInfo.InvariantCulture);
        }
        catch
        {
            return false;
        }
        return true;
    }

    #endregion

}
