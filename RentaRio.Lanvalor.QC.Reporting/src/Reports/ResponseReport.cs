/*
 * Maps two sub-report names to one mapping that fills Attachment from LanvalorStorageId, in the
 * shape BaseReport.ReportsContainingAttachments expects.
 */
using System.Collections.Generic;

namespace RentaRio.Lanvalor.QC.Reporting.Reports
{
    public class ResponseReport
    {

        public static IDictionary<string, IList<LanvalorStorageAttachmentColumnMapping>> ReportsContainingAttachments
        {
            get
            {
                var reportsList = new Dictionary<string, IList<LanvalorStorageAttachmentColumnMapping>>();
                var qcImagesList = new List<LanvalorStorageAttachmentColumnMapping> { new LanvalorStorageAttachmentColumnMapping("Attachment", "LanvalorStorageId") };
                reportsList.Add("ResponseReport_SubImages", qcImagesList);
                // Both keys share one list instance, so changing one key's mappings changes the
                // other's too.
                reportsList.Add("ResponseReport_SubCAImages", qcImagesList);

                return reportsList;
            }
        }
    }
}
