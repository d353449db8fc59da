/*
 * Summarises failed uploads: the count of files that failed for good, and file totals grouped by
 * retry count. The list starts empty rather than null.
 */
using System.Collections.Generic;

namespace LanvalorStorage.Core.Dto.Monitoring
{
    public class FailedFileRetryStatusesDto
    {
        public FailedFileRetryStatusesDto()
        {
            FileRetryStatuses = new List<FileRetryStatusDto>();
        }

        public int TotalFilesFailedForever { get; set; }

        public IList<FileRetryStatusDto> FileRetryStatuses { get; set; }
    }
}
