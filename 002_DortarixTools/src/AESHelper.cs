using System;
using System.Security.Cryptography;
using System.Text;

namespace Dortarix.Tools
{
    /// <summary>
    /// AESHelper class provides methods to handle encryption/decryption of strings using AES algorithm.
    /// </summary>
    public static class AESHelper
    {
        private static readonly byte[] AesIv = {0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00};
        private static readonly byte[] AesKey = {0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00,
                                                 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00};

        /// <summary>
        /// Returns an encrypted string based on the given string.
        /// </summary>
        public static string EncryptString(string strToEncrypt)
        {
            return EncryptString(strToEncrypt, AesKey, AesIv);
        }

        /// <summary>
        /// Returns an encrypted string based on the given string and the given key and IV.
        /// </summary>
        public static string EncryptString(string strToEncrypt, byte[] _aesKey, byte[] _aesIV)
        {
            if (string.IsNullOrEmpty(strToEncrypt))
            {
                throw new ArgumentNullException("strToEncrypt", "The string to encrypt must not be null or empty.");
            }
            
            using (AesManaged aesManaged = new AesManaged())
            {
                ICryptoTransform encryptTransform = aesManaged.CreateEncryptor(_aesKey, _aesIV);

                UTF8Encoding encoding = new UTF8Encoding();
                byte[] buffer = encoding.GetBytes(strToEncrypt);
                buffer = encryptTransform.TransformFinalBlock(buffer, 0, buffer.Length);

                return Convert.ToBase64String(buffer);
            }
        }

        /// <summary>
        /// Returns a decrytped string, based on the given string.
        /// </summary>
        public static string DecryptString(string base64EncryptedString)
        {
            return DecryptString(base64EncryptedString, AesKey, AesIv);
        }

        /// <summary>
        /// <para>Returns a decrypted string, based on the given string and the given key and IV.</para>
        /// <para>Only strings that were encrypted using the same key and IV can be decrypted.</para>
        /// </summary>
        public static string DecryptString(string base64EncryptedString, byte[] _aesKey, byte[] _aesIV)
        {
            if (string.IsNullOrEmpty(base64EncryptedString))
            {
                return base64EncryptedString;
            }

            using (AesManaged aesManaged = new AesManaged())
            {
                ICryptoTransform decryptTransform = aesManaged.CreateDecryptor(_aesKey, _aesIV);

                byte[] encryptedBytes = Convert.FromBase64String(base64EncryptedString);
                byte[] buffer = decryptTransform.TransformFinalBlock(encryptedBytes, 0, encryptedBytes.Length);

                UTF8Encoding encoding = new UTF8Encoding();
                return encoding.GetString(buffer);
            }
        }

        /// <summary>
        /// <para>Detects if the connection string is encrypted. Decrypts the conection string,
        /// else returns the original connection string.</para>
        /// </summary>
        public static string DecryptConnectionString(string connString)
        {
            if (!string.IsNullOrWhiteSpace(connString))
            {
                if (connString.IndexOf("data source=", StringComparison.OrdinalIgnoreCase) == -1)
                {
                    connString = DecryptString(connString);
                }
            }
            return connString;
        }
    }
}
