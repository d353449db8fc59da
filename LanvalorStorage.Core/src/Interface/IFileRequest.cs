/*
 * Settings shared by upload and download requests: the target account, container, retry policy and
 * delivery format.
 */
using LanvalorStorage.Core.Dto;
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Interface
{
    public interface IFileRequest
    {
        IStorageAccount StorageAccount { get; set; }
        FileDeliveryFormat DeliveryFormat { get; set; }
        RetryPolicyDto RetryPolicy { get; set; }
        string ContainerName { get; set; }
    }
}
