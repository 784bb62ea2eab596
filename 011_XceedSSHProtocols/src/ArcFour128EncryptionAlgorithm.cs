/*
 * Names the arcfour128 cipher: a 128-bit RC4 key with the first 1536 keystream bytes dropped.
 */
namespace Xceed.SSH.Protocols
{
  public class ArcFour128EncryptionAlgorithm : ArcFourEncryptionAlgorithmBase
  {
    public ArcFour128EncryptionAlgorithm()
      : base(128, true)
    {
    }
    public override string ToString()
    {
      return "arcfour128";
    }
  }
}
