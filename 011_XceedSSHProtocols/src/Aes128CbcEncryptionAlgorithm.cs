/*
 * Sets up the aes128-cbc cipher: an AES instance in CBC mode with a 128-bit key, 128-bit blocks
 * and no padding, so every input must be whole blocks.
 */
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public class Aes128CbcEncryptionAlgorithm : SymmetricEncryptionAlgorithm
  {
    public Aes128CbcEncryptionAlgorithm()
    {
      SymmetricAlgorithmInternal = AesEncryptionAlgorithm.CreateAesSymmetricAlgorithm();
      SymmetricAlgorithmInternal.Mode = CipherMode.CBC;
      SymmetricAlgorithmInternal.Padding = PaddingMode.None;
      SymmetricAlgorithmInternal.KeySize = 128;
      SymmetricAlgorithmInternal.BlockSize = 128;
      SymmetricAlgorithmInternal.FeedbackSize = 128;
      // 128 / 8 gives 16 bytes per cipher block.
      CipherBlockSizeInternal = SymmetricAlgorithmInternal.BlockSize / 8;
    }
    public override string ToString()
    {
      return "aes128-cbc";
    }
  }
}
