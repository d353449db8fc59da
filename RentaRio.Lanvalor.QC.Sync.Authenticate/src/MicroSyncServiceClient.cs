using System;
using System.ServiceModel;
using System.ServiceModel.Channels;

namespace RentaRio.Lanvalor.QC.Sync.Authenticate
{
    /// <summary>
    /// Facilitates access to the QC sync service.
    /// </summary>
    public class MicroSyncServiceClient : ClientBase<IMicroSync>, IMicroSync
    {

        /// <summary>
        /// Takes the endpoint configured for IMicroSync in the application config file; WCF throws
        /// if none or more than one is configured.
        /// </summary>
        public MicroSyncServiceClient()
        {
        }

        /// <summary>
        /// The named config endpoint supplies the binding and behaviours, and remoteAddress
        /// replaces its configured address.
        /// </summary>
        public MicroSyncServiceClient(string endpointConfigurationName, string remoteAddress) :
            base(endpointConfigurationName, remoteAddress)
        {
        }

        /// <summary>
        /// Needs no config entry, since the caller supplies both binding and address.
        /// </summary>
        public MicroSyncServiceClient(Binding binding, EndpointAddress remoteAddress) :
            base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// Returns key and iv value as the Tuple Item1 and Item2 respectively.
        /// </summary>
        /// <returns>Key and iv value as the Tuple Item1 and Item2 respectively</returns>
        public Tuple<string, string> GetAesKey(string base64PublicKey, string username, string password)
        {
            return Channel.GetAesKey(base64PublicKey, username, password);
        }
        /// <summary>
        /// Obtains version information for the remote service
        /// </summary>
        public string GetVersion()
        {
            return Channel.GetVersion();
        }
        /// <summary>
        /// Verifies that the service is available
        /// </summary>
        public bool PingService()
        {
            return Channel.PingService();
        }
    }
}
