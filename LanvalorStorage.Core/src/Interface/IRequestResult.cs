/*
 * Outcome of one file request: the file id and name, retry count, any exception, and the HTTP
 * status code.
 */
using System;

namespace LanvalorStorage.Core.Interface
{
    public interface IRequestResult
    {
        Guid? FileId { get; set; }
        string FileName { get; set; }
        int RetryCount { get; set; }
        Exception Exception { get; set; }
        int HttpStatusCode { get; set; }
        
    }
}
