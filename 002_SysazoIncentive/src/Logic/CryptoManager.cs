using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace Sysazo.Incentive.Logic
{
    public static class CryptoManager
    {
        #region Hashing

        /// <summary>
        /// Compute hash for the given string.
        /// </summary>
        /// <param name="plainText"></param>
        /// <returns></returns>
        public static string ComputeHash(string plainText)
        {
            // The salt for this hash
            byte[] saltBytes = new byte[8];

            // Generate the salt
            RNGCryptoServiceProvider rngCsp = new RNGCryptoServiceProvider();
            rngCsp.GetNonZeroBytes(saltBytes);

            // Return the formatted hash (base-64 encoded)
            return CryptoManager.ComputeHashWithSalt(plainText, saltBytes);
        }

        /// <summary>
        /// Compute the hash with a given salt.
        /// </summary>
        /// <param name="plainText"></param>
        /// <param name="saltBytes"></param>
        /// <returns></returns>
        private static string ComputeHashWithSalt(string plainText, byte[] saltBytes)
        {
            // Convert the plain text into a byte array
            byte[] plainTextBytes = Encoding.UTF8.GetBytes(plainText);

            // Append the data and salt together
            byte[] plainTextWithSaltBytes = new byte[plainTextBytes.Length + saltBytes.Length];
            for (int i = 0; i < plainTextBytes.Length; i++)
                plainTextWithSaltBytes[i] = plainTextBytes[i];
            for (int i = 0; i < saltBytes.Length; i++)
                plainTextWithSaltBytes[plainTextBytes.Length + i] = saltBytes[i];

            // Compute the hash
            HashAlgorithm hash = new SHA512Managed();
            int hashSize = hash.HashSize;
            byte[] hashBytes = hash.ComputeHash(plainTextWithSaltBytes);

            // Append the salt to the hash value
            byte[] hashWithSaltBytes = new byte[hashBytes.Length + saltBytes.Length];
            for (int i = 0; i < hashBytes.Length; i++)
                hashWithSaltBytes[i] = hashBytes[i];
            for (int i = 0; i < saltBytes.Length; i++)
                hashWithSaltBytes[hashBytes.Length + i] = saltBytes[i];

            // Base-64 encoded formatted hash value
            string hashValue = Convert.ToBase64String(hashWithSaltBytes);

            // Return the formatted hash
            return hashValue;
        }

        /// <summary>
        /// Verify whether the given hash matches the already hashed value.
        /// </summary>
        /// <param name="plainText"></param>
        /// <param name="hashValue"></param>
        /// <returns></returns>
        public static bool VerifyHash(string plainText, string hashValue)
        {
            // Convert base-64 encoded hash into a byte array
            byte[] hashWithSaltBytes = Convert.FromBase64String(hashValue);

            // Get the hash size
            int hashSizeInBits = 512;

            // Convert size of hash from bits to bytes
            int hashSizeInBytes = hashSizeInBits / 8;

            // Make sure that the specified hash value is long enough
            if (hashWithSaltBytes.Length < hashSizeInBytes)
                return false;

            // Allocate array to hold original salt bytes retrieved from hash
            byte[] saltBytes = new byte[hashWithSaltBytes.Length - hashSizeInBytes];

            // Retrive salt bytes
            for (int i = 0; i < saltBytes.Length; i++)
                saltBytes[i] = hashWithSaltBytes[hashSizeInBytes + i];

            // Compute a new hash string
            string expectedHashString = CryptoManager.ComputeHashWithSalt(plainText, saltBytes);

            // If the computed hash matches the specified hash
            // the plain text value must be correct
            return (hashValue == expectedHashString);
        }

        #endregion
        #region Encryption

        /// <summary>
        /// Encrypts a value using a specified password
        /// </summary>
        /// <param name="clearText"></param>
        /// <param name="password"></param>
        /// <returns></returns>
        public static string Encrypt(string clearText, string password)
        {
            byte[] clearBytes =
              System.Text.Encoding.Unicode.GetBytes(clearText);
            PasswordDeriveBytes pdb = new PasswordDeriveBytes(password,
                new byte[] { 0x00, 0x01, 0x02, 0x03, 0x04, 0x05, 0x06, 0x07, 0x08, 0x09, 0x0a, 0x0b, 0x0c });

            byte[] encryptedData = CryptoManager.Encrypt(clearBytes,
                pdb.GetBytes(32), pdb.GetBytes(16));

            return Convert.ToBase64String(encryptedData);
        }

        /// <summary>
        /// Performs the rijndael encryption for the given plain text
        /// and key to encrypted data.
        /// </summary>
        /// <param name="clearData"></param>
        /// <param name="key"></param>
        /// <param name="IV"></param>
        /// <returns></returns>
        private static byte[] Encrypt(byte[] clearData, byte[] key, byte[] IV)
        {
            MemoryStream ms = new MemoryStream();
            Rijndael mark = Rijndael.Create();
            mark.Key = key;
            mark.IV = IV;
            CryptoStream cs = new CryptoStream(ms,
                mark.CreateEncryptor(), CryptoStreamMode.Write);
            cs.Write(clearData, 0, clearData.Length);
            cs.Close();
            byte[] encryptedData = ms.ToArray();

            return encryptedData;
        }

        /// <summary>
        /// Takes a base64-encoded encrypted string and returns
        /// the decrypted value using the specified password.
        /// </summary>
        /// <param name="cipherText"></param>
        /// <param name="password"></param>
        /// <returns></returns>
        public static string Decrypt(string cipherText, string password)
        {
            byte[] cipherBytes = Convert.FromBase64String(cipherText);
            PasswordDeriveBytes pdb = new PasswordDeriveBytes(password,
                new byte[] { 0x00, 0x01, 0x02, 0x03, 0x04, 0x05, 0x06, 0x07, 0x08, 0x09, 0x0a, 0x0b, 0x0c });

            byte[] decryptedData = CryptoManager.Decrypt(cipherBytes,
                pdb.GetBytes(32), pdb.GetBytes(16));

            return System.Text.Encoding.Unicode.GetString(decryptedData);
        }

        /// <summary>
        /// Performs the rijndael decryption for the given cipher text
        /// and key to decrypted data.
        /// </summary>
        /// <param name="cipherData"></param>
        /// <param name="key"></param>
        /// <param name="IV"></param>
        /// <returns></returns>
        private static byte[] Decrypt(byte[] cipherData, byte[] key, byte[] IV)
        {
            MemoryStream ms = new MemoryStream();
            Rijndael Mark = Rijndael.Create();
            Mark.Key = key;
            Mark.IV = IV;
            CryptoStream cs = new CryptoStream(ms,
                Mark.CreateDecryptor(), CryptoStreamMode.Write);
            cs.Write(cipherData, 0, cipherData.Length);
            cs.Close();
            byte[] decryptedData = ms.ToArray();

            return decryptedData;
        }

        #endregion
    }
}
