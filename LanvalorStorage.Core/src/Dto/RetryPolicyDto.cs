/*
 * Retry settings: the strategy type, the back-off delay in seconds, and the maximum number of
 * attempts.
 */
using LanvalorStorage.Core.Enum;

namespace LanvalorStorage.Core.Dto
{
    public class RetryPolicyDto
    {
        public RetryType RetryType { get; set; }

        public int BackOffSeconds { get; set; }

        public int MaxAttempts { get; set; }
    }
}
