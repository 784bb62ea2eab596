/*
 * Names the aes192-ctr cipher and gives the counter-mode base an AES instance with a 192-bit key
 * and 128-bit block.
 */
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public class Aes192CtrEncryptionAlgorithm : CtrEncryptionAlgorithmBase
  {
    public Aes192CtrEncryptionAlgorithm()
      : base(AesEncryptionAlgorithm.CreateAesSymmetricAlgorithm(), 192, 128)
    {
    }
    public override string ToString()
    {
      return "aes192-ctr";
    }
  }
}
