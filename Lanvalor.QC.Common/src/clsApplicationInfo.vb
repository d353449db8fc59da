''' <summary>
''' Holds an application's name, version and whether it runs as a service, set once by the
''' constructor into read-only fields.
''' </summary>
Public Class clsApplicationInfo
    Public ReadOnly Name As String
    Public ReadOnly Version As String
    Public ReadOnly IsService As Boolean

    Sub New(applicationName As String, applicationVersion As String, applicationIsService As Boolean)
        Name = applicationName
        Version = applicationVersion
        Me.IsService = applicationIsService
    End Sub
End Class
