// Stand-in for the Lanvalor Storage REST API server (storageapi/v1/file: post, GetFile, DeleteFile), worked out from
// 023 LanvalorStorage.ClientLibrary's requests and 024 LanvalorStorage.Core's DTOs. Files are kept in a folder as
// <folder>/<application>/<file id>/<file name>; a file's URL is served plainly from /storageapi/files/<application>/<id>/<name>.
using LanvalorStorage.Core.Dto;
using LanvalorStorage.Core.Enum;
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;

namespace StorageApi
{
    public class StorageApiServer : IDisposable
    {
        private const string DefaultTypes = "jpg,jpeg,png,gif,bmp,tif,tiff,pdf,doc,docx,xls,xlsx,csv,txt";
        private const int TimestampWindowSeconds = 300;

        private readonly HttpListener listener = new HttpListener();
        private readonly string apiKey;
        private readonly string secret;
        private readonly string[] allowedExtensions;
        private Thread loop;

        public StorageApiServer(int port, string apiKey, string secret, string folder, string allowedTypes = null)
        {
            this.apiKey = apiKey;
            this.secret = secret;
            Folder = Path.GetFullPath(folder);
            allowedExtensions = (allowedTypes ?? DefaultTypes).Split(',').Select(x => "." + x.Trim().TrimStart('.').ToLowerInvariant()).ToArray();
            BaseUrl = "http://127.0.0.1:" + port;
            listener.Prefixes.Add(BaseUrl + "/");
        }

        public string BaseUrl { get; }
        public string Folder { get; }
        public Action<string> Log { get; set; } = s => { };

        public void Start()
        {
            Directory.CreateDirectory(Folder);
            listener.Start();
            loop = new Thread(Serve) { IsBackground = true };
            loop.Start();
        }

        public void Dispose()
        {
            if (listener.IsListening) listener.Stop();
            listener.Close();
        }

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try { context = listener.GetContext(); }
                catch (Exception) { return; }
                try { Handle(context.Request, context.Response); }
                catch (Exception ex) { Reply(context.Response, HttpStatusCode.InternalServerError, ex.Message); }
            }
        }

        private void Handle(HttpListenerRequest request, HttpListenerResponse response)
        {
            var path = request.Url.AbsolutePath.TrimEnd('/');
            var query = request.QueryString;
            Log(request.HttpMethod + " " + request.Url.PathAndQuery);

            if (request.HttpMethod == "GET" && path.StartsWith("/storageapi/files/", StringComparison.OrdinalIgnoreCase))
            {
                var parts = path.Split('/');
                var stored = parts.Length == 6 ? FindFile(parts[3], parts[4], parts[5]) : null;
                if (stored == null) { Reply(response, HttpStatusCode.NotFound, "File not found."); return; }
                WriteBytes(response, HttpStatusCode.OK, "application/octet-stream", File.ReadAllBytes(stored));
                return;
            }

            string refusal = CheckSecurityHeaders(request);
            if (refusal != null) { Reply(response, HttpStatusCode.Unauthorized, refusal); return; }

            Application app;
            if (!Enum.TryParse(query["application"], out app) || !Enum.IsDefined(typeof(Application), app)) { Reply(response, HttpStatusCode.BadRequest, "The application is not known."); return; }
            var application = app.ToString();

            if (request.HttpMethod == "POST" && path.Equals("/storageapi/v1/file/post", StringComparison.OrdinalIgnoreCase))
            {
                Upload(request, response, application);
            }
            else if (request.HttpMethod == "GET" && path.Equals("/storageapi/v1/file/GetFile", StringComparison.OrdinalIgnoreCase))
            {
                var stored = FindFile(application, query["fileId"]);
                if (stored == null) { Reply(response, HttpStatusCode.NotFound, "File not found."); return; }
                var bytes = File.ReadAllBytes(stored);
                var fileId = new Guid(query["fileId"]);
                var name = Path.GetFileName(stored);
                var file = new FileDto { FileId = fileId, FileName = name, FileExtension = Path.GetExtension(name), SizeBytes = bytes.Length };
                if (string.Equals(query["downloadFile"], "false", StringComparison.OrdinalIgnoreCase))
                {
                    Reply(response, HttpStatusCode.OK, new FileWithUrlDto(file, BaseUrl + "/storageapi/files/" + application + "/" + fileId + "/" + Uri.EscapeDataString(name)));
                }
                else
                {
                    file.Base64Data = Convert.ToBase64String(bytes);
                    Reply(response, HttpStatusCode.OK, file);
                }
            }
            else if (request.HttpMethod == "DELETE" && path.Equals("/storageapi/v1/file/DeleteFile", StringComparison.OrdinalIgnoreCase))
            {
                var stored = FindFile(application, query["fileId"]);
                if (stored == null) { Reply(response, HttpStatusCode.NotFound, "File not found."); return; }
                Directory.Delete(Path.GetDirectoryName(stored), true);
                Reply(response, HttpStatusCode.OK, true);
            }
            else
            {
                Reply(response, HttpStatusCode.NotFound, "No such route.");
            }
        }

        // The client sends API_MAC = Base64(UTF8(lower-case hex SHA-256(secret + API_Timestamp))).
        private string CheckSecurityHeaders(HttpListenerRequest request)
        {
            if (request.Headers["API_Key"] != apiKey) return "The API key is not known.";
            long timestamp;
            var stamp = request.Headers["API_Timestamp"];
            if (!long.TryParse(stamp, out timestamp) || Math.Abs(DateTimeOffset.UtcNow.ToUnixTimeSeconds() - timestamp) > TimestampWindowSeconds)
                return "The API timestamp is missing or out of date.";
            using (var sha = SHA256.Create())
            {
                var hex = string.Concat(sha.ComputeHash(Encoding.UTF8.GetBytes(secret + stamp)).Select(b => b.ToString("x2")));
                if (request.Headers["API_MAC"] != Convert.ToBase64String(Encoding.UTF8.GetBytes(hex))) return "The API MAC does not match.";
            }
            return null;
        }

        private void Upload(HttpListenerRequest request, HttpListenerResponse response, string application)
        {
            byte[] body;
            using (var ms = new MemoryStream())
            {
                request.InputStream.CopyTo(ms);
                body = ms.ToArray();
            }
            string fileName;
            var content = ReadFilePart(request.ContentType, body, out fileName);
            if (content == null || string.IsNullOrEmpty(fileName)) { Reply(response, HttpStatusCode.BadRequest, "The request holds no file."); return; }

            fileName = Path.GetFileName(fileName);
            if (!allowedExtensions.Contains(Path.GetExtension(fileName).ToLowerInvariant()))
            {
                Reply(response, HttpStatusCode.UnsupportedMediaType, "The file type '" + Path.GetExtension(fileName) + "' is not supported.");
                return;
            }

            var fileId = Guid.NewGuid();
            var folder = Path.Combine(Folder, application, fileId.ToString());
            Directory.CreateDirectory(folder);
            File.WriteAllBytes(Path.Combine(folder, fileName), content);
            Log("stored " + fileId + " (" + content.Length + " bytes) for " + request.QueryString["uploadUserId"] + " at " + request.QueryString["uploadUserIp"]);
            Reply(response, HttpStatusCode.Created, fileId.ToString());
        }

        // The first file part of a multipart/form-data body: its bytes, and its file name from Content-Disposition.
        private static byte[] ReadFilePart(string contentType, byte[] body, out string fileName)
        {
            fileName = null;
            var at = contentType == null ? -1 : contentType.IndexOf("boundary=", StringComparison.OrdinalIgnoreCase);
            if (at < 0) return null;
            var boundary = Encoding.ASCII.GetBytes("\r\n--" + contentType.Substring(at + 9).Trim('"'));
            var text = Encoding.GetEncoding("ISO-8859-1").GetString(body);
            var boundaryText = Encoding.ASCII.GetString(boundary);
            var start = text.StartsWith(boundaryText.Substring(2)) ? 0 : text.IndexOf(boundaryText, StringComparison.Ordinal);
            while (start >= 0)
            {
                var headersEnd = text.IndexOf("\r\n\r\n", start, StringComparison.Ordinal);
                var end = headersEnd < 0 ? -1 : text.IndexOf(boundaryText, headersEnd, StringComparison.Ordinal);
                if (end < 0) return null;
                var headers = text.Substring(start, headersEnd - start);
                var nameAt = headers.IndexOf("filename=\"", StringComparison.OrdinalIgnoreCase);
                if (nameAt >= 0)
                {
                    nameAt += 10;
                    fileName = headers.Substring(nameAt, headers.IndexOf('"', nameAt) - nameAt);
                    var data = new byte[end - headersEnd - 4];
                    Array.Copy(body, headersEnd + 4, data, 0, data.Length);
                    return data;
                }
                start = end + 2;
            }
            return null;
        }

        private string FindFile(string application, string fileId, string name = null)
        {
            Guid id;
            Application app;
            if (!Enum.TryParse(application, out app) || !Guid.TryParse(fileId, out id)) return null;
            var folder = Path.Combine(Folder, app.ToString(), id.ToString());
            if (!Directory.Exists(folder)) return null;
            return Directory.GetFiles(folder).FirstOrDefault(f => name == null || Path.GetFileName(f) == Uri.UnescapeDataString(name));
        }

        private static void Reply(HttpListenerResponse response, HttpStatusCode status, object body)
        {
            WriteBytes(response, status, "application/json; charset=utf-8", Encoding.UTF8.GetBytes(new JavaScriptSerializer { MaxJsonLength = int.MaxValue }.Serialize(body)));
        }

        private static void WriteBytes(HttpListenerResponse response, HttpStatusCode status, string contentType, byte[] bytes)
        {
            response.StatusCode = (int)status;
            response.ContentType = contentType;
            response.ContentLength64 = bytes.Length;
            response.OutputStream.Write(bytes, 0, bytes.Length);
            response.OutputStream.Close();
        }
    }
}
