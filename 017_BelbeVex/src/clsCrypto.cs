/*
 * Encrypts and decrypts strings with Rijndael in CBC mode with PKCS7 padding, and takes the key as
 * a hex string. EncryptStr turns ASCII text into Base64 ciphertext, and UnEncryptStr reverses it.
 * Both set up the cipher the same way, so text round-trips only when both are given the same hex
 * key.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using System.Configuration;

namespace BelbeVex
{
    public class clsCrypto
    {
        public string EncryptStr(string str, string password_hex)
        {
            byte[] key, encrypted;
            RijndaelManaged Cipher = new RijndaelManaged();
            key = HexStringToByteArray(password_hex);
            byte[] DataToEncrypt = System.Text.Encoding.ASCII.GetBytes(str);
            // The decrypt side builds the same 16-byte IV, which matches the 128-bit block size.
            var iv = new byte[16];
            Cipher.Mode = CipherMode.CBC;
            Cipher.Padding = PaddingMode.PKCS7;
            Cipher.KeySize = 128;
            Cipher.BlockSize = 128;


            encrypted = Cipher.CreateEncryptor(key, iv).TransformFinalBlock(DataToEncrypt, 0, DataToEncrypt.Length);

            return Convert.ToBase64String(encrypted);
        }

        public string UnEncryptStr(string str, string password_hex)
        {
            RijndaelManaged Cipher = new RijndaelManaged();
            byte[] key = HexStringToByteArray(password_hex);
            byte[] DataToUnEncrypt = System.Convert.FromBase64String(str);
            var iv = new byte[16];
            Cipher.Mode = CipherMode.CBC;
            Cipher.Padding = PaddingMode.PKCS7;
            Cipher.KeySize = 128;
            Cipher.BlockSize = 128;

            byte[] encrypted = Cipher.CreateDecryptor(key, iv).TransformFinalBlock(DataToUnEncrypt, 0, DataToUnEncrypt.Length);

            // The bytes are read as ASCII, the same encoding EncryptStr used.
            return Encoding.ASCII.GetString(encrypted);
        }

        /// <summary>
        /// Decrypts with the key of the running program's configuration (appSettings "CryptoKey");
        /// an empty string stays empty.
        /// </summary>
        public string UnEncryptStr(string str)
        {
            if (String.IsNullOrEmpty(str))
                return "";
            return UnEncryptStr(str, ConfigurationManager.AppSettings["CryptoKey"]);
        }

        /// <summary>
        /// Each pair of hex digits becomes one byte. For example, "0aff" gives {0x0A, 0xFF}.
        /// </summary>
        private byte[] HexStringToByteArray(String hex)
        {
            int NumberChars = hex.Length;
            byte[] bytes = new byte[NumberChars / 2];
            // If the string has an odd length, Substring throws on the last lone digit.
            for (int i = 0; i < NumberChars; i += 2)
                bytes[i / 2] = Convert.ToByte(hex.Substring(i, 2), 16);
            return bytes;
        }
    }
}
