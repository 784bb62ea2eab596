/*
 * Pairs the AES-128 GCM cipher with an integrity algorithm derived from NoDataIntegrityAlgorithm
 * that reports a 16-byte digest length, matching the tag size the GCM transform produces.
 */
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public class Aes128GcmDataIntegrityAlgorithm : NoDataIntegrityAlgorithm
  {
    public Aes128GcmDataIntegrityAlgorithm() : this("aes128-gcm")
    {
    }

    public Aes128GcmDataIntegrityAlgorithm(string algorithmName) : base(algorithmName)
    {
    }
    
    // See RFC5647 4.2
    public override int DigestLength { get { return 16; } }
  }

  public class Aes128GcmEncryptionAlgorithm : GaloisCounterModeEncryptionAlgorithmBase
  {
    public const int KeySize = 128;
    
    public Aes128GcmEncryptionAlgorithm()
      : this("aes128-gcm")
    {
    }
    /// <summary>
    /// Other names reuse the same AES-128 cipher; the name given is what ToString reports.
    /// </summary>
    public Aes128GcmEncryptionAlgorithm(string algorithmName)
      : base(algorithmName, AesEncryptionAlgorithm.CreateAesSymmetricAlgorithm(), 128)
    {
    }
  }
}
