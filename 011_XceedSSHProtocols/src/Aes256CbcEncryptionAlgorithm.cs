/*
 * Sets up the aes256-cbc cipher: an AES instance in CBC mode with a 256-bit key, 128-bit blocks
 * and no padding, so every input must be whole blocks.
 */
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public class Aes256CbcEncryptionAlgorithm : SymmetricEncryptionAlgorithm
  {
    public Aes256CbcEncryptionAlgorithm()
    {
      SymmetricAlgorithmInternal = AesEncryptionAlgorithm.CreateAesSymmetricAlgorithm();
      SymmetricAlgorithmInternal.Mode = CipherMode.CBC;
      SymmetricAlgorithmInternal.Padding = PaddingMode.None;
      SymmetricAlgorithmInternal.KeySize = 256;
      SymmetricAlgorithmInternal.BlockSize = 128;
      SymmetricAlgorithmInternal.FeedbackSize = 128;
      // 128 / 8 gives 16 bytes per cipher block.
      CipherBlockSizeInternal = SymmetricAlgorithmInternal.BlockSize / 8;
    }
    public override string ToString()
    {
      return "aes256-cbc";
    }
  }
}
