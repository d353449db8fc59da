/*
 * Maps one sub-report name to two column pairs, so each row can get two images: A1Attachment from
 * A1LanvalorStorageId and A2Attachment from A2LanvalorStorageId.
 */
using System.Collections.Generic;

namespace RentaRio.Lanvalor.QC.Reporting.Reports
{
    public class ResponseSummaryReport
    {
        public static IDictionary<string, IList<LanvalorStorageAttachmentColumnMapping>> ReportsContainingAttachments
        {
            get
            {
                var qcImagesList = new List<LanvalorStorageAttachmentColumnMapping>
                {
                    new LanvalorStorageAttachmentColumnMapping("A1Attachment", "A1LanvalorStorageId"),
                    new LanvalorStorageAttachmentColumnMapping("A2Attachment", "A2LanvalorStorageId")
                };

                // Built anew on each get, and the key must match the report name passed when
                // attachments are populated.
                return new Dictionary<string, IList<LanvalorStorageAttachmentColumnMapping>> { { "ResponseSummaryReport_SubImages", qcImagesList } };
            }
        }
    }
}
