/*
 * One group of failed files: the number of files sharing a retry count.
 */
namespace LanvalorStorage.Core.Dto.Monitoring
{
    public class FileRetryStatusDto
    {
        public int NumberOfRetries { get; set; }

        public int TotalFiles { get; set; }

    }
}
