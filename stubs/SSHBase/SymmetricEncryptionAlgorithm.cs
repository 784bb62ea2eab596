// Stand-in for the SSH library's SymmetricEncryptionAlgorithm base class (the library is not in the
// repository): holds the framework algorithm a cipher configures and its SSH block size.
using System.Security.Cryptography;

namespace Xceed.SSH.Protocols
{
  public abstract class SymmetricEncryptionAlgorithm
  {
    /// <summary>
    /// The framework algorithm that makes this cipher's encryptor and decryptor.
    /// </summary>
    public SymmetricAlgorithm SymmetricAlgorithmInternal { get; protected set; }

    /// <summary>
    /// Cipher block size in bytes; SSH packets are padded to a multiple of it.
    /// </summary>
    public int CipherBlockSizeInternal { get; protected set; }

    /// <summary>
    /// The algorithm's SSH name, as negotiated (e.g. aes128-cbc).
    /// </summary>
    public abstract override string ToString();
  }
}
