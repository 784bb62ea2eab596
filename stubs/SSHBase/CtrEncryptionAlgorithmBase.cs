// Stand-in for the SSH library's counter-mode base (CtrEncryptionAlgorithmBase and
// CtrEncryptionKeystream; the library is not in the repository): the keystream is the block
// cipher, in ECB, applied to a big-endian counter that starts at the IV (RFC 4344).
using System;
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public abstract class CtrEncryptionAlgorithmBase : PadSymetricEncryptionAlgorithmBase
  {
    private SymmetricAlgorithm m_counterAlgorithm;

    /// <summary>
    /// Sizes are in bits; counterAlgorithm is the block cipher that encrypts the counter.
    /// </summary>
    protected CtrEncryptionAlgorithmBase(SymmetricAlgorithm counterAlgorithm, int keySize, int blockSize)
      : base(keySize, blockSize)
    {
      if (counterAlgorithm == null)
        throw new ArgumentNullException("counterAlgorithm");
      m_counterAlgorithm = counterAlgorithm;
      m_counterAlgorithm.Mode = CipherMode.ECB;
      m_counterAlgorithm.Padding = PaddingMode.None;
      m_counterAlgorithm.KeySize = keySize;
      m_counterAlgorithm.BlockSize = blockSize;
    }

    protected override PadKeystream GenerateKeystream(byte[] key, byte[] iv)
    {
      if (key == null)
        throw new ArgumentNullException("key");
      if (iv == null)
        throw new ArgumentNullException("iv");
      int keyBytes = SymmetricAlgorithmInternal.KeySize / 8;
      int blockBytes = SymmetricAlgorithmInternal.BlockSize / 8;
      if (key.Length != keyBytes)
        throw new ArgumentException(string.Format("Expecting key length to be {0} bytes", keyBytes));
      if (iv.Length != blockBytes)
        throw new ArgumentException(string.Format("Expecting IV length to be {0} bytes", blockBytes));
      ICryptoTransform transform = m_counterAlgorithm.CreateEncryptor(key, new byte[blockBytes]);
      return CreateKeystream(transform, iv);
    }

    protected virtual PadKeystream CreateKeystream(ICryptoTransform transform, byte[] initialIV)
    {
      return new CtrEncryptionKeystream(transform, initialIV);
    }
  }

  /// <summary>
  /// Hands out the bytes of E(counter), E(counter + 1), ... in order.
  /// </summary>
  public class CtrEncryptionKeystream : PadSymetricEncryptionAlgorithmBase.PadKeystream
  {
    protected ICryptoTransform m_transform;
    protected byte[] m_counter;
    protected byte[] m_currentBlockBytes;
    // Index of the next unused byte of m_currentBlockBytes; its length means "none left".
    protected int m_currentByte;

    public CtrEncryptionKeystream(ICryptoTransform transform, byte[] initialIV)
    {
      m_transform = transform;
      m_counter = (byte[])initialIV.Clone();
      m_currentBlockBytes = new byte[m_counter.Length];
      m_currentByte = m_currentBlockBytes.Length;
    }

    public override byte NextByte()
    {
      if (m_currentByte >= m_currentBlockBytes.Length)
      {
        m_transform.TransformBlock(m_counter, 0, m_counter.Length, m_currentBlockBytes, 0);
        Increment(m_counter, 0, m_counter.Length);
        m_currentByte = 0;
      }
      return m_currentBlockBytes[m_currentByte++];
    }

    /// <summary>
    /// Adds one to the big-endian number in counter[offset .. offset + length - 1]; a carry out of
    /// the first byte is dropped.
    /// </summary>
    protected static void Increment(byte[] counter, int offset, int length)
    {
      for (int i = offset + length - 1; i >= offset; --i)
      {
        if (++counter[i] != 0)
          break;
      }
    }

    public override void Dispose()
    {
      Array.Clear(m_counter, 0, m_counter.Length);
      Array.Clear(m_currentBlockBytes, 0, m_currentBlockBytes.Length);
      m_transform.Dispose();
    }
  }
}
