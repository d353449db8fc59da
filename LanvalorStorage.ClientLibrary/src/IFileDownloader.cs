using LanvalorStorage.Core.Dto;
using LanvalorStorage.Core.Enum;
using System;

namespace LanvalorStorage.ClientLibrary
{
    public interface IFileDownloader
    {
        /// <summary>
        /// Client method for returning a Dto defined in this API library - a readonly DTO for clients to use when
        /// working with this API library. The DTO contains a array of bytes of  file and some metadata about the file.
        /// </summary>
        /// 
        /// <param name="cloudFileId">Guid needed to identify the file to be downloaded (file is stored 
        /// locally against a unqiue Guid - different to Guid passed to clients.</param>
        /// <param name="application">Application enum identifying the client application/tenant to which files belong.</param>
        /// <param name="downloadingUsersId">System to identify a user who downloads the file from the Cloud resource.</param>
        /// <param name="downloadingUsersIpAddr">System to identify the IP address of a user who downloads the file 
        /// from the Cloud resource.</param>
        /// <param name="apiKey">API Key attained when registering the client application with Lanvalor Storage.</param>
        /// <param name="secret">The secret attained when registering the client application with Lanvalor Storage.</param>
        /// 
        /// <returns>Client returns a single IFileDto containing the bytes for the file from storage (byte array) and 
        /// metadata about the file.</returns>
        FileDto DownloadFile(Guid cloudFileId, Application application, string downloadingUsersId, string downloadingUsersIpAddr, string apiKey, string secret);

        /// <summary>
        /// Client method for returning a Dto defined in this API library - a readonly DTO for clients to use when
        /// working with this API library. The DTO contains a URL to a file and some metadata about the file.
        /// </summary>
        /// 
        /// <param name="cloudFileId">Guid needed to identify the file to be downloaded (file is stored 
        /// locally against a unqiue Guid - different to Guid passed to clients.</param>
        /// <param name="application">Application enum identifying the client application/tenant to which files belong.</param>
        /// <param name="downloadingUsersId">System to identify a user who downloads the file from the Cloud resource.</param>
        /// <param name="downloadingUsersIpAddr">System to identify the IP address of a user who downloads the file 
        /// from the Cloud resource.</param>
        /// <param name="apiKey">API Key attained when registering the client application with Lanvalor Storage.</param>
        /// <param name="secret">The secret attained when registering the client application with Lanvalor Storage.</param>
        /// 
        /// <returns>Client returns a single FileWithUrlDto containing a URL to the file in storage and 
        /// metadata about the file.</returns>
        FileWithUrlDto GetFileUrl(Guid cloudFileId, Application application, string downloadingUsersId, string downloadingUsersIpAddr, string apiKey, string secret);
    }
}
