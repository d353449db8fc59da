/*
 * Fetches a stored file's record from the storage API's GetFile endpoint, either as a FileDto or
 * as a FileWithUrlDto. Both public methods pass into GetFileFromApi<T>, which picks the request
 * variant from T. It builds a GET request carrying SecurityHeaders values and the file,
 * application, user and IP query parameters, then sends it through GenericRequestSender. A 200
 * response body is JSON-deserialized into T, and any other status raises HttpException.
 */
using LanvalorStorage.Core.Dto;
using LanvalorStorage.Core.Enum;
using RestSharp;
using System;
using System.Net;
using System.Web;

namespace LanvalorStorage.ClientLibrary
{
    public class FileDownloader : IFileDownloader
    {
        private readonly string _apiEndPoint;

        public FileDownloader(string apiEndPoint)
        {
            // Request resources begin with '/', so trailing slashes are removed from the base
            // address to avoid a doubled slash.
            _apiEndPoint = apiEndPoint.TrimEnd('/');
        }

        public FileDto DownloadFile(Guid cloudFileId, Application application, string downloadingUsersId, string downloadingUsersIpAddr, string apiKey, string secret)
        {
            return GetFileFromApi<FileDto>(cloudFileId, application, downloadingUsersId, downloadingUsersIpAddr, apiKey, secret);
        }

        public FileWithUrlDto GetFileUrl(Guid cloudFileId, Application application, string downloadingUsersId, string downloadingUsersIpAddr, string apiKey, string secret)
        {
            return GetFileFromApi<FileWithUrlDto>(cloudFileId, application, downloadingUsersId, downloadingUsersIpAddr, apiKey, secret);
        }

        private T GetFileFromApi<T>(Guid cloudFileId, Application application, string downloadingUsersId, string downloadingUsersIpAddr, string apiKey, string secret)
        {
            try
            {
                var client = CreateClient(_apiEndPoint);

                // The type argument is the only switch here: T equal to FileWithUrlDto sets the
                // URL flag, and any other T (FileDto from DownloadFile) requests the plain GetFile
                // form.
                var request = BuildDownloadRequest(cloudFileId.ToString(), application.ToString(), downloadingUsersId, downloadingUsersIpAddr, apiKey, secret, (typeof(T) == typeof(FileWithUrlDto)));

                var requestSender = new GenericRequestSender();

                var result = requestSender.SendRequest(client, request);
                if (result.StatusCode != HttpStatusCode.OK)
                {
                    // Server error (HTTP 500) maps by default to HttpException
                    throw new HttpException((int)result.StatusCode, string.Format("The server returned HTTP response code ({0}: {1}) rather than the expected 200: OK",
                        (int)result.StatusCode, result.StatusCode));
                }
                else
                {
                    var deserializer = new RestSharp.Deserializers.JsonDeserializer();
                    // Reached only on 200; RestSharp's JsonDeserializer maps the response's JSON
                    // content onto the properties of T.
                    return deserializer.Deserialize<T>(result);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        private IRestClient CreateClient(string baseServiceAddress)
        {
            return new RestClient(baseServiceAddress);
        }

        private IRestRequest BuildDownloadRequest(string fileId, string application, string downloadUser, string downloadIP, string key, string secret, bool getAzureUrl)
        {
            var config = new ConfigReader();
            string endpoint = $"/storageapi/{config.GetAPIVersion()}/file/GetFile/";

            // The flag is written straight into the resource path, while the other values go
            // through AddQueryParameter. The URL variant therefore sends downloadFile=false
            // together with fileId, application, downloadUserId and downloadUserIp.
            if (getAzureUrl) { endpoint += "?downloadFile=false"; }

            var request = new RestRequest(endpoint, Method.GET)
            {
                RequestFormat = DataFormat.Json
            };

            // Each request gets fresh headers, so its timestamp and MAC reflect when the request
            // was built.
            var securityHeaders = new SecurityHeaders(key, secret);

            request.AddHeader("API_Key", key);
            request.AddHeader("API_MAC", securityHeaders.MAC);
            request.AddHeader("API_Timestamp", securityHeaders.Timestamp);

            request.AddQueryParameter("fileId", fileId);
            request.AddQueryParameter("application", application);
            // The user id and IP address are passed through unchanged from the caller.
            request.AddQueryParameter("downloadUserId", downloadUser);
            request.AddQueryParameter("downloadUserIp", downloadIP);

            return request;
        }
    }
}
