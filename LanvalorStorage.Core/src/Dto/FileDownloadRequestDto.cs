/*
 * Bundles what one download needs: the file name, storage account, container, retry policy, and
 * the format the content should be returned in.
 */
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Interface;

namespace LanvalorStorage.Core.Dto
{
    public class FileDownloadRequestDto : IFileRequest
    {
        public IStorageAccount StorageAccount { get; set; }
        public string FileName { get; set; }
        /// <summary>
        /// Per the FileDeliveryFormat enum, this selects the format that DownloadFile returns.
        /// </summary>
        public FileDeliveryFormat DeliveryFormat { get; set; }
        public RetryPolicyDto RetryPolicy { get; set; }
        public string ContainerName { get; set; }

        /// <summary>
        /// Arguments are stored as given, with no null checks, and their order differs from the
        /// property order.
        /// </summary>
        public FileDownloadRequestDto(string fileName, IStorageAccount storageAccount, string containerName, RetryPolicyDto retryPolicy, FileDeliveryFormat deliveryFormat)
        {
            FileName = fileName;
            StorageAccount = storageAccount;
            ContainerName = containerName;
            RetryPolicy = retryPolicy;
            DeliveryFormat = deliveryFormat;
        }
    }
}
