Imports System.Data.SqlClient

Partial Public Class clsDatabase

    ''' <summary>
    ''' The connection string from the settings read by GetConnectionSettings, built as frmServer
    ''' builds its test connection.
    ''' </summary>
    Public Function ConnectionString() As String
        ' frmServer shows a stored timeout of zero or less as 30.
        Dim intTimeout As Integer = If(Timeout > 0, Timeout, 30)
        Dim csb As New SqlConnectionStringBuilder()
        If AuthMode = eAuthenticationMode.WindowsAuth Then
            csb.DataSource = Server
            csb.InitialCatalog = Database
            csb.IntegratedSecurity = True
            csb("Connection Timeout") = intTimeout
        Else
            csb.Password = Password
            csb.PersistSecurityInfo = True
            csb.UserID = Username
            csb("Connection Timeout") = intTimeout
            csb.InitialCatalog = Database
            csb.DataSource = Server
        End If
        ConnectionString = csb.ConnectionString
    End Function

    ''' <summary>
    ''' Opens cnn unless it is already open, and returns True when it is open. A failure is logged
    ''' at High level; ShowErrors False keeps the message box from showing.
    ''' </summary>
    Public Function OpenConnection(Optional ByVal ShowErrors As Boolean = True) As Boolean
        Try
            If cnn.State = ConnectionState.Open Then Return True
            ' A broken connection must be closed before it can be opened again.
            If cnn.State <> ConnectionState.Closed Then cnn.Close()
            cnn.ConnectionString = ConnectionString()
            cnn.Open()
            Return cnn.State = ConnectionState.Open
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDatabase OpenConnection", eErrorLevel.High, "Server: " & Server, Not ShowErrors)
            Return False
        End Try
    End Function

End Class
