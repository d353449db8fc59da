using System;
using System.Security.Cryptography;
using System.Text;
using RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security.Enumerators;

namespace RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security
{
    /// <summary>
    /// Hashes and validates user passwords with the algorithm named by the HashType value that is
    /// stored beside each hash. Rc4, Md5 and Sha2 give lower-case hex of the password's UTF-8 bytes
    /// (Rc4 keyed by the password itself); Bcrypt gives the usual $2a$ string, where the work
    /// factor applies (0 or less takes the library's default).
    /// </summary>
    public class PasswordHasher : IPasswordHasher
    {
        #region Methods

        public string HashPassword(int hashType, string password, int workFactor)
        {
            var bytes = Encoding.UTF8.GetBytes(password);

            switch ((HashType)hashType)
            {
                case HashType.Rc4:
                    return ToHex(Rc4(bytes, bytes));

                case HashType.Md5:
                    using (var md5 = MD5.Create())
                        return ToHex(md5.ComputeHash(bytes));

                case HashType.Sha2:
                    using (var sha = SHA256.Create())
                        return ToHex(sha.ComputeHash(bytes));

                case HashType.Bcrypt:
                    return workFactor > 0
                        ? BCrypt.Net.BCrypt.HashPassword(password, workFactor)
                        : BCrypt.Net.BCrypt.HashPassword(password);

                default:
                    throw new ArgumentOutOfRangeException(nameof(hashType), hashType, "Unknown hash type.");
            }
        }

        public bool ValidatePassword(int hashType, string testPassword, string hashedPassword)
        {
            if ((HashType)hashType == HashType.Bcrypt)
            {
                return BCrypt.Net.BCrypt.Verify(testPassword, hashedPassword);
            }

            return string.Equals(HashPassword(hashType, testPassword, 0), hashedPassword, StringComparison.OrdinalIgnoreCase);
        }

        private static byte[] Rc4(byte[] key, byte[] data)
        {
            if (key.Length == 0) return data;

            var s = new byte[256];
            for (var i = 0; i < 256; i++) s[i] = (byte)i;

            for (int i = 0, j = 0; i < 256; i++)
            {
                j = (j + s[i] + key[i % key.Length]) & 0xFF;
                var t = s[i]; s[i] = s[j]; s[j] = t;
            }

            var output = new byte[data.Length];
            for (int n = 0, i = 0, j = 0; n < data.Length; n++)
            {
                i = (i + 1) & 0xFF;
                j = (j + s[i]) & 0xFF;
                var t = s[i]; s[i] = s[j]; s[j] = t;
                output[n] = (byte)(data[n] ^ s[(s[i] + s[j]) & 0xFF]);
            }

            return output;
        }

        private static string ToHex(byte[] bytes)
        {
            return BitConverter.ToString(bytes).Replace("-", "").ToLowerInvariant();
        }

        #endregion
    }
}
