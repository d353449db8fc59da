using LanvalorStorage.Core.Interface;
using System;

namespace LanvalorStorage.Core.Dto
{
    /// <summary>
    /// A record of attempt to store or retrieve a file locally or remotely
    /// </summary>
    public class FileRequestResultDto : IRequestResult
    {
        /// <summary>
        /// Nullable because a result may be recorded before a file id exists.
        /// </summary>
        public Guid? FileId { get; set; }
        public string FileName { get; set; }
        public int RetryCount { get; set; }
        public Exception Exception { get; set; }
        /// <summary>
        /// Stored as a plain int; zero can stand for no HTTP response.
        /// </summary>
        public int HttpStatusCode { get; set; }

        public FileRequestResultDto(Guid? fileId, string fileName, int retryCount, Exception exception, int httpStatusCode)
        {
            FileId = fileId;
            FileName = fileName;
            RetryCount = retryCount;
            Exception = exception;
            HttpStatusCode = httpStatusCode;
        }
    }
}
