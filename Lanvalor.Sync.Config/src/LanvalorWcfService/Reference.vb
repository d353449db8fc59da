Option Strict On
Option Explicit On

Imports System

Namespace LanvalorWcfService
    
    ''' <summary>
    ''' ConfigurationName must match the contract attribute of the endpoint in the application
    ''' config, or the client cannot find its endpoint. Every Action and ReplyAction below must
    ''' equal the server's, because WCF dispatches on these strings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="LanvalorWcfService.ISyncService")>  _
    Public Interface ISyncService
        
        ''' <summary>
        ''' An unreachable endpoint throws a communication or timeout exception here rather than
        ''' returning False.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/PingService", ReplyAction:="http://tempuri.org/ISyncService/PingServiceResponse")>  _
        Function PingService() As Boolean
        
        ''' <summary>
        ''' The parameter names are used as element names in the request body, not only their order,
        ''' so renaming ClientGuid or MachineName on one side alone breaks the match for that
        ''' argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetClientID", ReplyAction:="http://tempuri.org/ISyncService/GetClientIDResponse")>  _
        Function GetClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String) As Integer
        
        ''' <summary>
        ''' ClientType is a Byte, so only 0 to 255 can be sent. A wider value converted with CByte
        ''' at a call site throws OverflowException before any message is built.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/ValidateClientID", ReplyAction:="http://tempuri.org/ISyncService/ValidateClientIDResponse")>  _
        Function ValidateClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String, ByVal ClientType As Byte, ByVal ClientID As Integer, ByVal UserId As Integer) As Integer
        
        ''' <summary>
        ''' No operation in this contract declares a FaultContract. A server-side failure therefore
        ''' reaches the caller as an untyped FaultException, and the Integer result is the only way
        ''' a normal answer comes back.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/AuthenticateUser", ReplyAction:="http://tempuri.org/ISyncService/AuthenticateUserResponse")>  _
        Function AuthenticateUser(ByVal pUserName As String, ByVal pPassword As String) As Integer
        
        ''' <summary>
        ''' eSyncMode and clsImportStats are declared in Lanvalor.Sync.Common.LanvalorWcfService, not
        ''' in this file. Their data contracts must match the server's.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetUploadTables", ReplyAction:="http://tempuri.org/ISyncService/GetUploadTablesResponse")>  _
        Function GetUploadTables(ByVal ClientID As Integer, ByVal SyncMode As Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable
        
        ''' <summary>
        ''' A DataTable is serialised with its schema and rows, so message size grows with the row
        ''' count and must fit the binding's maximum message size.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTable", ReplyAction:="http://tempuri.org/ISyncService/UploadTableResponse")>  _
        Function UploadTable(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String) As Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats
        
        ''' <summary>
        ''' Byte array variants carry the table as opaque bytes. The contract does not describe
        ''' their format, so both sides must agree on it outside the contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableCompressed", ReplyAction:="http://tempuri.org/ISyncService/UploadTableCompressedResponse")>  _
        Function UploadTableCompressed(ByVal bytDataTable() As Byte, ByVal ImportSP As String) As Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats
        
        ''' <summary>
        ''' The New variants add ClientID and have their own Actions. The server must expose each
        ''' variant the client calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableNew", ReplyAction:="http://tempuri.org/ISyncService/UploadTableNewResponse")>  _
        Function UploadTableNew(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String, ByVal ClientID As Integer) As Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats
        
        ''' <summary>
        ''' Under a text message encoding, byte arrays are written as base64, so every 3 bytes take
        ''' 4 characters. For example, a 300,000 byte payload becomes about 400,000 characters, and
        ''' that must fit both the binding's maximum received message size and its reader quota for
        ''' array length.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableCompressedNew", ReplyAction:="http://tempuri.org/ISyncService/UploadTableCompressedNewResponse")>  _
        Function UploadTableCompressedNew(ByVal bytDataTable() As Byte, ByVal ImportSP As String, ByVal ClientID As Integer) As Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats
        
        ''' <summary>
        ''' Because the MemoryStream shares the message with other parameters, it is buffered whole
        ''' rather than streamed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadImage", ReplyAction:="http://tempuri.org/ISyncService/UploadImageResponse")>  _
        Function UploadImage(ByVal ImageStream As System.IO.MemoryStream, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean
        
        ''' <summary>
        ''' intUncompressedLength travels as a separate Integer beside the compressed bytes. Nothing
        ''' in the contract ties it to bytCompressed, so keeping the two consistent is left to the
        ''' caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadImageCompressed", ReplyAction:="http://tempuri.org/ISyncService/UploadImageCompressedResponse")>  _
        Function UploadImageCompressed(ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean
        
        ''' <summary>
        ''' The whole image comes back in one reply array. The size limits that apply here are the
        ''' ones on the client's binding, which governs what this side will receive.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadImage", ReplyAction:="http://tempuri.org/ISyncService/DownloadImageResponse")>  _
        Function DownloadImage(ByVal TableName As String, ByVal RowGuid As System.Guid) As Byte()
        
        ''' <summary>
        ''' ByRef makes this an in/out parameter. The caller's value is sent, and the server's value
        ''' overwrites it on return.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadImageCompressed", ReplyAction:="http://tempuri.org/ISyncService/DownloadImageCompressedResponse")>  _
        Function DownloadImageCompressed(ByVal TableName As String, ByVal RowGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte()
        
        ''' <summary>
        ''' This takes the same parameters as GetUploadTables but has its own Action. The upload and
        ''' download lists therefore come from two separate server operations that the contract does
        ''' not link.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadTables", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadTablesResponse")>  _
        Function GetDownloadTables(ByVal ClientID As Integer, ByVal SyncMode As Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable
        
        ''' <summary>
        ''' A DataTable argument can be serialised only if its TableName is set. An unnamed
        ''' ClientAnchorList throws on the client before any message is sent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadTablesFilter", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadTablesFilterResponse")>  _
        Function GetDownloadTablesFilter(ByVal ClientID As Integer, ByVal ClientAnchorList As System.Data.DataTable, ByVal SyncMode As Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable
        
        ''' <summary>
        ''' LastReceived is a Long, so it carries the full 64-bit range. This and DownloadTable take
        ''' the same two arguments and differ only in how the rows come back.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableCompressed", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableCompressedResponse")>  _
        Function DownloadTableCompressed(ByVal SelectSP As String, ByVal LastReceived As Long) As Byte()
        
        ''' <summary>
        ''' The returned DataTable is rebuilt on the client from the schema in the message. Its
        ''' columns and types therefore follow what the server sent, not any local table definition.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTable", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableResponse")>  _
        Function DownloadTable(ByVal SelectSP As String, ByVal LastReceived As Long) As System.Data.DataTable
        
        ''' <summary>
        ''' The result is an Integer, so the contract cannot carry a count above 2,147,483,647. It
        ''' takes the same SelectSP, LastReceived and ClientID arguments as the New download
        ''' variants.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadRecordCount", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadRecordCountResponse")>  _
        Function GetDownloadRecordCount(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Integer
        
        ''' <summary>
        ''' ClientID is sent as the third argument, so this variant and DownloadTableCompressed are
        ''' separate operations on the server, not overloads of one.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableCompressedNew", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableCompressedNewResponse")>  _
        Function DownloadTableCompressedNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableNew", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableNewResponse")>  _
        Function DownloadTableNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' A Date travels with its Kind. A Local value is written with its offset and converted to
        ''' the client's local time on arrival, while an Unspecified value is read back unchanged.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetAssessmentLastUpdate", ReplyAction:="http://tempuri.org/ISyncService/GetAssessmentLastUpdateResponse")>  _
        Function GetAssessmentLastUpdate(ByVal AssessmentGuid As System.Guid) As Date
        
        ''' <summary>
        ''' The length comes back through the ByRef parameter, as with DownloadImageCompressed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadSpecification", ReplyAction:="http://tempuri.org/ISyncService/DownloadSpecificationResponse")>  _
        Function DownloadSpecification(ByVal AssessmentGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte()
        
        ''' <summary>
        ''' This is not marked one-way, so the call still waits for the reply message and server
        ''' faults reach the caller.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/SyncComplete", ReplyAction:="http://tempuri.org/ISyncService/SyncCompleteResponse")>  _
        Sub SyncComplete(ByVal ClientID As Integer, ByVal SyncMode As Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode)
        
        ''' <summary>
        ''' This takes no arguments. If the server returns a null string, it arrives here as
        ''' Nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/ConnectionStatus", ReplyAction:="http://tempuri.org/ISyncService/ConnectionStatusResponse")>  _
        Function ConnectionStatus() As String
    End Interface
    
    ''' <summary>
    ''' Each instance owns one channel. Once a call faults that channel, later calls throw, so a
    ''' faulted client must be aborted and replaced rather than reused.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class SyncServiceClient
        Inherits System.ServiceModel.ClientBase(Of Lanvalor.Sync.Config.LanvalorWcfService.ISyncService)
        Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService
        
        ''' <summary>
        ''' This uses the one endpoint configured for this contract and throws if none or more than
        ''' one is configured.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName is matched against the name attribute of a client endpoint
        ''' element in config. An unknown name throws InvalidOperationException when the client is
        ''' constructed, before any call.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The given address replaces the one in the named endpoint, while binding and behaviours
        ''' still come from config.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string is parsed into an EndpointAddress, so a malformed URL throws
            ' UriFormatException here rather than at the first operation call.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Unlike the string overload, an EndpointAddress object can also carry an endpoint
            ' identity and address headers along with the URI.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' This needs no config entry, because both binding and address are supplied in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Timeouts and message size limits come from this binding instance alone, so they must
            ' be set on it before it is passed in.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Every operation below only forwards to Channel and adds no handling of its own.
        ''' Exceptions and timeouts raised by the channel therefore reach the caller unchanged.
        ''' </summary>
        Public Function PingService() As Boolean Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.PingService
            ' The first call through Channel opens it if the client was not opened explicitly.
            Return MyBase.Channel.PingService
        End Function
        
        ''' <summary>
        ''' Each call is synchronous. The calling thread waits until the reply arrives or the
        ''' binding's SendTimeout expires, and in the latter case a TimeoutException is thrown.
        ''' </summary>
        Public Function GetClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String) As Integer Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.GetClientID
            Return MyBase.Channel.GetClientID(ClientGuid, MachineName)
        End Function
        
        ''' <summary>
        ''' Arguments are passed on in the order declared in the interface. The compiler checks
        ''' their types but cannot catch ClientID and UserId being swapped, since both are Integer.
        ''' </summary>
        Public Function ValidateClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String, ByVal ClientType As Byte, ByVal ClientID As Integer, ByVal UserId As Integer) As Integer Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.ValidateClientID
            Return MyBase.Channel.ValidateClientID(ClientGuid, MachineName, ClientType, ClientID, UserId)
        End Function
        
        Public Function AuthenticateUser(ByVal pUserName As String, ByVal pPassword As String) As Integer Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.AuthenticateUser
            Return MyBase.Channel.AuthenticateUser(pUserName, pPassword)
        End Function
        
        ''' <summary>
        ''' The DataTable returned here is a new object built from the reply on every call. Two
        ''' calls with the same ClientID and SyncMode never return the same instance.
        ''' </summary>
        Public Function GetUploadTables(ByVal ClientID As Integer, ByVal SyncMode As Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.GetUploadTables
            Return MyBase.Channel.GetUploadTables(ClientID, SyncMode)
        End Function
        
        Public Function UploadTable(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String) As Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.UploadTable
            Return MyBase.Channel.UploadTable(dtUpload, ImportSP)
        End Function
        
        Public Function UploadTableCompressed(ByVal bytDataTable() As Byte, ByVal ImportSP As String) As Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.UploadTableCompressed
            Return MyBase.Channel.UploadTableCompressed(bytDataTable, ImportSP)
        End Function
        
        ''' <summary>
        ''' dtUpload is serialised during the call, and the call blocks until the reply. Rows added
        ''' to the table after it returns are not part of this upload.
        ''' </summary>
        Public Function UploadTableNew(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String, ByVal ClientID As Integer) As Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.UploadTableNew
            Return MyBase.Channel.UploadTableNew(dtUpload, ImportSP, ClientID)
        End Function
        
        Public Function UploadTableCompressedNew(ByVal bytDataTable() As Byte, ByVal ImportSP As String, ByVal ClientID As Integer) As Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.UploadTableCompressedNew
            Return MyBase.Channel.UploadTableCompressedNew(bytDataTable, ImportSP, ClientID)
        End Function
        
        ''' <summary>
        ''' The ImageStream argument is not disposed or rewound here. The caller keeps ownership of
        ''' the stream after the call.
        ''' </summary>
        Public Function UploadImage(ByVal ImageStream As System.IO.MemoryStream, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.UploadImage
            Return MyBase.Channel.UploadImage(ImageStream, TableName, RowGuid)
        End Function
        
        Public Function UploadImageCompressed(ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.UploadImageCompressed
            Return MyBase.Channel.UploadImageCompressed(bytCompressed, intUncompressedLength, TableName, RowGuid)
        End Function
        
        Public Function DownloadImage(ByVal TableName As String, ByVal RowGuid As System.Guid) As Byte() Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.DownloadImage
            Return MyBase.Channel.DownloadImage(TableName, RowGuid)
        End Function
        
        ''' <summary>
        ''' If the caller passes a literal or another expression that is not a variable or property
        ''' as intUnCompressedLength, Visual Basic passes a temporary copy and the returned length
        ''' is lost.
        ''' </summary>
        Public Function DownloadImageCompressed(ByVal TableName As String, ByVal RowGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte() Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.DownloadImageCompressed
            ' intUnCompressedLength is forwarded ByRef so the server's value reaches the caller's
            ' variable.
            Return MyBase.Channel.DownloadImageCompressed(TableName, RowGuid, intUnCompressedLength)
        End Function
        
        Public Function GetDownloadTables(ByVal ClientID As Integer, ByVal SyncMode As Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.GetDownloadTables
            Return MyBase.Channel.GetDownloadTables(ClientID, SyncMode)
        End Function
        
        Public Function GetDownloadTablesFilter(ByVal ClientID As Integer, ByVal ClientAnchorList As System.Data.DataTable, ByVal SyncMode As Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.GetDownloadTablesFilter
            Return MyBase.Channel.GetDownloadTablesFilter(ClientID, ClientAnchorList, SyncMode)
        End Function
        
        Public Function DownloadTableCompressed(ByVal SelectSP As String, ByVal LastReceived As Long) As Byte() Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.DownloadTableCompressed
            Return MyBase.Channel.DownloadTableCompressed(SelectSP, LastReceived)
        End Function
        
        Public Function DownloadTable(ByVal SelectSP As String, ByVal LastReceived As Long) As System.Data.DataTable Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.DownloadTable
            Return MyBase.Channel.DownloadTable(SelectSP, LastReceived)
        End Function
        
        ''' <summary>
        ''' The count comes from a separate round trip. Rows that change on the server between this
        ''' call and the download it precedes can make the two disagree.
        ''' </summary>
        Public Function GetDownloadRecordCount(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Integer Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.GetDownloadRecordCount
            Return MyBase.Channel.GetDownloadRecordCount(SelectSP, LastReceived, ClientID)
        End Function
        
        Public Function DownloadTableCompressedNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Byte() Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.DownloadTableCompressedNew
            Return MyBase.Channel.DownloadTableCompressedNew(SelectSP, LastReceived, ClientID)
        End Function
        
        ''' <summary>
        ''' This differs from DownloadTable only by the extra ClientID argument. The two are
        ''' separate Actions and must both exist on the server if both are called.
        ''' </summary>
        Public Function DownloadTableNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As System.Data.DataTable Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.DownloadTableNew
            Return MyBase.Channel.DownloadTableNew(SelectSP, LastReceived, ClientID)
        End Function
        
        Public Function GetAssessmentLastUpdate(ByVal AssessmentGuid As System.Guid) As Date Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.GetAssessmentLastUpdate
            Return MyBase.Channel.GetAssessmentLastUpdate(AssessmentGuid)
        End Function
        
        ''' <summary>
        ''' Only AssessmentGuid identifies what is fetched. Unlike the table downloads, no ClientID
        ''' or LastReceived is sent.
        ''' </summary>
        Public Function DownloadSpecification(ByVal AssessmentGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte() Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.DownloadSpecification
            Return MyBase.Channel.DownloadSpecification(AssessmentGuid, intUnCompressedLength)
        End Function
        
        ''' <summary>
        ''' There is no return value. A normal return means only that the reply message arrived
        ''' without a fault.
        ''' </summary>
        Public Sub SyncComplete(ByVal ClientID As Integer, ByVal SyncMode As Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.SyncComplete
            MyBase.Channel.SyncComplete(ClientID, SyncMode)
        End Sub
        
        ''' <summary>
        ''' Like every forwarder here, this goes through the same per-instance channel. After an
        ''' earlier call has faulted it, this throws too instead of returning a status string.
        ''' </summary>
        Public Function ConnectionStatus() As String Implements Lanvalor.Sync.Config.LanvalorWcfService.ISyncService.ConnectionStatus
            Return MyBase.Channel.ConnectionStatus
        End Function
    End Class
End Namespace
