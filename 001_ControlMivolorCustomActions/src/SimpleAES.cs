/*
 * Adds string extension methods that encrypt text to Base64 and decrypt it back. Both use the
 * platform's default algorithm from SymmetricAlgorithm.Create with the same fixed ASCII key and
 * IV. Decryption only reverses output produced with that same key, IV and default algorithm.
 */
using System;
using System.Security.Cryptography;
using System.Text;
using System.IO;
using System.Linq;

/// <summary>
/// Simple AES encryption class
/// </summary>

public static class SimpleAES
{

    /// <summary>
    /// Encrypts input string
    /// </summary>
    /// <param name="ClearText">The text to encrypt</param>
    /// <returns>base64 encrypted format</returns>
    internal static string EncryptString(this string ClearText)
    {
        // UTF-8 carries non-ASCII text through the round trip; a null ClearText throws here.
        var clearBytes = Encoding.UTF8.GetBytes(ClearText);
        SymmetricAlgorithm sa = SymmetricAlgorithm.Create();
        MemoryStream ms = new MemoryStream();
        byte[] rgbIV = Encoding.ASCII.GetBytes("IV_PLACEHOLDER__");
        byte[] key = Encoding.ASCII.GetBytes("KEY_PLACEHOLDER_KEY_PLACEHOLDER_");
        CryptoStream cs = new CryptoStream(ms, sa.CreateEncryptor(key, rgbIV), CryptoStreamMode.Write);
        cs.Write(clearBytes, 0, clearBytes.Length);
        // Closing the CryptoStream writes the final padded block into ms; reading ms before that
        // would lose the last bytes. ToArray still works on the closed MemoryStream.
        cs.Close();
        return Convert.ToBase64String(ms.ToArray());
    }


    /// <summary>
    /// Decrypts input string
    /// </summary>
    /// <param name="EncryptedText">base64 representation of string to decrypt</param>
    /// <returns>Decrypted text</returns>
    internal static string DecryptString(this string EncryptedText)
    {
        // The input must be valid Base64, or FromBase64String throws FormatException. A different
        // key or altered data usually fails with a CryptographicException at Close, when the
        // padding does not check out.
        byte[] encryptedBytes = Convert.FromBase64String(EncryptedText);
        MemoryStream ms = new MemoryStream();
        SymmetricAlgorithm sa = SymmetricAlgorithm.Create();
        byte[] rgbIV = Encoding.ASCII.GetBytes("IV_PLACEHOLDER__");
        byte[] key = Encoding.ASCII.GetBytes("KEY_PLACEHOLDER_KEY_PLACEHOLDER_");
        CryptoStream cs = new CryptoStream(ms, sa.CreateDecryptor(key, rgbIV), CryptoStreamMode.Write);
        cs.Write(encryptedBytes, 0, encryptedBytes.Length);
        cs.Close();
        return Encoding.UTF8.GetString(ms.ToArray());
    }

  
}
