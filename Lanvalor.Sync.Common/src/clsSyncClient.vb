' Wraps one of two sync client implementations behind ISyncClient and forwards every other member
' to it. The constructor builds a clsSecureSyncClient and asks it for the remote version. If that
' call returns a value, the secure client is kept; otherwise, or if the call throws, a
' clsLegacySyncClient is used without any probe. After that choice, all properties, methods and
' progress events go through the single chosen client in _syncClient, so all sync state lives in
' that client rather than here.
Imports System.Text
Imports System.Data.SqlClient
Imports Lanvalor.QC.Common

Public Class clsSyncClient
    Implements ISyncClient

    ''' <summary>
    ''' Set once in the constructor and never replaced, so the choice between secure and legacy
    ''' holds for this instance's whole lifetime.
    ''' </summary>
    Private ReadOnly _syncClient As ISyncClient
    Public Sub New()
        ' Constructing this class makes a remote call through the probe, so a slow or unreachable
        ' server delays the New call itself.
        _syncClient = GetWorkingSyncClient()
    End Sub
    ''' <summary>
    ''' Both the getter and the setter go straight to the wrapped client, so a log assigned here is
    ''' the one that client writes to.
    ''' </summary>
    Public Property SyncTextLog As StringBuilder Implements ISyncClient.SyncTextLog
        Get
            Return _syncClient.SyncTextLog
        End Get
        Set(value As StringBuilder)
            _syncClient.SyncTextLog = value
        End Set
    End Property


    Public Property SyncWarnings As StringBuilder Implements ISyncClient.SyncWarnings
        Get
            Return _syncClient.SyncWarnings
        End Get
        Set(value As StringBuilder)
            _syncClient.SyncWarnings = value
        End Set
    End Property


    Public Property SyncDownloadsRemainingText As StringBuilder Implements ISyncClient.SyncDownloadsRemainingText
        Get
            Return _syncClient.SyncDownloadsRemainingText
        End Get
        Set(value As StringBuilder)
            _syncClient.SyncDownloadsRemainingText = value
        End Set
    End Property

    ''' <summary>
    ''' The secure client that passed the probe is kept as is rather than rebuilt, so any state the
    ''' probe left on it carries into later calls. The progress handler is attached only after the
    ''' probe, so progress raised during the probe is not forwarded.
    ''' </summary>
    Private Function GetWorkingSyncClient() As ISyncClient
        Dim testSyncClient As ISyncClient = New clsSecureSyncClient
        Dim syncClient As ISyncClient
        If CanGetRemoteVersion(testSyncClient) Then
            AddHandler testSyncClient.SyncProgress, AddressOf ISyncClient_SyncProgress
            syncClient = testSyncClient
        Else
            testSyncClient = New clsLegacySyncClient
            AddHandler testSyncClient.SyncProgress, AddressOf ISyncClient_SyncProgress
            syncClient = testSyncClient
        End If

        Return syncClient

    End Function

    ''' <summary>
    ''' Relays the wrapped client's progress so that subscribers to this wrapper see it without
    ''' knowing which implementation was chosen.
    ''' </summary>
    Private Sub ISyncClient_SyncProgress()
        RaiseEvent SyncProgress()


    End Sub

    ''' <summary>
    ''' Any exception counts the same as a Nothing version, so a network fault or a service error
    ''' both lead to the legacy client.
    ''' </summary>
    Private Function CanGetRemoteVersion(testSyncClient As ISyncClient) As Boolean
        Try
            Return testSyncClient.GetRemoteVersion IsNot Nothing
        Catch ex As Exception
            Return False
        End Try
    End Function


    Public Property DatabaseConnection As SqlConnection Implements ISyncClient.DatabaseConnection
        Get
            Return _syncClient.DatabaseConnection

        End Get
        Set(value As SqlConnection)
            _syncClient.DatabaseConnection = value
        End Set
    End Property

    Public Property Progress As Single Implements ISyncClient.Progress
        Get
            Return _syncClient.Progress
        End Get
        Set(value As Single)
            _syncClient.Progress = value
        End Set
    End Property

    Public Property SubscriptionCount As Integer Implements ISyncClient.SubscriptionCount
        Get
            Return _syncClient.SubscriptionCount
        End Get
        Set(value As Integer)
            _syncClient.SubscriptionCount = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable, so a Nothing mode is passed through to the wrapped client unchanged.
    ''' </summary>
    Public Property SyncMode As LanvalorWcfService.eSyncMode? Implements ISyncClient.SyncMode
        Get
            Return _syncClient.SyncMode
        End Get
        Set(value As LanvalorWcfService.eSyncMode?)
            _syncClient.SyncMode = value
        End Set
    End Property

    Public Property SyncServiceGuid As Guid Implements ISyncClient.SyncServiceGuid
        Get
            Return _syncClient.SyncServiceGuid
        End Get
        Set(value As Guid)
            _syncClient.SyncServiceGuid = value
        End Set
    End Property

    Public Property UserId As Integer Implements ISyncClient.UserId
        Get
            Return _syncClient.UserId
        End Get
        Set(value As Integer)
            _syncClient.UserId = value
        End Set
    End Property

    Public Event SyncProgress As ISyncClient.SyncProgressEventHandler Implements ISyncClient.SyncProgress

    Public Sub WriteToLog(strMessage As String) Implements ISyncClient.WriteToLog
        _syncClient.WriteToLog(strMessage)
    End Sub

    Public Function CompressDataTable(dtUpload As DataTable) As Byte() Implements ISyncClient.CompressDataTable
        Return _syncClient.CompressDataTable(dtUpload)

    End Function

    Public Function DecompressImage(bytCompressed As Byte(), intUnCompressedLength As Integer) As Byte() Implements ISyncClient.DecompressImage
        Return _syncClient.DecompressImage(bytCompressed, intUnCompressedLength)

    End Function

    ''' <summary>
    ''' version is passed ByRef, so whatever the wrapped client writes into it reaches the caller.
    ''' </summary>
    Public Function DownloadAndUpdateMobile(ByRef version As String) As Boolean Implements ISyncClient.DownloadAndUpdateMobile
        Return _syncClient.DownloadAndUpdateMobile(version)


    End Function

    Public Function DownloadMobileApplication(ByRef version As String) As Boolean Implements ISyncClient.DownloadMobileApplication
        Return _syncClient.DownloadMobileApplication(version)


    End Function

    Public Function DownloadSpec(assessmentGuid As Guid, strSpecFile As String) As Boolean Implements ISyncClient.DownloadSpec
        Return _syncClient.DownloadSpec(assessmentGuid, strSpecFile)


    End Function

    Public Function GetMyClientId() As Integer Implements ISyncClient.GetMyClientId
        Return _syncClient.GetMyClientId


    End Function

    Public Function GetMyClientType() As Byte Implements ISyncClient.GetMyClientType
        Return _syncClient.GetMyClientType
    End Function

    Public Function GetMyUserId() As Integer Implements ISyncClient.GetMyUserId
        Return _syncClient.GetMyUserId
    End Function

    Public Function GetNextSyncDate(blnFull As Boolean) As DateTime Implements ISyncClient.GetNextSyncDate
        Return _syncClient.GetNextSyncDate(blnFull)
    End Function

    Public Function GetSubscriptions() As DataTable Implements ISyncClient.GetSubscriptions
        Return _syncClient.GetSubscriptions
    End Function

    ''' <summary>
    ''' The default is applied at this call, so the wrapped client always receives an explicit
    ''' string, empty when the caller omits one, and never uses its own default.
    ''' </summary>
    Public Function PingServer(Optional serviceUrl As String = "") As Boolean Implements ISyncClient.PingServer
        Return _syncClient.PingServer(serviceUrl)

    End Function

    Public Function Sync() As Boolean Implements ISyncClient.Sync
        Return _syncClient.Sync()
    End Function

    ''' <summary>
    ''' Unlike every other member, this returns Nothing itself instead of asking _syncClient, so
    ''' callers of the wrapper never see the remote version the constructor probed for.
    ''' </summary>
    Public Function GetRemoteVersion() As String Implements ISyncClient.GetRemoteVersion
        Return Nothing
    End Function
End Class
