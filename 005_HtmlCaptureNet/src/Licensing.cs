/*
 * Keeps a base64-decoded license blob and checks it on demand, with both methods locking syncRoot
 * so that updates and checks do not interleave. IsValid turns the blob into a number, passes it
 * with the stored exponent and modulus to a BigNum operation, and reads the resulting bytes as
 * ASCII. It accepts the license only if that text starts with a four-byte prefix that ByteMixer
 * builds at runtime.
 */
using System;

internal static class Licensing
{
    private static byte[] licenseData;
    private static object syncRoot = new object();

    private static string keyModulus = "<LICENSE_KEY_MODULUS_HEX>";

    private static string keyExponent = "<LICENSE_KEY_EXPONENT_HEX>";

    public static void SetEncryptedData(string value)
    {
        if (value == null)
        {
            return;
        }
        // Text that is not valid base64 is ignored and keeps any earlier blob.
        try
        {
            lock (syncRoot)
            {
                licenseData = Convert.FromBase64String(value);
            }
        }
        catch
        {
        }
    }

    public static bool IsValid()
    {
        lock (syncRoot)
        {
            if (licenseData == null)
            {
                return false;
            }
            // Any exception during the check makes it return false.
            try
            {
                BigNum modulus = new BigNum(keyModulus, 16);
                BigNum key = new BigNum(keyExponent, 16);
                BigNum data = new BigNum(1, licenseData);
                BigNum decrypted = data.dpu(key, modulus);
                string array = System.Text.Encoding.ASCII.GetString(decrypted.dqv());
                byte[] bytes = new byte[4];
                ByteMixer mixer = new ByteMixer(28);
                int num = 0;
                bytes[num++] = mixer.Mix(2, 44);
                bytes[num++] = mixer.Mix(0, 250);
                bytes[num++] = mixer.Mix(0, 29);
                bytes[num++] = mixer.MixWithKey(4, 0, 71);
                string value = System.Text.Encoding.ASCII.GetString(bytes);
                if (array.StartsWith(value))
                {
                    return true;
                }
            }
            catch
            {
            }
        }
        return false;
    }
}
