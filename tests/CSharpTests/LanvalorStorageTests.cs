/*
 * Runs the storage client classes against a local storage API server and checks uploading,
 * byte-exact download, URL lookup, deletion, filling report attachment columns, and refusal of a
 * bad file type or bad credentials. The fixture picks a free port, starts the server with a fixed
 * key and secret and its own temporary folder, and deletes that folder on disposal. Through
 * IClassFixture, xUnit shares one fixture and one server across the tests in the class, so each
 * test uploads its own file to get a fresh id.
 */
using LanvalorStorage.ClientLibrary;
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Exceptions;
using RentaRio.Lanvalor.QC.Infrastructure.Services.LanvalorStorage;
using RentaRio.Lanvalor.QC.Reporting.Reports;
using StorageApi;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Web;
using Xunit;

namespace CSharpTests
{
    /// <summary>
    /// Starts the storage API stand-in on a free local port with its own folder, and stops it after the tests.
    /// </summary>
    public class StorageApiFixture : IDisposable
    {
        public const string Key = "qc-test-key";
        public const string Secret = "qc-test-secret";
        private readonly StorageApiServer server;

        public StorageApiFixture()
        {
            // Port 0 makes the OS choose a free port; the listener is stopped at once so the
            // server can bind that same port.
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            // A new GUID-named folder per fixture keeps files stored by earlier runs out of these
            // tests.
            server = new StorageApiServer(port, Key, Secret, Path.Combine(Path.GetTempPath(), "storageapi-" + Guid.NewGuid()));
            server.Start();
        }

        public string Url => server.BaseUrl + "/";

        public void Dispose()
        {
            server.Dispose();
            // Recursive delete after the server is disposed, so every file it stored goes too.
            Directory.Delete(server.Folder, true);
        }
    }

    /// <summary>
    /// The storage jobs of 023/027/028 against the stand-in: upload, download, URL, delete, report attachments.
    /// </summary>
    public class LanvalorStorageJobTests : IClassFixture<StorageApiFixture>
    {
        /// <summary>
        /// Fixed bytes uploaded under a .jpg name; downloads and URL fetches are compared against
        /// them byte for byte.
        /// </summary>
        private static readonly byte[] Photo = { 0xFF, 0xD8, 0xFF, 0xE0, 0x00, 0x0D, 0x0A, 0x2D, 0x2D, 0x7F, 0x80, 0xFF, 0xD9 };
        private readonly StorageApiFixture api;

        public LanvalorStorageJobTests(StorageApiFixture api)
        {
            this.api = api;
        }

        /// <summary>
        /// Uploads Photo under the given name for one user and returns the id the server assigns;
        /// the name's extension decides whether the upload is accepted.
        /// </summary>
        private Guid Upload(string fileName = "photo.jpg") =>
            new LanvalorStorageFileUploader(api.Url, StorageApiFixture.Key, StorageApiFixture.Secret).UploadFileToGls(fileName, Photo, "inspector1");

        private LanvalorStorageFileDownloader Downloader() =>
            new LanvalorStorageFileDownloader(api.Url, StorageApiFixture.Key, StorageApiFixture.Secret);

        [Fact]
        public void UploadedFileDownloadsByteForByte()
        {
            var id = Upload();

            var file = Downloader().GetFile(id, "QC Mobile");

            Assert.Equal(id, file.FileId);
            Assert.Equal(Photo.Length, file.SizeBytes);
            Assert.Equal(Photo, Convert.FromBase64String(file.Base64Data));
        }

        [Fact]
        public void UrlForFileLeadsToTheFileWithoutItsData()
        {
            var id = Upload();

            var file = Downloader().GetUrlForFile(id, "QC Mobile");

            Assert.Null(file.Base64Data);
            // The returned URL is fetched with plain HTTP, giving no key or secret, and must still
            // yield the uploaded bytes.
            Assert.Equal(Photo, new WebClient().DownloadData(file.AzureUrl));
        }

        [Fact]
        public void DeletedFileCanNoLongerBeDownloaded()
        {
            var id = Upload();

            new FileDeleter(api.Url).DeleteFile(id, Application.QualityControl, StorageApiFixture.Key, StorageApiFixture.Secret);

            // After deletion the server's 404 reaches the caller as an HttpException carrying that
            // status code.
            var ex = Assert.Throws<HttpException>(() => Downloader().GetFile(id, "QC Mobile"));
            Assert.Equal(404, ex.GetHttpCode());
        }

        /// <summary>
        /// Minimal report that only sets the list of attachment reports and the storage
        /// credentials, so PopulateLanvalorStorageAttachments can be called on it directly.
        /// </summary>
        private class SummaryReport : BaseReport
        {
            public SummaryReport(string url)
            {
                ReportsContainingAttachments = ResponseSummaryReport.ReportsContainingAttachments;
                LanvalorStorageApiUrl = url;
                LanvalorStorageApiKey = StorageApiFixture.Key;
                LanvalorStorageSecret = StorageApiFixture.Secret;
            }
        }

        [Fact]
        public void ReportFillsAttachmentColumnsFromStorage()
        {
            var id = Upload();
            var table = new DataTable();
            table.Columns.Add("A1LanvalorStorageId", typeof(string));
            table.Columns.Add("A1Attachment", typeof(byte[]));
            table.Columns.Add("A2LanvalorStorageId", typeof(string));
            table.Columns.Add("A2Attachment", typeof(byte[]));
            // The first row has an uploaded id in A1 and an empty A2 id; the second has a random
            // id that was never uploaded.
            var stored = table.Rows.Add(id.ToString(), null, "", null);
            var missing = table.Rows.Add(Guid.NewGuid().ToString(), null, null, null);
            var failures = new List<DataRow>();

            // The callback records each row passed to it; the assertions below expect only the row
            // with the unknown id to arrive there.
            new SummaryReport(api.Url).PopulateLanvalorStorageAttachments("ResponseSummaryReport_SubImages", table, (row, ex) => failures.Add(row));

            Assert.Equal(Photo, (byte[])stored["A1Attachment"]);
            // An empty id leaves its attachment column as DBNull and does not count as a failure.
            Assert.Equal(DBNull.Value, stored["A2Attachment"]);
            Assert.Equal(new[] { missing }, failures);
        }

        // The rules the jobs rest on.

        [Fact]
        public void UnsupportedFileTypeIsRefused()
        {
            // The refusal comes as a typed exception whose message names the rejected extension.
            var ex = Assert.Throws<FileUploadUnsupportedMediaException>(() => Upload("setup.exe"));
            Assert.Contains(".exe", ex.Message);
        }

        [Theory]
        [InlineData("other-key", StorageApiFixture.Secret)]
        [InlineData(StorageApiFixture.Key, "other-secret")]
        public void WrongKeyOrSecretIsRefused(string key, string secret)
        {
            // Either half of the pair being wrong is enough for the upload to end in a 401
            // HttpException.
            var uploader = new LanvalorStorageFileUploader(api.Url, key, secret);

            var ex = Assert.Throws<HttpException>(() => uploader.UploadFileToGls("photo.jpg", Photo, "inspector1"));
            Assert.Equal(401, ex.GetHttpCode());
        }
    }
}
