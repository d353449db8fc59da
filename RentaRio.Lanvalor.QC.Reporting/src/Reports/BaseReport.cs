/*
 * Fills attachment columns of a report's DataTable with file bytes downloaded from a storage
 * service. Derived reports set the URL, key, secret and the per-report column mappings. Populating
 * looks up a report's mappings, reads each row's storage ID, downloads the file and writes the
 * decoded bytes into that same row.
 */
using RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage;
using System;
using System.Collections.Generic;
using System.Data;

namespace RentaRio.Lanvalor.QC.Reporting.Reports
{
    public abstract class BaseReport
    {
        /// <summary>
        /// Created on the first call that has URL, key and secret set, then reused, so later
        /// credential changes are ignored.
        /// </summary>
        ILanvalorStorageFileDownloader lanvalorStorageFileDownloader;
        //Key is Report name (all reports on implementors that contain attachments must be published here)
        public IDictionary<string, IList<LanvalorStorageAttachmentColumnMapping>> ReportsContainingAttachments { get; protected set; }
        public string LanvalorStorageApiUrl { get; protected set; }
        public string LanvalorStorageApplicationName { get; protected set; } = "QC Reporting Project";
        public string LanvalorStorageApiKey { get; protected set; }
        public string LanvalorStorageSecret { get; protected set; }
        public bool ShowAttachments { get; set; } = true;

        public void PopulateLanvalorStorageAttachments(string reportName, DataTable table)
        {
            // No-op handler, so rows that fail stay unchanged and no error is reported.
            Action<System.Data.DataRow, Exception> func = (row, ex) => { };
            PopulateLanvalorStorageAttachments(reportName, table, func);
        }

        public void PopulateLanvalorStorageAttachments(string reportName, DataTable table, Action<DataRow, Exception> rowExceptionHandler)
        {
            if(lanvalorStorageFileDownloader == null)
            {
                // With no cached downloader and any blank credential, the method returns and
                // leaves the table untouched.
                if (string.IsNullOrWhiteSpace(LanvalorStorageApiUrl) || string.IsNullOrWhiteSpace(LanvalorStorageApiKey) || string.IsNullOrWhiteSpace(LanvalorStorageSecret))
                    return;
            }

            lanvalorStorageFileDownloader = lanvalorStorageFileDownloader ?? new LanvalorStorageFileDownloader(LanvalorStorageApiUrl, LanvalorStorageApiKey, LanvalorStorageSecret);

            // reportName must be a key here, or the indexer throws outside the per-row catch.
            foreach (var columnMapping in ReportsContainingAttachments[reportName])
            {
                // A mapping is skipped when the table lacks either of its columns.
                if(table.Columns.Contains(columnMapping.AttachmentColumnName) && table.Columns.Contains(columnMapping.LanvalorStorageIdColumnName))
                {
                    foreach(DataRow row in table.Rows)
                    {
                        try
                        {
                            // Blank IDs are skipped, including DBNull, whose ToString is empty.
                            if (string.IsNullOrWhiteSpace(row[columnMapping.LanvalorStorageIdColumnName].ToString()))
                                continue;

                            Guid storageId;
                            // Text that isn't a GUID, and Guid.Empty, are skipped without calling
                            // the handler.
                            if(Guid.TryParse(row[columnMapping.LanvalorStorageIdColumnName].ToString(), out storageId) &&
                                storageId != Guid.Empty)
                            {
                                var base64String = lanvalorStorageFileDownloader.GetFile(storageId, LanvalorStorageApplicationName).Base64Data;
                                // If the column can't take a byte[] or the base64 is invalid, the
                                // exception goes to the catch below.
                                row[columnMapping.AttachmentColumnName] = Convert.FromBase64String(base64String);
                            }
                        }
                        catch(Exception ex)
                        {
                            // The handler may be null, and the loop continues with the next row.
                            rowExceptionHandler?.Invoke(row, ex);
                        }
                    }
                }
            }
        }
    }
}
