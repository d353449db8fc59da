' Defines the client side of a WCF sync service contract and the data contract returned by its
' table uploads. clsImportStats carries per-upload counts and errors, and raises PropertyChanged
' only when a value actually changes. SyncServiceClient derives from ClientBase and implements
' ISyncService by passing every argument unchanged to the inner channel, so each call is one
' blocking remote request. The operations come in two sets: the *WithKey set takes a
' base64PublicKey and token as its first two arguments, and an older set takes neither. ByRef
' length arguments receive whatever value the channel writes back into them.
Imports Lanvalor.QC.Common

Namespace LanvalorWcfService
    
    ''' <summary>
    ''' Result of the UploadTable* operations: how many rows arrived, how many were inserted and
    ''' updated, plus any import or upload exception. The DataContract name and namespace must match
    ''' the service's type, or deserialization will not map the members. SerializableAttribute also
    ''' lets the type pass through binary or SOAP formatters. DebuggerStepThrough makes the debugger
    ''' step over these members rather than into them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="clsImportStats", [Namespace]:="http://schemas.datacontract.org/2004/07/"), _
     System.SerializableAttribute()> _
    Public Class clsImportStats
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension data out of binary or SOAP formatter output. Under the
        ''' DataContractSerializer it still holds any data members the client does not know, so they
        ''' survive a round trip back to the service.
        ''' </summary>
        <System.NonSerializedAttribute()> _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field still deserialize, leaving the
        ''' field at its default (Nothing or 0).
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ImportErrorField As System.Exception
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private InsertedCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private ReceivedCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private UpdatedCountField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()> _
        Private UploadErrorField As System.Exception
        
        '''<summary>
        '''Gets or sets the extension data for this instance.
        '''</summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataMember sits on the properties, not the fields, so the wire names are the property
        ''' names such as "ImportError".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ImportError() As System.Exception
            Get
                Return Me.ImportErrorField
            End Get
            Set
                ' The comparison is by instance. Assigning the same Exception object again raises
                ' nothing, while a different object with the same message still counts as a change
                ' and raises the event.
                If (Object.ReferenceEquals(Me.ImportErrorField, value) <> true) Then
                    Me.ImportErrorField = value
                    Me.RaisePropertyChanged("ImportError")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property InsertedCount() As Integer
            Get
                Return Me.InsertedCountField
            End Get
            Set
                ' Value comparison for the Integer counters: setting 5 when the count is already 5
                ' raises nothing, while going from 5 to 6 raises PropertyChanged("InsertedCount").
                If (Me.InsertedCountField.Equals(value) <> true) Then
                    Me.InsertedCountField = value
                    Me.RaisePropertyChanged("InsertedCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property ReceivedCount() As Integer
            Get
                Return Me.ReceivedCountField
            End Get
            Set
                If (Me.ReceivedCountField.Equals(value) <> true) Then
                    Me.ReceivedCountField = value
                    Me.RaisePropertyChanged("ReceivedCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property UpdatedCount() As Integer
            Get
                Return Me.UpdatedCountField
            End Get
            Set
                If (Me.UpdatedCountField.Equals(value) <> true) Then
                    Me.UpdatedCountField = value
                    Me.RaisePropertyChanged("UpdatedCount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()> _
        Public Property UploadError() As System.Exception
            Get
                Return Me.UploadErrorField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UploadErrorField, value) <> true) Then
                    Me.UploadErrorField = value
                    Me.RaisePropertyChanged("UploadError")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only by RaisePropertyChanged, after a setter has stored a changed value.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached. The string passed must match the
        ''' property name exactly, or bound listeners will not pick up the change.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Thin proxy over the ISyncService channel. Each method forwards its arguments unchanged and
    ''' returns the channel's result. Communication failures and service faults surface as
    ''' exceptions from the channel call rather than as return values. Instances follow ClientBase
    ''' lifetime rules: once the channel has faulted, the instance cannot be used again.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class SyncServiceClient
        Inherits System.ServiceModel.ClientBase(Of Lanvalor.Sync.Common.LanvalorWcfService.ISyncService)
        Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService
        
        ''' <summary>
        ''' The constructors only choose how ClientBase finds its endpoint. With no argument it
        ''' reads the contract's endpoint from the application configuration; with a configuration
        ''' name it reads that named endpoint; with an address it overrides the configured address;
        ''' with a Binding and EndpointAddress it needs no configuration at all.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' MyBase.Channel returns the ClientBase inner channel and opens it on first use if it is
        ''' not already open, so the first call after construction also pays the connection cost.
        ''' </summary>
        Public Function PingService() As Boolean Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.PingService
            Return MyBase.Channel.PingService
        End Function
        
        Public Function ConnectionStatus() As String Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.ConnectionStatus
            Return MyBase.Channel.ConnectionStatus
        End Function
        
        Public Function GetUtcDateTime() As Date Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetUtcDateTime
            Return MyBase.Channel.GetUtcDateTime
        End Function
        
        Public Function GetVersion() As String Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetVersion
            Return MyBase.Channel.GetVersion
        End Function
        
        ''' <summary>
        ''' Sends the caller's base64 public key together with the username and password, and
        ''' returns the service's pair of strings unchanged. What each Item means is decided by the
        ''' service, not here.
        ''' </summary>
        Public Function GetAesKey(ByVal base64PublicKey As String, ByVal username As String, ByVal password As String) As System.Tuple(Of String, String) Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetAesKey
            Return MyBase.Channel.GetAesKey(base64PublicKey, username, password)
        End Function
        
        ''' <summary>
        ''' Takes the base64PublicKey and token shared by every *WithKey call, plus the client's
        ''' identity: guid, machine name, type byte, stored client and user ids, and its Version.
        ''' The integer result is passed back as the service computed it.
        ''' </summary>
        Public Function ValidateClientIdWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal clientGuid As System.Guid, ByVal machineName As String, ByVal clientType As Byte, ByVal clientId As Integer, ByVal userId As Integer, ByVal clientVersion As System.Version) As Integer Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.ValidateClientIdWithKey
            Return MyBase.Channel.ValidateClientIdWithKey(base64PublicKey, token, clientGuid, machineName, clientType, clientId, userId, clientVersion)
        End Function
        
        ''' <summary>
        ''' The syncMode enum is passed as received, so the service chooses which upload tables the
        ''' returned DataTable lists for this clientId.
        ''' </summary>
        Public Function GetUploadTablesWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal clientId As Integer, ByVal syncMode As Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetUploadTablesWithKey
            Return MyBase.Channel.GetUploadTablesWithKey(base64PublicKey, token, clientId, syncMode)
        End Function
        
        ''' <summary>
        ''' The table travels as a byte array, not a DataTable. importSp is sent as a plain string
        ''' naming the import procedure, and the service reports the outcome in a clsImportStats.
        ''' </summary>
        Public Function UploadTableWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal bytDataTable() As Byte, ByVal importSp As String, ByVal clientId As Integer) As Global.Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadTableWithKey
            Return MyBase.Channel.UploadTableWithKey(base64PublicKey, token, bytDataTable, importSp, clientId)
        End Function
        
        ''' <summary>
        ''' The compressed bytes travel together with the original length, and the image is
        ''' identified by tableName plus rowGuid. The Boolean result is the service's own answer.
        ''' </summary>
        Public Function UploadImageWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal tableName As String, ByVal rowGuid As System.Guid) As Boolean Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadImageWithKey
            Return MyBase.Channel.UploadImageWithKey(base64PublicKey, token, bytCompressed, intUncompressedLength, tableName, rowGuid)
        End Function
        
        ''' <summary>
        ''' Identical to UploadImageWithKey except for the extra fileName argument.
        ''' </summary>
        Public Function UploadImageWithFileNameAndKey(ByVal base64PublicKey As String, ByVal token As String, ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal tableName As String, ByVal rowGuid As System.Guid, ByVal fileName As String) As Boolean Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadImageWithFileNameAndKey
            Return MyBase.Channel.UploadImageWithFileNameAndKey(base64PublicKey, token, bytCompressed, intUncompressedLength, tableName, rowGuid, fileName)
        End Function
        
        ''' <summary>
        ''' uncompressedLength is ByRef, so the value the channel sets comes back in the caller's
        ''' variable alongside the returned byte array.
        ''' </summary>
        Public Function DownloadImageWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal tableName As String, ByVal rowGuid As System.Guid, ByRef uncompressedLength As Integer) As Byte() Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadImageWithKey
            Return MyBase.Channel.DownloadImageWithKey(base64PublicKey, token, tableName, rowGuid, uncompressedLength)
        End Function
        
        ''' <summary>
        ''' clientAnchorList is a DataTable the client sends with the request, and the service uses
        ''' it to build the filtered download table list it returns.
        ''' </summary>
        Public Function GetDownloadTablesFilterWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal clientId As Integer, ByVal clientAnchorList As System.Data.DataTable, ByVal syncMode As Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetDownloadTablesFilterWithKey
            Return MyBase.Channel.GetDownloadTablesFilterWithKey(base64PublicKey, token, clientId, clientAnchorList, syncMode)
        End Function
        
        ''' <summary>
        ''' Takes the same selectSp, lastReceived and clientId as DownloadTableWithKey, so a caller
        ''' can ask for the row count before downloading the same selection.
        ''' </summary>
        Public Function GetDownloadRecordCountWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal selectSp As String, ByVal lastReceived As Long, ByVal clientId As Integer) As Integer Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetDownloadRecordCountWithKey
            Return MyBase.Channel.GetDownloadRecordCountWithKey(base64PublicKey, token, selectSp, lastReceived, clientId)
        End Function
        
        Public Function DownloadTableWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal selectSp As String, ByVal lastReceived As Long, ByVal clientID As Integer) As Byte() Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadTableWithKey
            Return MyBase.Channel.DownloadTableWithKey(base64PublicKey, token, selectSp, lastReceived, clientID)
        End Function
        
        ''' <summary>
        ''' Returns the service's last-update Date for one assessment, as the service computes it.
        ''' </summary>
        Public Function GetAssessmentLastUpdateWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal assessmentGuid As System.Guid) As Date Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetAssessmentLastUpdateWithKey
            Return MyBase.Channel.GetAssessmentLastUpdateWithKey(base64PublicKey, token, assessmentGuid)
        End Function
        
        ''' <summary>
        ''' Like DownloadImageWithKey, the assessment's data comes back as bytes and its
        ''' uncompressed length through the ByRef argument.
        ''' </summary>
        Public Function DownloadSpecificationWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal assessmentGuid As System.Guid, ByRef uncompressedLength As Integer) As Byte() Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadSpecificationWithKey
            Return MyBase.Channel.DownloadSpecificationWithKey(base64PublicKey, token, assessmentGuid, uncompressedLength)
        End Function
        
        ''' <summary>
        ''' A Sub, so the caller gets no value back; only an exception shows that the call failed.
        ''' </summary>
        Public Sub SyncCompleteWithKey(ByVal base64PublicKey As String, ByVal token As String, ByVal clientId As Integer, ByVal syncMode As Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.SyncCompleteWithKey
            MyBase.Channel.SyncCompleteWithKey(base64PublicKey, token, clientId, syncMode)
        End Sub
        
        ''' <summary>
        ''' The remaining operations form the older set, which carries no base64PublicKey or token.
        ''' </summary>
        Public Function GetClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String) As Integer Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetClientID
            Return MyBase.Channel.GetClientID(ClientGuid, MachineName)
        End Function
        
        Public Function ValidateClientID(ByVal ClientGuid As System.Guid, ByVal MachineName As String, ByVal ClientType As Byte, ByVal ClientID As Integer, ByVal UserId As Integer) As Integer Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.ValidateClientID
            Return MyBase.Channel.ValidateClientID(ClientGuid, MachineName, ClientType, ClientID, UserId)
        End Function
        
        ''' <summary>
        ''' Sends the user name and password as given and returns the service's integer result.
        ''' </summary>
        Public Function AuthenticateUser(ByVal pUserName As String, ByVal pPassword As String) As Integer Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.AuthenticateUser
            Return MyBase.Channel.AuthenticateUser(pUserName, pPassword)
        End Function
        
        Public Function GetUploadTables(ByVal ClientID As Integer, ByVal SyncMode As Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetUploadTables
            Return MyBase.Channel.GetUploadTables(ClientID, SyncMode)
        End Function
        
        ''' <summary>
        ''' UploadTable and UploadTableNew send a live DataTable, while the Compressed variants send
        ''' a byte array. The *New variants add ClientID. All four return a clsImportStats.
        ''' </summary>
        Public Function UploadTable(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String) As Global.Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadTable
            Return MyBase.Channel.UploadTable(dtUpload, ImportSP)
        End Function
        
        Public Function UploadTableCompressed(ByVal bytDataTable() As Byte, ByVal ImportSP As String) As Global.Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadTableCompressed
            Return MyBase.Channel.UploadTableCompressed(bytDataTable, ImportSP)
        End Function
        
        Public Function UploadTableNew(ByVal dtUpload As System.Data.DataTable, ByVal ImportSP As String, ByVal ClientID As Integer) As Global.Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadTableNew
            Return MyBase.Channel.UploadTableNew(dtUpload, ImportSP, ClientID)
        End Function
        
        Public Function UploadTableCompressedNew(ByVal bytDataTable() As Byte, ByVal ImportSP As String, ByVal ClientID As Integer) As Global.Lanvalor.Sync.Common.LanvalorWcfService.clsImportStats Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadTableCompressedNew
            Return MyBase.Channel.UploadTableCompressedNew(bytDataTable, ImportSP, ClientID)
        End Function
        
        ''' <summary>
        ''' Sends the whole MemoryStream, so the caller should position or fill it before the call.
        ''' </summary>
        Public Function UploadImage(ByVal ImageStream As System.IO.MemoryStream, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadImage
            Return MyBase.Channel.UploadImage(ImageStream, TableName, RowGuid)
        End Function
        
        Public Function UploadImageCompressed(ByVal bytCompressed() As Byte, ByVal intUncompressedLength As Integer, ByVal TableName As String, ByVal RowGuid As System.Guid) As Boolean Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.UploadImageCompressed
            Return MyBase.Channel.UploadImageCompressed(bytCompressed, intUncompressedLength, TableName, RowGuid)
        End Function
        
        ''' <summary>
        ''' DownloadImage returns bytes with no length, while DownloadImageCompressed also reports
        ''' the uncompressed length through its ByRef argument.
        ''' </summary>
        Public Function DownloadImage(ByVal TableName As String, ByVal RowGuid As System.Guid) As Byte() Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadImage
            Return MyBase.Channel.DownloadImage(TableName, RowGuid)
        End Function
        
        Public Function DownloadImageCompressed(ByVal TableName As String, ByVal RowGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte() Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadImageCompressed
            Return MyBase.Channel.DownloadImageCompressed(TableName, RowGuid, intUnCompressedLength)
        End Function
        
        ''' <summary>
        ''' GetDownloadTablesFilter adds the client anchor DataTable, as in the *WithKey version.
        ''' </summary>
        Public Function GetDownloadTables(ByVal ClientID As Integer, ByVal SyncMode As Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetDownloadTables
            Return MyBase.Channel.GetDownloadTables(ClientID, SyncMode)
        End Function
        
        Public Function GetDownloadTablesFilter(ByVal ClientID As Integer, ByVal ClientAnchorList As System.Data.DataTable, ByVal SyncMode As Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) As System.Data.DataTable Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetDownloadTablesFilter
            Return MyBase.Channel.GetDownloadTablesFilter(ClientID, ClientAnchorList, SyncMode)
        End Function
        
        ''' <summary>
        ''' The older table download comes as either compressed bytes or a DataTable. The *New
        ''' variants add ClientID, and only GetDownloadRecordCount among these counts rows.
        ''' </summary>
        Public Function DownloadTableCompressed(ByVal SelectSP As String, ByVal LastReceived As Long) As Byte() Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadTableCompressed
            Return MyBase.Channel.DownloadTableCompressed(SelectSP, LastReceived)
        End Function
        
        Public Function DownloadTable(ByVal SelectSP As String, ByVal LastReceived As Long) As System.Data.DataTable Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadTable
            Return MyBase.Channel.DownloadTable(SelectSP, LastReceived)
        End Function
        
        Public Function GetDownloadRecordCount(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Integer Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetDownloadRecordCount
            Return MyBase.Channel.GetDownloadRecordCount(SelectSP, LastReceived, ClientID)
        End Function
        
        Public Function DownloadTableCompressedNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As Byte() Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadTableCompressedNew
            Return MyBase.Channel.DownloadTableCompressedNew(SelectSP, LastReceived, ClientID)
        End Function
        
        Public Function DownloadTableNew(ByVal SelectSP As String, ByVal LastReceived As Long, ByVal ClientID As Integer) As System.Data.DataTable Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadTableNew
            Return MyBase.Channel.DownloadTableNew(SelectSP, LastReceived, ClientID)
        End Function
        
        ''' <summary>
        ''' Older forms of the assessment last-update and specification calls, without key or token.
        ''' </summary>
        Public Function GetAssessmentLastUpdate(ByVal AssessmentGuid As System.Guid) As Date Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.GetAssessmentLastUpdate
            Return MyBase.Channel.GetAssessmentLastUpdate(AssessmentGuid)
        End Function
        
        Public Function DownloadSpecification(ByVal AssessmentGuid As System.Guid, ByRef intUnCompressedLength As Integer) As Byte() Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.DownloadSpecification
            Return MyBase.Channel.DownloadSpecification(AssessmentGuid, intUnCompressedLength)
        End Function
        
        ''' <summary>
        ''' Like SyncCompleteWithKey, returns nothing; only an exception shows that it failed.
        ''' </summary>
        Public Sub SyncComplete(ByVal ClientID As Integer, ByVal SyncMode As Global.Lanvalor.Sync.Common.LanvalorWcfService.eSyncMode) Implements Lanvalor.Sync.Common.LanvalorWcfService.ISyncService.SyncComplete
            MyBase.Channel.SyncComplete(ClientID, SyncMode)
        End Sub
    End Class
    
End Namespace
