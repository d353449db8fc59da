Imports System.Data
Imports System.Data.SqlClient

Partial Public Class clsDatabase
    ''' <summary>
    ''' WithEvents lets cnn_StateChange relay each open and close of this connection.
    ''' </summary>
    Public WithEvents cnn As SqlConnection
    Public Event ConnectionStateChanged()
    ' Properties, so that frmServer can call them as Server() and so on.
    Public Property Server As String
    Public Property Database As String
    Public Property Username As String
    Public Property Password As String
    ''' <summary>
    ''' Timeout is in seconds; ConnectionString treats 0 or less as 30.
    ''' </summary>
    Public Timeout As Integer
    Public AuthMode As eAuthenticationMode
    Public AppName, AppVersion As String
    ''' <summary>
    ''' When set, this name is given to clsSettings.UserName before each read or write. Because
    ''' &lt;&gt; Nothing also treats "" as Nothing, an empty string leaves the default.
    ''' </summary>
    Public SettingsUsername As String = Nothing

    ''' <summary>
    ''' Updates the fields in memory and, when UpdateXML is True, saves them through clsSettings. An
    ''' empty pUser or pPassword keeps the earlier value. OpenConnection returns at once while cnn
    ''' is open, so new values take effect only after cnn is closed and opened again.
    ''' </summary>
    Public Sub UpdateConnectionSettings(ByVal pServer As String, ByVal pDatabase As String, ByVal pTimeout As Integer, ByVal pAuthMode As eAuthenticationMode, _
    Optional ByVal pUser As String = "", Optional ByVal pPassword As String = "", Optional ByVal UpdateXML As Boolean = True)
        Try
            Server = pServer
            Database = pDatabase
            Timeout = pTimeout
            AuthMode = pAuthMode
            If pUser <> "" Then Username = pUser
            If pPassword <> "" Then Password = pPassword
            If UpdateXML = True Then
                Dim mySettings As New clsSettings
                If SettingsUsername <> Nothing Then mySettings.UserName = SettingsUsername
                mySettings("ServerName") = Server
                mySettings("DatabaseName") = Database
                mySettings("ConnectionTimeout") = Timeout
                mySettings("AuthenticationMode") = AuthMode
                ' Credentials are saved only under SQL authentication; with Windows authentication
                ' the stored DBUserName and DBPassword stay as they were. The password is stored
                ' encrypted with SystemGlobals.encPassword, and GetConnectionSettings decrypts it
                ' with the same key.
                If pAuthMode = eAuthenticationMode.SQLAuth Then
                    mySettings("DBUserName") = Username
                    mySettings("DBPassword") = enc.EncryptW(SystemGlobals.encPassword, Password)
                End If
                mySettings.Close()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDatabase UpdateConnectionSettings", eErrorLevel.Medium)
        End Try
    End Sub

    ''' <summary>
    ''' Loads Server, Database, Timeout, AuthMode and credentials, either built-in defaults or
    ''' values from clsSettings. It may then show frmServer so the user can choose a server.
    ''' </summary>
    Public Sub GetConnectionSettings(ByVal SelectServer As Boolean)
        Try
            ' The default branch reads no stored settings and never shows frmServer, even when
            ' SelectServer is True.
            If blnNewSettings = True Then
                Server = "(local)"
                Database = ""
                AuthMode = eAuthenticationMode.SQLAuth
                Username = "ProduceManager"
                Password = "<default-db-password>"
                Timeout = 30
            Else
                Dim mySettings As New clsSettings
                If SettingsUsername <> Nothing Then mySettings.UserName = SettingsUsername
                Server = mySettings("ServerName")
                Database = mySettings("DatabaseName")
                ' An empty server or database name forces the frmServer dialog, unless IsService
                ' blocks it below.
                If Server = Nothing Or Database = Nothing Then SelectServer = True
                ' A missing stored value converts to 0, which ConnectionString later turns into
                ' 30.
                Timeout = mySettings("ConnectionTimeout")
                ' A missing authentication mode is written back as WindowsAuth before it is read
                ' into AuthMode.
                If mySettings("AuthenticationMode") = Nothing Then mySettings("AuthenticationMode") = eAuthenticationMode.WindowsAuth
                AuthMode = mySettings("AuthenticationMode")
                ' Without a stored user name the built-in credentials are used, whatever AuthMode
                ' is; ConnectionString uses them only under SQL authentication.
                If mySettings("DBUserName") = Nothing Then
                    Username = "ProduceManager"
                    Password = "<default-db-password>"
                Else
                    Username = mySettings("DBUserName")
                    Password = enc.DecryptW(SystemGlobals.encPassword, mySettings("DBPassword"))
                End If
                mySettings.Close()
                If SelectServer = True And IsService = False Then
                    Dim mySelect As New frmServer
                    ' The dialog is given this instance, so the settings it changes land directly
                    ' in these properties.
                    mySelect.myDb = Me
                    mySelect.ShowDialog()
                    mySelect.Dispose()
                    mySelect = Nothing
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDatabase GetConnectionSettings", eErrorLevel.Medium)
        End Try
    End Sub

    ''' <summary>
    ''' Creates an unopened connection and loads its settings; nothing is opened here, so callers
    ''' must call OpenConnection later.
    ''' </summary>
    Public Sub New(Optional ByVal SelectServer As Boolean = False)
        Try
            cnn = New SqlConnection
            GetConnectionSettings(SelectServer)
        Catch SqlEx As SqlException
            errorLog.WriteToErrLog(SqlEx, "clsDatabase New SqlException", eErrorLevel.High, "Server: " & Server)
        Catch ex As Exception
            errorLog.WriteToErrLog(ex, "clsDatabase New", eErrorLevel.High, "Server: " & Server)
        End Try
    End Sub

    Private Sub cnn_StateChange(ByVal sender As Object, ByVal e As System.Data.StateChangeEventArgs) Handles cnn.StateChange
        RaiseEvent ConnectionStateChanged()
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row as text. It returns "" when there are no rows,
    ''' when the value is DBNull, or when the query fails. It does not open cnn itself. For example,
    ''' DLookup("Name", "T", "ID = 5") runs SELECT Name AS ReturnValue FROM T WHERE (ID = 5).
    ''' </summary>
    Public Function DLookup(ByVal strField As String, ByVal strTable As String, Optional ByVal strCriteria As String = "") As String
        Dim myReader As SqlDataReader = Nothing
        DLookup = ""
        Dim strSQL As String
        If strCriteria = "" Then
            strSQL = "SELECT " & strField & " FROM " & strTable
        Else
            strSQL = "SELECT " & strField & " AS ReturnValue FROM " & strTable & " WHERE (" & strCriteria & ")"
        End If
        Try
            Dim mySQL As New SqlCommand(strSQL, cnn)
            myReader = mySQL.ExecuteReader
            If myReader.HasRows = True Then
                myReader.Read()
                DLookup = myReader(0).ToString
            End If
            myReader.Close()
        Catch ex As Exception
            errorLog.WriteToErrLog(ex, "clsDatabase DLookup", eErrorLevel.Low)
        Finally
            ' The reader was already closed on success; this Finally block closes it only when an
            ' exception skipped that step.
            If myReader Is Nothing = False Then
                If myReader.IsClosed = False Then myReader.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a ListDictionary with key column 0 and value column 1 from each row of the query
    ''' result. An optional caption comes first under key 0. A row whose key equals an existing key
    ''' makes Add throw; the error is logged and the list filled so far is returned.
    ''' </summary>
    Public Function FillGridCombo(ByVal SelectSQL As String, Optional ByVal FirstItemCaptionID As Integer = 0) As System.Collections.Specialized.ListDictionary
        Dim myListDict As New System.Collections.Specialized.ListDictionary
        Dim myDataTable As DataTable
        Dim myDataRow As DataRow
        Try
            ' The command is bound to PMdb.cnn, not to this instance's cnn.
            Dim mySQL As New SqlCommand(SelectSQL, PMdb.cnn)
            myDataTable = OpenDataTable(mySQL)
            If FirstItemCaptionID > 0 Then
                myListDict.Add(0, myCaptions.ReadCaption(FirstItemCaptionID))
            End If
            ' If OpenDataTable returns Nothing, only the optional caption entry is returned.
            If myDataTable Is Nothing = False Then
                For Each myDataRow In myDataTable.Rows
                    myListDict.Add(myDataRow(0), myDataRow(1))
                Next
                myDataTable.Dispose()
            End If
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "clsDatabase FillGridCombo SqlException", eErrorLevel.Low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDatabase FillGridCombo", eErrorLevel.Low)
        End Try
        Return myListDict
    End Function

    ''' <summary>
    ''' Same as the SQL-string overload, but runs the caller's command, with its own connection and
    ''' parameters.
    ''' </summary>
    Public Function FillGridCombo(ByVal cmdIn As SqlCommand, Optional ByVal FirstItemCaptionID As Integer = 0) As System.Collections.Specialized.ListDictionary
        Dim myListDict As New System.Collections.Specialized.ListDictionary
        Dim myDataTable As DataTable
        Dim myDataRow As DataRow
        Try
            myDataTable = OpenDataTable(cmdIn)
            If FirstItemCaptionID > 0 Then
                myListDict.Add(0, myCaptions.ReadCaption(FirstItemCaptionID))
            End If
            If myDataTable Is Nothing = False Then
                For Each myDataRow In myDataTable.Rows
                    myListDict.Add(myDataRow(0), myDataRow(1))
                Next
                myDataTable.Dispose()
            End If
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "clsDatabase FillGridCombo SqlException", eErrorLevel.Low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDatabase FillGridCombo", eErrorLevel.Low)
        End Try
        Return myListDict
    End Function

    ''' <summary>
    ''' Opens cnn only when its state is Closed, then returns the reader, or Nothing after a logged
    ''' error. The caller must close the reader, because no other reader can run on cnn while it is
    ''' open.
    ''' </summary>
    Public Function OpenDataReader(ByVal pSelectSQL As String) As SqlDataReader
        Dim myReader As SqlDataReader = Nothing
        Try
            If cnn.State = ConnectionState.Closed Then OpenConnection(True)
            Dim myCmd As SqlCommand = New SqlCommand(pSelectSQL, cnn)
            myReader = myCmd.ExecuteReader
        Catch sqlEx As SqlException
            ErrLog.WriteToErrLog(sqlEx, "clsDatabase.OpenDataReader SqlException", eErrorLevel.Low)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsDatabase.OpenDataReader OpenDataTable", eErrorLevel.Low)
        End Try
        Return myReader
    End Function

    ''' <summary>
    ''' CommandBehavior.SchemaOnly returns only column information, so no rows are read. Any
    ''' exception gives False, not only a missing table; a failed connection or an open reader on
    ''' cnn also gives False.
    ''' </summary>
    Public Function TableExists(ByVal pTableName As String) As Boolean
        Try
            If cnn.State = ConnectionState.Closed Then OpenConnection(True)
            Dim mySQL As String = "SELECT * FROM " & pTableName
            Dim myCmd As SqlCommand = New SqlCommand(mySQL, cnn)
            Dim myReader As SqlDataReader = myCmd.ExecuteReader(CommandBehavior.SchemaOnly)
            myReader.Close()
            TableExists = True
        Catch ex As Exception
            TableExists = False
        End Try
    End Function

End Class
