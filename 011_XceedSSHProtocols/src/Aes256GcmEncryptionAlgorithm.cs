/*
 * Pairs the AES-256 GCM cipher with an integrity algorithm derived from NoDataIntegrityAlgorithm
 * that reports a 16-byte digest length, matching the tag size the GCM transform produces.
 */
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public class Aes256GcmDataIntegrityAlgorithm : NoDataIntegrityAlgorithm
  {
    public Aes256GcmDataIntegrityAlgorithm() : this("aes256-gcm") {}
    public Aes256GcmDataIntegrityAlgorithm(string algorithmName) : base(algorithmName) {}    
    // See RFC5647 4.2
    public override int DigestLength { get { return 16; } }
  }

  public class Aes256GcmEncryptionAlgorithm : GaloisCounterModeEncryptionAlgorithmBase
  {
    public const int KeySize = 256;
      
    public Aes256GcmEncryptionAlgorithm()
      : this("aes256-gcm")
    {
    }

    /// <summary>
    /// Other names reuse the same AES-256 cipher; the name given is what ToString reports.
    /// </summary>
    public Aes256GcmEncryptionAlgorithm(string algorithmName)
      : base(algorithmName, AesEncryptionAlgorithm.CreateAesSymmetricAlgorithm(), 256)
    {
    }
  }
}
