// Stand-in for the SSH library's PadSymetricEncryptionAlgorithmBase (the library is not in the
// repository): a stream ("pad") cipher whose encryptor and decryptor XOR the data with a keystream
// that the derived class generates from the key and IV.
using System;
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public abstract class PadSymetricEncryptionAlgorithmBase : SymmetricEncryptionAlgorithm
  {
    /// <summary>
    /// Sizes are in bits.
    /// </summary>
    protected PadSymetricEncryptionAlgorithmBase(int keySize, int blockSize)
    {
      SymmetricAlgorithmInternal = CreatePadSymmetricAlgorithm(this, keySize, blockSize);
      CipherBlockSizeInternal = blockSize / 8;
    }

    /// <summary>
    /// A fresh keystream for one direction, from the key and IV.
    /// </summary>
    protected abstract PadKeystream GenerateKeystream(byte[] key, byte[] iv);

    protected virtual SymmetricAlgorithm CreatePadSymmetricAlgorithm(PadSymetricEncryptionAlgorithmBase parent, int keySize, int blockSize)
    {
      return new PadSymetricManaged(parent, keySize, blockSize);
    }

    /// <summary>
    /// A source of keystream bytes.
    /// </summary>
    public abstract class PadKeystream : IDisposable
    {
      public abstract byte NextByte();

      public virtual void Dispose()
      {
      }
    }

    /// <summary>
    /// The framework face of a pad cipher: both directions XOR with the parent's keystream.
    /// </summary>
    public class PadSymetricManaged : SymmetricAlgorithm
    {
      private PadSymetricEncryptionAlgorithmBase m_parent;

      public PadSymetricManaged(PadSymetricEncryptionAlgorithmBase parent, int keySize, int blockSize)
      {
        m_parent = parent;
        KeySizeValue = keySize;
        BlockSizeValue = blockSize;
        FeedbackSizeValue = blockSize;
        LegalKeySizesValue = new KeySizes[] { new KeySizes(keySize, keySize, 0) };
        LegalBlockSizesValue = new KeySizes[] { new KeySizes(blockSize, blockSize, 0) };
      }

      protected PadSymetricEncryptionAlgorithmBase ParentInternal { get { return m_parent; } }

      public override ICryptoTransform CreateEncryptor(byte[] rgbKey, byte[] rgbIV)
      {
        return new PadCryptoTransform(m_parent.GenerateKeystream(rgbKey, rgbIV), BlockSizeValue / 8);
      }

      public override ICryptoTransform CreateDecryptor(byte[] rgbKey, byte[] rgbIV)
      {
        return new PadCryptoTransform(m_parent.GenerateKeystream(rgbKey, rgbIV), BlockSizeValue / 8);
      }

      public override void GenerateKey()
      {
        KeyValue = RandomBytes(KeySizeValue / 8);
      }

      public override void GenerateIV()
      {
        IVValue = RandomBytes(BlockSizeValue / 8);
      }

      private static byte[] RandomBytes(int count)
      {
        byte[] bytes = new byte[count];
        using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
          rng.GetBytes(bytes);
        return bytes;
      }
    }

    /// <summary>
    /// XORs each byte with the next keystream byte; the same transform encrypts and decrypts.
    /// </summary>
    public class PadCryptoTransform : ICryptoTransform
    {
      private PadKeystream m_keystream;
      private int m_blockSize;

      /// <summary>
      /// blockSize is in bytes.
      /// </summary>
      public PadCryptoTransform(PadKeystream keystream, int blockSize)
      {
        if (keystream == null)
          throw new ArgumentNullException("keystream");
        m_keystream = keystream;
        m_blockSize = blockSize;
      }

      public int InputBlockSize { get { return m_blockSize; } }
      public int OutputBlockSize { get { return m_blockSize; } }
      public bool CanTransformMultipleBlocks { get { return true; } }
      public bool CanReuseTransform { get { return false; } }

      public virtual int TransformBlock(byte[] inputBuffer, int inputOffset, int inputCount, byte[] outputBuffer, int outputOffset)
      {
        for (int i = 0; i < inputCount; ++i)
          outputBuffer[outputOffset + i] = (byte)(inputBuffer[inputOffset + i] ^ m_keystream.NextByte());
        return inputCount;
      }

      public virtual byte[] TransformFinalBlock(byte[] inputBuffer, int inputOffset, int inputCount)
      {
        byte[] outputBuffer = new byte[inputCount];
        TransformBlock(inputBuffer, inputOffset, inputCount, outputBuffer, 0);
        return outputBuffer;
      }

      public void Dispose()
      {
        m_keystream.Dispose();
      }
    }
  }
}
