using LanvalorStorage.Core.Enum;
using System;

namespace LanvalorStorage.ClientLibrary
{
    public interface IFileDeleter
    {
        /// <summary>
        /// Client method for deleting a file by providing the "Cloudfile ID" (or Guid) of the file on the cloud resource.
        /// </summary>
        /// <param name="cloudfileId">A Guid which is a unique identifier for files stored on the cloud resource.</param>
        /// <param name="application">Application enum identifying the client application/tenant to which files belong.</param>
        /// <param name="apiKey">A key that is generated when an app is registered with Lanvalor Storage.</param>
        /// <param name="secret">A secret that is generated when an app is registered with Lanvalor Storage.
        /// Used to encode a message authentication code (MAC) to send to the API endpoint to allow the API to 
        /// validate the identify, and authorize the use of, the client application.</param>
        void DeleteFile(Guid cloudfileId, Application application, string apiKey, string secret);
    }
}
