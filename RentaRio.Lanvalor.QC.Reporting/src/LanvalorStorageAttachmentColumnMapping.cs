/*
 * Pairs the name of a table column that receives downloaded file bytes with the name of the column
 * holding that file's storage GUID.
 */
namespace RentaRio.Lanvalor.QC.Reporting
{
    public class LanvalorStorageAttachmentColumnMapping
    {
        public LanvalorStorageAttachmentColumnMapping(string attachmentColumnName, string lanvalorStorageIdColumnName)
        {
            AttachmentColumnName = attachmentColumnName;
            LanvalorStorageIdColumnName = lanvalorStorageIdColumnName;
        }

        public string AttachmentColumnName { get; }
        public string LanvalorStorageIdColumnName { get; }
    }
}
