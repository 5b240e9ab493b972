/*
 * Encrypts and decrypts strings with Rijndael in CBC mode, using a 256-bit key that
 * PasswordDeriveBytes derives from a fixed pass phrase and salt, plus a fixed 16-byte
 * initialisation vector. Encrypt and Decrypt each hold their own copy of these settings, so the
 * two copies must stay identical for text to round-trip. Ciphertext travels as Base64.
 * DecryptCurrentTimeIsValid decrypts a timestamp with Decrypt and accepts it if it is no more than
 * 60 seconds old.
 */
using System;
using System.Linq;
using System.Web;
using System.Security.Cryptography;
using System.IO;

public class EncryptionQuavaRo
{
    /// <summary>
    /// Plaintext is encoded as UTF-8 before encryption, so Decrypt must decode it as UTF-8.
    /// </summary>
    public static string Encrypt(string plainText)
    {
        string passPhrase = "PASSPHRASE_PLACEHOLDER"; // can be any string
        string saltValue = "SALT_PLACEHOLDER"; // can be any string
        string hashAlgorithm = "SHA1"; // can be "MD5"
        int passwordIterations = 2; // can be any number
        string initVector = "@1B2c3D4e5F6g7H8"; // must be 16 bytes
        int keySize = 256;

        byte[] initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector);
        byte[] saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue);
        byte[] plainTextBytes = System.Text.Encoding.UTF8.GetBytes(plainText);

        var password = new PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations);
        // keySize / 8 gives 32 key bytes from SHA1 with two iterations. Decrypt derives the same
        // bytes from the same inputs.
        byte[] keyBytes = password.GetBytes(keySize / 8);
        var symmetricKey = new RijndaelManaged() { Mode = CipherMode.CBC };
        var encryptor = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes);
        using (var memoryStream = new MemoryStream())
        {
            using (var cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write))
            {
                cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length);
                // FlushFinalBlock pads and writes the last block before the buffer is read.
                // Without it, ToArray would return output missing its final block.
                cryptoStream.FlushFinalBlock();
                byte[] cipherTextBytes = memoryStream.ToArray();
                memoryStream.Close();
                cryptoStream.Close();
                return Convert.ToBase64String(cipherTextBytes);
            }
        }
    }

    /// <summary>
    /// Reverses Encrypt. A change to the pass phrase, salt, hash, iteration count, IV or key size
    /// on one side must be made on the other as well.
    /// </summary>
    public static string Decrypt(string cipherText)
    {
        string passPhrase = "PASSPHRASE_PLACEHOLDER"; // can be any string
        string saltValue = "SALT_PLACEHOLDER"; // can be any string
        string hashAlgorithm = "SHA1"; // can be "MD5"
        int passwordIterations = 2; // can be any number
        string initVector = "@1B2c3D4e5F6g7H8"; // must be 16 bytes
        int keySize = 256;

        byte[] initVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector);
        byte[] saltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue);
        byte[] cipherTextBytes = Convert.FromBase64String(cipherText);
        byte[] keyBytes = new PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations).GetBytes(keySize / 8);
        var symmetricKey = new RijndaelManaged() { Mode = CipherMode.CBC };
        var decryptor = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes);
        using (var memoryStream = new MemoryStream(cipherTextBytes))
        {
            using (var cryptoStream = new CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read))
            {
                // The buffer is sized to the ciphertext, which is never shorter than the padded
                // plaintext. Only the decryptedByteCount bytes actually read are turned back into
                // text.
                byte[] plainTextBytes = new byte[cipherTextBytes.Length];
                int decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length);
                memoryStream.Close();
                cryptoStream.Close();
                return System.Text.Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount);
            }
        }
    }

    /// <summary>
    /// Parses the decrypted text with DateTime.Parse and compares it with local time, e.g. a time
    /// 45 seconds old passes and one 61 seconds old fails. Bad Base64, a wrong key or an unparsable
    /// date throws instead of returning false.
    /// </summary>
    public static bool DecryptCurrentTimeIsValid(string EncryptedCurrentTime)
    {
        DateTime DecryptedCurrentTime = DateTime.Parse(EncryptionQuavaRo.Decrypt(EncryptedCurrentTime));
        //If it is less than 1 minute old, it is valid
        if (DateTime.Now.Subtract(DecryptedCurrentTime).TotalSeconds <= 60)
            return true;
        else
        {
            return false;
        }
    }
}
