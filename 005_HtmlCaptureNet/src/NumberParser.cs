/*
 * Pulls successive floats out of one string. Each TryAdvance call skips separators, reads the next
 * signed run of digits and dots, and leaves the number in value for GetCurrentValue. Character
 * classes are kept as 256-bit masks that LoadMasks builds once per instance and IsMasked tests.
 * The read position lives in index, so calls must be made in order on one instance.
 */
using System;
using System.Globalization;

internal sealed class NumberParser
{
    private string exp;
    private int index;
    private float value;
    private char end;
    private ushort[] GRAM = new ushort[0x10];
    private ushort[] SIGN = new ushort[0x10];
    private ushort[] NUM = new ushort[0x10];

    public NumberParser(string initial)
    {
        this.exp = initial;
        this.index = 0;
        this.end = '\0';
        this.value = 0f;
        LoadMasks(this.SIGN, "+-");
        LoadMasks(this.NUM, ".0123456789");
        LoadMasks(this.GRAM, "eE");
    }

    private static void LoadMasks(ushort[] masks, string charlist)
    {
        for (int i = 0; i < masks.Length; i++)
        {
            masks[i] = 0;
        }
        foreach (char c in charlist)
        {
            uint index = c & 255u;
            // Each ushort covers 16 codes, so '5' (0x35) sets bit 5 of word 3. Only the low eight
            // bits of a character are used.
            masks[index >> 4] = (ushort)(masks[index >> 4] | (((int)1) << (((int)index) & 15)));
        }
    }

    private bool IsMasked(ushort[] masks, uint vlr)
    {
        uint num = masks[(vlr >> 4) & 15];
        int num2 = 1 << (((int)vlr) & 15);
        return ((num & num2) != 0);
    }

    private bool IsLSign(char vlr)
    {
        return this.IsMasked(this.SIGN, vlr);
    }

    private bool IsLNum(char vlr)
    {
        return this.IsMasked(this.NUM, vlr);
    }

    private bool IsGram(char vlr)
    {
        return this.IsMasked(this.GRAM, vlr);
    }

    public bool TryAdvance()
    {
        if (this.exp != null)
        {
            // Only 'e' or 'E' may appear between numbers. A space, comma or any other character
            // that is neither a sign nor a number character throws ArgumentException. For example,
            // "1e5" yields 1 and then 5 over two calls.
            while (((this.index < this.exp.Length) && !this.IsLSign(this.exp[this.index])) && !this.IsLNum(this.exp[this.index]))
            {
                if (!this.IsGram(this.exp[this.index]))
                {
                    throw new ArgumentException(StringTable.ResolveString(-1508994360));
                }
                this.index++;
            }
            // Reaching the end without finding a number returns false instead of throwing.
            if (this.index == this.exp.Length)
            {
                return false;
            }
            if (this.IsLSign(this.exp[this.index]))
            {
                if ((this.exp[this.index] == '-') || (this.exp[this.index] == '+'))
                {
                    return this.VerificaEnd();
                }
                this.end = this.exp[this.index++];
                while ((this.index < this.exp.Length) && this.IsGram(this.exp[this.index]))
                {
                    this.index++;
                }
                if (this.index == this.exp.Length)
                {
                    return true;
                }
            }
            return this.VerificaEnd();
        }
        return false;
    }

    /// <summary>
    /// Throws ArgumentException when no number can be read or when the char recorded in end differs
    /// from the argument.
    /// </summary>
    public float ReadFloatAfter(char end)
    {
        if (!this.TryAdvance())
        {
            throw new ArgumentException("dados invalidos");
        }
        char c = this.GetCurrentChar();
        if (c != end)
        {
            throw new ArgumentException("Invalid data ");
        }
        return this.GetCurrentValue();
    }

    public char GetCurrentChar()
    {
        return this.end;
    }

    public float GetCurrentValue()
    {
        return this.value;
    }

    /// <summary>
    /// Consumes all leading signs and then all digits and dots. The index moves past them even if
    /// float.Parse then fails, so "--5" or "1.2.3" is skipped and returns false.
    /// </summary>
    private bool VerificaEnd()
    {
        int start = this.index;
        while ((this.index < this.exp.Length) && ((this.exp[this.index] == '-') || (this.exp[this.index] == '+')))
        {
            this.index++;
        }
        while ((this.index < this.exp.Length) && this.IsLNum(this.exp[this.index]))
        {
            this.index++;
        }
        try
        {
            // Parses with the invariant culture, so "1.5" reads the same under any current culture.
            this.value = float.Parse(this.exp.Substring(start, this.index - start), CultureInfo.InvariantCulture);
        }
        catch
        {
            return false;
        }
        return true;
    }
}
