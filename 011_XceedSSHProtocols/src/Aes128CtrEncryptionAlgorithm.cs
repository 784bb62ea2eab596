/*
 * Names the aes128-ctr cipher and gives the counter-mode base an AES instance with a 128-bit key
 * and 128-bit block.
 */
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public class Aes128CtrEncryptionAlgorithm : CtrEncryptionAlgorithmBase
  {
    public Aes128CtrEncryptionAlgorithm()
      : base(AesEncryptionAlgorithm.CreateAesSymmetricAlgorithm(), 128, 128)
    {
    }
    public override string ToString()
    {
      return "aes128-ctr";
    }
  }
}
