' Opens and holds one SQL Server connection, building its connection string from user settings,
' from registry values or, in a web app, from the application configuration file. The constructor
' loads or migrates the stored server settings and may show the server settings dialog before any
' connection is tried. OpenConnection or OpenConnectionWeb must then succeed before the Execute
' methods are useful, since only a successful open stores the connection string they pass on. Each
' Execute method hands that string, with the MARS setting removed, and a stored procedure name to
' clsDatabaseExecute, rather than the held connection object. State changes on the held connection
' are re-raised as ConnectionStateChanged, and a small exception type for property-to-column
' mapping failures is also defined.
Option Explicit On

Imports System.Configuration
Imports Lanvalor.QC.Common.datalayer

Public Class clsDatabase

    ''' <summary>
    ''' Stays empty until an open succeeds, so Execute calls made before that pass an empty
    ''' connection string to clsDatabaseExecute.
    ''' </summary>
    Private _poolConnectionString As String = ""

    ''' <summary>
    ''' Like the other Execute methods, this only forwards to clsDatabaseExecute with
    ''' PoolConnectionString; the held cnn is never used by these methods.
    ''' </summary>
    Public Function ExecuteScalar(storedProcedureName As String, parameters As Object) As Object

        Return clsDatabaseExecute.Scalar(
            PoolConnectionString,
            storedProcedureName,
            parameters)
    End Function

    ''' <summary>
    ''' minimumConnectionTimeout defaults to 0 and is passed on unchanged, so clsDatabaseExecute
    ''' decides what 0 means.
    ''' </summary>
    Public Function ExecuteNonQuery(storedProcedureName As String, parameters As Object,
                                    Optional minimumConnectionTimeout As Integer = 0) As Integer

        Return clsDatabaseExecute.NonQuery(
            PoolConnectionString,
            storedProcedureName,
            parameters,
            minimumConnectionTimeout)
    End Function

    Public Function ExecuteQuery(storedProcedureName As String, parameters As Object,
                                 Optional minimumConnectionTimeout As Integer = 0) As DataTable

        Return clsDatabaseExecute.Query(
            PoolConnectionString,
            storedProcedureName,
            parameters,
            minimumConnectionTimeout)
    End Function

    Public Function ExecuteQueryToDataSet(storedProcedureName As String, parameters As Object,
                                          Optional minimumConnectionTimeout As Integer = 0) As DataSet

        Return clsDatabaseExecute.QueryToDataSet(
            PoolConnectionString,
            storedProcedureName,
            parameters,
            minimumConnectionTimeout)
    End Function

    ''' <summary>
    ''' The connection string of the opened connection, with the MARS part removed.
    ''' This is because we don't want connections from the pool to be participating
    ''' in transactions using MARS.  This same connection string may be used by
    ''' connections going into the MARS transaction pool
    ''' </summary>
    Public ReadOnly Property PoolConnectionString As String

        Get
            ' The match is exact and case-sensitive, trailing semicolon included: "Data
            ' Source=S;MultipleActiveResultSets=True;Initial Catalog=D" becomes "Data
            ' Source=S;Initial Catalog=D", but the key at the very end with no semicolon stays.
            ' GenerateConnectionString never adds this key, so only configured web strings can
            ' carry it.
            Return _poolConnectionString.Replace("MultipleActiveResultSets=True;", "")
        End Get
    End Property

    ''' <summary>
    ''' Declared WithEvents so cnn_StateChange stays attached to whatever connection is later
    ''' assigned through the cnn property.
    ''' </summary>
    Private WithEvents _cnn As SqlClient.SqlConnection

    Public Event ConnectionStateChanged()

    ''' <summary>Perform a call to show the server settings if there aren't any.
    ''' </summary>
    ''' <param name="blnShowSettings">optional parameter to force the settings to be displayed</param>
    Sub New(Optional blnShowSettings As Boolean = False)
        ' Every exception here is logged and swallowed, so the object is always created even when
        ' settings could not be read.
        Try
            ' Created without a connection string; OpenConnection sets one on every attempt.
            cnn = New SqlClient.SqlConnection

            ' Web apps skip all settings handling and the dialog; OpenConnectionWeb supplies their
            ' connection string.
            If Not SystemGlobals.IsWebApp Then
                ' With RegSettings False the user settings are the source: if they are still
                ' uninitialised after UpgradeSettings, registry values are copied in when the
                ' registry reports an initialised server, and the dialog is forced either way.
                If Not SystemGlobals.RegSettings Then
                    UpgradeSettings()
                    If Not My.Settings.ServerInitialised Then
                        SystemGlobals.myReg = New clsRegistry
                        If SystemGlobals.myReg.ServerInitialised Then
                            ' Numeric values go through NullToZero before CInt; the string values
                            ' are converted with CStr directly.
                            My.Settings.AuthenticationMode = CInt(SystemGlobals.NullToZero(SystemGlobals.myReg.GetValue("AuthenticationMode")))
                            My.Settings.ServerName = CStr(SystemGlobals.myReg.GetValue("ServerName"))
                            My.Settings.DatabaseName = CStr(SystemGlobals.myReg.GetValue("DatabaseName"))
                            My.Settings.DBUserName = CStr(SystemGlobals.myReg.GetValue("DBUserName"))
                            My.Settings.DBPassword = CStr(SystemGlobals.myReg.GetValue("DBPassword"))
                            My.Settings.ConnectionTimeout = CInt(SystemGlobals.NullToZero(SystemGlobals.myReg.GetValue("ConnectionTimeout")))
                        End If
                        ' Forced even after a registry copy, so the copied values are shown before
                        ' first use.
                        blnShowSettings = True
                    Else
                        My.Settings.Save()

                    End If
                Else
                    ' In registry mode only the registry's own flag decides whether the dialog is
                    ' needed.
                    SystemGlobals.myReg = New clsRegistry
                    If Not SystemGlobals.myReg.ServerInitialised Then
                        blnShowSettings = True
                    End If
                End If

                ' A service never shows the form, even when the caller asked for it.
                If blnShowSettings And Not SystemGlobals.IsService Then
                    Dim x As New frmServer
                    x.ShowDialog()
                    x.Dispose()

                End If
            End If
        Catch ex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDatabase New SqlException", eErrorLevel.High, "Server: " & My.Settings.ServerName)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDatabase New", eErrorLevel.High, "Server: " & My.Settings.ServerName)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing once settings are initialised; otherwise it calls the settings Upgrade, falls
    ''' back to MigrateFromPreviousSettings if still uninitialised, and saves the result in both
    ''' cases.
    ''' </summary>
    Private Shared Sub UpgradeSettings()
        If Not My.Settings.ServerInitialised Then
            My.Settings.Upgrade()
            If Not My.Settings.ServerInitialised Then
                ''Check to see if settings exist from the old-style (pre upgrade) no roaming application data
                ''Then copy those settings over here...
                MigratableSettings.MigrateFromPreviousSettings()
            End If
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Shared, so settings can be edited before any instance exists; it returns True only when the
    ''' dialog closes with OK or Yes.
    ''' </summary>
    Public Shared Function SetupDatabaseSettings() As Boolean
        UpgradeSettings()
        Dim serverFrm As New frmServer With {
            .ExitApplicationOnExitOrClose = False
        }
        Dim res = serverFrm.ShowDialog()
        serverFrm.Dispose()
        Return (res = DialogResult.OK Or res = DialogResult.Yes)
    End Function

    Public Shared Function AreSettingsInitialised() As Boolean
        UpgradeSettings()
        Return My.Settings.ServerInitialised
    End Function

    ''' <summary>
    ''' Unlike AreSettingsInitialised, this runs no upgrade and reads the registry when RegSettings
    ''' is set, which relies on the constructor having created myReg.
    ''' </summary>
    Public Function IsInitialised() As Boolean
        If Not SystemGlobals.RegSettings Then
            Return My.Settings.ServerInitialised
        Else
            Return SystemGlobals.myReg.ServerInitialised
        End If
    End Function

    ''' <summary>
    ''' Fires for every state change of the held connection, including the Close that OpenConnection
    ''' performs before reopening.
    ''' </summary>
    Private Sub cnn_StateChange(sender As Object, e As StateChangeEventArgs) Handles _cnn.StateChange
        RaiseEvent ConnectionStateChanged()
    End Sub

    ''' <summary>
    ''' blnGoOnline selects the Online_ settings first; otherwise RegSettings chooses registry
    ''' values over user settings.
    ''' </summary>
    Private Function GenerateConnectionString() As String

        ''Get server settings
        Dim ConnectionTimeout As String
        Dim AuthenticationMode As eAuthenticationMode
        Dim ServerName As String
        Dim DatabaseName As String
        Dim DBUserName As String

        Dim DBPassword As String

        If blnGoOnline Then
            AuthenticationMode = CType(My.Settings.Online_AuthenticationMode, eAuthenticationMode)
            ServerName = My.Settings.Online_ServerName
            DatabaseName = My.Settings.Online_DatabaseName
            DBUserName = My.Settings.Online_DBUserName
            DBPassword = My.Settings.Online_DBPassword
            ConnectionTimeout = CStr(My.Settings.Online_ConnectionTimeout)
        Else
            If Not SystemGlobals.RegSettings Then
                AuthenticationMode = CType(My.Settings.AuthenticationMode, eAuthenticationMode)
                ServerName = My.Settings.ServerName
                DatabaseName = My.Settings.DatabaseName
                DBUserName = My.Settings.DBUserName
                DBPassword = My.Settings.DBPassword
                ConnectionTimeout = CStr(My.Settings.ConnectionTimeout)
            Else
                Dim x = SystemGlobals.myReg.GetValue("AuthenticationMode")
                ' A missing registry AuthenticationMode defaults to 1 and a missing
                ' ConnectionTimeout to 30.
                If x = Nothing Then x = 1

                AuthenticationMode = CType(x, eAuthenticationMode)
                ServerName = CStr(SystemGlobals.myReg.GetValue("ServerName"))
                DatabaseName = CStr(SystemGlobals.myReg.GetValue("DatabaseName"))
                DBUserName = CStr(SystemGlobals.myReg.GetValue("DBUserName"))
                DBPassword = CStr(SystemGlobals.myReg.GetValue("DBPassword"))
                x = SystemGlobals.myReg.GetValue("ConnectionTimeout")
                If x = Nothing Then x = 30
                ConnectionTimeout = x
            End If
        End If

        ' An empty stored password is used as is; any other value goes through DecryptW with
        ' encPassword first.
        If DBPassword <> "" Then
            DBPassword = SystemGlobals.DBenc.DecryptW(SystemGlobals.encPassword, DBPassword)
        End If

        Dim sCnn As String
        ''use it to set up the connection with SQL authentication or integrated security...
        If AuthenticationMode = eAuthenticationMode.SQLAuth Then
            ' Only eAuthenticationMode.SQLAuth adds User ID and Password; every other mode falls
            ' through to integrated security.
            sCnn = "Password=" & DBPassword & ";" &
                        "Persist Security Info=True;" &
                        "User ID=" & DBUserName & ";" &
                        "Connection Timeout=" & ConnectionTimeout & ";" &
                        "Initial Catalog=" & DatabaseName & ";" &
                        "Data Source=" & ServerName & ";" &
                        "Application Name=" & AppName
        Else
            ' Example: server SRV, database QC, timeout 30 and AppName App give "Data
            ' Source=SRV;Initial Catalog=QC;Integrated Security=True;Connection
            ' Timeout=30;Application Name=App".
            sCnn = "Data Source=" & ServerName & ";" &
                        "Initial Catalog=" & DatabaseName & ";" &
                        "Integrated Security=True;" &
                        "Connection Timeout=" & ConnectionTimeout & ";" &
                        "Application Name=" & AppName
        End If
        Return sCnn
    End Function

    ''' <summary>
    ''' Assigning a new connection here moves the StateChange handler to it through the WithEvents
    ''' field.
    ''' </summary>
    Public Property cnn As SqlClient.SqlConnection
        Get
            Return _cnn
        End Get
        Set(value As SqlClient.SqlConnection)
            _cnn = value
        End Set
    End Property

    Public AppName As String
    Public AppVersion As String
    ''' <summary>
    ''' Must be set before OpenConnection, because it picks the Online_ settings and tells the
    ''' dialog which server it is editing.
    ''' </summary>
    Public blnGoOnline As Boolean = False

    ''' <summary>
    ''' At most two attempts: if the first open throws SqlException outside a service, the dialog is
    ''' shown and the loop repeats with iCount 2; a second failure or any other exception ends the
    ''' loop and returns False.
    ''' </summary>
    Public Overloads Function OpenConnection(Optional ShowErrors As Boolean = True) As Boolean
        Dim iCount As Integer
        Dim blnConnected As Boolean
        Do
            Try
                ''prevent infinite loops
                iCount = iCount + 1
                blnConnected = False

                ' Application Name in the connection string falls back to the global application
                ' name when none was set.
                If AppName = Nothing Then AppName = SystemGlobals.ApplicationName

                With cnn
                    ''Code to reopen the connnection 
                    If .State = ConnectionState.Open Then .Close()
                    ' Rebuilt on each attempt so values just changed in the dialog are picked up.
                    Dim connectionString = GenerateConnectionString()

                    .ConnectionString = connectionString
                    .Open()

                    If .State = ConnectionState.Open Then

                        ' Stored only after a successful open, so a failed reopen leaves the
                        ' Execute methods on the previous string.
                        _poolConnectionString = (connectionString)
                        blnConnected = True
                        If Not SystemGlobals.blnDebug Then
                            ' Error logging to the database is switched on only once a connection
                            ' exists and debug mode is off.
                            SystemGlobals.ErrLog.LogToDB = True
                        End If
                        ' Applied again on every open, because each open may be a fresh session.
                        clsDatabaseExecute.SetArithAbortOn(cnn)
                    End If
                End With
            Catch ex As SqlClient.SqlException
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDatabase New SqlException", eErrorLevel.High, "Server: " & My.Settings.ServerName)
                If (Not SystemGlobals.IsService) And iCount < 2 Then
                    Dim x As New frmServer
                    If blnGoOnline Then
                        x.blnOfflineServer = False
                    Else
                        x.blnOfflineServer = True
                    End If
                    x.ShowDialog()
                    x.Dispose()
                    x = Nothing
                    Continue Do
                End If
            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDatabase New", eErrorLevel.High, "Server: " & My.Settings.ServerName)
            End Try
            Exit Do
        Loop
        Return blnConnected
    End Function

    ''' <summary>
    ''' Web path: one attempt, no dialog, with the string taken from a named entry of the
    ''' configuration file's connectionStrings section.
    ''' </summary>
    Public Function OpenConnectionWeb() As Boolean
        Dim connstring As String
        Dim blnConnected As Boolean
        Try
            ' A missing entry gives Nothing from ConnectionStrings, so ToString throws; the catch
            ' logs it and returns False.
            connstring = ConfigurationManager.ConnectionStrings("LanvalorServer").ToString()


            With cnn
                ''Code to reopen the connnection 
                If .State = ConnectionState.Open Then .Close()
                .ConnectionString = connstring
                .Open()

                If .State = ConnectionState.Open Then
                    _poolConnectionString = connstring
                    blnConnected = True

                    If Not SystemGlobals.blnDebug Then
                        SystemGlobals.ErrLog.LogToDB = True
                    End If
                    clsDatabaseExecute.SetArithAbortOn(cnn)
                End If
            End With
            Return blnConnected
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsDatabase New", eErrorLevel.High, "Data source: " & cnn.DataSource)
            Return False
        End Try
    End Function

End Class

''' <summary>
''' Raised when a value cannot be assigned from a data column to an object property.
''' </summary>
Public Class ObjectMappingException
    Inherits Exception

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(message As String, innerException As Exception)
        MyBase.New(message, innerException)
    End Sub

    ''' <summary>
    ''' Builds the message from its parts: ("Qty", "Int32", "Quantity", ex) gives "Exception
    ''' occurred when mapping/assigning property 'Qty' of type 'Int32' to column 'Quantity'." with
    ''' ex kept as the inner exception.
    ''' </summary>
    Public Sub New(propertyName As String, typeName As String, columnName As String, innerException As Exception)
        MyBase.New("Exception occurred when mapping/assigning property '" & propertyName & "' of type '" & typeName & "' to column '" & columnName & "'.", innerException)
    End Sub
End Class
