/*
 * Provides the RC4 keystream behind the arcfour ciphers: GenerateKeystream checks the key length
 * against the configured key size, runs the key schedule in ArcFourKeystream, and optionally
 * throws away the first 1536 bytes before any are used. The iv argument is ignored, and the
 * keystream keeps its i, j and S state across NextByte calls until Dispose clears it.
 */
using System;
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public abstract class ArcFourEncryptionAlgorithmBase : PadSymetricEncryptionAlgorithmBase
  {
    /// <summary>
    /// Set to true by arcfour128 and arcfour256; plain arcfour keeps the first bytes.
    /// </summary>
    private bool m_dropFirstBytes;
    protected ArcFourEncryptionAlgorithmBase(int keySize, bool dropFirstBytes)
      : base(keySize, 64)
    {
      m_dropFirstBytes = dropFirstBytes;
    }
    protected override PadKeystream GenerateKeystream(byte[] key, byte[] iv)
    {
      int expectedKeyBytes = (SymmetricAlgorithmInternal.KeySize / 8);
      // Example: a 128-bit key size needs exactly 16 key bytes; any other length throws.
      if (key.Length != expectedKeyBytes)
        throw new ArgumentException(string.Format("Expecting key length to be {0} bytes", expectedKeyBytes));
      PadKeystream keystream = new ArcFourKeystream(key);
      if (m_dropFirstBytes)
      {
        for (int i = 0; i < 1536; ++i)
          keystream.NextByte();
      }
      return keystream;
    }

    private class ArcFourKeystream : PadKeystream
    {
      private int i;
      private int j;
      private byte[] S;
      public ArcFourKeystream(byte[] key)
      {
        if (S != null)
          throw new InvalidOperationException("SetKeyIV should be called only once");
        S = new byte[256];
        // Fill arrays with S_0 = 0, 1, 2, ... 255
        for (i = 0; i < 256; ++i)
          S[i] = (byte)i;
        j = 0;
        // Shuffle S from the key
        for (i = 0; i < 256; ++i)
        {
          j = (j + S[i] + key[i % key.Length]) % 256;
          Swap(S, i, j);
        }
        i = 0;
        j = 0;
      }
      public override byte NextByte()
      {
        i = (i + 1) % 256;
        j = (j + S[i]) % 256;
        Swap(S, i, j);
        return S[(S[i] + S[j]) % 256];
      }
      private void Swap(byte[] array, int index1, int index2)
      {
        byte tmp = array[index1];
        array[index1] = array[index2];
        array[index2] = tmp;
      }
      public override void Dispose()
      {
        i = j = 0;
        Array.Clear(S, 0, S.Length);
      }
    }
  }
}
