' Bundles what a caller needs for one sync link, from the service URL and mode to client identity,
' key, encryptor, server time delta and a token source; a link counts as valid only once ClientId
' is positive.
Imports System.ComponentModel
Imports System.ServiceModel

Public Class SyncLinkData
    Public Property ServiceUrl As String = ""
    Public Property SyncMode As LanvalorWcfService.eSyncMode = LanvalorWcfService.eSyncMode.FullSync
    Public Property ClientId As Integer
    Public Property ClientGuid As Guid
    Public Property ClientMachine As String
    Public Property ClientTypeId As Integer
    Public Property SyncUserId As Integer
    Public Property SyncServiceGuid As Guid
    Public Property Base64PublicKey As String
    Public Property Encryptor As System.Security.Cryptography.ICryptoTransform
    Public Property ServerDelta As TimeSpan
    Public GetToken As New Func(Of String)(Function() "")

    Public ReadOnly Property IsValid As Boolean
        Get
            Return ClientId > 0
        End Get
    End Property

    ''' <summary>
    ''' Each read builds a new instance whose ClientId is 0, so it never passes IsValid and changes
    ''' made to one instance are not seen through the next read.
    ''' </summary>
    Public Shared ReadOnly Property InvalidLink As SyncLinkData
        Get
            Return New SyncLinkData
        End Get
    End Property
End Class
