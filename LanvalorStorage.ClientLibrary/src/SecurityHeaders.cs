/*
 * Produces the authentication values sent with each request: a timestamp in Unix seconds and a
 * MAC. The MAC is the Base64 of the UTF-8 bytes of the SHA-256 result for the secret followed by
 * the timestamp.
 */
using RentaRio.Security.SecurityProvider;
using System;
using System.Text;

namespace LanvalorStorage.ClientLibrary
{
    public class SecurityHeaders
    {
        public string MAC;
        public string Timestamp;
        public string Secret;

        public SecurityHeaders(string key, string secret)
        {
            // Timestamp must be assigned before GenerateMAC runs, because GenerateMAC reads the
            // Timestamp field rather than its timeStamp parameter.
            string timestamp = GetTimeStamp();
            Timestamp = timestamp;
            MAC = GenerateMAC(timestamp, key, secret);
        }

        private string GetTimeStamp()
        {
            return DateTimeOffset.Now.ToUnixTimeSeconds().ToString();
        }

        private string GenerateMAC(string timeStamp, string key, string secret)
        {
            var securityService = new SecurityService();
            var sha256Hash = securityService.GenerateSHA256(secret + Timestamp);
            return securityService.Base64Encode(Encoding.UTF8.GetBytes(sha256Hash));
        }
    }
}
