// Stand-in for the Lanvalor sync WCF service (the server is not in the repo): serves the operations the
// sync clients (007 clsSecureSyncClient/clsLegacySyncClient, 006 frmDownloadSpecs, 029) call, keeping the
// central data in the central QC database (LanvalorQC, SYNC_* procedures in database/LanvalorQC/013_Sync).
// Tables travel as their XML (with schema) deflated, images and specs deflated; a token is the server's UTC
// time (ISO 8601) encrypted with the AES key handed to the device's public key in GetAesKey.
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.IO.Compression;
using System.Security.Cryptography;
using System.ServiceModel;
using System.Text;
using RentaRio.Lanvalor.QC.HelpersAndExtensions.Helpers.Security;

namespace SyncServer {
    [ServiceBehavior(InstanceContextMode = InstanceContextMode.PerCall, ConcurrencyMode = ConcurrencyMode.Multiple, IncludeExceptionDetailInFaults = true)]
    public class SyncService : ISyncService {
        public static string ConnectionString;
        public static ServerKeys Keys;
        public static readonly TimeSpan TokenWindow = TimeSpan.FromMinutes(10);

        // ---- database ----
        static SqlConnection Open() {
            var c = new SqlConnection(ConnectionString);
            c.Open();
            return c;
        }

        static SqlCommand Proc(SqlConnection c, string name, params object[] nameValues) {
            var cmd = new SqlCommand(name, c) { CommandType = CommandType.StoredProcedure };
            for (int i = 0; i < nameValues.Length; i += 2) {
                cmd.Parameters.AddWithValue("@" + nameValues[i], nameValues[i + 1] ?? DBNull.Value);
            }
            return cmd;
        }

        static DataTable Query(string name, string tableName, params object[] nameValues) {
            using (var c = Open())
            using (var da = new SqlDataAdapter(Proc(c, name, nameValues))) {
                var dt = new DataTable(tableName);
                da.Fill(dt);
                return dt;
            }
        }

        static object Scalar(string name, params object[] nameValues) {
            using (var c = Open()) {
                return Proc(c, name, nameValues).ExecuteScalar();
            }
        }

        // Only the procedures the table list names may be run by name from a device.
        static DataRow SyncTable(string procedure) {
            foreach (DataRow r in Query("SYNC_Table_List", "SyncTable", "Direction", "D", "SyncMode", 1).Rows) {
                if (string.Equals((string)r["SelectSP"], procedure, StringComparison.OrdinalIgnoreCase)
                    || string.Equals((string)r["ImportSP"], procedure, StringComparison.OrdinalIgnoreCase)) return r;
            }
            foreach (DataRow r in Query("SYNC_Table_List", "SyncTable", "Direction", "U", "SyncMode", 1).Rows) {
                if (string.Equals((string)r["ImportSP"], procedure, StringComparison.OrdinalIgnoreCase)) return r;
            }
            throw new FaultException("Unknown sync procedure: " + procedure);
        }

        // ---- compression ----
        public static byte[] Compress(byte[] data) {
            using (var output = new MemoryStream()) {
                using (var deflate = new DeflateStream(output, CompressionMode.Compress)) deflate.Write(data, 0, data.Length);
                return output.ToArray();
            }
        }

        public static byte[] Decompress(byte[] data) {
            using (var input = new MemoryStream(data))
            using (var deflate = new DeflateStream(input, CompressionMode.Decompress))
            using (var output = new MemoryStream()) {
                deflate.CopyTo(output);
                return output.ToArray();
            }
        }

        static byte[] CompressTable(DataTable dt) {
            using (var raw = new MemoryStream()) {
                dt.WriteXml(raw, XmlWriteMode.WriteSchema);
                return Compress(raw.ToArray());
            }
        }

        static DataTable DecompressTable(byte[] data) {
            var dt = new DataTable();
            using (var raw = new MemoryStream(Decompress(data))) dt.ReadXml(raw);
            return dt;
        }

        // ---- keys and tokens ----
        static Aes SharedAes(string base64PublicKey, out int userId) {
            var dt = Query("SYNC_Server_GetAesKey", "Key", "ClientPublicKey", base64PublicKey);
            if (dt.Rows.Count == 0) throw new FaultException("INVALID");
            userId = Convert.ToInt32(dt.Rows[0]["UserID"]);
            var aes = Aes.Create();
            aes.Key = Convert.FromBase64String((string)dt.Rows[0]["SharedAesKey"]);
            aes.IV = Convert.FromBase64String((string)dt.Rows[0]["SharedAesIv"]);
            return aes;
        }

        // The token must decrypt with the device's key to a time within TokenWindow of now; returns its user.
        static int CheckToken(string base64PublicKey, string token) {
            int userId;
            using (var aes = SharedAes(base64PublicKey, out userId)) {
                try {
                    var cipher = Convert.FromBase64String(token);
                    var plain = aes.CreateDecryptor().TransformFinalBlock(cipher, 0, cipher.Length);
                    var when = DateTime.Parse(Encoding.UTF8.GetString(plain), null, System.Globalization.DateTimeStyles.RoundtripKind).ToUniversalTime();
                    if ((DateTime.UtcNow - when).Duration() <= TokenWindow) return userId;
                } catch (CryptographicException) {
                } catch (FormatException) {
                }
            }
            throw new FaultException("INVALID");
        }

        // The stored hash of the user checked with 026's PasswordHasher; the user's id, or 0.
        static int CheckUser(string username, string password) {
            var dt = Query("QRY_User_HashedPassword_ByUserName", "User", "Username", username);
            if (dt.Rows.Count == 0 || dt.Rows[0]["Password"] == DBNull.Value || dt.Rows[0]["HashType"] == DBNull.Value) return 0;
            if (!new PasswordHasher().ValidatePassword(Convert.ToInt32(dt.Rows[0]["HashType"]), password, (string)dt.Rows[0]["Password"])) return 0;
            return Convert.ToInt32(Scalar("QRY_User_GetUserID", "UserName", username));
        }

        // ---- plain operations ----
        public bool PingService() { return true; }

        public string ConnectionStatus() {
            using (var c = Open()) return "Connected to " + c.Database;
        }

        public DateTime GetUtcDateTime() { return DateTime.UtcNow; }

        public string GetVersion() { return typeof(SyncService).Assembly.GetName().Version.ToString(); }

        // password: Base64 of the password RSA-OAEP encrypted to the server's public key. The AES key and IV come
        // back RSA-OAEP encrypted to the device's public key; Nothing when the sign-in fails.
        public Tuple<string, string> GetAesKey(string base64PublicKey, string username, string password) {
            string plain;
            try {
                plain = Encoding.UTF8.GetString(Keys.Rsa.Decrypt(Convert.FromBase64String(password), true));
            } catch (Exception) {
                return null;
            }
            int userId = CheckUser(username, plain);
            if (userId == 0) return null;
            using (var aes = Aes.Create())
            using (var client = new RSACryptoServiceProvider()) {
                client.ImportCspBlob(Convert.FromBase64String(base64PublicKey));
                aes.GenerateKey();
                aes.GenerateIV();
                Scalar("SYNC_Server_SetAesKey", "ClientPublicKey", base64PublicKey, "UserID", userId,
                       "SharedAesKey", Convert.ToBase64String(aes.Key), "SharedAesIv", Convert.ToBase64String(aes.IV));
                return Tuple.Create(Convert.ToBase64String(client.Encrypt(aes.Key, true)), Convert.ToBase64String(client.Encrypt(aes.IV, true)));
            }
        }

        public int AuthenticateUser(string pUserName, string pPassword) { return CheckUser(pUserName, pPassword); }

        public int GetClientID(Guid ClientGuid, string MachineName) {
            return Convert.ToInt32(Scalar("SYNC_Client_GetId", "ClientGUID", ClientGuid.ToString(), "MachineName", MachineName));
        }

        int Validate(Guid clientGuid, string machineName, byte clientType, int clientId, int userId, Version clientVersion) {
            return Convert.ToInt32(Scalar("SYNC_Client_Validate", "ClientGUID", clientGuid.ToString(), "MachineName", machineName, "ClientType", (int)clientType,
                                          "ClientID", clientId, "UserID", userId, "ClientVersion", clientVersion == null ? null : clientVersion.ToString()));
        }

        public int ValidateClientID(Guid ClientGuid, string MachineName, byte ClientType, int ClientID, int UserId) {
            return Validate(ClientGuid, MachineName, ClientType, ClientID, UserId, null);
        }

        DataTable TableList(string direction, eSyncMode mode) {
            return Query("SYNC_Table_List", direction == "U" ? "UploadTables" : "DownloadTables", "Direction", direction, "SyncMode", (int)mode);
        }

        public DataTable GetUploadTables(int ClientID, eSyncMode SyncMode) { return TableList("U", SyncMode); }

        // Each row goes to the import procedure: its parameters take the row's columns of the same name and ClientID.
        clsImportStats Import(DataTable dtUpload, string importSp, int clientId) {
            var stats = new clsImportStats { ReceivedCount = dtUpload == null ? 0 : dtUpload.Rows.Count };
            try {
                SyncTable(importSp);
                using (var c = Open()) {
                    var cmd = new SqlCommand(importSp, c) { CommandType = CommandType.StoredProcedure };
                    SqlCommandBuilder.DeriveParameters(cmd);
                    foreach (DataRow dr in dtUpload.Rows) {
                        foreach (SqlParameter p in cmd.Parameters) {
                            var name = p.ParameterName.TrimStart('@');
                            if (name == "InsertCount" || name == "UpdateCount" || name == "ReceivedAnchor") p.Direction = ParameterDirection.Output;
                            else if (name.Equals("ClientID", StringComparison.OrdinalIgnoreCase)) p.Value = clientId;
                            else if (p.Direction != ParameterDirection.ReturnValue) p.Value = dtUpload.Columns.Contains(name) ? dr[name] : DBNull.Value;
                        }
                        cmd.ExecuteNonQuery();
                        stats.InsertedCount += ToInt(cmd.Parameters["@InsertCount"].Value);
                        stats.UpdatedCount += ToInt(cmd.Parameters["@UpdateCount"].Value);
                    }
                }
            } catch (Exception ex) {
                stats.ImportError = new Exception(ex.Message);
            }
            return stats;
        }

        static int ToInt(object o) { return o == null || o == DBNull.Value ? 0 : Convert.ToInt32(o); }

        public clsImportStats UploadTable(DataTable dtUpload, string ImportSP) { return Import(dtUpload, ImportSP, 0); }
        public clsImportStats UploadTableCompressed(byte[] bytDataTable, string ImportSP) { return Import(DecompressTable(bytDataTable), ImportSP, 0); }
        public clsImportStats UploadTableNew(DataTable dtUpload, string ImportSP, int ClientID) { return Import(dtUpload, ImportSP, ClientID); }
        public clsImportStats UploadTableCompressedNew(byte[] bytDataTable, string ImportSP, int ClientID) { return Import(DecompressTable(bytDataTable), ImportSP, ClientID); }

        bool SaveImage(byte[] image, string tableName, Guid rowGuid, string fileName) {
            using (var c = Open()) {
                var cmd = Proc(c, "SYNC_Server_Import_Image", "ImageStream", image, "TableName", tableName, "GUID", rowGuid.ToString(), "FileName", fileName);
                var count = cmd.Parameters.Add("@UpdateCount", SqlDbType.Int);
                count.Direction = ParameterDirection.Output;
                cmd.ExecuteNonQuery();
                return ToInt(count.Value) > 0;
            }
        }

        public bool UploadImage(MemoryStream ImageStream, string TableName, Guid RowGuid) { return SaveImage(ImageStream.ToArray(), TableName, RowGuid, null); }
        public bool UploadImageCompressed(byte[] bytCompressed, int intUncompressedLength, string TableName, Guid RowGuid) { return SaveImage(Decompress(bytCompressed), TableName, RowGuid, null); }

        public byte[] DownloadImage(string TableName, Guid RowGuid) {
            var image = Scalar("SYNC_Image_Get", "TableName", TableName, "GUID", RowGuid.ToString());
            return image as byte[];
        }

        public byte[] DownloadImageCompressed(string TableName, Guid RowGuid, ref int intUnCompressedLength) {
            var image = DownloadImage(TableName, RowGuid);
            intUnCompressedLength = image == null ? 0 : image.Length;
            return image == null ? null : Compress(image);
        }

        public DataTable GetDownloadTables(int ClientID, eSyncMode SyncMode) { return GetDownloadTablesFilter(ClientID, null, SyncMode); }

        // The download tables with the device's anchor (LastReceived) and the rows waiting after it (RecordCount);
        // tables with nothing waiting are left out.
        public DataTable GetDownloadTablesFilter(int ClientID, DataTable ClientAnchorList, eSyncMode SyncMode) {
            var dt = TableList("D", SyncMode);
            dt.Columns.Add("LastReceived", typeof(long));
            dt.Columns.Add("RecordCount", typeof(int));
            foreach (DataRow r in dt.Rows) {
                long anchor = 0;
                if (ClientAnchorList != null) {
                    foreach (DataRow a in ClientAnchorList.Rows) {
                        if (string.Equals(a["TableName"].ToString(), r["TableName"].ToString(), StringComparison.OrdinalIgnoreCase)) anchor = Convert.ToInt64(a["LastReceived"]);
                    }
                }
                r["LastReceived"] = anchor;
                r["RecordCount"] = GetDownloadRecordCount((string)r["SelectSP"], anchor, ClientID);
            }
            foreach (DataRow r in dt.Select("RecordCount = 0")) dt.Rows.Remove(r);
            dt.AcceptChanges();
            return dt;
        }

        DataTable Select(string selectSp, long lastReceived, int clientId, int batchSize) {
            var table = SyncTable(selectSp);
            return Query(selectSp, (string)table["TableName"], "LastReceived", lastReceived, "ClientID", clientId,
                         "BatchSize", batchSize > 0 ? batchSize : Convert.ToInt32(table["BatchSize"]));
        }

        public int GetDownloadRecordCount(string SelectSP, long LastReceived, int ClientID) { return Select(SelectSP, LastReceived, ClientID, int.MaxValue).Rows.Count; }
        public DataTable DownloadTable(string SelectSP, long LastReceived) { return Select(SelectSP, LastReceived, 0, 0); }
        public byte[] DownloadTableCompressed(string SelectSP, long LastReceived) { return CompressTable(DownloadTable(SelectSP, LastReceived)); }
        public DataTable DownloadTableNew(string SelectSP, long LastReceived, int ClientID) { return Select(SelectSP, LastReceived, ClientID, 0); }
        public byte[] DownloadTableCompressedNew(string SelectSP, long LastReceived, int ClientID) { return CompressTable(DownloadTableNew(SelectSP, LastReceived, ClientID)); }

        public DateTime GetAssessmentLastUpdate(Guid AssessmentGuid) {
            var dt = Query("SYNC_Spec_Get", "Spec", "AssessmentGUID", AssessmentGuid.ToString());
            return dt.Rows.Count == 0 || dt.Rows[0]["LastUpdate"] == DBNull.Value ? DateTime.MinValue : Convert.ToDateTime(dt.Rows[0]["LastUpdate"]);
        }

        public byte[] DownloadSpecification(Guid AssessmentGuid, ref int intUnCompressedLength) {
            var dt = Query("SYNC_Spec_Get", "Spec", "AssessmentGUID", AssessmentGuid.ToString());
            var pdf = dt.Rows.Count == 0 ? null : dt.Rows[0]["SpecReport"] as byte[];
            intUnCompressedLength = pdf == null ? 0 : pdf.Length;
            return pdf == null ? null : Compress(pdf);
        }

        public void SyncComplete(int ClientID, eSyncMode SyncMode) {
            Scalar("SYNC_Client_SyncComplete", "ClientID", ClientID, "SyncMode", (int)SyncMode);
        }

        // ---- operations with the device's key and token ----
        public int ValidateClientIdWithKey(string base64PublicKey, string token, Guid clientGuid, string machineName, byte clientType, int clientId, int userId, Version clientVersion) {
            int keyUser = CheckToken(base64PublicKey, token);
            return Validate(clientGuid, machineName, clientType, clientId, userId > 0 ? userId : keyUser, clientVersion);
        }

        public DataTable GetUploadTablesWithKey(string base64PublicKey, string token, int clientId, eSyncMode syncMode) {
            CheckToken(base64PublicKey, token);
            return GetUploadTables(clientId, syncMode);
        }

        public clsImportStats UploadTableWithKey(string base64PublicKey, string token, byte[] bytDataTable, string importSp, int clientId) {
            CheckToken(base64PublicKey, token);
            return UploadTableCompressedNew(bytDataTable, importSp, clientId);
        }

        public bool UploadImageWithKey(string base64PublicKey, string token, byte[] bytCompressed, int intUncompressedLength, string tableName, Guid rowGuid) {
            CheckToken(base64PublicKey, token);
            return SaveImage(Decompress(bytCompressed), tableName, rowGuid, null);
        }

        public bool UploadImageWithFileNameAndKey(string base64PublicKey, string token, byte[] bytCompressed, int intUncompressedLength, string tableName, Guid rowGuid, string fileName) {
            CheckToken(base64PublicKey, token);
            return SaveImage(Decompress(bytCompressed), tableName, rowGuid, fileName);
        }

        public byte[] DownloadImageWithKey(string base64PublicKey, string token, string tableName, Guid rowGuid, ref int uncompressedLength) {
            CheckToken(base64PublicKey, token);
            return DownloadImageCompressed(tableName, rowGuid, ref uncompressedLength);
        }

        public DataTable GetDownloadTablesFilterWithKey(string base64PublicKey, string token, int clientId, DataTable clientAnchorList, eSyncMode syncMode) {
            CheckToken(base64PublicKey, token);
            return GetDownloadTablesFilter(clientId, clientAnchorList, syncMode);
        }

        public int GetDownloadRecordCountWithKey(string base64PublicKey, string token, string selectSp, long lastReceived, int clientId) {
            CheckToken(base64PublicKey, token);
            return GetDownloadRecordCount(selectSp, lastReceived, clientId);
        }

        public byte[] DownloadTableWithKey(string base64PublicKey, string token, string selectSp, long lastReceived, int clientID) {
            CheckToken(base64PublicKey, token);
            return DownloadTableCompressedNew(selectSp, lastReceived, clientID);
        }

        public DateTime GetAssessmentLastUpdateWithKey(string base64PublicKey, string token, Guid assessmentGuid) {
            CheckToken(base64PublicKey, token);
            return GetAssessmentLastUpdate(assessmentGuid);
        }

        public byte[] DownloadSpecificationWithKey(string base64PublicKey, string token, Guid assessmentGuid, ref int uncompressedLength) {
            CheckToken(base64PublicKey, token);
            return DownloadSpecification(assessmentGuid, ref uncompressedLength);
        }

        public void SyncCompleteWithKey(string base64PublicKey, string token, int clientId, eSyncMode syncMode) {
            CheckToken(base64PublicKey, token);
            SyncComplete(clientId, syncMode);
        }
    }
}
