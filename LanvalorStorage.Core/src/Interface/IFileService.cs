/*
 * Persists files and drives their upload lifecycle. It adds a file with its bytes and picks the
 * next file to upload, fresh or retried. It also records retries and status changes, marks uploads
 * done and clears temp rows, soft-deletes files, and summarises counts for monitoring.
 */
using LanvalorStorage.Core.Dto;
using System;
using LanvalorStorage.Core.Dto.Monitoring;
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Interface
{
    public interface IFileService
    {
        void AddFile(CloudFileDto file, byte[] fileContent);

        void SetFileUploadedAndRemoveFromTempTable(Guid fileId);

        void UpdateFileStatus(Guid fileId, FileStatus fileStatus);

        CloudFileDto GetFileData(Guid fileId);

        FileMetaDataDto GetFileMetaData(Guid fileId);

        byte[] GetTemporaryFileContents(Guid fileId);

        CloudFileDto GetNextFileForUploading();

        CloudFileDto GetNextFileForUploadingFromRetries(int maxRetryCount);

        FileUploadRetryDto AddOrUpdateFileUploadRetry(Guid fileId, DateTime? nextRetry);

        FileSummaryDto GetFileSummary();

        FailedFileRetryStatusesDto GetFailedFileSummary(RetryPolicyDto retryPolicy);

        void SoftDeleteFile(Guid fileId);
    }
}
