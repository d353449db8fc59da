/*
 * Bundles a CloudFileDto with the storage account, container, retry policy and delivery format
 * that IRemoteStoreService.UploadFileAsync receives to upload it.
 */
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Interface;

namespace LanvalorStorage.Core.Dto
{
    public class FileUploadRequestDto : IFileRequest
    {
        public CloudFileDto File { get; set; }
        public IStorageAccount StorageAccount { get; set; }     
        public FileDeliveryFormat DeliveryFormat { get; set; }
        public RetryPolicyDto RetryPolicy { get; set; }
        public string ContainerName { get; set; }

        /// <summary>
        /// Each argument is stored exactly as given, with no null checks, so the caller must supply
        /// the file and account.
        /// </summary>
        public FileUploadRequestDto(CloudFileDto file, IStorageAccount storageAccount, string containerName, RetryPolicyDto retryPolicy, FileDeliveryFormat deliveryFormat)
        {
            File = file;
            StorageAccount = storageAccount;
            RetryPolicy = retryPolicy;
            DeliveryFormat = deliveryFormat;
            ContainerName = containerName;
        }
    }
}
