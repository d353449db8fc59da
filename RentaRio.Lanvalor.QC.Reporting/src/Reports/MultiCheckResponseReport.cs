using System.Collections.Generic;

namespace RentaRio.Lanvalor.QC.Reporting.Reports
{
    public class MultiCheckResponseReport
    {
        /// <summary>
        /// Built anew on each get; the key must equal the report name later passed to
        /// PopulateLanvalorStorageAttachments for images to load.
        /// </summary>
        public static IDictionary<string, IList<LanvalorStorageAttachmentColumnMapping>> ReportsContainingAttachments
        {
            get
            {
                var reportsList = new Dictionary<string, IList<LanvalorStorageAttachmentColumnMapping>>();
                var qcImagesList = new List<LanvalorStorageAttachmentColumnMapping> { new LanvalorStorageAttachmentColumnMapping("Attachment", "LanvalorStorageId") };
                reportsList.Add("MultiCheck_ResponseReport_SubAttachments", qcImagesList);

                return reportsList;
            }
        }
    }
}
