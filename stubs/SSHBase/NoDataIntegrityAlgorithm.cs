// Stand-in for the SSH library's NoDataIntegrityAlgorithm (the library is not in the repository):
// an integrity algorithm that computes no MAC of its own, known by its SSH name.
namespace Xceed.SSH.Protocols
{
  public class NoDataIntegrityAlgorithm
  {
    private string m_algorithmName;

    public NoDataIntegrityAlgorithm(string algorithmName)
    {
      m_algorithmName = algorithmName;
    }

    /// <summary>
    /// Length in bytes of the digest that follows each packet; none here.
    /// </summary>
    public virtual int DigestLength { get { return 0; } }

    public override string ToString()
    {
      return m_algorithmName;
    }
  }
}
