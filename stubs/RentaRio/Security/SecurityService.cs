// Stand-in for RentaRio.Security.SecurityProvider.SecurityService (RentaRio's own security library,
// which no registry serves). Only the members that 023 LanvalorStorage.ClientLibrary calls
// (SecurityHeaders.GenerateMAC) are here, doing the real work with the framework's SHA-256 and Base64.
using System;
using System.Security.Cryptography;
using System.Text;

namespace RentaRio.Security.SecurityProvider
{
    public class SecurityService
    {
        /// <summary>
        /// SHA-256 of the UTF-8 bytes of the input, as lowercase hex.
        /// </summary>
        public string GenerateSHA256(string input)
        {
            using (var sha = SHA256.Create())
            {
                var hash = sha.ComputeHash(Encoding.UTF8.GetBytes(input ?? string.Empty));
                var sb = new StringBuilder(hash.Length * 2);
                foreach (var b in hash)
                {
                    sb.Append(b.ToString("x2"));
                }
                return sb.ToString();
            }
        }

        public string Base64Encode(byte[] data)
        {
            return Convert.ToBase64String(data);
        }
    }
}
