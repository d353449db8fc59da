' Records errors and messages in up to three places: an append-only text file next to the
' executable, the Windows event log, and a database stored procedure. The CanLogTo* properties
' decide which of these is used on each call. In a web app they allow only the database. The
' parameterless constructor draws the connection and application details from SystemGlobals. The
' other constructor uses the connection and clsApplicationInfo it is given, and the Get* helpers
' pick the source from _useGlobals. The event log is written only after SetupEventLog or
' LinkToEventLog has succeeded. GetLogDT and GetLog read logged entries back through a second
' stored procedure.
Imports System.Diagnostics
Imports System.IO
Imports System.Windows.Forms
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions


Public Class clsErrorLog

    ''' <summary>
    ''' Setting this path to Nothing or an empty string turns off file logging.
    ''' </summary>
    Public strErrorLog As String

    Public LogToDB As Boolean = False

    ''' <summary>
    ''' Set only by SetupEventLog or LinkToEventLog, and cleared again when a write to the event log
    ''' fails.
    ''' </summary>
    Private LogToEventLog As Boolean = False

    Private AppLog As EventLog


    Public ReadOnly Property CanLogToFile() As Boolean
        Get
            If (SystemGlobals.IsWebApp) Then Return False
            If (String.IsNullOrEmpty(strErrorLog)) Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property CanLogToEventLog() As Boolean
        Get
            If (SystemGlobals.IsWebApp) Then Return False
            Return LogToEventLog
        End Get
    End Property


    Public ReadOnly Property CanLogToDB() As Boolean
        Get
            ' A web app always logs to the database, whatever LogToDB says.
            If (SystemGlobals.IsWebApp) Then Return True
            Return LogToDB
        End Get
    End Property

    Private ReadOnly _isService As Boolean
    Private ReadOnly _connection As SqlClient.SqlConnection
    Private ReadOnly _applicationInfo As clsApplicationInfo
    ''' <summary>
    ''' Stays True for the parameterless constructor and becomes False in the other one, which
    ''' switches every Get* helper to the supplied connection and application info.
    ''' </summary>
    Private ReadOnly _useGlobals As Boolean = True

    Public Sub New()
        ' Unless the process is a service, the setting can wipe the previous run's log file, and
        ' My.Settings is published to SystemGlobals.
        strErrorLog = My.Application.Info.DirectoryPath & "\ErrorLog.log"
        If Not SystemGlobals.IsService Then
            If My.Settings.ClearErrorLogOnStartup Then Clear()
            SystemGlobals.QMSSettings = My.Settings
        End If
    End Sub

    Public Sub New(ByVal applicationInfo As clsApplicationInfo, ByVal connection As SqlClient.SqlConnection)
        _connection = connection
        _applicationInfo = applicationInfo
        _useGlobals = False
        strErrorLog = My.Application.Info.DirectoryPath & "\ErrorLog.log"
        ' applicationInfo is dereferenced here, so it must not be Nothing.
        If Not _applicationInfo.IsService Then
            If My.Settings.ClearErrorLogOnStartup Then Clear()
            SystemGlobals.QMSSettings = My.Settings
        End If
    End Sub

    Private Function GetSqlConnection() As SqlClient.SqlConnection
        If _useGlobals Then
            ' The null-conditional gives Nothing when no global database object exists, and
            ' WriteToDBLog then skips the database write.
            Return SystemGlobals.myDb?.cnn
        Else
            Return _connection
        End If
    End Function

    Private Function GetIsService() As Boolean
        If _useGlobals Then
            Return SystemGlobals.IsService
        Else
            Return _applicationInfo.IsService
        End If
    End Function

    Private Function GetApplicationName() As String
        If _useGlobals Then
            Return SystemGlobals.myDb?.AppName
        Else
            Return _applicationInfo.Name
        End If
    End Function

    Private Function GetApplicationVersion() As String
        If _useGlobals Then
            Return SystemGlobals.myDb?.AppVersion
        Else
            Return _applicationInfo.Version
        End If
    End Function

    Public Sub WriteToErrLog(ByVal err As Exception, ByVal sSource As String, Optional ByVal ErrorLevel As eErrorLevel = eErrorLevel.Medium, Optional ByVal sMessage As String = "", Optional ByVal blnSuppressMsg As Boolean = False, Optional ByVal innerDepth As Integer = 0)

        Dim fs As StreamWriter = Nothing
        Try

            ' Inner exceptions are logged first, so their entries appear before the outer one. The
            ' depth limit means one call writes at most six entries: the outer exception and up to
            ' five inner ones. Each level works out its own message box.
            If (Not (err) Is Nothing AndAlso Not (err.InnerException) Is Nothing) And innerDepth < 5 Then
                WriteToErrLog(err.InnerException, sSource, ErrorLevel, sMessage, blnSuppressMsg, innerDepth + 1)
            End If
            If (Me.CanLogToFile) Then
                ' The file is opened in append mode once per call, and the Finally block always
                ' closes it.
                fs = New StreamWriter(strErrorLog, True)
            End If

            ' With no exception, the entry holds only the source and the message, and no dialog is
            ' shown.
            If (err Is Nothing) Then
                'entry does not represent an excepion
                If (Me.CanLogToFile) Then fs.WriteLine(Now.ToString & vbCrLf & sSource & vbTab & sMessage)
                If (Me.CanLogToEventLog) Then WriteToEventLog(sSource & vbCrLf & sMessage, EventLogEntryType.Error)
                If (Me.CanLogToDB) Then WriteToDBLog(sSource, sMessage)
            Else
                Dim stracert As String
                ' Adds the current call stack to the exception's own trace. Skipping one frame
                ' leaves out this method, and true asks for file and line details.
                stracert = err.StackTrace & vbCrLf & "*** ERROR LOGGED ***" & vbCrLf & (New StackTrace(1, True)).ToString

                Dim blnShowMsg As Boolean = False
                Dim strSev As String = My.Resources.EL_Unknown
                ' Low is logged without a dialog, while Medium and High show one. Any other value
                ' is logged with the Unknown severity label and no dialog.
                Select Case ErrorLevel
                    Case eErrorLevel.Low
                        strSev = My.Resources.EL_Low
                    Case eErrorLevel.Medium
                        strSev = My.Resources.EL_Medium
                        blnShowMsg = True
                    Case eErrorLevel.High
                        strSev = My.Resources.EL_High
                        blnShowMsg = True
                End Select
                If (blnSuppressMsg) Then blnShowMsg = False
                ' The caller's suppress flag and service mode both override the severity and keep
                ' the dialog hidden.
                If GetIsService() Then blnShowMsg = False 'environments supressing messages
                ' The extra message is added after the exception text, with a space, only when it
                ' is not empty.
                If (Me.CanLogToFile) Then fs.WriteLine(Now.ToString() & vbTab & sSource & vbTab & err.Message & IIf(sMessage <> "", " " & sMessage, "") & vbTab & stracert)
                If (Me.CanLogToDB) Then WriteToDBLog(sSource, err.Message & IIf(sMessage <> "", " " & sMessage, ""), stracert)
                If (Me.CanLogToEventLog) Then WriteToEventLog(sSource & vbCrLf & err.Message & vbCrLf & stracert, EventLogEntryType.Error)
                If (blnShowMsg) Then SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_GenericSomethingWentWrong") & vbCrLf + vbCrLf + My.Resources.EL_Severity & ": " & strSev & vbCrLf & err.Message, SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 200, 0)
            End If
        Catch ex As Exception
            '!error logging should never crash the application.
        Finally
            If (Not fs Is Nothing) Then
                Try
                    fs.Close()
                Catch
                End Try
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs only when the connection already exists and is open; this method never opens it, so
    ''' entries are dropped while the connection is closed.
    ''' </summary>
    Private Sub WriteToDBLog(ByVal source As String, ByVal message As String, Optional ByVal stackTrace As String = Nothing)

        If (Me.CanLogToDB AndAlso GetSqlConnection() IsNot Nothing AndAlso GetSqlConnection().State = ConnectionState.Open) Then

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = GetSqlConnection()
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "APP_ErrorLog"
            cmd.Parameters.AddWithValue("@ErrorSource", source)
            cmd.Parameters.AddWithValue("@ErrorDescription", message)
            cmd.Parameters.AddWithValue("@StackTrace", SystemGlobals.ZeroLenToNull(stackTrace))
            cmd.Parameters.AddWithValue("@AppName", GetApplicationName())
            cmd.Parameters.AddWithValue("@AppVersion", GetApplicationVersion())
            cmd.Parameters.AddWithValue("@Workstation", My.Computer.Name)

            ' Entries logged before a user is known are stored with a DBNull user ID.
            If (SystemGlobals.myUser IsNot Nothing) Then
                cmd.Parameters.AddWithValue("@UserID", SystemGlobals.myUser.UserID)
            Else
                cmd.Parameters.AddWithValue("@UserID", DBNull.Value)
            End If


            cmd.ExecuteNonQuery()
            cmd = Nothing


        End If

    End Sub

    Public Sub Clear()
        Try
            ' Deleting a locked or missing file is ignored, since clearing the log must not stop
            ' startup.
            If File.Exists(strErrorLog) Then
                File.Delete(strErrorLog)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the source already exists or has just been created, and False in a web app
    ''' or when creation fails. If the existence check itself throws, the source is treated as
    ''' missing and creation is tried.
    ''' </summary>
    Private Function CreateEventSource(ByVal strSource As String) As Boolean


        If SystemGlobals.IsWebApp Then Return False
        Dim blnExists As Boolean = False
        Try
            blnExists = EventLog.SourceExists(strSource)
        Catch ex As Exception
            blnExists = False
        End Try

        'create the eventsource if it does not exits
        If Not blnExists Then
            Try
                EventLog.CreateEventSource(strSource, "Lanvalor")
                Return True
            Catch ex As Exception
                Return False
            End Try
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Unlike LinkToEventLog, this turns on event logging even when the source could not be
    ''' created, and it falls back to the default log name when the log lookup fails.
    ''' </summary>
    Public Sub SetupEventLog(ByVal strSource As String)
        If SystemGlobals.IsWebApp Then Exit Sub
        'set up an event log
        Try
            CreateEventSource(strSource)
            AppLog = New EventLog
            Dim strLogSource As String
            Try
                strLogSource = EventLog.LogNameFromSourceName(strSource, ".")
            Catch ex As Exception
                strLogSource = ""
            End Try
            ' Falls back to the "Lanvalor" log when the lookup fails or finds no log for the
            ' source.
            If strLogSource = "" Then strLogSource = "Lanvalor"
            ' LogToEventLog is set only after Log and Source are assigned, so a failure above
            ' leaves event logging off.
            AppLog.Log = strLogSource
            AppLog.Source = strSource
            LogToEventLog = True

        Catch ex As Exception
            WriteToErrLog(ex, "clsErrorLog SetupEventLog", eErrorLevel.Medium)
        End Try

    End Sub

    Public Sub LinkToEventLog(ByVal strSource As String)
        'set up an event log
        If SystemGlobals.IsWebApp Then Exit Sub
        Try
            ' Event logging is turned on only when the source exists or was just created;
            ' exceptions from the log lookup go to the catch and are written to the other targets.
            If CreateEventSource(strSource) Then
                AppLog = New EventLog
                Dim strLogSource As String = EventLog.LogNameFromSourceName(strSource, ".")
                If strLogSource = "" Then strLogSource = "Lanvalor"
                AppLog.Log = strLogSource
                AppLog.Source = strSource
                LogToEventLog = True
            Else
                LogToEventLog = False


            End If
        Catch ex As Exception
            WriteToErrLog(ex, "clsErrorLog ConnectToEventLog", eErrorLevel.Medium)
        End Try

    End Sub

    Public Sub WriteToEventLog(ByVal strMessage As String, ByVal t As EventLogEntryType)
        If Not Me.CanLogToEventLog Then Exit Sub
        'write a message to the windows event log ( if active )
        Try
            ' A message longer than 32766 characters is cut to its first 32765 characters.
            If strMessage.Length > 32766 Then
                'the event log has a limit of approx 32000 for the message
                strMessage = strMessage.Substring(0, 32765)
            End If
            If Not AppLog Is Nothing Then
                AppLog.WriteEntry(strMessage, t)
            End If
        Catch ex As Exception
            ' Event logging is turned off before the failure is reported, so the nested
            ' WriteToErrLog call does not try the event log again and loop.
            LogToEventLog = False
            WriteToErrLog(ex, "clsErrorLog WriteToEventLog", eErrorLevel.Medium)
        End Try
    End Sub


    'method for viewing errorloglog entries ( for application governance )
    Public Function GetLog(ByVal DateFrom As Date) As System.Text.StringBuilder
        ' Builds one line per row from the occurrence time, description and stack trace, separated
        ' by commas. Returns Nothing when reading or formatting fails, after logging that failure.
        Dim sb As System.Text.StringBuilder = Nothing
        Try
            Dim dt As DataTable = GetLogDT(DateFrom)

            sb = New System.Text.StringBuilder

            For Each dr As DataRow In dt.Rows
                sb.AppendLine(dr("Occured") & ",  " & dr("ErrorDescription") & ",  " & dr("StackTrace"))
            Next

            Return sb

        Catch ex As Exception
            WriteToErrLog(ex, "clsErrorLog GetLog", eErrorLevel.Medium)
        End Try


        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same connection that logging uses, filtered by start date, and returns Nothing when
    ''' the query fails.
    ''' </summary>
    Public Function GetLogDT(ByVal DateFrom As Date) As System.Data.DataTable
        Dim dt As DataTable = Nothing
        Try

            Dim cmd As New SqlClient.SqlCommand()
            cmd.Connection = GetSqlConnection()
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_ErrorLog_List"

            cmd.Parameters.AddWithValue("@DateFrom", DateFrom)

            dt = DataFunctions.OpenDataTable(cmd)
            Return dt

        Catch ex As Exception
            WriteToErrLog(ex, "clsErrorLog GetLogDT", eErrorLevel.Medium)
        End Try

        Return Nothing
    End Function


End Class
