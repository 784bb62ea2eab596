/*
 * Supplies the AesCryptoServiceProvider instance that every AES cipher class here configures.
 */
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public static class AesEncryptionAlgorithm
  {
    public static SymmetricAlgorithm CreateAesSymmetricAlgorithm() { return new AesCryptoServiceProvider(); }
  }
}
