/*
 * Sends a file's bytes to the storage service and returns the id the service assigns to it. The
 * settings are built once in the constructor and reused for every upload. Each upload makes a new
 * uploader client and tags the file with the QualityControl application, High priority, the
 * uploading user's id and this host's IPv4 address.
 */
using LanvalorStorage.ClientLibrary;
using LanvalorStorage.Core.Enum;
using System;
using System.Linq;
using System.Net;

namespace RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage
{
    /// <summary>
    /// Sends files to the storage service under the QualityControl application with High priority.
    /// </summary>
    public class LanvalorStorageFileUploader : ILanvalorFileUploader
    {
        private readonly LanvalorStorageSettings lanvalorStorageSettings;

        public LanvalorStorageFileUploader(string storageApiUrl, string apiKey, string glsSecret)
        {
            lanvalorStorageSettings = new LanvalorStorageSettings(storageApiUrl, apiKey, glsSecret);
        }

        public Guid UploadFileToGls(string fileName, byte[] fileBytes, string uploadingUsersId)
        {
            IFileUploader fileUploader = new FileUploader(lanvalorStorageSettings.StorageApiUrl);

            // Looks up the local host name by DNS on every call and takes the first IPv4 address;
            // IPv6 entries are skipped.
            var uploaderIpAddress = Dns.GetHostEntry(Dns.GetHostName()).AddressList.FirstOrDefault(x => x.AddressFamily == System.Net.Sockets.AddressFamily.InterNetwork);
            // If the host has no IPv4 address, the loopback address is sent instead, so the upload
            // still carries an address.
            var uploadedByIp = uploaderIpAddress != null ? uploaderIpAddress.ToString() : "127.0.0.1";

            // The value returned is the storage id that the downloader's methods expect.
            return fileUploader.UploadFile(
                fileName,
                Application.QualityControl,
                fileBytes,
                Priority.High,
                uploadingUsersId,
                uploadedByIp,
                lanvalorStorageSettings.ApiKey,
                lanvalorStorageSettings.GlsSecret);
        }
    }
}
