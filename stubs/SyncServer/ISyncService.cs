// Stand-in for the Lanvalor sync WCF service's contract (ISyncService), as the clients' proxies
// (*/LanvalorWcfService/Reference.vb) call it: same Actions, parameter names and data contracts.
using System;
using System.Data;
using System.IO;
using System.Runtime.Serialization;
using System.ServiceModel;

[DataContract(Name = "eSyncMode", Namespace = "http://schemas.datacontract.org/2004/07/")]
public enum eSyncMode {
    [EnumMember] LightSync = 0,
    [EnumMember] FullSync = 1,
}

[DataContract(Name = "clsImportStats", Namespace = "http://schemas.datacontract.org/2004/07/")]
public class clsImportStats {
    [DataMember] public Exception ImportError { get; set; }
    [DataMember] public int InsertedCount { get; set; }
    [DataMember] public int ReceivedCount { get; set; }
    [DataMember] public int UpdatedCount { get; set; }
    [DataMember] public Exception UploadError { get; set; }
}

namespace SyncServer {
    [ServiceContract(Namespace = "http://tempuri.org/", Name = "ISyncService")]
    public interface ISyncService {
        [OperationContract(Action = "http://tempuri.org/ISyncService/PingService", ReplyAction = "http://tempuri.org/ISyncService/PingServiceResponse")]
        bool PingService();

        [OperationContract(Action = "http://tempuri.org/ISyncService/ConnectionStatus", ReplyAction = "http://tempuri.org/ISyncService/ConnectionStatusResponse")]
        string ConnectionStatus();

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetUtcDateTime", ReplyAction = "http://tempuri.org/ISyncService/GetUtcDateTimeResponse")]
        DateTime GetUtcDateTime();

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetVersion", ReplyAction = "http://tempuri.org/ISyncService/GetVersionResponse")]
        string GetVersion();

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetAesKey", ReplyAction = "http://tempuri.org/ISyncService/GetAesKeyResponse")]
        Tuple<string, string> GetAesKey(string base64PublicKey, string username, string password);

        [OperationContract(Action = "http://tempuri.org/ISyncService/ValidateClientIdWithKey", ReplyAction = "http://tempuri.org/ISyncService/ValidateClientIdWithKeyResponse")]
        int ValidateClientIdWithKey(string base64PublicKey, string token, Guid clientGuid, string machineName, byte clientType, int clientId, int userId, Version clientVersion);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetUploadTablesWithKey", ReplyAction = "http://tempuri.org/ISyncService/GetUploadTablesWithKeyResponse")]
        DataTable GetUploadTablesWithKey(string base64PublicKey, string token, int clientId, eSyncMode syncMode);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadTableWithKey", ReplyAction = "http://tempuri.org/ISyncService/UploadTableWithKeyResponse")]
        clsImportStats UploadTableWithKey(string base64PublicKey, string token, byte[] bytDataTable, string importSp, int clientId);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadImageWithKey", ReplyAction = "http://tempuri.org/ISyncService/UploadImageWithKeyResponse")]
        bool UploadImageWithKey(string base64PublicKey, string token, byte[] bytCompressed, int intUncompressedLength, string tableName, Guid rowGuid);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadImageWithFileNameAndKey", ReplyAction = "http://tempuri.org/ISyncService/UploadImageWithFileNameAndKeyResponse")]
        bool UploadImageWithFileNameAndKey(string base64PublicKey, string token, byte[] bytCompressed, int intUncompressedLength, string tableName, Guid rowGuid, string fileName);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadImageWithKey", ReplyAction = "http://tempuri.org/ISyncService/DownloadImageWithKeyResponse")]
        byte[] DownloadImageWithKey(string base64PublicKey, string token, string tableName, Guid rowGuid, ref int uncompressedLength);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetDownloadTablesFilterWithKey", ReplyAction = "http://tempuri.org/ISyncService/GetDownloadTablesFilterWithKeyResponse")]
        DataTable GetDownloadTablesFilterWithKey(string base64PublicKey, string token, int clientId, DataTable clientAnchorList, eSyncMode syncMode);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetDownloadRecordCountWithKey", ReplyAction = "http://tempuri.org/ISyncService/GetDownloadRecordCountWithKeyResponse")]
        int GetDownloadRecordCountWithKey(string base64PublicKey, string token, string selectSp, long lastReceived, int clientId);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadTableWithKey", ReplyAction = "http://tempuri.org/ISyncService/DownloadTableWithKeyResponse")]
        byte[] DownloadTableWithKey(string base64PublicKey, string token, string selectSp, long lastReceived, int clientID);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetAssessmentLastUpdateWithKey", ReplyAction = "http://tempuri.org/ISyncService/GetAssessmentLastUpdateWithKeyResponse")]
        DateTime GetAssessmentLastUpdateWithKey(string base64PublicKey, string token, Guid assessmentGuid);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadSpecificationWithKey", ReplyAction = "http://tempuri.org/ISyncService/DownloadSpecificationWithKeyResponse")]
        byte[] DownloadSpecificationWithKey(string base64PublicKey, string token, Guid assessmentGuid, ref int uncompressedLength);

        [OperationContract(Action = "http://tempuri.org/ISyncService/SyncCompleteWithKey", ReplyAction = "http://tempuri.org/ISyncService/SyncCompleteWithKeyResponse")]
        void SyncCompleteWithKey(string base64PublicKey, string token, int clientId, eSyncMode syncMode);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetClientID", ReplyAction = "http://tempuri.org/ISyncService/GetClientIDResponse")]
        int GetClientID(Guid ClientGuid, string MachineName);

        [OperationContract(Action = "http://tempuri.org/ISyncService/ValidateClientID", ReplyAction = "http://tempuri.org/ISyncService/ValidateClientIDResponse")]
        int ValidateClientID(Guid ClientGuid, string MachineName, byte ClientType, int ClientID, int UserId);

        [OperationContract(Action = "http://tempuri.org/ISyncService/AuthenticateUser", ReplyAction = "http://tempuri.org/ISyncService/AuthenticateUserResponse")]
        int AuthenticateUser(string pUserName, string pPassword);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetUploadTables", ReplyAction = "http://tempuri.org/ISyncService/GetUploadTablesResponse")]
        DataTable GetUploadTables(int ClientID, eSyncMode SyncMode);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadTable", ReplyAction = "http://tempuri.org/ISyncService/UploadTableResponse")]
        clsImportStats UploadTable(DataTable dtUpload, string ImportSP);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadTableCompressed", ReplyAction = "http://tempuri.org/ISyncService/UploadTableCompressedResponse")]
        clsImportStats UploadTableCompressed(byte[] bytDataTable, string ImportSP);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadTableNew", ReplyAction = "http://tempuri.org/ISyncService/UploadTableNewResponse")]
        clsImportStats UploadTableNew(DataTable dtUpload, string ImportSP, int ClientID);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadTableCompressedNew", ReplyAction = "http://tempuri.org/ISyncService/UploadTableCompressedNewResponse")]
        clsImportStats UploadTableCompressedNew(byte[] bytDataTable, string ImportSP, int ClientID);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadImage", ReplyAction = "http://tempuri.org/ISyncService/UploadImageResponse")]
        bool UploadImage(MemoryStream ImageStream, string TableName, Guid RowGuid);

        [OperationContract(Action = "http://tempuri.org/ISyncService/UploadImageCompressed", ReplyAction = "http://tempuri.org/ISyncService/UploadImageCompressedResponse")]
        bool UploadImageCompressed(byte[] bytCompressed, int intUncompressedLength, string TableName, Guid RowGuid);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadImage", ReplyAction = "http://tempuri.org/ISyncService/DownloadImageResponse")]
        byte[] DownloadImage(string TableName, Guid RowGuid);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadImageCompressed", ReplyAction = "http://tempuri.org/ISyncService/DownloadImageCompressedResponse")]
        byte[] DownloadImageCompressed(string TableName, Guid RowGuid, ref int intUnCompressedLength);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetDownloadTables", ReplyAction = "http://tempuri.org/ISyncService/GetDownloadTablesResponse")]
        DataTable GetDownloadTables(int ClientID, eSyncMode SyncMode);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetDownloadTablesFilter", ReplyAction = "http://tempuri.org/ISyncService/GetDownloadTablesFilterResponse")]
        DataTable GetDownloadTablesFilter(int ClientID, DataTable ClientAnchorList, eSyncMode SyncMode);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadTableCompressed", ReplyAction = "http://tempuri.org/ISyncService/DownloadTableCompressedResponse")]
        byte[] DownloadTableCompressed(string SelectSP, long LastReceived);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadTable", ReplyAction = "http://tempuri.org/ISyncService/DownloadTableResponse")]
        DataTable DownloadTable(string SelectSP, long LastReceived);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetDownloadRecordCount", ReplyAction = "http://tempuri.org/ISyncService/GetDownloadRecordCountResponse")]
        int GetDownloadRecordCount(string SelectSP, long LastReceived, int ClientID);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadTableCompressedNew", ReplyAction = "http://tempuri.org/ISyncService/DownloadTableCompressedNewResponse")]
        byte[] DownloadTableCompressedNew(string SelectSP, long LastReceived, int ClientID);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadTableNew", ReplyAction = "http://tempuri.org/ISyncService/DownloadTableNewResponse")]
        DataTable DownloadTableNew(string SelectSP, long LastReceived, int ClientID);

        [OperationContract(Action = "http://tempuri.org/ISyncService/GetAssessmentLastUpdate", ReplyAction = "http://tempuri.org/ISyncService/GetAssessmentLastUpdateResponse")]
        DateTime GetAssessmentLastUpdate(Guid AssessmentGuid);

        [OperationContract(Action = "http://tempuri.org/ISyncService/DownloadSpecification", ReplyAction = "http://tempuri.org/ISyncService/DownloadSpecificationResponse")]
        byte[] DownloadSpecification(Guid AssessmentGuid, ref int intUnCompressedLength);

        [OperationContract(Action = "http://tempuri.org/ISyncService/SyncComplete", ReplyAction = "http://tempuri.org/ISyncService/SyncCompleteResponse")]
        void SyncComplete(int ClientID, eSyncMode SyncMode);
    }
}
