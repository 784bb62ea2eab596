/*
 * Implements Galois/Counter Mode authenticated encryption on top of the counter-mode base: a
 * keystream splits its 16-byte counter into an invocation field and a block field, and a crypto
 * transform XORs data with that keystream while folding associated data and ciphertext into a
 * GHASH state multiplied in GF(2^128) with Shoup's 4-bit tables. Each packet must go through
 * BeginAuthenticatedTransform, then TransformBlock or TransformFinalBlock, then
 * EndAuthenticatedTransform; Begin resets the block counter and GHASH state, and End writes the
 * tag and advances the invocation counter for the next packet. The algorithm name given to the
 * constructor is reported both by ToString and as the data-integrity override.
 */
using System;
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  /// <summary>
  /// Reports its own name as the data-integrity override, since the tag is produced by this
  /// cipher's transform rather than by a separate MAC.
  /// </summary>
  public class GaloisCounterModeEncryptionAlgorithmBase : CtrEncryptionAlgorithmBase, IDataIntegrityAlgorithmOverride
  {
    /// <summary>
    /// Selects only which side of the XOR GHASH absorbs; the keystream XOR is identical in both
    /// modes.
    /// </summary>
    protected enum GcmMode : int
    {
      Encrypt,
      Decrypt
    }

    /// <summary>
    /// Symmetric algorithm handed out by CreatePadSymmetricAlgorithm; its encryptor and decryptor
    /// are GCM transforms bound to the parent's keystream.
    /// </summary>
    protected class GaloisCounterModeSymmetricAlgorithm : PadSymetricEncryptionAlgorithmBase.PadSymetricManaged
    {
      public GaloisCounterModeSymmetricAlgorithm(GaloisCounterModeEncryptionAlgorithmBase parent, int keySize, int blockSize) 
        : base(parent, keySize, blockSize)
      {
      }

      /// <summary>
      /// The keystream comes from the parent and must be a GaloisCounterModeKeyStream, as
      /// CreateKeystream below makes, because the transform constructor casts it and throws
      /// InvalidCastException otherwise.
      /// </summary>
      protected ICryptoTransform CreateSymmetricTransform(GcmMode mode, byte[] key, byte[] iv)
      {
        var base_GCM = (GaloisCounterModeEncryptionAlgorithmBase)ParentInternal;

        var keyStream = base_GCM.GenerateKeystream(key, iv);

        return new GaloisCounterModeCryptoTransform(base_GCM, mode, key, iv, keyStream);
      }

      public override ICryptoTransform CreateEncryptor(byte[] rgbKey, byte[] rgbIV)
      {
        return this.CreateSymmetricTransform(GcmMode.Encrypt, rgbKey, rgbIV);
      }
      public override ICryptoTransform CreateDecryptor(byte[] rgbKey, byte[] rgbIV)
      {
        return this.CreateSymmetricTransform(GcmMode.Decrypt, rgbKey, rgbIV);
      }
    }

    /// <summary>
    /// Holds the per-packet GHASH state and the hash subkey tables; one instance serves many
    /// packets, each bracketed by BeginAuthenticatedTransform and EndAuthenticatedTransform.
    /// </summary>
    private class GaloisCounterModeCryptoTransform : PadSymetricEncryptionAlgorithmBase.PadCryptoTransform, IAuthenticatedEncryptionAssociatedDataAlgorithm
    {
      public const int BlockSize = 16;

      public const int IVSize = 16;

      private GaloisCounterModeEncryptionAlgorithmBase m_base;
      private GaloisCounterModeKeyStream m_keyStream;
      private GcmMode m_mode;

      /// <summary>
      /// Shoup tables: HH[n] and HL[n] are the high and low 64 bits of n times H for each 4-bit n,
      /// where H is the encryption of a zero block.
      /// </summary>
      private ulong[] HL = new ulong[16];
      private ulong[] HH = new ulong[16];
      
      /// <summary>
      /// Keystream block for block counter 1, saved by BeginAuthenticatedTransform and XORed into
      /// the tag at the end.
      /// </summary>
      private byte[] base_ectr = new byte[16];
      private byte[] buf = new byte[16]; // GHASH state

      /// <summary>
      /// Bytes of data transformed since BeginAuthenticatedTransform; becomes the bit length in the
      /// final GHASH block.
      /// </summary>
      private ulong len;
      private ulong add_len; // AAD length
      
      /// <summary>
      /// Reduction values indexed by the four low bits shifted out of the 128-bit accumulator in
      /// each Multiply step.
      /// </summary>
      private static readonly ulong[] ComputeShoupMultiplicationTableLast4 = new ulong[]
      {
        0UL << 48, 7200UL << 48, 14400UL << 48, 9312UL << 48,
        28800UL << 48, 27808UL << 48, 18624UL << 48, 21728UL << 48,
        57600UL << 48, 64800UL << 48, 55616UL << 48, 50528UL << 48,
        37248UL << 48, 36256UL << 48, 43456UL << 48, 46560UL << 48,
      };

      /// <summary>
      /// Builds the multiplication tables once per transform from the keystream's raw counter
      /// cipher, so every packet under this key reuses them.
      /// </summary>
      public GaloisCounterModeCryptoTransform(GaloisCounterModeEncryptionAlgorithmBase galoisCounterModeEncryptionAlgorithmBase, GcmMode mode, byte[] key, byte[] iv, PadSymetricEncryptionAlgorithmBase.PadKeystream keyStream)
        : base(keyStream, BlockSize)
      {
        m_base = galoisCounterModeEncryptionAlgorithmBase;
        m_mode = mode;

        var base_keyStream = (GaloisCounterModeKeyStream)keyStream;
        m_keyStream = base_keyStream;

        var transform = base_keyStream.CounterTransform;
        ComputeShoupMultiplicationTable(transform);
      }


      /// <summary>
      /// Full tags are 16 bytes; EndAuthenticatedTransform also accepts shorter counts down to 4.
      /// </summary>
      public int AuthenticationTagSize { get { return 16; } }

      /// <summary>
      /// Starts a packet and requires at least one byte of associated data inside the array.
      /// Example: 4 bytes of associated data are XORed into buf[0..3], buf is multiplied once, and
      /// add_len becomes 4; 20 bytes would take two multiplies.
      /// </summary>
      public void BeginAuthenticatedTransform(byte[] associatedData, int offset, int count)
      {
        if (associatedData == null)
          throw new ArgumentNullException("associatedData");
        if (offset < 0)
          throw new ArgumentOutOfRangeException("offset");
        if (count <= 0)
          throw new ArgumentOutOfRangeException("count");
        if (offset + count > associatedData.Length)
          throw new ArgumentOutOfRangeException("offset + count");

        // Must come before NextBlock: it sets the block field to 1 and discards leftover
        // keystream, so the saved block uses counter 1 and data blocks start at 2.
        m_keyStream.OnInvoking();
        
        // Save the encrypted counter for later
        var nextBlock = m_keyStream.NextBlock();
        // NextBlock returns the keystream's own buffer, which the next call overwrites, so the
        // block is copied out.
        Buffer.BlockCopy(nextBlock, 0, base_ectr, 0, 16);

        
        // Clear the GHASH state variable.
        Array.Clear(buf, 0, buf.Length);
        // Zeroing the lengths discards the previous packet's counts.
        len = 0;
        add_len = 0;
        
        // Incorporate the known-plaintext data into the
        // GHASH function.
        add_len = (ulong)count;
        uint j;
        int index = offset;
        while (count > 0)
        {

          // Apply next block of input to the GHASH state variable.
          int num_used = (count < 16) ? count : 16;
          for (j = 0; j < num_used; ++j)
          {
            buf[j] ^= associatedData[index + j];
          }
          // A short final chunk leaves the rest of buf unchanged, which is the same as
          // zero-padding it before the multiply.
          Multiply(buf, buf);
          count -= num_used;
          index += num_used;
        }
      }

      /// <summary>
      /// Finishes a packet by writing count bytes (4 to 16) of the computed tag at offset, then
      /// advances the invocation counter so the next packet uses a new nonce; it writes the tag
      /// only and compares it with nothing.
      /// </summary>
      public void EndAuthenticatedTransform(byte[]  authenticationTag, int offset, int count)
      {
        if (authenticationTag == null)
          throw new ArgumentNullException("associatedData");
        if (offset < 0)
          throw new ArgumentOutOfRangeException("offset");
        if (count < 4 || count > 16)
          throw new ArgumentOutOfRangeException("count");
        if (offset + count > authenticationTag.Length)
          throw new ArgumentOutOfRangeException("offset + count");


        byte[] n = new byte[16];
        
        
        uint j;
        // Lengths enter GHASH in bits: for example, 4 bytes of associated data and 32 bytes of
        // data give 32 and 256.
        var len_buf = (len * 8);
        var add_buf = add_len * 8;
        
        // Copy encrypted counter to the tag, reduced to "count"
        Buffer.BlockCopy(base_ectr, 0, authenticationTag, offset, count);


        // Final step of incorporating the "length" information
        // into the GHASH function.
        if (len_buf != 0 || add_buf != 0)
        {
          // Length block: associated-data bits in bytes 0..7 and data bits in bytes 8..15, each
          // big-endian and split into 32-bit halves because WriteUInt32BigEndian writes only the
          // low 32 bits.
          WriteUInt32BigEndian((add_buf >> 32), n, 0);
          WriteUInt32BigEndian((add_buf), n, 4);
          WriteUInt32BigEndian((len_buf >> 32), n, 8);
          WriteUInt32BigEndian((len_buf), n, 12);
          for (j = 0; j < 16; ++j)
            buf[j] ^= n[j];
          Multiply(buf, buf);
          
          // Xor the GHASH output with the encrypted counter.
          for (j = 0; j < count; ++j)
            authenticationTag[offset + j] ^= buf[j];
        }
        
        // Incrementing bytes 4..11 after the tag makes the next packet's counter differ even
        // though its block field restarts at 1.
        m_keyStream.OnInvoked();
        
      }
      /// <summary>
      /// Encrypts or decrypts in 16-byte steps, each taking a fresh keystream block; inputCount
      /// must be at least 16, but a trailing partial step is allowed and uses only the first bytes
      /// of its block. GHASH always absorbs the ciphertext: the input when decrypting, the output
      /// when encrypting. Example: 20 bytes use two keystream blocks, the second for 4 bytes, len
      /// grows by 20 and 20 is returned.
      /// </summary>
      public override int TransformBlock(byte[] inputBuffer, int inputOffset, int inputCount, byte[] outputBuffer, int outputOffset)
      {
        if (inputCount < BlockSize)
          throw new ArgumentOutOfRangeException("inputCount must be >= " + BlockSize);
        // Detect overflow of the total data length.
        if (len + (ulong)(inputCount) < len || len + (ulong)(inputCount) > 0xFFFFFFFE0ul)
          throw new OverflowException("Total length overflows");

        // The check above rejects ulong wraparound and totals beyond 0xFFFFFFFE0, that is 2^36
        // minus 32 bytes, so len counts all data of the packet.
        len += (ulong)(inputCount);

        int index = inputOffset;
        int outIndex = 0;
        
        int num_used;
        byte[] keyStreamBlock;
        uint j;
        while (inputCount > 0)
        {
          num_used = (inputCount < BlockSize) ? inputCount : BlockSize;
          // A new block every step, even a partial one, so no keystream byte is reused within a
          // packet.
          keyStreamBlock = m_keyStream.NextBlock();
          for (j = 0; j < num_used; ++j)
          {
            // Accumulate the input data into the GHASH state.
            if (this.m_mode == GcmMode.Decrypt)
            {
              buf[j] ^= inputBuffer[index + j];
            }
            // Do the GCTR function with the keystream and the
            // block plus / any partial block.
            outputBuffer[outputOffset + j] = (byte)(keyStreamBlock[j] ^ inputBuffer[index + j]);
            if (this.m_mode == GcmMode.Encrypt)
            {
              buf[j] ^= outputBuffer[outputOffset + j];
            }
          }
          // One GF(2^128) multiply per 16-byte step; the same array is passed as input and output,
          // which Multiply allows.
          Multiply(buf, buf);
          inputCount -= num_used;
          index += num_used;
          outputOffset += num_used;
          outIndex += num_used;
        }

        return outIndex;
      }

      /// <summary>
      /// Allocates an output of exactly inputCount bytes; the same 16-byte minimum applies because
      /// it delegates to TransformBlock.
      /// </summary>
      public override byte[] TransformFinalBlock(byte[] inputBuffer, int inputOffset, int inputCount)
      {
        var outputBuffer = new byte[inputCount];
        this.TransformBlock(inputBuffer, inputOffset, inputCount, outputBuffer, 0);
        return outputBuffer;
      }

      /// <summary>
      /// Returns the big-endian 32-bit value at b[i..i+3], widened through the uint cast without
      /// sign extension.
      /// </summary>
      private static ulong ReadUInt32BigEndian(byte[] b, int i)
      {
        return (uint)(((b[i] << 24) | (b[i + 1] << 16) |
                  (b[i + 2] << 8) | b[i + 3]));
      }

      /// <summary>
      /// Writes only the low 32 bits of n; callers pass n &gt;&gt; 32 separately for the high half.
      /// </summary>
      private static void WriteUInt32BigEndian(ulong n, byte[] b, int i)
      {
        b[i] = (byte)(n >> 24);
        b[i + 1] = (byte)(n >> 16);
        b[i + 2] = (byte)(n >> 8);
        b[i + 3] = (byte)n;
      }

      // Computes the pre-calculation table for Shoup's method for multiplication
      // in GF(2^128).
      private void ComputeShoupMultiplicationTable(ICryptoTransform transform)
      {
        int i, j;
        ulong vL, vH, T;
        
        // H is the cipher applied in place to this zero block, using the counter transform
        // directly.
        var block = new byte[16];
        
        // Encrypt a zero block using the cipher
        transform.TransformBlock(block, 0, 16, block, 0);

        // Convert the block into 64-bit high and low components.
        vL = ReadUInt32BigEndian(block, 4);
        // vH takes bytes 0..7 and vL bytes 8..15, following the block's big-endian layout.
        vH = ReadUInt32BigEndian(block, 0) << 32 | vL;
        
        vL = ReadUInt32BigEndian(block, 12);
        vL = ReadUInt32BigEndian(block, 8) << 32 | vL;
        

        // Generate the table for 4-bit values which
        // are a power of 2.
        HL[8] = vL;
        // Index 8 holds H and index 0 holds zero; indices 4, 2 and 1 follow by shifting right one
        // bit at a time.
        HH[8] = vH;
        HH[0] = 0;
        HL[0] = 0;

        for (i = 4; i > 0; i >>= 1)
        {
          // Each right shift multiplies by x in GCM's bit order; a bit dropped off vL is folded
          // back into the top of vH by the reduction constant.
          T = ((vL & 1) * 0xE1000000UL) << 32;
          vL = (vH << 63) | (vL >> 1);
          vH = (vH >> 1) ^ T;
          HL[i] = vL;
          HH[i] = vH;
        }

        // Generate the remaining combinations of 4-bit values.
        for (i = 2; i <= 8; i *= 2)
        {
          // Every other index is the XOR of entries already built, e.g. 11 = 8 + 3, where 3 came
          // from 2 + 1 in the first pass of this loop.
          vH = HH[i];
          vL = HL[i];
          for (j = 1; j < i; ++j)
          {
            HH[i + j] = vH ^ HH[j];
            HL[i + j] = vL ^ HL[j];
          }
        }
      }

      /// <summary>
      /// Computes x times H into output by walking x from byte 15 to byte 0, low nibble then high
      /// nibble, shifting the 128-bit accumulator right four bits and reducing before each table
      /// lookup; the first nibble skips the shift because the accumulator starts as its table
      /// entry. Output is written only after x is fully read, so both may be the same array.
      /// </summary>
      private void Multiply(byte[] x, byte[] output)
      {
        int i = 0;
        int lo = x[15] & 0x0f;
        ulong hi = HH[lo];
        var lo2 = HL[lo];
        byte rem;
        int hi2;
        for (i = 15; i >= 0; --i)
        {
          lo = x[i] & 0xf;
          hi2 = (x[i] >> 4) & 0xf;
          if (i != 15)
          {
            // The four bits shifted out of lo2 select the reduction value added to the top of hi.
            rem = (byte)(lo2 & 0x0f);
            lo2 = (ulong)((ulong)hi << 60) | (lo2 >> 4);
            hi = hi >> 4;
            hi ^= ComputeShoupMultiplicationTableLast4[rem];
            hi ^= HH[lo];
            lo2 ^= HL[lo];
          }
          rem = (byte)(lo2 & 0x0f);
          lo2 = (ulong)((ulong)hi << 60) | (lo2 >> 4);
          hi = hi >> 4;
          hi ^= ComputeShoupMultiplicationTableLast4[rem];
          hi ^= HH[hi2];
          lo2 ^= HL[hi2];
        }

        // The result is stored big-endian, high 64 bits first, matching how H was read.
        WriteUInt32BigEndian((hi >> 32), output, 0);
        WriteUInt32BigEndian((hi), output, 4);
        WriteUInt32BigEndian((lo2 >> 32), output, 8);
        WriteUInt32BigEndian((lo2), output, 12);
      }

    }

    /// <summary>
    /// Counter-mode keystream for GCM: counter bytes 4..11 form the invocation counter and bytes
    /// 12..15 the block counter, and only whole blocks are handed out.
    /// </summary>
    protected class GaloisCounterModeKeyStream : CtrEncryptionKeystream
    {
      // The 12-byte IV, and 4-byte stream counter together are
      // referred to as "CTR", which on the wire appears as
      // a 16 byte block.

      // The "invocation counter" section is defined as a byte block
      // that is incremented after each invocation.
      public const int InvocationCounterOffset = 4;
      public const int InvocationCounterLength = 8;

      // The "block counter" (3.5 Internal Functions in RFC5647) section is
      // defined as a 32-bit integer that is
      // incremented for each 16 bytes of input data.  This is the last
      // four bytes of the 16-byte "CTR" block.
      public const int BlockCounterOffset = 12;
      public const int BlockCounterLength = 4;
      
      public GaloisCounterModeKeyStream(ICryptoTransform transform, byte[] initialIV)
        : base(transform, initialIV)
      {
        // The block field starts at 1 so the first block after OnInvoking is the one kept for the
        // tag.
        ResetBlockCounter();
      }

      /// <summary>
      /// Exposes the raw cipher so the transform can derive the hash subkey from it.
      /// </summary>
      public ICryptoTransform CounterTransform { get { return m_transform; } }

      public override byte NextByte()
      {
        // Byte access is refused; the GCM transform consumes whole blocks through NextBlock.
        throw new NotSupportedException();
      }


      /// <summary>
      /// Called at the start of each packet, before its first NextBlock.
      /// </summary>
      public void OnInvoking()
      {
        ResetBlockCounter();

        // Forget any unused portion of the current block so that NextBlock() will
        // generate a new one.
        m_currentByte = m_currentBlockBytes.Length;
      }
      /// <summary>
      /// Called after each tag; increments bytes 4..11 through the base Increment helper.
      /// </summary>
      public void OnInvoked()
      {
        // This is Increment(invocationCounter)
        CtrEncryptionKeystream.Increment(m_counter, InvocationCounterOffset, InvocationCounterLength);
      }
      /// <summary>
      /// Always marks the current block as used, so every call encrypts the counter into
      /// m_currentBlockBytes and then increments the block field. The returned array is that shared
      /// buffer, overwritten by the next call.
      /// </summary>
      public byte[] NextBlock()
      {
        var advance = this.m_currentBlockBytes.Length - this.m_currentByte;
        this.m_currentByte += advance;

        if (this.m_currentByte >= this.m_currentBlockBytes.Length)
        {
          m_transform.TransformBlock(m_counter, 0, m_counter.Length, m_currentBlockBytes, 0);
          CtrEncryptionKeystream.Increment(m_counter, BlockCounterOffset, BlockCounterLength);
          this.m_currentByte = 0;
        }

        return this.m_currentBlockBytes;
      }
      
      protected void ResetBlockCounter()
      {
        // Sets the last four counter bytes to the big-endian value 1.
        this.m_counter[BlockCounterOffset + 0] = (byte)0;
        this.m_counter[BlockCounterOffset + 1] = (byte)0;
        this.m_counter[BlockCounterOffset + 2] = (byte)0;
        this.m_counter[BlockCounterOffset + 3] = (byte)1;
      }
    }
    
    /// <summary>
    /// The 128 passed to the base is the block size in bits, matching the 16-byte blocks the
    /// transform works in.
    /// </summary>
    public GaloisCounterModeEncryptionAlgorithmBase(string algorithmName, SymmetricAlgorithm counterEncryptionAlgorithm, int keySize)
      : base(counterEncryptionAlgorithm, keySize, 128)
    {
      m_algorithmName = algorithmName;
    }

    /// <summary>
    /// Swaps in the GCM symmetric algorithm, bound to this instance, so the encryptors and
    /// decryptors it creates carry GHASH.
    /// </summary>
    protected override SymmetricAlgorithm CreatePadSymmetricAlgorithm(PadSymetricEncryptionAlgorithmBase parent, int keySize, int blockSize)
    {
      return new GaloisCounterModeSymmetricAlgorithm(this, keySize, blockSize);
    }

    /// <summary>
    /// Supplies the keystream type that the GCM transform constructor casts to.
    /// </summary>
    protected override PadKeystream CreateKeystream(ICryptoTransform transform, byte[] initialIV)
    {
      return new GaloisCounterModeKeyStream(transform, initialIV);
    }

    string m_algorithmName;
    /// <summary>
    /// Reports the cipher's name where an integrity algorithm name is expected, since the tag comes
    /// from this transform.
    /// </summary>
    public string DataIntegrityAlgorithmOverride { get { return this.m_algorithmName; } }
    public override string ToString() { return m_algorithmName; }
  }
}
