using System;
using System.Linq;
using System.Text;
using System.Security.Cryptography;
using System.IO;

namespace altaRio
{
    public sealed class clsCryptoService
    {
        private TripleDESCryptoServiceProvider TripleDes;

        //constructor
        public clsCryptoService(string key)
        {
            TripleDes = new TripleDESCryptoServiceProvider();
            TripleDes.Key = TruncateHash(key, TripleDes.KeySize / 8);
            TripleDes.IV = TruncateHash("", TripleDes.BlockSize / 8);
        }

        //used to hash and truncate security key
        private byte[] TruncateHash(string key, int length) 
        {
            var sha1CryptoService = new SHA1CryptoServiceProvider();
            var keyBytes = Encoding.Unicode.GetBytes(key);
            var hash = sha1CryptoService.ComputeHash(keyBytes);
            Array.Resize(ref hash, length);
            return hash;
        }

        //encrypt the information
        public string EncryptData(string plaintext) 
        {
            var plaintextBytes = Encoding.Unicode.GetBytes(plaintext);
            var ms = new MemoryStream();
            var encStream = new CryptoStream(ms, TripleDes.CreateEncryptor(), CryptoStreamMode.Write);
            encStream.Write(plaintextBytes, 0, plaintextBytes.Length);
            encStream.FlushFinalBlock();
            return Convert.ToBase64String(ms.ToArray());
        }

        //decrypt the information
        public string DecryptData(string encryptedtext)
        {
            //encrypted string may contains invald characters
            var ms = new MemoryStream();

            //Create decrypting stream 
            try
            {
                byte[] encryptedBytes; 
                encryptedBytes = Convert.FromBase64String(encryptedtext);

                var decStream = new CryptoStream(ms, TripleDes.CreateDecryptor(), CryptoStreamMode.Write);
                decStream.Write(encryptedBytes, 0, encryptedBytes.Length);
                decStream.FlushFinalBlock();
            }
            catch (Exception ex)
            {
                //invalid text or a wrong key must not give an empty text: the caller gets the error
                throw;
            }

            //convert decrypted data / byte array to string 

            return Encoding.Unicode.GetString(ms.ToArray());
        }
    }

}
