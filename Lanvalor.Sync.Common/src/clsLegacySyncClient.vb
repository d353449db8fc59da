Imports Lanvalor.Sync.Common.LanvalorWcfService

''' <summary>
''' Sync client for services without the key exchange: the plain operations, identified by the
''' client id the service hands out for this device's GUID. Tables travel deflated.
''' </summary>
Public Class clsLegacySyncClient
    Inherits clsSyncClientBase

    ''' <summary>
    ''' Opens its own client rather than going through OpenLink, so the version can be read before
    ''' any link is set up. The call runs outside the caller's synchronization context, and the
    ''' client is closed, or aborted if faulted, whatever happens.
    ''' </summary>
    Public Overrides Function GetRemoteVersion() As String
        Dim client = NewServiceClient()
        Try
            Return Detached(Function() client.ConnectionStatus())
        Finally
            CloseClient(client)
        End Try
    End Function

    ''' <summary>
    ''' The plain operations need no key or token, so a successful ping is all this link needs
    ''' before RunSync validates the client.
    ''' </summary>
    Protected Overrides Function OpenLink(client As SyncServiceClient) As Boolean
        Return client.PingService()
    End Function

    Protected Overrides Function RemoteValidateClient(client As SyncServiceClient) As Integer
        ' A client id of 0 or less means none is known yet, so one is first asked for by GUID and
        ' machine name. The validated id returned below then replaces Link.ClientId in RunSync and
        ' must be positive for the run to go on.
        If Link.ClientId <= 0 Then Link.ClientId = client.GetClientID(Link.ClientGuid, Link.ClientMachine)
        Return client.ValidateClientID(Link.ClientGuid, Link.ClientMachine, CByte(Link.ClientTypeId), Link.ClientId, Link.SyncUserId)
    End Function

    Protected Overrides Function RemoteGetUploadTables(client As SyncServiceClient) As DataTable
        Return client.GetUploadTables(Link.ClientId, Link.SyncMode)
    End Function

    Protected Overrides Function RemoteUploadTable(client As SyncServiceClient, dtUpload As DataTable, importSp As String) As clsImportStats
        ' The rows travel as deflated XML with their schema, and importSp names the server
        ' procedure that imports them for this client id.
        Return client.UploadTableCompressedNew(CompressDataTable(dtUpload), importSp, Link.ClientId)
    End Function

    Protected Overrides Function RemoteUploadImage(client As SyncServiceClient, image As Byte(), tableName As String, rowGuid As Guid, fileName As String) As Boolean
        ' The original byte count goes beside the deflated bytes, just as a download hands the
        ' count back ByRef for DecompressImage.
        Return client.UploadImageCompressed(Compress(image), image.Length, tableName, rowGuid)
    End Function

    Protected Overrides Function RemoteGetDownloadTables(client As SyncServiceClient, anchors As DataTable) As DataTable
        Return client.GetDownloadTablesFilter(Link.ClientId, anchors, Link.SyncMode)
    End Function

    Protected Overrides Function RemoteDownloadTable(client As SyncServiceClient, selectSp As String, lastReceived As Long) As DataTable
        ' DecompressDataTable gives Nothing when no bytes come back, and DownloadChanges counts
        ' that as 0 rows.
        Return DecompressDataTable(client.DownloadTableCompressedNew(selectSp, lastReceived, Link.ClientId))
    End Function

    Protected Overrides Function RemoteDownloadImage(client As SyncServiceClient, tableName As String, rowGuid As Guid, ByRef length As Integer) As Byte()
        ' The bytes stay deflated here; length comes back ByRef with the uncompressed size, and
        ' DownloadImage skips the image when it is 0.
        Return client.DownloadImageCompressed(tableName, rowGuid, length)
    End Function

    Protected Overrides Function RemoteGetAssessmentLastUpdate(client As SyncServiceClient, assessmentGuid As Guid) As Date
        Return client.GetAssessmentLastUpdate(assessmentGuid)
    End Function

    Protected Overrides Function RemoteDownloadSpecification(client As SyncServiceClient, assessmentGuid As Guid, ByRef length As Integer) As Byte()
        Return client.DownloadSpecification(assessmentGuid, length)
    End Function

    Protected Overrides Sub RemoteSyncComplete(client As SyncServiceClient)
        ' RunSync reaches this only after uploads and downloads ended without an exception, and it
        ' stamps the last sync dates after it.
        client.SyncComplete(Link.ClientId, Link.SyncMode)
    End Sub
End Class
