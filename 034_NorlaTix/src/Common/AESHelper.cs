/*
 * Encrypts strings with AES into Base64 text and decrypts that text back, using either fixed
 * built-in key and IV strings or ones the caller passes. Both directions derive the 32-byte key as
 * the SHA-256 hash and the 16-byte IV as the MD5 hash of the UTF-8 text. A value therefore
 * round-trips only when the same two strings are used on both sides. Any failure, including an
 * empty argument, is rethrown as a plain Exception whose message starts with the method name.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace NorlaTix.Common
{
    internal static class AESHelper
    {
        /// <summary>
        /// LogHelper.Register uses this to store connection strings, and ConfigHelper reads them
        /// back with the matching Decrypt overload.
        /// </summary>
        public static string Encrypt(string plain_text)
        {
            return Encrypt(plain_text, "<AES_KEY>", "<AES_IV>");
        }

        public static string Encrypt(string plain_text, string key, string iv)
        {
            try
            {
                if (plain_text == null || plain_text.Length <= 0)
                    throw new ArgumentNullException("plain_text");
                if (key == null || key.Length <= 0)
                    throw new ArgumentNullException("key");
                if (iv == null || iv.Length <= 0)
                    throw new ArgumentNullException("iv");
                byte[] encrypted;

                using (var aesAlg = Aes.Create())
                {
                    // A 32-byte hash selects AES-256; with the Aes.Create defaults, the mode is
                    // CBC with PKCS7 padding.
                    aesAlg.Key = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(key));
                    aesAlg.IV = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(iv));
                    ICryptoTransform encryptor = aesAlg.CreateEncryptor(aesAlg.Key, aesAlg.IV);
                    using (MemoryStream memoryStream = new MemoryStream())
                    {
                        using (CryptoStream cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write))
                        {
                            using (var streamWriter = new StreamWriter(cryptoStream))
                            {
                                streamWriter.Write(plain_text);
                            }
                            // The array is read only after the writer's using block has closed the
                            // crypto stream, which flushes the final padded block; reading it
                            // earlier would leave that block out.
                            encrypted = memoryStream.ToArray();
                        }
                    }
                }
                return Convert.ToBase64String(encrypted);
            }
            catch (Exception e)
            {
                // The original exception type is not kept: for example, an empty plain_text
                // surfaces as an Exception with message "Encrypt: ..." rather than as an
                // ArgumentNullException.
                throw new Exception("Encrypt: " + e.Message);
            }
        }

        public static string Decrypt(string cipher_text)
        {
            return Decrypt(cipher_text, "<AES_KEY>", "<AES_IV>");
        }

        public static string Decrypt(string cipher_text, string key, string iv)
        {
            try
            {
                if (cipher_text == null || cipher_text.Length <= 0)
                {
                    throw new ArgumentNullException("cipher_text");
                }

                if (key == null || key.Length <= 0)
                {
                    throw new ArgumentNullException("key");
                }

                if (iv == null || iv.Length <= 0)
                {
                    throw new ArgumentNullException("iv");
                }

                string plain_text = null;

                using (Aes aesAlg = Aes.Create())
                {
                    aesAlg.Key = SHA256.Create().ComputeHash(Encoding.UTF8.GetBytes(key));
                    aesAlg.IV = MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(iv));
                    ICryptoTransform decryptor = aesAlg.CreateDecryptor(aesAlg.Key, aesAlg.IV);
                    // Input that isn't valid Base64 fails here, and a wrong key or IV usually
                    // fails on padding during ReadToEnd; both surface as "Decrypt: ..."
                    // exceptions.
                    using (MemoryStream memoryStream = new MemoryStream(Convert.FromBase64String(cipher_text)))
                    {
                        using (CryptoStream cryptoStream = new CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read))
                        {
                            using (StreamReader streamReader = new StreamReader(cryptoStream))
                            {
                                plain_text = streamReader.ReadToEnd();
                            }
                        }
                    }
                }
                return plain_text;
            }
            catch (Exception e)
            {
                throw new Exception("Decrypt: " + e.Message);
            }
        }
    }
}
