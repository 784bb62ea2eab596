/*
 * Names the aes256-ctr cipher and gives the counter-mode base an AES instance with a 256-bit key
 * and 128-bit block.
 */
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public class Aes256CtrEncryptionAlgorithm : CtrEncryptionAlgorithmBase
  {
    public Aes256CtrEncryptionAlgorithm()
      : base(AesEncryptionAlgorithm.CreateAesSymmetricAlgorithm(), 256, 128)
    {
    }
    public override string ToString()
    {
      return "aes256-ctr";
    }
  }
}
