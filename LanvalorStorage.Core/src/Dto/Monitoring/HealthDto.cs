/*
 * Combines the Windows service, API database, file count and cloud checks into one health report.
 */
namespace LanvalorStorage.Core.Dto.Monitoring
{
    public class HealthDto
    {
        public WindowsServiceHealthDto WindowsServiceHealth { get; set; }

        public bool ApiDatabaseCheckOk { get; set; }

        public FileSummaryDto FileSummary { get; set; }

        public CloudHealthDto CloudHealth { get; set; }
    }
}
