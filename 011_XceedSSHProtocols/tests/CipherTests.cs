/*
 * Checks the cipher classes against published test vectors. These cover CBC and CTR with a 128-,
 * 192- and 256-bit key, GCM cipher text and tag with associated data, and the RC4 keystream.
 * Besides the vectors, the tests check each cipher's SSH name and block size, and that GCM moves
 * to the next invocation counter on a second packet. They also check tag truncation and tampering,
 * and the argument checks of the GCM and arcfour transforms. Every test reaches the transforms
 * through SymmetricAlgorithmInternal. It feeds them through the shared Hex, ToHex and Transform
 * helpers, so the expected values stay readable lowercase hex strings.
 */
using System;
using System.Security.Cryptography;
using Xceed.SSH.Protocols;
using Xunit;

namespace XceedSSHProtocols.Tests
{
  /// <summary>
  /// Every test builds its own algorithm object and transforms, so the tests share no state.
  /// </summary>
  public class CipherTests
  {
    // NIST SP 800-38A, appendix F: the four-block plaintext shared by the CBC and CTR examples.
    const string SpPlain = "6bc1bee22e409f96e93d7e117393172aae2d8a571e03ac9c9eb76fac45af8e5130c81c46a35ce411e5fbc1191a0a52eff69f2445df4f9b17ad2b417be66c3710";
    const string SpKey128 = "2b7e151628aed2a6abf7158809cf4f3c";
    const string SpKey192 = "8e73b0f7da0e6452c810f32b809079e562f8ead2522c6b7b";
    const string SpKey256 = "603deb1015ca71be2b73aef0857d77811f352c073b6108d72d9810a30914dff4";

    // GCM specification (McGrew and Viega), test cases 4 (128-bit key) and 16 (256-bit key).
    const string GcmKey128 = "feffe9928665731c6d6a8f9467308308";
    const string GcmKey256 = "feffe9928665731c6d6a8f9467308308feffe9928665731c6d6a8f9467308308";
    const string GcmPlain = "d9313225f88406e5a55909c5aff5269a86a7a9531534f7da2e4c303d8a318a721c3c0c95956809532fcf0e2449a6b525b16aedf5aa0de657ba637b39";
    const string GcmAad = "feedfacedeadbeeffeedfacedeadbeefabaddad2";
    // The 96-bit IV; the cipher takes a 16-byte IV whose last four bytes are the block counter.
    const string GcmIv = "cafebabefacedbaddecaf888" + "00000000";

    /// <summary>
    /// Halves the length downward, so every constant here must have an even number of hex digits.
    /// </summary>
    static byte[] Hex(string s)
    {
      byte[] bytes = new byte[s.Length / 2];
      for (int i = 0; i < bytes.Length; ++i)
        bytes[i] = Convert.ToByte(s.Substring(2 * i, 2), 16);
      return bytes;
    }

    static string ToHex(byte[] bytes)
    {
      return BitConverter.ToString(bytes).Replace("-", "").ToLowerInvariant();
    }

    /// <summary>
    /// Uses TransformBlock with an output as long as the input, which suits the stream-like CTR,
    /// GCM and RC4 transforms. For GCM this is also the call that passes the data between Begin and
    /// End of the authenticated transform.
    /// </summary>
    static byte[] Transform(ICryptoTransform transform, byte[] input)
    {
      byte[] output = new byte[input.Length];
      transform.TransformBlock(input, 0, input.Length, output, 0);
      return output;
    }

    [Theory]
    [InlineData(typeof(Aes128CbcEncryptionAlgorithm), "aes128-cbc", SpKey128, "7649abac8119b246cee98e9b12e9197d5086cb9b507219ee95db113a917678b273bed6b8e3c1743b7116e69e222295163ff1caa1681fac09120eca307586e1a7")]
    [InlineData(typeof(Aes192CbcEncryptionAlgorithm), "aes192-cbc", SpKey192, "4f021db243bc633d7178183a9fa071e8b4d9ada9ad7dedf4e5e738763f69145a571b242012fb7ae07fa9baac3df102e008b0e27988598881d920a9e64f5615cd")]
    [InlineData(typeof(Aes256CbcEncryptionAlgorithm), "aes256-cbc", SpKey256, "f58c4c04d6e5f1ba779eabfb5f7bfbd69cfc4e967edb808d679f777bc6702c7d39f23369a9d9bacfa530e26304231461b2eb05e2c39be9fcda6c19078c6a9d1b")]
    public void Cbc_MatchesSp80038aVectors(Type type, string sshName, string key, string cipher)
    {
      var alg = (SymmetricEncryptionAlgorithm)Activator.CreateInstance(type);
      // The IV of the CBC examples: bytes 00 to 0f.
      byte[] iv = Hex("000102030405060708090a0b0c0d0e0f");

      Assert.Equal(sshName, alg.ToString());
      Assert.Equal(16, alg.CipherBlockSizeInternal);
      // 64 bytes are four whole blocks, and the assertion shows that no padding block is added:
      // the output is exactly 64 bytes.
      byte[] encrypted = alg.SymmetricAlgorithmInternal.CreateEncryptor(Hex(key), iv).TransformFinalBlock(Hex(SpPlain), 0, 64);
      Assert.Equal(cipher, ToHex(encrypted));
      // A fresh decryptor with the same key and IV must give back the four plaintext blocks.
      byte[] decrypted = alg.SymmetricAlgorithmInternal.CreateDecryptor(Hex(key), iv).TransformFinalBlock(encrypted, 0, 64);
      Assert.Equal(SpPlain, ToHex(decrypted));
    }

    [Theory]
    [InlineData(typeof(Aes128CtrEncryptionAlgorithm), "aes128-ctr", SpKey128, "874d6191b620e3261bef6864990db6ce9806f66b7970fdff8617187bb9fffdff5ae4df3edbd5d35e5b4f09020db03eab1e031dda2fbe03d1792170a0f3009cee")]
    [InlineData(typeof(Aes192CtrEncryptionAlgorithm), "aes192-ctr", SpKey192, "1abc932417521ca24f2b0459fe7e6e0b090339ec0aa6faefd5ccc2c6f4ce8e941e36b26bd1ebc670d1bd1d665620abf74f78a7f6d29809585a97daec58c6b050")]
    [InlineData(typeof(Aes256CtrEncryptionAlgorithm), "aes256-ctr", SpKey256, "601ec313775789a5b7a7f504bbf3d228f443e3ca4d62b59aca84e990cacaf5c52b0930daa23de94ce87017ba2d84988ddfc9c58db67aada613c2dd08457941a6")]
    public void Ctr_MatchesSp80038aVectors_AcrossSplitCalls(Type type, string sshName, string key, string cipher)
    {
      var alg = (SymmetricEncryptionAlgorithm)Activator.CreateInstance(type);
      // The initial counter block of the standard; its low bytes carry over as it is incremented.
      byte[] iv = Hex("f0f1f2f3f4f5f6f7f8f9fafbfcfdfeff");
      byte[] plain = Hex(SpPlain);

      Assert.Equal(sshName, alg.ToString());
      ICryptoTransform encryptor = alg.SymmetricAlgorithmInternal.CreateEncryptor(Hex(key), iv);
      // Split off the block boundary: the keystream must carry on where the last call stopped.
      byte[] encrypted = new byte[64];
      // 20 bytes is one whole block and 4 bytes into the second. The next call must therefore
      // first use the remaining 12 keystream bytes of block 1 before moving the counter on.
      encryptor.TransformBlock(plain, 0, 20, encrypted, 0);
      encryptor.TransformBlock(plain, 20, 44, encrypted, 20);
      Assert.Equal(cipher, ToHex(encrypted));
      // A decryptor built from the same key and counter block regenerates the keystream and gives
      // back the plaintext.
      Assert.Equal(SpPlain, ToHex(Transform(alg.SymmetricAlgorithmInternal.CreateDecryptor(Hex(key), iv), encrypted)));
    }

    [Theory]
    [InlineData(typeof(Aes128GcmEncryptionAlgorithm), typeof(Aes128GcmDataIntegrityAlgorithm), "aes128-gcm", GcmKey128,
      "42831ec2217774244b7221b784d0d49ce3aa212f2c02a4e035c17e2329aca12e21d514b25466931c7d8f6a5aac84aa051ba30b396a0aac973d58e091", "5bc94fbc3221a5db94fae95ae7121a47")]
    [InlineData(typeof(Aes256GcmEncryptionAlgorithm), typeof(Aes256GcmDataIntegrityAlgorithm), "aes256-gcm", GcmKey256,
      "522dc1f099567d07f47f37a32a84427d643a8cdcbfe5c0c97598a2bd2555d1aa8cb08e48590dbb3da7b08b1056828838c5f61e6393ba7a0abcc9f662", "76fc6ece0f4e1768cddf8853bb2d551b")]
    public void Gcm_MatchesSpecVectors_WithAssociatedDataAndTag(Type type, Type integrityType, string sshName, string key, string cipher, string tag)
    {
      // GCM classes need the derived type here so that DataIntegrityAlgorithmOverride can be read.
      var alg = (GaloisCounterModeEncryptionAlgorithmBase)Activator.CreateInstance(type);
      var integrity = (NoDataIntegrityAlgorithm)Activator.CreateInstance(integrityType);
      byte[] aad = Hex(GcmAad);

      Assert.Equal(sshName, alg.ToString());
      // The cipher names the integrity algorithm that replaces the MAC, and its digest is the tag.
      Assert.Equal(integrity.ToString(), alg.DataIntegrityAlgorithmOverride);

      var encryptor = alg.SymmetricAlgorithmInternal.CreateEncryptor(Hex(key), Hex(GcmIv));
      var authenticated = (IAuthenticatedEncryptionAssociatedDataAlgorithm)encryptor;
      // The tag size matches the digest length of the integrity algorithm that stands in for the
      // MAC.
      Assert.Equal(integrity.DigestLength, authenticated.AuthenticationTagSize);
      authenticated.BeginAuthenticatedTransform(aad, 0, aad.Length);
      byte[] encrypted = Transform(encryptor, Hex(GcmPlain));
      // GCM tags are 16 bytes, so the full tag is asked for.
      byte[] encryptTag = new byte[16];
      authenticated.EndAuthenticatedTransform(encryptTag, 0, 16);
      Assert.Equal(cipher, ToHex(encrypted));
      Assert.Equal(tag, ToHex(encryptTag));

      var decryptor = alg.SymmetricAlgorithmInternal.CreateDecryptor(Hex(key), Hex(GcmIv));
      var decryptAuth = (IAuthenticatedEncryptionAssociatedDataAlgorithm)decryptor;
      // Decryption hashes the same associated data. The tag it produces over the cipher text must
      // equal the encryptor's, and comparing the two is left to the caller.
      decryptAuth.BeginAuthenticatedTransform(aad, 0, aad.Length);
      byte[] decrypted = Transform(decryptor, encrypted);
      byte[] decryptTag = new byte[16];
      decryptAuth.EndAuthenticatedTransform(decryptTag, 0, 16);
      Assert.Equal(GcmPlain, ToHex(decrypted));
      Assert.Equal(tag, ToHex(decryptTag));
    }

    [Fact]
    public void Gcm_NextPacket_UsesIncrementedInvocationCounter()
    {
      // Invocation counter (IV bytes 4 to 11) all ones: the next packet's wraps to zero without
      // touching the fixed field. Expected values from an independent AES-GCM (OpenSSL) with the
      // 96-bit IVs cafebabeffffffffffffffff and cafebabe0000000000000000.
      var alg = new Aes128GcmEncryptionAlgorithm();
      // Bytes 0 to 3 are the fixed field, bytes 4 to 11 the invocation counter with every bit set,
      // and the last four bytes the block counter, as with GcmIv.
      byte[] iv = Hex("cafebabeffffffffffffffff00000000");
      byte[] aad = Hex(GcmAad);
      var encryptor = alg.SymmetricAlgorithmInternal.CreateEncryptor(Hex(GcmKey128), iv);
      var authenticated = (IAuthenticatedEncryptionAssociatedDataAlgorithm)encryptor;
      string[] ciphers = new string[2];
      string[] tags = new string[2];
      // The same encryptor serves both packets. Each packet needs its own Begin and End, and the
      // second must use the counter after the wrap, not the same IV again.
      for (int packet = 0; packet < 2; ++packet)
      {
        authenticated.BeginAuthenticatedTransform(aad, 0, aad.Length);
        ciphers[packet] = ToHex(Transform(encryptor, Hex(GcmPlain)));
        byte[] tag = new byte[16];
        authenticated.EndAuthenticatedTransform(tag, 0, 16);
        tags[packet] = ToHex(tag);
      }

      Assert.Equal("10c6a4b1875f49f3a8a75c49b6989271d61967801f1aeb1c6a401c26d21ea766c2ce8e21f673c3c079dfabf333fe12fd99656fcc7228b99b37ba0792", ciphers[0]);
      Assert.Equal("2463f3337ad3f052174e0029de7eeddb", tags[0]);
      Assert.Equal("b73adda300c40642eb6158f90f08d7fb23f05867d3843b638cf3594705d544bf17a8a4c37838da7eb26f5a5d8ad5c84f763bae98bbc365e6b37d71a5", ciphers[1]);
      Assert.Equal("8552a87f127e45b39d8916cb04bc5836", tags[1]);
    }

    [Fact]
    public void Gcm_TamperedCipherText_GivesDifferentTag_AndShortTagIsPrefix()
    {
      var alg = new Aes128GcmEncryptionAlgorithm();
      byte[] aad = Hex(GcmAad);
      byte[] encrypted = Hex("42831ec2217774244b7221b784d0d49ce3aa212f2c02a4e035c17e2329aca12e21d514b25466931c7d8f6a5aac84aa051ba30b396a0aac973d58e091");
      // Flips the lowest bit of byte 40 of the GCM cipher text from the earlier test.
      encrypted[40] ^= 1;

      var decryptor = alg.SymmetricAlgorithmInternal.CreateDecryptor(Hex(GcmKey128), Hex(GcmIv));
      var authenticated = (IAuthenticatedEncryptionAssociatedDataAlgorithm)decryptor;
      authenticated.BeginAuthenticatedTransform(aad, 0, aad.Length);
      // Decrypting tampered data does not throw; it yields a tag that differs from the genuine
      // one.
      Transform(decryptor, encrypted);
      byte[] tag = new byte[16];
      authenticated.EndAuthenticatedTransform(tag, 0, 16);
      Assert.NotEqual("5bc94fbc3221a5db94fae95ae7121a47", ToHex(tag));

      // A 12-byte tag, written at an offset, is the first 12 bytes of the full one.
      var encryptor = alg.SymmetricAlgorithmInternal.CreateEncryptor(Hex(GcmKey128), Hex(GcmIv));
      authenticated = (IAuthenticatedEncryptionAssociatedDataAlgorithm)encryptor;
      authenticated.BeginAuthenticatedTransform(aad, 0, aad.Length);
      Transform(encryptor, Hex(GcmPlain));
      // The two leading bytes of the buffer are left untouched, which the "0000" prefix in the
      // assertion checks.
      byte[] shortTag = new byte[14];
      authenticated.EndAuthenticatedTransform(shortTag, 2, 12);
      Assert.Equal("0000" + "5bc94fbc3221a5db94fae95a", ToHex(shortTag));
    }

    [Fact]
    public void Gcm_RejectsEmptyAssociatedData_ShortInput_AndBadTagLength()
    {
      var alg = new Aes256GcmEncryptionAlgorithm();
      var encryptor = alg.SymmetricAlgorithmInternal.CreateEncryptor(Hex(GcmKey256), Hex(GcmIv));
      var authenticated = (IAuthenticatedEncryptionAssociatedDataAlgorithm)encryptor;

      // Empty associated data is rejected.
      Assert.Throws<ArgumentOutOfRangeException>(() => authenticated.BeginAuthenticatedTransform(new byte[4], 0, 0));
      // Offset 2 plus length 4 runs past the end of a 4-byte buffer.
      Assert.Throws<ArgumentOutOfRangeException>(() => authenticated.BeginAuthenticatedTransform(new byte[4], 2, 4));
      // A valid 4-byte block of associated data starts the packet, so the checks below reach the
      // transform and tag calls themselves.
      authenticated.BeginAuthenticatedTransform(new byte[4], 0, 4);
      // A 15-byte input is rejected here, although the 60-byte GcmPlain passes through the same
      // call in the other tests.
      Assert.Throws<ArgumentOutOfRangeException>(() => encryptor.TransformBlock(new byte[15], 0, 15, new byte[15], 0));
      // Tag lengths of 3 and 17 are both rejected; the tests above show that 12 and 16 are
      // accepted.
      Assert.Throws<ArgumentOutOfRangeException>(() => authenticated.EndAuthenticatedTransform(new byte[16], 0, 3));
      Assert.Throws<ArgumentOutOfRangeException>(() => authenticated.EndAuthenticatedTransform(new byte[17], 0, 17));
    }

    // RFC 6229: RC4 keystream at offsets 0 and 1536 for the keys 0x0102...10 and 0x0102...20.
    [Theory]
    [InlineData(typeof(ArcFourEncryptionAlgorithm), "arcfour", "0102030405060708090a0b0c0d0e0f10", "9ac7cc9a609d1ef7b2932899cde41b97")]
    [InlineData(typeof(ArcFour128EncryptionAlgorithm), "arcfour128", "0102030405060708090a0b0c0d0e0f10", "ffa0b514647ec04f6306b892ae661181")]
    [InlineData(typeof(ArcFour256EncryptionAlgorithm), "arcfour256", "0102030405060708090a0b0c0d0e0f101112131415161718191a1b1c1d1e1f20", "3e34135c79db010200767651cf263073")]
    public void ArcFour_MatchesRfc6229Keystream(Type type, string sshName, string key, string keystream)
    {
      var alg = (SymmetricEncryptionAlgorithm)Activator.CreateInstance(type);
      // Encrypting zero bytes makes the cipher text equal the raw keystream, which is what the
      // vectors give.
      byte[] plain = Hex("00000000000000000000000000000000");

      Assert.Equal(sshName, alg.ToString());
      // 8 is the block size these RC4 classes report.
      Assert.Equal(8, alg.CipherBlockSizeInternal);
      // The IV is 8 zero bytes. RC4 has no IV, and the example program likewise notes that arcfour
      // ignores it.
      byte[] encrypted = Transform(alg.SymmetricAlgorithmInternal.CreateEncryptor(Hex(key), new byte[8]), plain);
      // The first two rows share a key but expect different bytes, so arcfour128 does not start at
      // the same keystream position as arcfour.
      Assert.Equal(keystream, ToHex(encrypted));
      Assert.Equal(ToHex(plain), ToHex(Transform(alg.SymmetricAlgorithmInternal.CreateDecryptor(Hex(key), new byte[8]), encrypted)));
    }

    [Fact]
    public void ArcFour_RejectsKeyOfWrongLength()
    {
      var alg = new ArcFour256EncryptionAlgorithm();
      // A 16-byte key is refused by the 256-bit variant when the encryptor is created, not later
      // when data passes through.
      Assert.Throws<ArgumentException>(() => alg.SymmetricAlgorithmInternal.CreateEncryptor(new byte[16], new byte[8]));
    }
  }
}
