' Declares the WCF service contract for syncing tables, images and specifications with a server,
' plus the eSyncMode enum that picks a light or full sync. Operations come in two families: those
' ending in WithKey take a base64 public key and a token first, while the rest take only their
' business arguments, and many operations in one family mirror one in the other. Tables travel as
' DataTables or byte arrays, while images and specifications travel as compressed bytes beside an
' uncompressed length. Table lists and the completion call take a client id and a sync mode, and
' table downloads and counts take a selectSp and a lastReceived value.
Option Strict On
Option Explicit On


Namespace LanvalorWcfService
    
    ''' <summary>
    ''' Client endpoints in configuration find this contract through the ConfigurationName string
    ''' rather than the .NET type name, so this string and each endpoint's contract setting must
    ''' change together or the channel cannot be built.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="LanvalorWcfService.ISyncService")>  _
    Public Interface ISyncService
        
        ''' <summary>
        ''' Each Action and ReplyAction names the SOAP action the call is dispatched and answered
        ''' on; renaming a method without keeping these strings, or editing a string alone, still
        ''' compiles but makes the call fail at run time.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/PingService", ReplyAction:="http://tempuri.org/ISyncService/PingServiceResponse")>  _
        Function PingService() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/ConnectionStatus", ReplyAction:="http://tempuri.org/ISyncService/ConnectionStatusResponse")>  _
        Function ConnectionStatus() As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetUtcDateTime", ReplyAction:="http://tempuri.org/ISyncService/GetUtcDateTimeResponse")>  _
        Function GetUtcDateTime() As Date
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetVersion", ReplyAction:="http://tempuri.org/ISyncService/GetVersionResponse")>  _
        Function GetVersion() As String
        
        ''' <summary>
        ''' Unlike the WithKey operations, which each put base64PublicKey and token first, this one
        ''' takes a username and password after the key.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetAesKey", ReplyAction:="http://tempuri.org/ISyncService/GetAesKeyResponse")>  _
        Function GetAesKey(ByVal base64PublicKey As String, ByVal username As String, ByVal password As String) As System.Tuple(Of String, String)
        
        ''' <summary>
        ''' clientType is a Byte, matching ISyncClient.GetMyClientType, while
        ''' SyncLinkData.ClientTypeId is an Integer, so narrowing a value above 255 with CByte, for
        ''' example 300, throws an OverflowException. clientVersion is a System.Version, which
        ''' ValidateClientID below does not send.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/ValidateClientIdWithKey", ReplyAction:="http://tempuri.org/ISyncService/ValidateClientIdWithKeyResponse")>  _
        Function ValidateClientIdWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal clientGuid As System.Guid, ByVal machineName As String, ByVal clientType As Byte, ByVal clientId As Integer, ByVal userId As Integer, ByVal clientVersion As System.Version) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetUploadTablesWithKey", ReplyAction:="http://tempuri.org/ISyncService/GetUploadTablesWithKeyResponse")>  _
        Function GetUploadTablesWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal clientId As Integer, ByVal syncMode As eSyncMode) As System.Data.DataTable
        
        ''' <summary>
        ''' bytDataTable has the Byte() type that ISyncClient.CompressDataTable returns from a
        ''' DataTable; like every table upload in this contract, the answer comes back as a
        ''' clsImportStats.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableWithKey", ReplyAction:="http://tempuri.org/ISyncService/UploadTableWithKeyResponse")>  _
        Function UploadTableWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal bytDataTable() As Byte, ByVal importSp As String, ByVal clientId As Integer) As clsImportStats
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadImageWithKey", ReplyAction:="http://tempuri.org/ISyncService/UploadImageWithKeyResponse")>  _
        Function UploadImageWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal tableName As String, ByVal rowGuid As System.Guid) As Boolean
        
        ''' <summary>
        ''' Same arguments in the same order as UploadImageWithKey, with fileName added last;
        ''' parameter names become element names in the message, so they cannot be renamed freely.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadImageWithFileNameAndKey", ReplyAction:="http://tempuri.org/ISyncService/UploadImageWithFileNameAndKeyResponse")>  _
        Function UploadImageWithFileNameAndKey(ByVal base64PublicKey As String, ByVal token As String, ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal tableName As String, ByVal rowGuid As System.Guid, ByVal fileName As String) As Boolean
        
        ''' <summary>
        ''' ByRef makes WCF send uncompressedLength in the request and return it in the reply, so
        ''' after the call the caller's variable holds the reply's value, ready to pass with the
        ''' returned bytes to ISyncClient.DecompressImage.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadImageWithKey", ReplyAction:="http://tempuri.org/ISyncService/DownloadImageWithKeyResponse")>  _
        Function DownloadImageWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal tableName As String, ByVal rowGuid As System.Guid, ByRef uncompressedLength As Integer) As Byte()
        
        ''' <summary>
        ''' clientAnchorList is serialized with its schema, and a DataTable whose TableName is not
        ''' set cannot be serialized, so the caller must name the table before the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadTablesFilterWithKey", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadTablesFilterWithKeyResponse")>  _
        Function GetDownloadTablesFilterWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal clientId As Integer, ByVal clientAnchorList As System.Data.DataTable, ByVal syncMode As eSyncMode) As System.Data.DataTable
        
        ''' <summary>
        ''' Takes the same selectSp, lastReceived and clientId as DownloadTableWithKey, so a record
        ''' count can be asked for with exactly the arguments the download will use.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadRecordCountWithKey", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadRecordCountWithKeyResponse")>  _
        Function GetDownloadRecordCountWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal selectSp As String, ByVal lastReceived As Long, ByVal clientId As Integer) As Integer
        
        ''' <summary>
        ''' This parameter is clientID, not clientId; because parameter names become message element
        ''' names, its casing must stay as it is. No uncompressed length comes back, unlike the
        ''' image and specification downloads.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableWithKey", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableWithKeyResponse")>  _
        Function DownloadTableWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal selectSp As String, ByVal lastReceived As Long, ByVal clientID As Integer) As Byte()
        
        ''' <summary>
        ''' Keys on the same assessmentGuid as DownloadSpecificationWithKey and
        ''' ISyncClient.DownloadSpec, so a caller can read this date before deciding to pull the
        ''' specification.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetAssessmentLastUpdateWithKey", ReplyAction:="http://tempuri.org/ISyncService/GetAssessmentLastUpdateWithKeyResponse")>  _
        Function GetAssessmentLastUpdateWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal assessmentGuid As System.Guid) As Date
        
        ''' <summary>
        ''' As with DownloadImageWithKey, the ByRef uncompressedLength is filled from the reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadSpecificationWithKey", ReplyAction:="http://tempuri.org/ISyncService/DownloadSpecificationWithKeyResponse")>  _
        Function DownloadSpecificationWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal assessmentGuid As System.Guid, ByRef uncompressedLength As Integer) As Byte()
        
        ''' <summary>
        ''' A Sub without IsOneWay is still request-reply in WCF: the call waits for an empty reply,
        ''' and a fault raised by the service still reaches the caller as an exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/SyncCompleteWithKey", ReplyAction:="http://tempuri.org/ISyncService/SyncCompleteWithKeyResponse")>  _
        Sub SyncCompleteWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal clientId As Integer, ByVal syncMode As eSyncMode)
        
        ''' <summary>
        ''' From here on no operation takes a public key or token, and several parameter names
        ''' differ in case from their WithKey counterparts, such as ClientID against clientId, so
        ''' the two families send different element names even where the arguments match.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetClientID", ReplyAction:="http://tempuri.org/ISyncService/GetClientIDResponse")>  _
        Function GetClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/ValidateClientID", ReplyAction:="http://tempuri.org/ISyncService/ValidateClientIDResponse")>  _
        Function ValidateClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String, ByVal ClientType As Byte, ByVal ClientID As Integer, ByVal UserId As Integer) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/AuthenticateUser", ReplyAction:="http://tempuri.org/ISyncService/AuthenticateUserResponse")>  _
        Function AuthenticateUser(ByVal pUserName As String, ByVal pPassword As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetUploadTables", ReplyAction:="http://tempuri.org/ISyncService/GetUploadTablesResponse")>  _
        Function GetUploadTables(ByVal ClientID As Integer, ByVal SyncMode As eSyncMode) As System.Data.DataTable
        
        ''' <summary>
        ''' The four table uploads differ in two ways: UploadTable and UploadTableNew send the
        ''' DataTable itself while the Compressed forms send bytes, and the New forms add ClientID.
        ''' A DataTable argument needs its TableName set here as well.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTable", ReplyAction:="http://tempuri.org/ISyncService/UploadTableResponse")>  _
        Function UploadTable(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String) As clsImportStats
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableCompressed", ReplyAction:="http://tempuri.org/ISyncService/UploadTableCompressedResponse")>  _
        Function UploadTableCompressed(ByVal bytDataTable() As Byte, ByVal ImportSP As String) As clsImportStats
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableNew", ReplyAction:="http://tempuri.org/ISyncService/UploadTableNewResponse")>  _
        Function UploadTableNew(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String, ByVal ClientID As Integer) As clsImportStats
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadTableCompressedNew", ReplyAction:="http://tempuri.org/ISyncService/UploadTableCompressedNewResponse")>  _
        Function UploadTableCompressedNew(ByVal bytDataTable() As Byte, ByVal ImportSP As String, ByVal ClientID As Integer) As clsImportStats
        
        ''' <summary>
        ''' Takes a MemoryStream alongside other arguments, unlike UploadImageCompressed, which
        ''' sends bytes with an uncompressed length.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadImage", ReplyAction:="http://tempuri.org/ISyncService/UploadImageResponse")>  _
        Function UploadImage(ByVal ImageStream As System.IO.MemoryStream, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/UploadImageCompressed", ReplyAction:="http://tempuri.org/ISyncService/UploadImageCompressedResponse")>  _
        Function UploadImageCompressed(ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean
        
        ''' <summary>
        ''' Returns bytes with no length, while DownloadImageCompressed below also returns
        ''' intUnCompressedLength through ByRef, the pair ISyncClient.DecompressImage takes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadImage", ReplyAction:="http://tempuri.org/ISyncService/DownloadImageResponse")>  _
        Function DownloadImage(ByVal TableName As String, ByVal RowGuid As System.Guid) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadImageCompressed", ReplyAction:="http://tempuri.org/ISyncService/DownloadImageCompressedResponse")>  _
        Function DownloadImageCompressed(ByVal TableName As String, ByVal RowGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadTables", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadTablesResponse")>  _
        Function GetDownloadTables(ByVal ClientID As Integer, ByVal SyncMode As eSyncMode) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadTablesFilter", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadTablesFilterResponse")>  _
        Function GetDownloadTablesFilter(ByVal ClientID As Integer, ByVal ClientAnchorList As System.Data.DataTable, ByVal SyncMode As eSyncMode) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableCompressed", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableCompressedResponse")>  _
        Function DownloadTableCompressed(ByVal SelectSP As String, ByVal LastReceived As Long) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTable", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableResponse")>  _
        Function DownloadTable(ByVal SelectSP As String, ByVal LastReceived As Long) As System.Data.DataTable
        
        ''' <summary>
        ''' Takes ClientID, so its argument list matches DownloadTableCompressedNew and
        ''' DownloadTableNew rather than DownloadTableCompressed or DownloadTable, which send only
        ''' SelectSP and LastReceived.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetDownloadRecordCount", ReplyAction:="http://tempuri.org/ISyncService/GetDownloadRecordCountResponse")>  _
        Function GetDownloadRecordCount(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableCompressedNew", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableCompressedNewResponse")>  _
        Function DownloadTableCompressedNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Byte()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadTableNew", ReplyAction:="http://tempuri.org/ISyncService/DownloadTableNewResponse")>  _
        Function DownloadTableNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/GetAssessmentLastUpdate", ReplyAction:="http://tempuri.org/ISyncService/GetAssessmentLastUpdateResponse")>  _
        Function GetAssessmentLastUpdate(ByVal AssessmentGuid As System.Guid) As Date
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/DownloadSpecification", ReplyAction:="http://tempuri.org/ISyncService/DownloadSpecificationResponse")>  _
        Function DownloadSpecification(ByVal AssessmentGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte()
        
        ''' <summary>
        ''' Mirrors SyncCompleteWithKey without the key and token, and like it is request-reply
        ''' despite returning nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/ISyncService/SyncComplete", ReplyAction:="http://tempuri.org/ISyncService/SyncCompleteResponse")>  _
        Sub SyncComplete(ByVal ClientID As Integer, ByVal SyncMode As eSyncMode)
    End Interface
    
    ''' <summary>
    ''' EnumMember without a Value serializes each member by its name, so renaming LightSync or
    ''' FullSync changes what goes on the wire even though the numbers stay 0 and 1; the data
    ''' contract Name and Namespace must likewise match the service's copy of the enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="eSyncMode", [Namespace]:="http://schemas.datacontract.org/2004/07/")>  _
    Public Enum eSyncMode
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        LightSync = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        FullSync = 1
    End Enum
    
End Namespace
