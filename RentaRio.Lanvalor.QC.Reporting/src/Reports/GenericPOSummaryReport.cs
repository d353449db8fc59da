/*
 * Publishes one report name with the column pair that fills Attachment from LanvalorStorageId, in
 * the mapping shape BaseReport expects.
 */
using System.Collections.Generic;

namespace RentaRio.Lanvalor.QC.Reporting.Reports
{
    public class GenericPOSummaryReport
    {


        public static IDictionary<string, IList<LanvalorStorageAttachmentColumnMapping>> ReportsContainingAttachments
        {
            get
            {
                // A new dictionary is built on each get, so edits by a caller never persist.
                var reportsList = new Dictionary<string, IList<LanvalorStorageAttachmentColumnMapping>>();
                var qcImagesList = new List<LanvalorStorageAttachmentColumnMapping> { new LanvalorStorageAttachmentColumnMapping("Attachment", "LanvalorStorageId") };
                reportsList.Add("GenericPOSummaryReport_Images", qcImagesList);

                return reportsList;
            }
        }

    }
}
