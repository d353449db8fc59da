/*
 * Declares the WCF service contract: a ping, a remote version string, and GetAesKey, which sends a
 * base64 RSA public key with a username and password and returns two strings that Program prints
 * as key and IV.
 */
using System;
using System.ServiceModel;

namespace RentaRio.Lanvalor.QC.Sync.Authenticate {
    [ServiceContract(ConfigurationName = "IMicroSync")]
    public interface IMicroSync {
        [OperationContract(Action = "http://tempuri.org/ISyncService/PingService", ReplyAction = "http://tempuri.org/ISyncService/PingServiceResponse")]
        bool PingService();

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetVersion", ReplyAction = "http://tempuri.org/ISyncService/GetVersionResponse")]
        string GetVersion();

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetAesKey", ReplyAction = "http://tempuri.org/ISyncService/GetAesKeyResponse")]
        Tuple<string, string> GetAesKey(string base64PublicKey, string username, string password);
    }
}
