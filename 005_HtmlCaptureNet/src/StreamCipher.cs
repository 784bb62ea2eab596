/*
 * Decrypts a byte array in place with a linear congruential keystream seeded from the table and
 * length, chaining on each previous encrypted byte.
 */
using System;

/// <summary>
/// Потоковая расшифровка данных.
/// </summary>
internal static class StreamCipher
{
	/// <summary>
	/// Расшифровывает данные на месте.
	/// </summary>
	public static Byte[] Decrypt(Byte[] table, Byte[] data)
	{
		unchecked
		{
			Int32 length = data.Length;
			Byte prev = table[1];
			Byte mod = (Byte)((length + 11) ^ (prev + 7));
			UInt32 seed = (UInt32)(table[0] | (table[2] << 8)) + ((UInt32)mod << 3);
			UInt16 rand = 0;
			for (Int32 index = 0; index < length; index++)
			{
				if ((index & 1) == 0)
				{
					seed = seed * 214013 + 2531011;
					rand = (UInt16)(seed >> 0x10);
				}
				Byte add = (Byte)rand;
				rand >>= 8;
				Byte current = data[index];
				// Addition binds tighter than XOR, so this is current ^ prev ^ (mod + 3) ^ add.
				data[index] = (Byte)(current ^ prev ^ 2 + mod + 1 ^ add);
				mod = current;
			}
			return data;
		}
	}
}
