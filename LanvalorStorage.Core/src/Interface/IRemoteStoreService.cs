/*
 * Works with remote storage through three operations: an asynchronous, cancellable upload that
 * returns a string, and a synchronous download that returns a CloudFileDto. It also runs a health
 * check per storage account.
 */
using LanvalorStorage.Core.Dto;
using System.Threading;
using System.Threading.Tasks;
using LanvalorStorage.Core.Dto.Monitoring;

namespace LanvalorStorage.Core.Interface
{
    public interface IRemoteStoreService
    {
        Task<string> UploadFileAsync(FileUploadRequestDto uploadRequest, CancellationToken cancelToken);
        CloudFileDto DownloadFile(FileDownloadRequestDto downloadRequest);
        CloudHealthDto CheckStatus(StorageAccountDto storageAccount);
    }
}
