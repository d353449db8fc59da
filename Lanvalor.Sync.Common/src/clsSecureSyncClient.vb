Imports System.Text
Imports Lanvalor.Sync.Common.LanvalorWcfService

''' <summary>
''' Sync client for services that know this device's public key: every call carries the key and a
''' token, the service's current UTC time encrypted with the AES key shared at sign-in (stored by
''' clsSyncConfig.SyncKeyExchangeAuthenticate). Tables travel deflated.
''' </summary>
Public Class clsSecureSyncClient
    Inherits clsSyncClientBase

    ''' <summary>
    ''' Like the legacy client, this reads the version on a fresh client without OpenLink, so the
    ''' call needs no AES key or token.
    ''' </summary>
    Public Overrides Function GetRemoteVersion() As String
        Dim client = NewServiceClient()
        Try
            Return Detached(Function() client.GetVersion())
        Finally
            CloseClient(client)
        End Try
    End Function

    ''' <summary>
    ''' Must run before any ...WithKey call, because it loads the public key and the token producer
    ''' into Link. Without a stored AES key for this URL, both RunSync and RunDownloadSpec stop
    ''' here.
    ''' </summary>
    Protected Overrides Function OpenLink(client As SyncServiceClient) As Boolean
        Dim aes = Config.GetLocalAes(Link.ServiceUrl)
        If aes Is Nothing Then
            WriteToLog("This device is not authenticated with the sync service: sign in first")
            Return False
        End If
        Link.Base64PublicKey = Config.GetBase64PublicKey(Link.ServiceUrl)
        ' The key is stored before GetToken is pointed at MakeToken, because MakeToken reads it on
        ' every call.
        _aes = aes
        ' Keeps the offset between the service clock and this device's clock, so tokens carry the
        ' service's time. For example, the service reads 12:00:05 UTC while the device reads
        ' 12:00:00, giving +5 s; a token made one minute later then says 12:01:05.
        Link.ServerDelta = client.GetUtcDateTime().ToUniversalTime - Date.UtcNow
        ' From here on every Remote... override in this class calls MakeToken through GetToken, so
        ' each request gets a freshly encrypted timestamp.
        Link.GetToken = AddressOf MakeToken
        Return True
    End Function

    Private _aes As System.Security.Cryptography.Aes

    ''' <summary>The service's UTC time now (ISO 8601), AES encrypted, Base64 (a fresh encryptor each time).</summary>
    Private Function MakeToken() As String
        ' Link.Encryptor is overwritten on each call and so always holds the transform used for
        ' the latest token.
        Link.Encryptor = _aes.CreateEncryptor
        ' The value keeps its UTC kind after Add, so the "o" format writes it with fractional
        ' seconds and a trailing Z.
        Dim plain As Byte() = Encoding.UTF8.GetBytes(Date.UtcNow.Add(Link.ServerDelta).ToString("o"))
        Return Convert.ToBase64String(Link.Encryptor.TransformFinalBlock(plain, 0, plain.Length))
    End Function

    Protected Overrides Function RemoteValidateClient(client As SyncServiceClient) As Integer
        ' This assembly's version goes with the identity fields. Unlike the legacy client, no
        ' GetClientID call comes first: the stored id, even 0, is sent as it is, and the answer
        ' becomes Link.ClientId.
        Return client.ValidateClientIdWithKey(Link.Base64PublicKey, Link.GetToken(), Link.ClientGuid, Link.ClientMachine, CByte(Link.ClientTypeId), Link.ClientId, Link.SyncUserId, GetType(clsSecureSyncClient).Assembly.GetName.Version)
    End Function

    Protected Overrides Function RemoteGetUploadTables(client As SyncServiceClient) As DataTable
        Return client.GetUploadTablesWithKey(Link.Base64PublicKey, Link.GetToken(), Link.ClientId, Link.SyncMode)
    End Function

    Protected Overrides Function RemoteUploadTable(client As SyncServiceClient, dtUpload As DataTable, importSp As String) As clsImportStats
        Return client.UploadTableWithKey(Link.Base64PublicKey, Link.GetToken(), CompressDataTable(dtUpload), importSp, Link.ClientId)
    End Function

    Protected Overrides Function RemoteUploadImage(client As SyncServiceClient, image As Byte(), tableName As String, rowGuid As Guid, fileName As String) As Boolean
        ' This operation also carries the row's file name, which UploadImages reads from a
        ' FileName column when the upload table has one.
        Return client.UploadImageWithFileNameAndKey(Link.Base64PublicKey, Link.GetToken(), Compress(image), image.Length, tableName, rowGuid, fileName)
    End Function

    Protected Overrides Function RemoteGetDownloadTables(client As SyncServiceClient, anchors As DataTable) As DataTable
        Return client.GetDownloadTablesFilterWithKey(Link.Base64PublicKey, Link.GetToken(), Link.ClientId, anchors, Link.SyncMode)
    End Function

    Protected Overrides Function RemoteDownloadTable(client As SyncServiceClient, selectSp As String, lastReceived As Long) As DataTable
        Return DecompressDataTable(client.DownloadTableWithKey(Link.Base64PublicKey, Link.GetToken(), selectSp, lastReceived, Link.ClientId))
    End Function

    Protected Overrides Function RemoteDownloadImage(client As SyncServiceClient, tableName As String, rowGuid As Guid, ByRef length As Integer) As Byte()
        Return client.DownloadImageWithKey(Link.Base64PublicKey, Link.GetToken(), tableName, rowGuid, length)
    End Function

    Protected Overrides Function RemoteGetAssessmentLastUpdate(client As SyncServiceClient, assessmentGuid As Guid) As Date
        Return client.GetAssessmentLastUpdateWithKey(Link.Base64PublicKey, Link.GetToken(), assessmentGuid)
    End Function

    Protected Overrides Function RemoteDownloadSpecification(client As SyncServiceClient, assessmentGuid As Guid, ByRef length As Integer) As Byte()
        Return client.DownloadSpecificationWithKey(Link.Base64PublicKey, Link.GetToken(), assessmentGuid, length)
    End Function

    Protected Overrides Sub RemoteSyncComplete(client As SyncServiceClient)
        client.SyncCompleteWithKey(Link.Base64PublicKey, Link.GetToken(), Link.ClientId, Link.SyncMode)
    End Sub
End Class
