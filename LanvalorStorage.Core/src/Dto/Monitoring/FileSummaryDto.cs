/*
 * Counts of new, uploading, uploaded and failed files, as returned by IFileService.GetFileSummary.
 */
namespace LanvalorStorage.Core.Dto.Monitoring
{
    public class FileSummaryDto
    {
        public int TotalNewFiles { get; set; }

        public int TotalUploadingFiles { get; set; }

        public int TotalUploadedFiles { get; set; }

        public int TotalFailedFiles { get; set; }
    }
}
