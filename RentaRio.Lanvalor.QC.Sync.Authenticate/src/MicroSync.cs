/*
 * Builds a sync service client from a URL. The scheme decides the binding: https, compared
 * case-insensitively, gets transport security and any other URL a plain BasicHttpBinding.
 */
using System;
using System.ServiceModel;

namespace RentaRio.Lanvalor.QC.Sync.Authenticate {
    internal class MicroSync {
        public MicroSyncServiceClient GetSynchronisationServer(string serviceUrl) {
            MicroSyncServiceClient client;
            if (!String.IsNullOrEmpty(serviceUrl)) {
                if (serviceUrl.ToLower().StartsWith("https")) {
                    client = new MicroSyncServiceClient(
                                                        new BasicHttpBinding(BasicHttpSecurityMode.Transport),
                                                        new EndpointAddress(serviceUrl));
                } else {
                    client = new MicroSyncServiceClient(
                                                        new BasicHttpBinding(),
                                                        new EndpointAddress(serviceUrl));
                }
            } else {
                // With a null or empty URL the client's parameterless constructor is used, so the
                // endpoint comes from however that constructor resolves it.
                client = new MicroSyncServiceClient();
            }
            return client;
        }
    }
}
