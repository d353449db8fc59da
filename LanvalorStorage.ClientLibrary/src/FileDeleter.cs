/*
 * Deletes a stored file through the storage API's DeleteFile endpoint. DeleteFile creates a
 * RestSharp client for the endpoint given at construction. It builds a DELETE request with
 * SecurityHeaders values (key, MAC, timestamp) as headers and the file id and application name as
 * query parameters, then sends it through GenericRequestSender. Any status other than 200 is
 * turned into an HttpException.
 */
using LanvalorStorage.Core.Enum;
using RestSharp;
using System;
using System.Net;
using System.Web;

namespace LanvalorStorage.ClientLibrary
{
    public class FileDeleter : IFileDeleter
    {
        private readonly string _apiEndPoint;

        public FileDeleter(string apiEndPoint)
        {
            // Request resources begin with '/', so trailing slashes are removed from the base
            // address to keep the two joined without a doubled slash.
            _apiEndPoint = apiEndPoint.TrimEnd('/');
        }

        public void DeleteFile(Guid cloudfileId, Application application, string apiKey, string secret)
        {
            try
            {
                var client = CreateClient(_apiEndPoint);
                var request = BuildDeleteRequest(cloudfileId.ToString(), application.ToString(), apiKey, secret);

                var requestSender = new GenericRequestSender();

                var result = requestSender.SendRequest(client, request);
                // Only 200 counts as success; a 404, for example, throws HttpException with code
                // 404 and a message reading "(404: NotFound)".
                if (result.StatusCode != HttpStatusCode.OK)
                {
                    // Server error (HTTP 500) maps by default to HttpException
                    throw new HttpException((int)result.StatusCode, string.Format("The server returned HTTP response code ({0}: {1}) rather than the expected 200: OK",
                        (int)result.StatusCode, result.StatusCode));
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

        private IRestRequest BuildDeleteRequest(string fileId, string application, string key, string secret)
        {
            var config = new ConfigReader();
            var request = new RestRequest($"/storageapi/{config.GetAPIVersion()}/file/DeleteFile/", Method.DELETE)
            {
                RequestFormat = DataFormat.Json
            };

            // A new SecurityHeaders is built for each request, so the timestamp and MAC match the
            // moment this request is built.
            var securityHeaders = new SecurityHeaders(key, secret);

            request.AddHeader("API_Key", key);
            request.AddHeader("API_MAC", securityHeaders.MAC);
            request.AddHeader("API_Timestamp", securityHeaders.Timestamp);

            request.AddQueryParameter("fileId", fileId);
            // The application value arrives as the enum member's name from ToString, not its
            // number.
            request.AddQueryParameter("application", application);

            return request;
        }
    }
}
