/*
 * Reads a key, an IV, a message and optional associated data from the command line, then encrypts
 * and decrypts the message with each of eleven cipher objects and checks that the round trip gives
 * back the input. Run builds each cipher's input. It cuts the key to the cipher's size and, in one
 * branch, zero-pads the message to whole blocks. Transform pushes that input through an encryptor
 * and then a decryptor, wrapping the call in Begin/EndAuthenticatedTransform when the transform is
 * authenticated. Each cipher prints its cipher text and, where one is produced, its tag. The exit
 * code is 1 for usage, 2 if any cipher failed or threw, and 0 otherwise.
 */
using System;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using Xceed.SSH.Protocols;

namespace XceedSSHProtocols.Example
{
  /// <summary>
  /// Encrypts and decrypts one message with every cipher of the part, printing the SSH name, the
  /// cipher text and, for GCM, the tag.
  /// </summary>
  internal static class Program
  {
    private static int Main(string[] args)
    {
      if (args.Length < 3)
      {
        Console.WriteLine("usage: XceedSSHProtocols.Example.exe <key hex, 16 to 32 bytes> <iv hex, 16 bytes> <message | 0xHEX> [associated data hex, for GCM]");
        Console.WriteLine("Each cipher takes the first bytes of the key it needs; arcfour ignores the IV; CBC pads the message with zeros to whole blocks;");
        Console.WriteLine("GCM uses IV bytes 0-11 and, without associated data, the 4-byte message length as SSH does.");
        return 1;
      }
      byte[] key = Hex(args[0]);
      byte[] iv = Hex(args[1]);
      // A "0x" prefix marks hex input; anything else is encoded as UTF-8 text, so "0x41" gives one
      // byte while "41" gives two.
      byte[] message = args[2].StartsWith("0x") ? Hex(args[2].Substring(2)) : Encoding.UTF8.GetBytes(args[2]);
      // Null here means Run builds a 4-byte length as the associated data for each cipher.
      byte[] aad = args.Length > 3 ? Hex(args[3]) : null;

      SymmetricEncryptionAlgorithm[] algorithms =
      {
        new Aes128CbcEncryptionAlgorithm(), new Aes192CbcEncryptionAlgorithm(), new Aes256CbcEncryptionAlgorithm(),
        new Aes128CtrEncryptionAlgorithm(), new Aes192CtrEncryptionAlgorithm(), new Aes256CtrEncryptionAlgorithm(),
        new Aes128GcmEncryptionAlgorithm(), new Aes256GcmEncryptionAlgorithm(),
        new ArcFourEncryptionAlgorithm(), new ArcFour128EncryptionAlgorithm(), new ArcFour256EncryptionAlgorithm(),
      };
      bool allOk = true;
      foreach (SymmetricEncryptionAlgorithm algorithm in algorithms)
      {
        try
        {
          // &= does not short-circuit, so Run is called for every cipher even after one has
          // failed.
          allOk &= Run(algorithm, key, iv, message, aad);
        }
        catch (Exception ex)
        {
          // {0,-11} left-aligns the cipher's ToString, its SSH name such as "aes128-cbc", in 11
          // columns so the rows line up.
          Console.WriteLine("{0,-11} error: {1}", algorithm, ex.Message);
          allOk = false;
        }
      }
      return allOk ? 0 : 2;
    }

    private static bool Run(SymmetricEncryptionAlgorithm algorithm, byte[] key, byte[] iv, byte[] message, byte[] aad)
    {
      SymmetricAlgorithm symmetric = algorithm.SymmetricAlgorithmInternal;
      // The key may be longer than the cipher needs but not shorter. A 32-byte key passes for
      // every cipher, and a 16-byte key makes the 192- and 256-bit ciphers throw, which Main
      // reports as an error.
      if (key.Length < symmetric.KeySize / 8)
        throw new ArgumentException(string.Format("needs a key of {0} bytes", symmetric.KeySize / 8));
      // Only the leading bytes are used: with a 32-byte key, a 128-bit cipher gets bytes 0 to 15.
      byte[] algorithmKey = key.Take(symmetric.KeySize / 8).ToArray();
      byte[] plain = message;
      // CBC (the only cipher that is not a keystream) needs whole blocks.
      if (!(algorithm is PadSymetricEncryptionAlgorithmBase))
      {
        int blockSize = algorithm.CipherBlockSizeInternal;
        // Rounds the length up to a whole number of blocks, and the new array's tail stays zero.
        // For example, 20 bytes with 16-byte blocks gives (20 + 15) / 16 * 16 = 32.
        plain = new byte[(message.Length + blockSize - 1) / blockSize * blockSize];
        Buffer.BlockCopy(message, 0, plain, 0, message.Length);
      }
      if (aad == null)
        aad = new byte[] { (byte)(plain.Length >> 24), (byte)(plain.Length >> 16), (byte)(plain.Length >> 8), (byte)plain.Length };

      byte[] encryptTag;
      byte[] cipher = Transform(symmetric.CreateEncryptor(algorithmKey, iv), plain, aad, out encryptTag);
      byte[] decryptTag;
      byte[] decrypted = Transform(symmetric.CreateDecryptor(algorithmKey, iv), cipher, aad, out decryptTag);

      // Decryption must give back the exact input, and when a tag exists, encryptor and decryptor
      // must compute the same one.
      bool ok = decrypted.SequenceEqual(plain) && (encryptTag == null || encryptTag.SequenceEqual(decryptTag));
      Console.WriteLine("{0,-11} cipher {1}", algorithm, ToHex(cipher));
      if (encryptTag != null)
        Console.WriteLine("{0,-11} tag    {1}", "", ToHex(encryptTag));
      Console.WriteLine("{0,-11} round trip {1}", "", ok ? "ok" : "FAILED");
      return ok;
    }

    /// <summary>
    /// One packet through the transform; an authenticated (GCM) transform also hashes the
    /// associated data and gives the tag.
    /// </summary>
    private static byte[] Transform(ICryptoTransform transform, byte[] input, byte[] aad, out byte[] tag)
    {
      // Stays null for transforms that are not authenticated, which Run takes to mean no tag
      // check.
      tag = null;
      var authenticated = transform as IAuthenticatedEncryptionAssociatedDataAlgorithm;
      if (authenticated != null)
        authenticated.BeginAuthenticatedTransform(aad, 0, aad.Length);
      byte[] output = transform.TransformFinalBlock(input, 0, input.Length);
      if (authenticated != null)
      {
        // The tag is exactly as long as the transform reports, so the caller need not know the GCM
        // tag size.
        tag = new byte[authenticated.AuthenticationTagSize];
        authenticated.EndAuthenticatedTransform(tag, 0, tag.Length);
      }
      // Each transform serves a single packet here and is disposed before the output is returned.
      transform.Dispose();
      return output;
    }

    private static byte[] Hex(string s)
    {
      // An odd trailing hex digit is dropped, because the length is halved downward: "abc" gives
      // the single byte 0xab.
      byte[] bytes = new byte[s.Length / 2];
      for (int i = 0; i < bytes.Length; ++i)
        bytes[i] = Convert.ToByte(s.Substring(2 * i, 2), 16);
      return bytes;
    }

    private static string ToHex(byte[] bytes)
    {
      // BitConverter writes "AB-CD"; dropping the dashes and lowering the case gives "abcd".
      return BitConverter.ToString(bytes).Replace("-", "").ToLowerInvariant();
    }
  }
}
