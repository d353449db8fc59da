Imports System.Text
Imports System.IO
Imports System.IO.Compression
Imports System.Data.SqlClient
Imports Lanvalor.QC.Common
Imports Lanvalor.Sync.Common.LanvalorWcfService

''' <summary>
''' The sync run shared by the secure and the legacy client: upload the local changes table by
''' table, download the server's changes table by table from the stored anchors, run the signed
''' mobile commands, then tell the server the sync is complete. The two clients differ only in how
''' they reach the service (the ...WithKey operations with a token, or the plain ones).
''' </summary>
Public MustInherit Class clsSyncClientBase
    Implements ISyncClient

    ''' <summary>Downloaded table whose rows are signed maintenance commands for this device.</summary>
    Public Const MobileCommandTable As String = "SYNC_MobileCommand"

    ''' <summary>
    ''' RunSync never resets this log, so entries from earlier runs stay until a caller replaces it;
    ''' the other two builders are replaced at the start of each run.
    ''' </summary>
    Public Property SyncTextLog As New StringBuilder Implements ISyncClient.SyncTextLog
    Public Property SyncWarnings As New StringBuilder Implements ISyncClient.SyncWarnings
    Public Property SyncDownloadsRemainingText As New StringBuilder Implements ISyncClient.SyncDownloadsRemainingText
    ''' <summary>
    ''' Raised after every log line, warning and progress change, so a listener can refresh from
    ''' SyncTextLog, SyncWarnings and Progress.
    ''' </summary>
    Public Event SyncProgress() Implements ISyncClient.SyncProgress
    Public Property SyncServiceGuid As Guid Implements ISyncClient.SyncServiceGuid
    Public Property Progress As Single Implements ISyncClient.Progress
    Public Property UserId As Integer Implements ISyncClient.UserId
    Public Property SubscriptionCount As Integer Implements ISyncClient.SubscriptionCount
    ''' <summary>Nothing lets the schedule decide: full when the full sync is due, else light.</summary>
    Public Property SyncMode As eSyncMode? Implements ISyncClient.SyncMode

    Private _cnn As SqlConnection
    Public Property DatabaseConnection As SqlConnection Implements ISyncClient.DatabaseConnection
        Get
            ' When no connection was set, the application's shared one is taken. Any connection
            ' that is found closed is reopened here, so every Local... helper gets an open
            ' connection.
            If _cnn Is Nothing AndAlso SystemGlobals.myDb IsNot Nothing Then _cnn = SystemGlobals.myDb.cnn
            If _cnn IsNot Nothing AndAlso _cnn.State = ConnectionState.Closed Then _cnn.Open()
            Return _cnn
        End Get
        Set(value As SqlConnection)
            _cnn = value
        End Set
    End Property

    ''' <summary>
    ''' Link is the state shared between RunSync, OpenLink and the Remote... overrides: identity,
    ''' mode, URL, and for the secure client the key and token producer.
    ''' </summary>
    Protected Link As New SyncLinkData
    Protected Config As New clsSyncConfig
    Protected Log As New clsSyncLog

    Protected Sub New()
        ' Concatenation turns a Nothing setting into a String, so the later StartsWith and
        ' IsNullOrEmpty checks on ServiceUrl never see Nothing.
        Link.ServiceUrl = Config.GetConfigSetting("Sync_ServiceURL", SystemGlobals.myReg) & ""
    End Sub

#Region " Transport (one per client) "
    Public MustOverride Function GetRemoteVersion() As String Implements ISyncClient.GetRemoteVersion
    ''' <summary>Makes the link ready for the ...WithKey calls or the plain ones.</summary>
    Protected MustOverride Function OpenLink(client As SyncServiceClient) As Boolean
    ''' <summary>
    ''' Returns the client id the service accepts; RunSync treats 0 or less as a refusal and stops
    ''' before any upload.
    ''' </summary>
    Protected MustOverride Function RemoteValidateClient(client As SyncServiceClient) As Integer
    Protected MustOverride Function RemoteGetUploadTables(client As SyncServiceClient) As DataTable
    Protected MustOverride Function RemoteUploadTable(client As SyncServiceClient, dtUpload As DataTable, importSp As String) As clsImportStats
    Protected MustOverride Function RemoteUploadImage(client As SyncServiceClient, image As Byte(), tableName As String, rowGuid As Guid, fileName As String) As Boolean
    Protected MustOverride Function RemoteGetDownloadTables(client As SyncServiceClient, anchors As DataTable) As DataTable
    Protected MustOverride Function RemoteDownloadTable(client As SyncServiceClient, selectSp As String, lastReceived As Long) As DataTable
    Protected MustOverride Function RemoteDownloadImage(client As SyncServiceClient, tableName As String, rowGuid As Guid, ByRef length As Integer) As Byte()
    Protected MustOverride Function RemoteGetAssessmentLastUpdate(client As SyncServiceClient, assessmentGuid As Guid) As Date
    Protected MustOverride Function RemoteDownloadSpecification(client As SyncServiceClient, assessmentGuid As Guid, ByRef length As Integer) As Byte()
    Protected MustOverride Sub RemoteSyncComplete(client As SyncServiceClient)
#End Region

    ''' <summary>
    ''' A basicHttp client for the service URL (transport security for https), sized for whole
    ''' tables and images, so any host (Sync Config, QC Mobile, the service) can sync without an
    ''' endpoint in its own configuration.
    ''' </summary>
    Protected Function NewServiceClient() As SyncServiceClient
        ' A URL starting with https, in any letter case, gets transport security; any other scheme
        ' is sent unsecured.
        Dim binding As New System.ServiceModel.BasicHttpBinding(If(Link.ServiceUrl.StartsWith("https", StringComparison.OrdinalIgnoreCase), System.ServiceModel.BasicHttpSecurityMode.Transport, System.ServiceModel.BasicHttpSecurityMode.None))
        ' The limits are raised to the maximum because a whole deflated table or image travels in
        ' one message, and the binding's default limits would reject large ones.
        binding.MaxReceivedMessageSize = Integer.MaxValue
        binding.ReaderQuotas.MaxArrayLength = Integer.MaxValue
        binding.ReaderQuotas.MaxStringContentLength = Integer.MaxValue
        ' Ten minutes in each direction gives a large table upload or a server import time to
        ' finish before WCF times out.
        binding.SendTimeout = TimeSpan.FromMinutes(10)
        binding.ReceiveTimeout = TimeSpan.FromMinutes(10)
        Return New SyncServiceClient(binding, New System.ServiceModel.EndpointAddress(Link.ServiceUrl))
    End Function

    Protected Sub CloseClient(client As SyncServiceClient)
        Try
            ' A faulted channel cannot be closed gracefully, so it is aborted. Close on any other
            ' state can still throw, for example on a timeout, and the catch aborts then, so this
            ' method raises nothing.
            If client.State = System.ServiceModel.CommunicationState.Faulted Then client.Abort() Else client.Close()
        Catch
            client.Abort()
        End Try
    End Sub

    Public Function PingServer(Optional serviceUrl As String = "") As Boolean Implements ISyncClient.PingServer
        ' A non-empty argument replaces the link's URL for every later call on this instance,
        ' including the next sync.
        If Not String.IsNullOrEmpty(serviceUrl) Then Link.ServiceUrl = serviceUrl
        ' With no URL at all, nothing is contacted and the ping answers False.
        If String.IsNullOrEmpty(Link.ServiceUrl) Then Return False
        Dim client = NewServiceClient()
        Try
            Return Detached(Function() client.PingService())
        Catch ex As Exception
            ' Any exception, such as an unreachable host, is logged as a warning and turned into
            ' False rather than thrown.
            Log.SaveErrorLogEntry(ex, "SyncClient PingServer " & Link.ServiceUrl, eErrorLevel.Warning)
            Return False
        Finally
            CloseClient(client)
        End Try
    End Function

    Public Sub WriteToLog(strMessage As String) Implements ISyncClient.WriteToLog
        ' Each entry starts with the local time in 24-hour form, for example "14:03:27 Sync
        ' complete", and is also saved to the log with level "I".
        SyncTextLog.AppendLine(Format(Now, "HH:mm:ss") & " " & strMessage)
        Log.SaveLogEntry("I", strMessage)
        RaiseEvent SyncProgress()
    End Sub

    Private Sub Warn(strMessage As String)
        ' A warning lands in SyncWarnings, which RunSync empties each run, in the running text log
        ' with a WARNING prefix, and in the saved log with level "E".
        SyncWarnings.AppendLine(strMessage)
        SyncTextLog.AppendLine(Format(Now, "HH:mm:ss") & " WARNING: " & strMessage)
        Log.SaveLogEntry("E", strMessage)
        RaiseEvent SyncProgress()
    End Sub

    Private Sub SetProgress(value As Single)
        ' The value is clamped to 0..100, so 120 becomes 100 and -5 becomes 0. CInt rounds half to
        ' even, so 52.5 is saved as 52; RunSync finally overwrites the setting with -1.
        Progress = Math.Max(0, Math.Min(100, value))
        Config.SaveConfigSetting("Sync_Progress", CStr(CInt(Progress)))
        RaiseEvent SyncProgress()
    End Sub

#Region " Client identity and schedule "
    Public Function GetMyClientId() As Integer Implements ISyncClient.GetMyClientId
        ' RunSync saves the validated id under this setting after every accepted validation, so
        ' the next run starts from it.
        Return CInt(SystemGlobals.NullToZero(Config.GetConfigSetting("Sync_ClientId")))
    End Function

    Public Function GetMyClientType() As Byte Implements ISyncClient.GetMyClientType
        ' CByte throws OverflowException for a stored value above 255 or below 0.
        Return CByte(SystemGlobals.NullToZero(Config.GetConfigSetting("Sync_ClientType")))
    End Function

    Public Function GetMyUserId() As Integer Implements ISyncClient.GetMyUserId
        ' A positive UserId set on the instance wins; otherwise the id stored in the config is
        ' used.
        If UserId > 0 Then Return UserId
        Return CInt(SystemGlobals.NullToZero(Config.GetConfigSetting("Sync_UserId")))
    End Function

    ''' <summary>The device's own id, made once and kept in the config.</summary>
    Protected Function GetMyClientGuid() As Guid
        Dim stored As String = SystemGlobals.ConvString(Config.GetConfigSetting("Sync_ClientGuid"))
        Dim result As Guid
        ' An absent or unparsable stored value yields a new GUID that is saved at once, so later
        ' runs report the same id.
        If Not Guid.TryParse(stored, result) Then
            result = Guid.NewGuid
            Config.SaveConfigSetting("Sync_ClientGuid", result.ToString)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Last sync plus the configured period: Sync_CheckEvery units of Sync_CheckInterval (0 minute,
    ''' 1 hour), or the Sync_Full_ pair (0 minute, 1 hour, 2 day). Now when never synced.
    ''' </summary>
    Public Function GetNextSyncDate(blnFull As Boolean) As Date Implements ISyncClient.GetNextSyncDate
        ' With blnFull True the settings read are Sync_Full_LastSync, Sync_Full_CheckEvery and
        ' Sync_Full_CheckInterval; with False they are the same names under Sync_.
        Dim prefix As String = If(blnFull, "Sync_Full_", "Sync_")
        Dim lastSync As Object = Config.GetConfigSetting(prefix & "LastSync")
        ' A missing or unparsable last sync makes the sync due immediately.
        If SystemGlobals.IsNull(lastSync) OrElse Not IsDate(lastSync) Then Return Now
        Dim every As Integer = CInt(SystemGlobals.NullToZero(Config.GetConfigSetting(prefix & "CheckEvery")))
        ' For example, a last sync at 10:00 with CheckEvery 3 gives 10:03 for interval 0 and 13:00
        ' for interval 1. Any other interval value, not only 2, counts as days.
        Select Case CInt(SystemGlobals.NullToZero(Config.GetConfigSetting(prefix & "CheckInterval")))
            Case 0 : Return CDate(lastSync).AddMinutes(every)
            Case 1 : Return CDate(lastSync).AddHours(every)
            Case Else : Return CDate(lastSync).AddDays(every)
        End Select
    End Function

    ''' <summary>Rows of the local subscriptions (what this device receives).</summary>
    Public Function GetSubscriptions() As DataTable Implements ISyncClient.GetSubscriptions
        Dim dt As DataTable = LocalQuery("SYNC_Subscription_List")
        ' RunSync calls this after each successful sync, which keeps SubscriptionCount current.
        SubscriptionCount = If(dt Is Nothing, 0, dt.Rows.Count)
        Return dt
    End Function
#End Region

#Region " Sync "
    Public Function Sync() As Boolean Implements ISyncClient.Sync
        ' The whole run, including every service call and local procedure, executes without the
        ' caller's synchronization context.
        Return Detached(AddressOf RunSync)
    End Function

    ''' <summary>
    ''' Runs the service calls with no synchronization context: the callers sync on their UI thread,
    ''' where a WCF call that hands its reply to that thread's context would wait on itself.
    ''' </summary>
    Protected Shared Function Detached(Of T)(work As Func(Of T)) As T
        Dim context = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Try
            Return work()
        Finally
            ' The earlier context is put back in Finally, so the caller's thread gets its context
            ' back even when the work throws.
            Threading.SynchronizationContext.SetSynchronizationContext(context)
        End Try
    End Function

    Private Function RunSync() As Boolean
        ' An explicit SyncMode wins. Otherwise the run is full once the next full sync date is now
        ' or past, for example a full sync last made two days ago with a one-day period, and light
        ' before that.
        Dim mode As eSyncMode = If(SyncMode.HasValue, SyncMode.Value, If(GetNextSyncDate(True) <= Now, eSyncMode.FullSync, eSyncMode.LightSync))
        Link.SyncMode = mode
        ' Warnings and the remaining-download text belong to this run only, so they start empty;
        ' the text log keeps growing.
        SyncWarnings = New StringBuilder
        SyncDownloadsRemainingText = New StringBuilder
        Dim client As SyncServiceClient = Nothing
        Try
            SetProgress(0)
            WriteToLog(String.Format("{0} started with {1}", If(mode = eSyncMode.FullSync, "Full sync", "Light sync"), Link.ServiceUrl))
            client = NewServiceClient()
            ' OpenLink has to run before validation, because the secure client sets the public key
            ' and the token producer there.
            If Not OpenLink(client) Then
                WriteToLog("Unable to open a link to the sync service")
                Return False
            End If
            Link.ClientGuid = GetMyClientGuid()
            Link.ClientMachine = Environment.MachineName
            Link.ClientTypeId = GetMyClientType()
            Link.SyncUserId = GetMyUserId()
            ' The stored id is loaded first so the override can send it. The service's answer then
            ' replaces it, and an answer of 0 or less stops the run before anything is uploaded.
            Link.ClientId = GetMyClientId()
            Link.ClientId = RemoteValidateClient(client)
            If Not Link.IsValid Then
                WriteToLog("The sync service refused this client")
                Return False
            End If
            ' The accepted id is kept both in the config, for GetMyClientId, and with the GUID in
            ' the local database.
            Config.SaveConfigSetting("Sync_ClientId", CStr(Link.ClientId))
            LocalExecute("SYNC_ClientGuid_Save", New SqlParameter("@ClientID", Link.ClientId), New SqlParameter("@ClientGuid", Link.ClientGuid.ToString))
            WriteToLog("Client id: " & Link.ClientId)
            SetProgress(10)

            ' Uploads always run before downloads. Progress moves through 10–50 for uploads and
            ' 50–95 for downloads, and the final steps bring it to 100.
            UploadChanges(client)
            SetProgress(50)
            DownloadChanges(client)
            SetProgress(95)

            ' This is reached only when no exception escaped the uploads and downloads; per-table
            ' and per-row failures are warnings and do not prevent it.
            RemoteSyncComplete(client)
            ' Both stamps share one string, so the light and full schedules count from the same
            ' moment; the full stamp moves only after a full run.
            Dim stamp As String = Now.ToString("yyyy-MM-dd HH:mm:ss")
            Config.SaveConfigSetting("Sync_LastSync", stamp)
            If mode = eSyncMode.FullSync Then Config.SaveConfigSetting("Sync_Full_LastSync", stamp)
            GetSubscriptions()
            SetProgress(100)
            WriteToLog("Sync complete")
            ' The post command runs only after a successful sync, and its failure is a warning
            ' that leaves the result True.
            RunPostCommand()
            Return True
        Catch ex As Exception
            Log.SaveErrorLogEntry(ex, "SyncClient Sync", eErrorLevel.Error)
            WriteToLog("Sync failed: " & ex.Message)
            Return False
        Finally
            ' Writing -1 marks that no sync is running, on every exit path including the early
            ' returns.
            Config.SaveConfigSetting("Sync_Progress", "-1")
            If client IsNot Nothing Then CloseClient(client)
        End Try
    End Function

    Private Sub RunPostCommand()
        Dim command As String = SystemGlobals.ConvString(Config.GetConfigSetting("Sync_PostCommand"))
        ' A setting that is empty or only whitespace means there is no post command.
        If command.Trim.Length = 0 Then Exit Sub
        WriteToLog("Running post sync command: " & command)
        If Not SystemGlobals.ExecuteCommand(command) Then Warn("Post sync command failed: " & command)
    End Sub

    ''' <summary>
    ''' Each upload table row names the local procedure giving the rows changed after the last
    ''' sent anchor (SelectSP) and the server procedure importing them (ImportSP). The sent anchor
    ''' moves on only when the server reports no error.
    ''' </summary>
    Private Sub UploadChanges(client As SyncServiceClient)
        ' The service chooses which tables this client uploads for the current mode.
        Dim dtTables As DataTable = RemoteGetUploadTables(client)
        If dtTables Is Nothing Then Exit Sub
        Dim done As Integer = 0
        For Each rowTable As DataRow In dtTables.Rows
            Dim tableName As String = CStr(rowTable("TableName"))
            ' This table's last sent anchor is the lower bound handed to SelectSP, which returns
            ' only rows changed after it.
            Dim lastSent As Long = CLng(SystemGlobals.NullToZero(LocalScalar("SYNC_Anchor_GetLastSent", New SqlParameter("@TableName", tableName))))
            Dim dtUpload As DataTable = LocalQuery(CStr(rowTable("SelectSP")), New SqlParameter("@LastSent", lastSent))
            ' A table with no changed rows makes no service call, but it still counts toward
            ' progress.
            If dtUpload IsNot Nothing AndAlso dtUpload.Rows.Count > 0 Then
                dtUpload.TableName = tableName
                Dim stats As clsImportStats = RemoteUploadTable(client, dtUpload, CStr(rowTable("ImportSP")))
                ' A missing result, an import error or an upload error leaves the anchor where it
                ' was, so the same rows are offered again next run. When both errors are set, the
                ' import error's message is shown.
                If stats Is Nothing OrElse stats.ImportError IsNot Nothing OrElse stats.UploadError IsNot Nothing Then
                    Dim err As Exception = If(stats Is Nothing, Nothing, If(stats.ImportError, stats.UploadError))
                    Warn(String.Format("{0}: upload failed {1}", tableName, If(err Is Nothing, "", err.Message)))
                    Continue For
                End If
                WriteToLog(String.Format("{0}: {1} sent, {2} received, {3} inserted, {4} updated", tableName, dtUpload.Rows.Count, stats.ReceivedCount, stats.InsertedCount, stats.UpdatedCount))
                ' Images are sent only after their rows were imported without error.
                If HasImages(rowTable) Then UploadImages(client, tableName, dtUpload)
                ' The new anchor is the highest SyncAnchor sent and never below the old one. For
                ' example, last sent 100 with rows at 105, 112 and 108 saves 112.
                Dim newAnchor As Long = lastSent
                For Each dr As DataRow In dtUpload.Rows
                    newAnchor = Math.Max(newAnchor, CLng(dr("SyncAnchor")))
                Next
                LocalExecute("SYNC_Anchor_SetLastSent", New SqlParameter("@TableName", tableName), New SqlParameter("@LastSent", newAnchor))
            End If
            done += 1
            ' For example, with 4 upload tables, progress after the second one is 10 + 40 * 2 / 4
            ' = 30.
            SetProgress(10 + 40 * done / Math.Max(1, dtTables.Rows.Count))
        Next
    End Sub

    Private Function HasImages(rowTable As DataRow) As Boolean
        ' A missing HasImages column, a DBNull value or False all mean the table has no images.
        Return rowTable.Table.Columns.Contains("HasImages") AndAlso Not SystemGlobals.IsNull(rowTable("HasImages")) AndAlso CBool(rowTable("HasImages"))
    End Function

    Private Sub UploadImages(client As SyncServiceClient, tableName As String, dtUpload As DataTable)
        For Each dr As DataRow In dtUpload.Rows
            ' Every uploaded row of an image table needs a GUID column; each image is then read
            ' from the local database by table and GUID.
            Dim rowGuid As Guid = New Guid(dr("GUID").ToString)
            Dim image As Object = LocalScalar("SYNC_Export_Image", New SqlParameter("@TableName", tableName), New SqlParameter("@GUID", rowGuid))
            ' Rows with no stored image are skipped without a warning.
            If SystemGlobals.IsNull(image) Then Continue For
            Dim fileName As String = If(dtUpload.Columns.Contains("FileName"), SystemGlobals.ConvString(dr("FileName")), "")
            If Not RemoteUploadImage(client, CType(image, Byte()), tableName, rowGuid, fileName) Then
                Warn(String.Format("{0}: image {1} not uploaded", tableName, rowGuid))
            End If
        Next
    End Sub

    ''' <summary>The local anchors as a table "ClientAnchor" (TableName, LastReceived).</summary>
    Private Function GetAnchorList() As DataTable
        Dim dt As DataTable = LocalQuery("SYNC_Anchor_List")
        If dt Is Nothing Then dt = New DataTable
        dt.TableName = "ClientAnchor"
        Return dt
    End Function

    ''' <summary>
    ''' Each download table row names the server procedure selecting rows after an anchor
    ''' (SelectSP), the local procedure importing one row (ImportSP) and how many rows wait
    ''' (RecordCount). One batch is taken per table per sync; what is left is reported in
    ''' SyncDownloadsRemainingText so the caller can offer to continue.
    ''' </summary>
    Private Sub DownloadChanges(client As SyncServiceClient)
        ' The local anchors go with the request, and the rows returned list the tables to download
        ' for this client and mode.
        Dim dtTables As DataTable = RemoteGetDownloadTables(client, GetAnchorList())
        If dtTables Is Nothing Then Exit Sub
        Dim done As Integer = 0
        For Each rowTable As DataRow In dtTables.Rows
            Dim tableName As String = CStr(rowTable("TableName"))
            ' Each table's own last received anchor bounds its batch, which is whatever SelectSP
            ' returns past it.
            Dim lastReceived As Long = CLng(SystemGlobals.NullToZero(LocalScalar("SYNC_Anchor_GetLastReceived", New SqlParameter("@TableName", tableName))))
            Dim dtDownload As DataTable = RemoteDownloadTable(client, CStr(rowTable("SelectSP")), lastReceived)
            Dim count As Integer = If(dtDownload Is Nothing, 0, dtDownload.Rows.Count)
            If count > 0 Then
                ' The command table is matched ignoring case. Its rows are executed rather than
                ' imported, and its anchor is the highest SyncAnchor in the batch.
                If tableName.Equals(MobileCommandTable, StringComparison.OrdinalIgnoreCase) Then
                    RunMobileCommands(client, dtDownload, CStr(rowTable("ImportSP")))
                    lastReceived = Math.Max(lastReceived, MaxAnchor(dtDownload))
                Else
                    ' For data tables the anchor is the highest that the import procedure
                    ' reported. Math.Max keeps it from moving back, so with lastReceived at 500
                    ' and every row failing, it stays 500.
                    lastReceived = Math.Max(lastReceived, ImportRows(client, tableName, CStr(rowTable("ImportSP")), dtDownload, HasImages(rowTable)))
                End If
                ' The anchor is saved only when rows arrived, so an empty batch leaves it
                ' unchanged.
                LocalExecute("SYNC_Anchor_SetLastReceived", New SqlParameter("@TableName", tableName), New SqlParameter("@LastReceived", lastReceived))
            End If
            ' RecordCount is the total waiting before this batch. For example, 1200 waiting and
            ' 500 received reports 700 remaining, while 0 or less reports nothing.
            Dim remaining As Integer = CInt(SystemGlobals.NullToZero(rowTable("RecordCount"))) - count
            If remaining > 0 Then SyncDownloadsRemainingText.AppendLine(String.Format("{0}: {1} records remaining to download", tableName, remaining))
            done += 1
            ' With 3 download tables, progress after the first one is 50 + 45 * 1 / 3 = 65.
            SetProgress(50 + 45 * done / Math.Max(1, dtTables.Rows.Count))
        Next
    End Sub

    Private Function MaxAnchor(dt As DataTable) As Long
        Dim result As Long = 0
        ' Without a SyncAnchor column the result is 0, so the caller's Math.Max keeps the previous
        ' anchor.
        If Not dt.Columns.Contains("SyncAnchor") Then Return 0
        For Each dr As DataRow In dt.Rows
            result = Math.Max(result, CLng(dr("SyncAnchor")))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Imports each row through the local procedure: its input parameters take the columns of the
    ''' same name, and it returns @InsertCount, @UpdateCount and @ReceivedAnchor. A failing row is
    ''' reported and skipped. Returns the highest anchor received.
    ''' </summary>
    Private Function ImportRows(client As SyncServiceClient, tableName As String, importSp As String, dtDownload As DataTable, withImages As Boolean) As Long
        Dim cmd As New SqlCommand(importSp, DatabaseConnection)
        cmd.CommandType = CommandType.StoredProcedure
        ' DeriveParameters asks the server for the procedure's parameters once, and the same
        ' command is then reused for every row with new values.
        SqlCommandBuilder.DeriveParameters(cmd)
        Dim inserted, updated As Integer
        Dim anchor As Long = 0
        For Each dr As DataRow In dtDownload.Rows
            For Each p As SqlParameter In cmd.Parameters
                Dim name As String = p.ParameterName.Replace("@", "")
                ' These three names are forced to Output, whatever direction was derived, and they
                ' are compared without the @ and ignoring case.
                If name.Equals("InsertCount", StringComparison.OrdinalIgnoreCase) OrElse name.Equals("UpdateCount", StringComparison.OrdinalIgnoreCase) OrElse name.Equals("ReceivedAnchor", StringComparison.OrdinalIgnoreCase) Then
                    p.Direction = ParameterDirection.Output
                ElseIf p.Direction <> ParameterDirection.ReturnValue Then
                    ' An input parameter with no column of the same name is sent as NULL, and the
                    ' return value parameter is left alone.
                    p.Value = If(dtDownload.Columns.Contains(name), dr(name), DBNull.Value)
                End If
            Next
            Try
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Warn(String.Format("{0}: row not imported: {1}", tableName, ex.Message))
                Continue For
            End Try
            ' These lookups need the procedure to declare @InsertCount, @UpdateCount and
            ' @ReceivedAnchor; a missing one makes the indexer throw, which ends the whole run in
            ' RunSync.
            inserted += CInt(SystemGlobals.NullToZero(cmd.Parameters("@InsertCount").Value))
            updated += CInt(SystemGlobals.NullToZero(cmd.Parameters("@UpdateCount").Value))
            anchor = Math.Max(anchor, CLng(SystemGlobals.NullToZero(cmd.Parameters("@ReceivedAnchor").Value)))
            ' An image is fetched right after its row is imported, and only when the table has
            ' images and the batch carries a GUID column.
            If withImages AndAlso dtDownload.Columns.Contains("GUID") Then DownloadImage(client, tableName, New Guid(dr("GUID").ToString))
        Next
        ' The received count is the whole batch, rows that failed included.
        WriteToLog(String.Format("{0}: {1} received, {2} inserted, {3} updated", tableName, dtDownload.Rows.Count, inserted, updated))
        Return anchor
    End Function

    Private Sub DownloadImage(client As SyncServiceClient, tableName As String, rowGuid As Guid)
        Dim length As Integer
        Dim compressed As Byte() = RemoteDownloadImage(client, tableName, rowGuid, length)
        ' No bytes, or a reported length of 0, means no image, and nothing is written locally.
        If compressed Is Nothing OrElse length = 0 Then Exit Sub
        LocalExecute("SYNC_Import_Image", New SqlParameter("@ImageStream", DecompressImage(compressed, length)), New SqlParameter("@TableName", tableName),
                     New SqlParameter("@GUID", rowGuid), New SqlParameter("@UpdateCount", SqlDbType.Int) With {.Direction = ParameterDirection.Output})
    End Sub

    ''' <summary>
    ''' Runs each signed command (MobileCommandId, Command, SecurityTag, Timeout) and sends the
    ''' results back through the server procedure named for the table.
    ''' </summary>
    Private Sub RunMobileCommands(client As SyncServiceClient, dtCommands As DataTable, resultSp As String)
        ' The key that verifies command signatures comes from the Sync_CommandPublicKey setting.
        Dim processor As New MobileCommandProcessor(SystemGlobals.ConvString(Config.GetConfigSetting("Sync_CommandPublicKey")))
        For Each dr As DataRow In dtCommands.Rows
            Dim id As Integer = CInt(dr("MobileCommandId"))
            Dim command As String = SystemGlobals.ConvString(dr("Command"))
            Dim result As DataTable
            ' A command whose SecurityTag does not verify is never executed, but a result saying
            ' so is still built for it.
            If processor.VerifyCommand(command, SystemGlobals.ConvString(dr("SecurityTag"))) Then
                result = processor.ProcessMobileCommand(id, command, CInt(SystemGlobals.NullToZero(dr("Timeout"))))
                WriteToLog("Mobile command " & id & " run")
            Else
                result = processor.MobileCommandResult(id, "Command signature invalid: not run")
                Warn("Mobile command " & id & " refused: invalid signature")
            End If
            ' Each result goes back through the same upload path as local changes, with the
            ' download row's ImportSP as the server procedure.
            RemoteUploadTable(client, result, resultSp)
        Next
    End Sub
#End Region

#Region " Specs and application "
    Public Function DownloadSpec(assessmentGuid As Guid, strSpecFile As String) As Boolean Implements ISyncClient.DownloadSpec
        ' This runs outside the caller's synchronization context, like Sync, because it calls the
        ' service on the caller's thread.
        Return Detached(Function() RunDownloadSpec(assessmentGuid, strSpecFile))
    End Function

    Private Function RunDownloadSpec(assessmentGuid As Guid, strSpecFile As String) As Boolean
        Dim client = NewServiceClient()
        Try
            ' OpenLink is needed here too, so the secure client has its key and token before the
            ' spec is requested.
            If Not OpenLink(client) Then Return False
            Dim length As Integer
            Dim compressed As Byte() = RemoteDownloadSpecification(client, assessmentGuid, length)
            ' When no bytes come back, no file is written and nothing is recorded locally.
            If compressed Is Nothing Then Return False
            ' Any existing file at this path is replaced by the decompressed spec.
            File.WriteAllBytes(strSpecFile, DecompressImage(compressed, length))
            ' The service answers Date.MinValue for a spec it has no date for.
            Dim lastUpdate As Date = RemoteGetAssessmentLastUpdate(client, assessmentGuid)
            ' A MinValue answer is saved as NULL, so no last update is recorded for that spec.
            LocalExecute("SYNC_OfflineSpec_FileDownloaded", New SqlParameter("@AssessmentGUID", assessmentGuid), New SqlParameter("@SpecReportFile", strSpecFile),
                         New SqlParameter("@LastUpdate", If(lastUpdate = Date.MinValue, CObj(DBNull.Value), lastUpdate)))
            Return True
        Catch ex As Exception
            Log.SaveErrorLogEntry(ex, "SyncClient DownloadSpec", eErrorLevel.Error)
            WriteToLog("Spec download failed: " & ex.Message)
            Return False
        Finally
            CloseClient(client)
        End Try
    End Function

    Private Const MobileApplicationExe As String = "Lanvalor.QC.Mobile.exe"

    ''' <summary>Downloads the QC Mobile update the synced application list names, if it is newer.</summary>
    Public Function DownloadMobileApplication(ByRef version As String) As Boolean Implements ISyncClient.DownloadMobileApplication
        Try
            Dim update As New clsAppUpdate(MobileApplicationExe)
            ' version changes only when an update is available; otherwise it keeps whatever value
            ' the caller passed in.
            If Not update.IsUpdateAvailable Then
                WriteToLog("No QC Mobile update available")
                Return False
            End If
            version = update.LatestVersion
            WriteToLog("Downloading QC Mobile " & version)
            ' Only the download happens here; installing is left to DownloadAndUpdateMobile.
            Return update.DownloadUpdate
        Catch ex As Exception
            ' Failures are logged and answered with False, never thrown.
            Log.SaveErrorLogEntry(ex, "SyncClient DownloadMobileApplication", eErrorLevel.Error)
            Return False
        End Try
    End Function

    Public Function DownloadAndUpdateMobile(ByRef version As String) As Boolean Implements ISyncClient.DownloadAndUpdateMobile
        If Not DownloadMobileApplication(version) Then Return False
        Try
            Dim update As New clsAppUpdate(MobileApplicationExe)
            ' A new clsAppUpdate handles the install after the download succeeded. AndAlso reads
            ' UpdateInstalled only when ExecuteUpdate returned True.
            Return update.ExecuteUpdate AndAlso update.UpdateInstalled
        Catch ex As Exception
            Log.SaveErrorLogEntry(ex, "SyncClient DownloadAndUpdateMobile", eErrorLevel.Error)
            Return False
        End Try
    End Function
#End Region

#Region " Compression "
    ''' <summary>The table with its schema as XML, deflated.</summary>
    Public Function CompressDataTable(dtUpload As DataTable) As Byte() Implements ISyncClient.CompressDataTable
        Using raw As New MemoryStream
            ' WriteXml needs a table name, so an unnamed table is given "Table". This changes the
            ' caller's table.
            If String.IsNullOrEmpty(dtUpload.TableName) Then dtUpload.TableName = "Table"
            ' WriteSchema puts the schema in the XML, so ReadXml in DecompressDataTable can
            ' rebuild the columns and their types.
            dtUpload.WriteXml(raw, XmlWriteMode.WriteSchema)
            Return Compress(raw.ToArray)
        End Using
    End Function

    Public Shared Function Compress(data As Byte()) As Byte()
        Using output As New MemoryStream
            Using deflate As New DeflateStream(output, CompressionMode.Compress)
                deflate.Write(data, 0, data.Length)
            End Using
            Return output.ToArray
        End Using
    End Function

    Public Function DecompressImage(bytCompressed() As Byte, intUnCompressedLength As Integer) As Byte() Implements ISyncClient.DecompressImage
        ' The length only presizes the output buffer. A value of 0 or below gives a growable
        ' stream of default size, and the real size comes from the data.
        Using input As New MemoryStream(bytCompressed), deflate As New DeflateStream(input, CompressionMode.Decompress), output As New MemoryStream(Math.Max(0, intUnCompressedLength))
            deflate.CopyTo(output)
            Return output.ToArray
        End Using
    End Function

    Protected Function DecompressDataTable(bytCompressed() As Byte) As DataTable
        If bytCompressed Is Nothing Then Return Nothing
        Dim dt As New DataTable
        ' A length of 0 lets the buffer grow as the data needs, because a table's uncompressed
        ' size is not sent.
        Using raw As New MemoryStream(DecompressImage(bytCompressed, 0))
            ' Reading into a new table relies on the schema embedded by the sender, as
            ' CompressDataTable writes it.
            dt.ReadXml(raw)
        End Using
        Return dt
    End Function
#End Region

#Region " Local database "
    Private Function LocalCommand(procedure As String, parameters As SqlParameter()) As SqlCommand
        ' Every local helper builds its command on DatabaseConnection, which opens the connection
        ' first when it is closed.
        Dim cmd As New SqlCommand(procedure, DatabaseConnection)
        cmd.CommandType = CommandType.StoredProcedure
        ' The SqlParameter objects now belong to this command's collection, so the same instances
        ' cannot be added to another command.
        cmd.Parameters.AddRange(parameters)
        Return cmd
    End Function

    Protected Function LocalQuery(procedure As String, ParamArray parameters As SqlParameter()) As DataTable
        Using da As New SqlDataAdapter(LocalCommand(procedure, parameters))
            Dim dt As New DataTable
            ' Fill leaves the new table empty when no rows come back, so a table is returned
            ' either way.
            da.Fill(dt)
            Return dt
        End Using
    End Function

    Protected Function LocalScalar(procedure As String, ParamArray parameters As SqlParameter()) As Object
        ' ExecuteScalar gives the first column of the first row, Nothing when there are no rows
        ' and DBNull for a NULL value.
        Return LocalCommand(procedure, parameters).ExecuteScalar
    End Function

    Protected Sub LocalExecute(procedure As String, ParamArray parameters As SqlParameter())
        ' Output parameters passed in, such as @UpdateCount in DownloadImage, are filled by the
        ' call.
        LocalCommand(procedure, parameters).ExecuteNonQuery()
    End Sub
#End Region
End Class
