' Declares what a sync client exposes: settings such as the service guid, database connection,
' user id and an optional mode; three StringBuilder buffers plus a Progress value and a
' SyncProgress event for reporting; and calls that reach the server, run Sync and fetch the mobile
' application or a spec.
Imports System.Data.SqlClient

Public Interface ISyncClient
	Property SyncTextLog As System.Text.StringBuilder
	Property SyncWarnings As System.Text.StringBuilder
	Property SyncDownloadsRemainingText As System.Text.StringBuilder
	Event SyncProgress()
	Property SyncServiceGuid As Guid
	Property DatabaseConnection As SqlConnection
	Property Progress As Single
	Property UserId As Integer
	Property SubscriptionCount As Integer
	''' <summary>Light or full; Nothing lets the client decide from the schedule.</summary>
	Property SyncMode As LanvalorWcfService.eSyncMode?

	Function GetRemoteVersion() As String
	Function PingServer(Optional serviceUrl As String = "") As Boolean
	Function GetSubscriptions() As DataTable
	Function GetMyClientId() As Integer
	Function GetMyClientType() As Byte
	Function GetMyUserId() As Integer
	Function GetNextSyncDate(blnFull As Boolean) As Date

	Sub WriteToLog(strMessage As String)
	Function Sync() As Boolean
	Function DownloadMobileApplication(ByRef version As String) As Boolean
	Function DownloadAndUpdateMobile(ByRef version As String) As Boolean
	Function DownloadSpec(assessmentGuid As Guid, strSpecFile As String) As Boolean

	Function CompressDataTable(dtUpload As DataTable) As Byte()
	''' <summary>
	''' Takes the compressed bytes together with their uncompressed length, the same pair the
	''' service's image and specification downloads hand back through a ByRef length.
	''' </summary>
	Function DecompressImage(bytCompressed() As Byte, intUnCompressedLength As Integer) As Byte()
End Interface
