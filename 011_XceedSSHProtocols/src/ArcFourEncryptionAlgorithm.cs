/*
 * Names plain arcfour: a 128-bit RC4 key, with the keystream used from its first byte.
 */
namespace Xceed.SSH.Protocols
{
  public class ArcFourEncryptionAlgorithm : ArcFourEncryptionAlgorithmBase
  {
    public ArcFourEncryptionAlgorithm()
      : base(128, false)
    {
    }
    public override string ToString()
    {
      return "arcfour";
    }
  }
}
