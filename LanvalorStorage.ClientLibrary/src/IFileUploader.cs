using System;
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.ClientLibrary
{
    public interface IFileUploader
    {
        /// <summary>
        /// Client method for uploading a file, with the aid of other data to be stored with the file's metadata, to 
        /// a remote cloud storage resource via an API endpoint.
        /// </summary>
        /// <param name="fileName">The name of the file (including extension) that is to be sent as part of the
        /// file as an HTTP request upload.</param>
        /// <param name="application">The Application that the file is being uploaded by.</param>
        /// <param name="fileBytes">Array of bytes representing the file. No null-checking exists in this clien method, 
        /// to ensure that those using the API can adjust their code to allow null files if required. Hence a caller 
        /// could cause an exception by attempting to upload a file with no bytes.</param>
        /// <param name="uploadingUsersIpAddr">System to identify the IP address of a user who uploaded the file 
        /// to the Cloud resource.</param>
        /// <param name="priority">1 = Lowest Priority, fast to add to storage and make available, but can be pushed
        /// to the back of the queue to reprioritise other IO tasks. -  NOT CURRENTLY IMPLEMENTED
        /// 5 = Highest Priority, priority stored separately (DB column) and higher priority files will be 
        /// completed or made available first.</param>
        /// <param name="uploadingUsersId">System to identify a user who uploaded the file to the Cloud resource.</param>
        /// <param name="apiKey">API Key attained when registering the client application with Lanvalor Storage.</param>
        /// <param name="apiSecret">The secret attained when registering the client application with Lanvalor Storage.</param>
        /// <returns>Returns a Guid that is a file identifier for the file as it resides on teh cloud resource. This
        /// unique identifier, is NOT the identifier of the Guid, whose bytes already exist on the storage resource, 
        /// and is needed to retrieve the file. Guids and hashes on both server and storage resource are then 
        /// guaranteed not to clash.</returns>
        Guid UploadFile(string fileName, Application application, byte[] fileBytes, Priority priority, string uploadingUsersId, 
            string uploadingUsersIpAddr, string apiKey, string apiSecret);
    }
}
