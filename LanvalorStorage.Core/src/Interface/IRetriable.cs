/*
 * Retry bookkeeping: attempts made, the earliest next retry, and the last retry time.
 */
using System;

namespace LanvalorStorage.Core.Interface
{
    public interface IRetriable
    {
        int Retries { get; set; }
        DateTime? RetryAfterDate { get; set; }
        DateTime? LastRetryDate { get; set; }
    }
}
