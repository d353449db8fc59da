/*
 * Implements the download contract on top of the storage client library. Settings are validated
 * once, in the constructor. Each call then builds a fresh FileDownloader from the stored API URL.
 * It passes the storage id, the QualityControl application tag, the caller's application name, the
 * local IPv4 address, the API key and the secret.
 */
using LanvalorStorage.ClientLibrary;
using LanvalorStorage.Core.Dto;
using LanvalorStorage.Core.Enum;
using System;

namespace RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage
{
    public class LanvalorStorageFileDownloader : ILanvalorStorageFileDownloader
    {
        private readonly LanvalorStorageSettings lanvalorStorageSettings;

        public LanvalorStorageFileDownloader(string storageApiUrl, string apiKey, string glsSecret)
        {
            // Throws ArgumentException if any of the three values is null, empty or whitespace, so
            // no instance exists without them.
            lanvalorStorageSettings = new LanvalorStorageSettings(storageApiUrl, apiKey, glsSecret);
        }

        public FileWithUrlDto GetUrlForFile(Guid lanvalorStorageId, string downloadingApplicationName)
        {
            // A new downloader is created per call, so the settings object is the only state
            // shared between calls.
            IFileDownloader fileDownloader = new FileDownloader(lanvalorStorageSettings.StorageApiUrl);

            return fileDownloader.GetFileUrl(
                lanvalorStorageId,
                Application.QualityControl,
                downloadingApplicationName,
                lanvalorStorageSettings.UserIpAddress,
                lanvalorStorageSettings.ApiKey,
                lanvalorStorageSettings.GlsSecret);
        }

        public FileDto GetFile(Guid lanvalorStorageId, string downloadingApplicationName)
        {
            IFileDownloader fileDownloader = new FileDownloader(lanvalorStorageSettings.StorageApiUrl);

            return fileDownloader.DownloadFile(
                lanvalorStorageId,
                Application.QualityControl,
                downloadingApplicationName,
                lanvalorStorageSettings.UserIpAddress,
                lanvalorStorageSettings.ApiKey,
                lanvalorStorageSettings.GlsSecret);
        }
    }
}
