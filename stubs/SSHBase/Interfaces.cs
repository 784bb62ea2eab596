// Stand-in for two interfaces of the SSH library (the library is not in the repository), with the
// members that 011_XceedSSHProtocols implements.
namespace Xceed.SSH.Protocols
{
  /// <summary>
  /// A cipher that authenticates the data itself names the integrity algorithm to use instead of a
  /// separate MAC.
  /// </summary>
  public interface IDataIntegrityAlgorithmOverride
  {
    string DataIntegrityAlgorithmOverride { get; }
  }

  /// <summary>
  /// A transform that authenticates each packet: Begin with the associated data, transform the
  /// packet, End to get the tag.
  /// </summary>
  public interface IAuthenticatedEncryptionAssociatedDataAlgorithm
  {
    int AuthenticationTagSize { get; }
    void BeginAuthenticatedTransform(byte[] associatedData, int offset, int count);
    void EndAuthenticatedTransform(byte[] authenticationTag, int offset, int count);
  }
}
