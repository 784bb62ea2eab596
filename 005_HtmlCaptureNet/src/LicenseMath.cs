using System;
using System.Globalization;
using System.Numerics;

/// <summary>
/// The unsigned big integer Licensing decrypts its key data with: parsed from text in a radix or
/// from big-endian magnitude bytes, raised to a power modulo another number (dpu), and turned back
/// into big-endian bytes (dqv).
/// </summary>
internal sealed class BigNum
{
	private readonly BigInteger value;

	private BigNum(BigInteger value)
	{
		this.value = value;
	}

	/// <summary>Parses text in radix 16; any other radix, or text that is not a number, throws.</summary>
	public BigNum(string text, int radix)
	{
		if (radix != 16)
		{
			throw new ArgumentOutOfRangeException("radix");
		}
		// A leading zero keeps the parsed number positive.
		value = BigInteger.Parse("0" + text, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture);
	}

	/// <summary>A number from its big-endian magnitude; sign -1 makes it negative, 0 gives zero.</summary>
	public BigNum(int sign, byte[] magnitude)
	{
		byte[] little = new byte[magnitude.Length + 1];
		for (int i = 0; i < magnitude.Length; i++)
		{
			little[i] = magnitude[magnitude.Length - 1 - i];
		}
		BigInteger v = new BigInteger(little);
		value = sign == 0 ? BigInteger.Zero : (sign < 0 ? -v : v);
	}

	public BigNum dpu(BigNum exponent, BigNum modulus)
	{
		return new BigNum(BigInteger.ModPow(value, exponent.value, modulus.value));
	}

	public byte[] dqv()
	{
		byte[] little = BigInteger.Abs(value).ToByteArray();
		int length = little.Length;
		while (length > 1 && little[length - 1] == 0)
		{
			length--;
		}
		byte[] big = new byte[length];
		for (int i = 0; i < length; i++)
		{
			big[i] = little[length - 1 - i];
		}
		return big;
	}
}

/// <summary>
/// Stands in for the helper that builds the licence text's expected prefix from hidden constants.
/// Like the string table, its data is not in the repository: nothing is rebuilt, and every call
/// throws, which Licensing.IsValid counts as an invalid licence.
/// </summary>
internal sealed class ByteMixer
{
	public ByteMixer(int seed)
	{
	}

	public byte Mix(int shift, int value)
	{
		throw new NotSupportedException("The licence prefix data is not available.");
	}

	public byte MixWithKey(int shift, int key, int value)
	{
		throw new NotSupportedException("The licence prefix data is not available.");
	}
}
