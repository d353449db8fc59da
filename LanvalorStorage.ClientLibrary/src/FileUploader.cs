/*
 * Uploads file bytes to the storage API's post endpoint and returns the Guid the server reports
 * for the stored file. UploadFile builds a POST request with SecurityHeaders values as headers.
 * The application, uploading user id and IP, and priority go in as query parameters, with the
 * bytes attached as a file. It sends the request through GenericRequestSender and reads the
 * status: 415 becomes FileUploadUnsupportedMediaException, anything else but 201 becomes
 * HttpException, and a 201 body is parsed as a Guid.
 */
using LanvalorStorage.Core.Enum;
using LanvalorStorage.Core.Exceptions;
using RestSharp;
using System;
using System.Net;
using System.Web;

namespace LanvalorStorage.ClientLibrary
{
    public class FileUploader : IFileUploader
    {
        private readonly string _apiEndPoint;

        public FileUploader(string apiEndPoint)
        {
            _apiEndPoint = apiEndPoint.TrimEnd('/');
        }

        public Guid UploadFile(string fileName, Application application, byte[] fileBytes, Priority priority, string uploadingUsersId, 
            string uploadingUsersIpAddr, string apiKey, string apiSecret)
        {
            try
            {
                var client = CreateClient(_apiEndPoint);
                var request = BuildUploadRequest(fileName, application.ToString(), fileBytes, uploadingUsersId, 
                    uploadingUsersIpAddr, apiKey, apiSecret, priority);

                var requestSender = new GenericRequestSender();

                var result = requestSender.SendRequest(client, request);
                if (result.StatusCode == HttpStatusCode.UnsupportedMediaType)
                {
                    // A quoted string body keeps its quotes, so they are trimmed before the text
                    // becomes the exception message; for example "\"bad type\"" becomes "bad
                    // type".
                    throw new FileUploadUnsupportedMediaException(result.Content.Trim('\"'));
                }
                else if (result.StatusCode != HttpStatusCode.Created)
                {
                    // Server error (HTTP 500) maps by default to HttpException
                    throw new HttpException((int)result.StatusCode, 
                        string.Format("The server returned a HTTP response code ({0}: {1}) rather than the expected 201: Created", 
                        (int)result.StatusCode, result.StatusCode));
                }

                // Trimming the quotes lets the Guid constructor parse a body such as "\"3f2a…\"";
                // a body that is not in a GUID format makes the constructor throw.
                return new Guid(result.Content.Trim('\"'));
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

        private IRestRequest BuildUploadRequest(string fileName, string application, byte[] fileBytes, string uploadUser, 
            string uploadIP, string key, string secret, 
            LanvalorStorage.Core.Enum.Priority priority = LanvalorStorage.Core.Enum.Priority.Normal)
        {
            var config = new ConfigReader();
            var request = new RestRequest($"/storageapi/{config.GetAPIVersion()}/file/post", Method.POST)
            {
                RequestFormat = DataFormat.Json
            };

            var securityHeaders = new SecurityHeaders(key, secret);

            request.AddHeader("API_Key", key);
            request.AddHeader("API_MAC", securityHeaders.MAC);
            request.AddHeader("API_Timestamp", securityHeaders.Timestamp);

            request.AddQueryParameter("application", application);
            request.AddQueryParameter("uploadUserId", uploadUser);
            request.AddQueryParameter("uploadUserIp", uploadIP);
            // Priority is sent as its numeric enum value, unlike application, which is sent as its
            // name.
            request.AddQueryParameter("priority", ((int)priority).ToString());

            // The file name is used both as the multipart field name and as the file name of the
            // uploaded part.
            request.AddFile(fileName, fileBytes, fileName);

            return request;
        }
    }
}
