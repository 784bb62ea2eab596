/*
 * Names the arcfour256 cipher: a 256-bit RC4 key with the first 1536 keystream bytes dropped.
 */
namespace Xceed.SSH.Protocols
{
  public class ArcFour256EncryptionAlgorithm : ArcFourEncryptionAlgorithmBase
  {
    public ArcFour256EncryptionAlgorithm()
      : base(256, true)
    {
    }
    public override string ToString()
    {
      return "arcfour256";
    }
  }
}
