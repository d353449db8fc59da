/*
 * Holds the storage endpoint, API key and secret, rejecting any that is null, empty or whitespace
 * at construction. It also looks up the local machine's IPv4 address whenever that property is
 * read.
 */
using System;
using System.Linq;
using System.Net;

namespace RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage
{
    public class LanvalorStorageSettings
    {
        public LanvalorStorageSettings(string storageApiUrl, string apiKey, string glsSecret)
        {
            if (string.IsNullOrWhiteSpace(storageApiUrl))
            {
                throw new ArgumentException("The storage api url was not provided.", nameof(storageApiUrl));
            }

            if (string.IsNullOrWhiteSpace(apiKey))
            {
                throw new ArgumentException("The api key was not provided.", nameof(apiKey));
            }

            if (string.IsNullOrWhiteSpace(glsSecret))
            {
                throw new ArgumentException("The gls secret was not provided.", nameof(glsSecret));
            }

            StorageApiUrl = storageApiUrl;
            ApiKey = apiKey;
            GlsSecret = glsSecret;
        }

        /// <summary>
        /// Public setters let later code replace these values without the constructor's blank
        /// check.
        /// </summary>
        public string StorageApiUrl { get; set; }

        public string ApiKey { get; set; }

        public string GlsSecret { get; set; }

        public string UserIpAddress
        {
            get
            {
                // Each read does a DNS lookup of the local host name and takes its first IPv4
                // entry.
                var ipV4Address = Dns.GetHostEntry(Dns.GetHostName()).AddressList.FirstOrDefault(x => x.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork);

                // An IPv6-only host, with no IPv4 entry, gets the loopback address.
                return ipV4Address != null ? ipV4Address.ToString() : "127.0.0.1";
            }
        }
    }
}
