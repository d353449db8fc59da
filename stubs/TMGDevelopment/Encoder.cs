// Stand-in for TMGDevelopment.Security.CryptoText (Encoder, AlgorithmEnum), which no registry serves.
// EncryptW/DecryptW turn text into Base64 text and back under a password, with the BCL's Rijndael (AES):
// PBKDF2 (Rfc2898) key from the password and a random salt, random IV, CBC with PKCS7 padding.
// The output records the algorithm and strength it was made with, so any Encoder setting reads it back.
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace TMGDevelopment.Security.CryptoText
{
    public enum AlgorithmEnum
    {
        Rijndael = 0,
        DEC = 1,
        BlowFish = 2
    }

    public class Encoder
    {
        private const byte FormatVersion = 1;
        private const int SaltSize = 16;
        private const int Iterations = 1000;

        public AlgorithmEnum Algorithm { get; set; } = AlgorithmEnum.Rijndael;

        /// <summary>True: 256-bit keys; False: 128-bit keys.</summary>
        public bool HighEncryption { get; set; }

        /// <summary>Encrypts the (Unicode) text under the password; returns Base64 text.</summary>
        public string EncryptW(string password, string text)
        {
            if (password == null) throw new ArgumentNullException("password");
            if (text == null) text = "";

            byte[] salt = new byte[SaltSize];
            using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
                rng.GetBytes(salt);

            byte algorithm = (byte)Algorithm;
            byte keyBits = (byte)(HighEncryption ? 32 : 16);

            using (RijndaelManaged aes = new RijndaelManaged())
            {
                aes.Mode = CipherMode.CBC;
                aes.Padding = PaddingMode.PKCS7;
                aes.Key = DeriveKey(password, salt, algorithm, keyBits);
                aes.GenerateIV();

                using (MemoryStream ms = new MemoryStream())
                {
                    ms.WriteByte(FormatVersion);
                    ms.WriteByte(algorithm);
                    ms.WriteByte(keyBits);
                    ms.Write(salt, 0, salt.Length);
                    ms.Write(aes.IV, 0, aes.IV.Length);
                    using (ICryptoTransform enc = aes.CreateEncryptor())
                    using (CryptoStream cs = new CryptoStream(ms, enc, CryptoStreamMode.Write))
                    {
                        byte[] plain = Encoding.Unicode.GetBytes(text);
                        cs.Write(plain, 0, plain.Length);
                        cs.FlushFinalBlock();
                        return Convert.ToBase64String(ms.ToArray());
                    }
                }
            }
        }

        /// <summary>
        /// Decrypts text made by EncryptW with the same password. Empty text gives empty text;
        /// anything else that EncryptW did not make throws a CryptographicException.
        /// </summary>
        public string DecryptW(string password, string text)
        {
            if (password == null) throw new ArgumentNullException("password");
            if (string.IsNullOrEmpty(text)) return "";

            byte[] data;
            try
            {
                data = Convert.FromBase64String(text.Trim());
            }
            catch (FormatException)
            {
                throw new CryptographicException("The text is not CryptoText-encrypted.");
            }

            const int header = 3 + SaltSize + 16;
            if (data.Length < header + 16 || data[0] != FormatVersion || data[2] != 16 && data[2] != 32 ||
                !Enum.IsDefined(typeof(AlgorithmEnum), (int)data[1]) || (data.Length - header) % 16 != 0)
                throw new CryptographicException("The text is not CryptoText-encrypted.");

            byte[] salt = new byte[SaltSize];
            byte[] iv = new byte[16];
            Buffer.BlockCopy(data, 3, salt, 0, SaltSize);
            Buffer.BlockCopy(data, 3 + SaltSize, iv, 0, 16);

            using (RijndaelManaged aes = new RijndaelManaged())
            {
                aes.Mode = CipherMode.CBC;
                aes.Padding = PaddingMode.PKCS7;
                aes.Key = DeriveKey(password, salt, data[1], data[2]);
                aes.IV = iv;
                using (ICryptoTransform dec = aes.CreateDecryptor())
                {
                    // A wrong password shows as bad padding (CryptographicException).
                    byte[] plain = dec.TransformFinalBlock(data, header, data.Length - header);
                    return Encoding.Unicode.GetString(plain);
                }
            }
        }

        private static byte[] DeriveKey(string password, byte[] salt, byte algorithm, int keyBytes)
        {
            // The algorithm takes part in the key, so text made under one algorithm is another key's text.
            byte[] fullSalt = new byte[salt.Length + 1];
            Buffer.BlockCopy(salt, 0, fullSalt, 0, salt.Length);
            fullSalt[salt.Length] = algorithm;
            using (Rfc2898DeriveBytes kdf = new Rfc2898DeriveBytes(Encoding.UTF8.GetBytes(password), fullSalt, Iterations))
                return kdf.GetBytes(keyBytes);
        }
    }
}
