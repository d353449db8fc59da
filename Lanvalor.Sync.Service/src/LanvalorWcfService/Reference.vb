' Declares the client-side WCF contract for a remote sync service, along with the sync-mode enum
' its operations take. The interface covers several kinds of operation: client registration and
' validation, user authentication, and listing the tables to upload or download. It also covers
' transferring tables as DataTables or byte arrays, moving images, downloading specifications, and
' signalling completion. Several operations come in pairs. One form takes a DataTable or stream,
' and the other takes a byte array, with the uncompressed length passed separately where one is
' needed. The ClientID and SyncMode parameters recur across the table-listing calls and
' SyncComplete.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace LanvalorWcfService
    
    ''' <summary>
    ''' ConfigurationName links this contract to the client endpoint whose contract attribute
    ''' carries the same string in the config file, so renaming either side breaks creating the
    ''' proxy from configuration.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="LanvalorWcfService.ISyncService")>  _
    Public Interface ISyncService
        
        ''' <summary>
        ''' Each Action and ReplyAction string is the SOAP action header the service dispatches on,
        ''' so it must equal the server contract exactly or the call fails to reach an operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/PingService", ReplyAction:="http://tempuri.org/ISyncService/PingServiceResponse")>  _
        Function PingService() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetClientID", ReplyAction:="http://tempuri.org/ISyncService/GetClientIDResponse")>  _
        Function GetClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/ValidateClientID", ReplyAction:="http://tempuri.org/ISyncService/ValidateClientIDResponse")>  _
        Function ValidateClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String, ByVal ClientType As Byte, ByVal ClientID As Integer, ByVal UserId As Integer) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/AuthenticateUser", ReplyAction:="http://tempuri.org/ISyncService/AuthenticateUserResponse")>  _
        Function AuthenticateUser(ByVal pUserName As String, ByVal pPassword As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetUploadTables", ReplyAction:="http://tempuri.org/ISyncService/GetUploadTablesResponse")>  _
        Function GetUploadTables(ByVal ClientID As Integer, ByVal SyncMode As eSyncMode) As System.Data.DataTable
        
        ''' <summary>
        ''' A DataTable only serializes when its TableName is set, so every table passed to an
        ''' upload operation needs a name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTable", ReplyAction:="http://tempuri.org/ISyncService/UploadTableResponse")>  _
        Function UploadTable(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String) As clsImportStats
        
        ''' <summary>
        ''' The byte-array variants declare no compression format, so the sender and the service
        ''' must agree on one outside this contract.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableCompressed", ReplyAction:="http://tempuri.org/ISyncService/UploadTableCompressedResponse")>  _
        Function UploadTableCompressed(ByVal bytDataTable() As Byte, ByVal ImportSP As String) As clsImportStats
        
        ''' <summary>
        ''' The New variants add a trailing ClientID and carry their own action names, so they are
        ''' separate operations that the server must implement alongside the older ones.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableNew", ReplyAction:="http://tempuri.org/ISyncService/UploadTableNewResponse")>  _
        Function UploadTableNew(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String, ByVal ClientID As Integer) As clsImportStats
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableCompressedNew", ReplyAction:="http://tempuri.org/ISyncService/UploadTableCompressedNewResponse")>  _
        Function UploadTableCompressedNew(ByVal bytDataTable() As Byte, ByVal ImportSP As String, ByVal ClientID As Integer) As clsImportStats
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadImage", ReplyAction:="http://tempuri.org/ISyncService/UploadImageResponse")>  _
        Function UploadImage(ByVal ImageStream As System.IO.MemoryStream, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean
        
        ''' <summary>
        ''' The uncompressed length travels next to the bytes. For example, a 4096-byte image
        ''' compressed to 1200 bytes sends a 1200-byte array and 4096.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadImageCompressed", ReplyAction:="http://tempuri.org/ISyncService/UploadImageCompressedResponse")>  _
        Function UploadImageCompressed(ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadImage", ReplyAction:="http://tempuri.org/ISyncService/DownloadImageResponse")>  _
        Function DownloadImage(ByVal TableName As String, ByVal RowGuid As System.Guid) As Byte()
        
        ''' <summary>
        ''' A ByRef parameter is sent in the request and returned in the reply, so after the call
        ''' intUnCompressedLength holds the value the service set.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadImageCompressed", ReplyAction:="http://tempuri.org/ISyncService/DownloadImageCompressedResponse")>  _
        Function DownloadImageCompressed(ByVal TableName As String, ByVal RowGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadTables", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadTablesResponse")>  _
        Function GetDownloadTables(ByVal ClientID As Integer, ByVal SyncMode As eSyncMode) As System.Data.DataTable
        
        ''' <summary>
        ''' The client anchor list is sent as a whole DataTable, so it needs a TableName just like
        ''' the upload tables.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadTablesFilter", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadTablesFilterResponse")>  _
        Function GetDownloadTablesFilter(ByVal ClientID As Integer, ByVal ClientAnchorList As System.Data.DataTable, ByVal SyncMode As eSyncMode) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableCompressed", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableCompressedResponse")>  _
        Function DownloadTableCompressed(ByVal SelectSP As String, ByVal LastReceived As Long) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTable", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableResponse")>  _
        Function DownloadTable(ByVal SelectSP As String, ByVal LastReceived As Long) As System.Data.DataTable
        
        ''' <summary>
        ''' The record count takes the same three arguments as the New download calls, so a caller
        ''' can ask for a count with exactly the arguments it will download with.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadRecordCount", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadRecordCountResponse")>  _
        Function GetDownloadRecordCount(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableCompressedNew", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableCompressedNewResponse")>  _
        Function DownloadTableCompressedNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableNew", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableNewResponse")>  _
        Function DownloadTableNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetAssessmentLastUpdate", ReplyAction:="http://tempuri.org/ISyncService/GetAssessmentLastUpdateResponse")>  _
        Function GetAssessmentLastUpdate(ByVal AssessmentGuid As System.Guid) As Date
        
        ''' <summary>
        ''' DownloadSpecification returns its length through the same ByRef pattern as
        ''' DownloadImageCompressed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadSpecification", ReplyAction:="http://tempuri.org/ISyncService/DownloadSpecificationResponse")>  _
        Function DownloadSpecification(ByVal AssessmentGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte()
        
        ''' <summary>
        ''' SyncComplete returns nothing but is not marked IsOneWay, so the caller still waits for
        ''' an empty reply and receives any fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/SyncComplete", ReplyAction:="http://tempuri.org/ISyncService/SyncCompleteResponse")>  _
        Sub SyncComplete(ByVal ClientID As Integer, ByVal SyncMode As eSyncMode)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/ConnectionStatus", ReplyAction:="http://tempuri.org/ISyncService/ConnectionStatusResponse")>  _
        Function ConnectionStatus() As String
    End Interface
    
    ''' <summary>
    ''' The data contract Name and Namespace must match the server's enum, or values fail to
    ''' deserialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="eSyncMode", [Namespace]:="http://schemas.datacontract.org/2004/07/")>  _
    Public Enum eSyncMode
        
        ''' <summary>
        ''' EnumMember without a Value serializes the member name rather than the number, so
        ''' renaming LightSync or FullSync changes what goes over the wire.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        LightSync = 0
        
        ''' <summary>
        ''' A member added here that the other side lacks cannot be deserialized there.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        FullSync = 1
    End Enum
    
End Namespace
