using RestSharp;

namespace LanvalorStorage.ClientLibrary
{
    public class GenericRequestSender
    {
        // Introduced to make testing easier and to allow future changes to "sending" code
        public IRestResponse SendRequest(IRestClient client, IRestRequest request)
        {
            // Just need to send request
            // Leave processing response until outside the client
            return client.Execute(request);
        }
    }
}
