/*
 * One file's upload retry record: its own id, the file id, the retry count, and the last and next
 * retry times in UTC.
 */
using System;

namespace LanvalorStorage.Core.Dto
{
    public class FileUploadRetryDto
    {
        public Guid Id { get; set; }

        public Guid FileId { get; set; }

        public DateTime? NextRetryUTC { get; set; }

        public DateTime? LastRetryUTC { get; set; }

        public int RetryCount { get; set; }
    }
}
