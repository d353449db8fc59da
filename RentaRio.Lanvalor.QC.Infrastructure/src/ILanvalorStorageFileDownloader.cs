/*
 * Contract for fetching a stored file, or a URL to it, by storage Guid and requesting application
 * name.
 */
using LanvalorStorage.Core.Dto;
using System;

namespace RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage
{
    public interface ILanvalorStorageFileDownloader
    {
        FileWithUrlDto GetUrlForFile(Guid lanvalorStorageId, string downloadingApplicationName);
        FileDto GetFile(Guid lanvalorStorageId, string downloadingApplicationName);
    }
}
