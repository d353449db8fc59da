' Runs SQL batches received as mobile commands and captures everything they produce as text, and
' checks DSA signatures on command strings. ProcessMobileCommand calls ProcessIndividualCommand.
' That resets the shared output list, splits a "--SqlBatch" command on GO lines, and runs each
' chunk on its own pooled connection. CommandToString then writes the command text, every result
' set as tab-separated lines, info messages and the elapsed time into the list, and the collected
' text becomes the single row of a two-column DataTable. SyncGlobals lazily creates the shared
' sync client, configuration and log, and uses them to download an offline specification when the
' server answers a ping.
Imports System.Text
Imports System.IO
Imports Lanvalor.QC.Common
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Friend Class MobileCommandProcessor
    ''' <summary>
    ''' Field initializers run before this body, so a non-empty argument replaces the default key,
    ''' while an omitted or empty one keeps it.
    ''' </summary>
    Friend Sub New(Optional signingPublicKey As String = "")
        ' A configured key (Sync_CommandPublicKey) names the signer this device trusts.
        If Not String.IsNullOrEmpty(signingPublicKey) Then clientPublicKey = signingPublicKey
    End Sub
    ''' <summary>
    ''' Base64 text imported as a CSP key blob by VerifyHash on every verification, so it must
    ''' decode to a blob that DSACryptoServiceProvider accepts.
    ''' </summary>
    Private clientPublicKey As String = "BgIAAAAiAABEU1MxAAQAAIvdsFWmQtXSg4phuWU9i7bThwzTlgAlHqlXl0l3P4AcztFqIWM/DTFRt1ZdmKLdoyZMIuxGmd0sCp1PoNnJB6AgCLk4R01gGBa0BSi+g89OF2XIkYKPe1pMjO3DoXQF7wjFQuG3tAAiIYVsdXbWuFBP4Sa7BEP7k3dTaKV7j+PMX5by69bt+CCjk4Zh9bpkb6BQ0uxj7qFSwGrbZZL6Q7AqVmFII+4HV4nbreAatdJZLaaG953LjhN+xxwBrVN1mRddN3iI3UCO0a2/fWedixoF4jcuUjCCGsn4dd65YzTMm7bnJCx+iIvOTLNYYsY8IglkxC+4FvVsqdZ5M2TvhN+dqKIheifnzvrS4cDPuxBuEZEkKjeSclxpyz150xVt63xMmQ1JEkSmdeZmj0g7D+wpq7/ek1c7VJ6JqdyO3t1n4XpnDijtGJhnTRuvmKiscVMnXrLRGWwhh5liGOybxx6PqS/UTN6us89fj+4cSaQlDPXS6x4F8wnIb0D5u+B1bf3CdP30ago5fwKOVqyeOWt/4ArBdQAAAB0trIU6xMgVhxWYXvrkYe+k5lvJ"
    ''' <summary>
    ''' Produces the SHA-1 digest of the given bytes. It must match the "SHA1" algorithm set on the
    ''' deformatter, or verification fails.
    ''' </summary>
    Private Function SHA1Hash(ByVal bytes() As Byte) As Byte()
        Dim provider As New SHA1CryptoServiceProvider
        Return provider.ComputeHash(bytes)
    End Function
    ''' <summary>
    ''' Returns True only when signedHashValue is a valid DSA signature over hash under
    ''' clientPublicKey. Any exception, such as bad base64, a malformed key blob or a wrong
    ''' signature length, is written to the console and returns Nothing, which a Boolean function
    ''' turns into False.
    ''' </summary>
    Private Function VerifyHash(ByVal hash() As Byte, ByVal signedHashValue() As Byte) As Boolean
        ' Create a new instance of DSACryptoServiceProvider.
        Try
            Using DSA As New DSACryptoServiceProvider()
                ' Import the key information.
                DSA.ImportCspBlob(Convert.FromBase64String(clientPublicKey))
                ' Create an DSASignatureDeformatter object and verify the signature.
                Dim DSAFormatter As New DSASignatureDeformatter(DSA)
                DSAFormatter.SetHashAlgorithm("SHA1")
                Return DSAFormatter.VerifySignature(hash, signedHashValue)
            End Using
        Catch e As Exception
            Console.WriteLine(e.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The command is hashed as UTF-8, so the signer must have signed the exact same UTF-8 bytes. A
    ''' tag that is not valid base64 throws FormatException here, outside VerifyHash's Try, so the
    ''' exception reaches the caller.
    ''' </summary>
    Friend Function VerifyCommand(ByVal [command] As String, ByVal securityTag As String) As Boolean
        Dim commandHash() As Byte = SHA1Hash(Encoding.UTF8.GetBytes([command]))
        Dim tagBytes() As Byte = Convert.FromBase64String(securityTag)
        Return VerifyHash(commandHash, tagBytes)
    End Function
    ''' <summary>
    ''' Every result table starts from this schema, and callers add rows as (id, text) in this
    ''' column order.
    ''' </summary>
    Private Function EmptyResult() As DataTable
        Dim dt As New DataTable("MobileCommand")
        dt.Columns.Add("MobileCommandId", GetType(Integer))
        dt.Columns.Add("Result", GetType(String))
        Return dt
    End Function

    ''' <summary>
    ''' Starts as Nothing, so ResetOutput must run before any AddOutputLine, or the Add throws
    ''' NullReferenceException.
    ''' </summary>
    Private _output As List(Of String)
    ''' <summary>
    ''' Every read and write of _output, including those from InfoMessage callbacks, goes through
    ''' this lock.
    ''' </summary>
    Private ReadOnly _padlock As New Object

    ''' <summary>
    ''' Initiates or resets the output list
    ''' </summary>
    Public Sub ResetOutput()
        SyncLock _padlock
            _output = New List(Of String)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Adds the specified string to the output list
    ''' </summary>
    ''' <param name="str">String to Add</param>
    Public Sub AddOutputLine(ByVal str As String)
        SyncLock _padlock
            ' Each entry already ends with a newline, so Output only has to join the entries.
            _output.Add(str + Environment.NewLine)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns the output for the commands run as a string
    ''' </summary>
    Private ReadOnly Property Output As String
        Get
            ' The lines "a" and "b" join to "a" & NewLine & "b" & NewLine. The lock keeps the list
            ' from changing while it is being read.
            SyncLock _padlock
                Dim sb As New StringBuilder
                For Each s As String In _output
                    sb.Append(s)
                Next
                Return sb.ToString
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Builds a one-row result from text supplied by the caller, without running anything.
    ''' </summary>
    Friend Function MobileCommandResult(ByVal mobileCommandId As Integer, ByVal comment As String) As DataTable
        Dim dt As DataTable
        dt = EmptyResult()
        dt.Rows.Add(mobileCommandId, comment)
        Return dt
    End Function

    ''' <summary>
    ''' The returned table always has exactly one row, holding the command id and the captured
    ''' output.
    ''' </summary>
    Friend Function ProcessMobileCommand(ByVal mobileCommandId As Integer, ByVal command As String, ByVal timeout As Integer) As DataTable
        Dim dt As DataTable
        dt = EmptyResult()
        dt.Rows.Add(mobileCommandId, ProcessIndividualCommand([command], timeout))
        Return dt
    End Function

    ''' <summary>
    ''' Only commands starting with "--SqlBatch" (ignoring case) run; anything else returns empty
    ''' output. An exception in one chunk stops the remaining chunks, and its message is added after
    ''' the output already collected.
    ''' </summary>
    Private Function ProcessIndividualCommand(ByVal [command] As String, ByVal timeout As Integer) As String
        ResetOutput()
        If [command].StartsWith("--SqlBatch", StringComparison.CurrentCultureIgnoreCase) Then
            Try
                For Each s As String In BreakIntoChunks([command])
                    Execute(s, timeout)
                Next
            Catch ex As Exception
                AddOutputLine(ex.Message)
            End Try
        End If

        Return Output
    End Function

    Private Sub Execute(ByVal sql As String, ByVal timeout As Integer)
        ' Each chunk gets a new connection, so SET options and temp tables from one chunk are not
        ' carried into the next. That is why ARITHABORT is set again on every connection.
        Using c As New SqlClient.SqlConnection(SystemGlobals.myDb.PoolConnectionString)
            c.Open()
            SetArithAbortOn(c)
            Dim cmd As New SqlCommand(sql, c)
            ' The handler takes its arguments as Object and reads e.Message late-bound. PRINT and
            ' other informational messages therefore land in the output, between the result rows,
            ' in the order they arrive.
            Dim callback = Sub(ByVal s As Object, ByVal e As Object)
                               AddOutputLine(e.Message)
                           End Sub
            AddHandler cmd.Connection.InfoMessage, callback
            cmd.CommandTimeout = timeout
            CommandToString(cmd)
            ' Detached before the Using block disposes the connection.
            RemoveHandler cmd.Connection.InfoMessage, callback
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the same open connection before the batch, so the batch runs with ARITHABORT ON for
    ''' that session.
    ''' </summary>
    Private Sub SetArithAbortOn(ByVal connection As SqlClient.SqlConnection)
        Using cmd As New SqlClient.SqlCommand("SET ARITHABORT ON;", connection)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Maps Nothing to "", DBNull to "NULL", strings as they are, byte arrays to base64, and
    ''' everything else to ToString. If conversion throws, the text names the value's type instead.
    ''' </summary>
    Private Function DisplayField(ByVal f As Object) As String
        Try
            If f Is Nothing Then Return ""
            If f Is DBNull.Value Then Return "NULL"
            If TypeOf (f) Is String Then Return CStr(f)
            If TypeOf (f) Is Byte() Then Return Convert.ToBase64String(CType(f, Byte()))
            Return f.ToString
        Catch
            Return "Error converting type " & TypeName(f)
        End Try
    End Function

    ''' <summary>
    ''' Keeps each row on one output line and keeps tabs from acting as column separators: a value
    ''' "a", CR, LF, "b" becomes the literal text a\r\nb.
    ''' </summary>
    Private Function EscapeChars(ByVal display As String) As String
        Return display.Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t")
    End Function

    ''' <summary>
    ''' fc is read once per result set by the caller and passed in, rather than read again for every
    ''' row.
    ''' </summary>
    Private Function ReaderToDataRow(ByVal reader As SqlDataReader, ByVal fc As Integer) As List(Of String)
        Dim row As New List(Of String)
        For i As Integer = 0 To fc - 1
            row.Add(EscapeChars(DisplayField(reader(i))))
        Next
        Return row
    End Function

    ''' <summary>
    ''' Renames repeated column names so the header stays unambiguous. Columns named Id at ordinals
    ''' 0 and 3 become "Id" and "Id_duplicate_3", and the check is case-sensitive.
    ''' </summary>
    Private Function ReaderColumnsToString(ByVal reader As SqlDataReader) As List(Of String)
        Dim row As New List(Of String)
        For i As Integer = 0 To reader.FieldCount - 1
            Dim fieldName As String = reader.GetName(i)
            If row.Contains(fieldName) Then
                fieldName &= "_duplicate_" & CStr(i)
            End If
            row.Add(fieldName)
        Next

        Return row
    End Function

    ''' <summary>
    ''' Executes the SqlCommand and outputs the dataset to a List(Of string)
    ''' </summary>
    ''' <param name="cmd">SqlCommand to execute</param>
    Private Sub CommandToString(ByVal cmd As SqlClient.SqlCommand)
        AddOutputLine("--CommandToString")
        AddOutputLine(DataFunctions.ToText(cmd, True))
        AddOutputLine("--Output")
        ' The timing covers execution plus reading every result set.
        Dim sw As New Stopwatch
        sw.Start()
        Using reader As SqlDataReader = cmd.ExecuteReader()
            ' The body runs at least once, so a batch that returns no result set still writes an
            ' empty header and "(0 row(s) affected)". count counts the rows read from the current
            ' result set.
            Do
                Dim count As Integer = 0
                AddOutputLine(LocalizationFunctions.ToCSV(ReaderColumnsToString(reader), vbTab))
                Dim fieldCount As Integer = reader.FieldCount
                While reader.Read
                    count += 1
                    AddOutputLine(LocalizationFunctions.ToCSV(ReaderToDataRow(reader, fieldCount), vbTab))
                End While
                AddOutputLine("")
                AddOutputLine("(" & count & " row(s) affected)")
                AddOutputLine("")
            Loop While reader.NextResult
            reader.Close()
        End Using
        sw.Stop()
        AddOutputLine("--" & sw.ElapsedMilliseconds.ToString & " milliseconds")
    End Sub

    ''' <summary>
    ''' Splits a script on lines that read GO once ';', spaces, tabs, CR and LF are trimmed,
    ''' ignoring case. The GO lines are dropped and blank chunks skipped. "--SqlBatch", "SELECT 1",
    ''' "go;", "SELECT 2" becomes two chunks: the first two lines, then "SELECT 2". "GO 5" is not a
    ''' separator. On an exception the error is logged and the chunks gathered so far are returned.
    ''' </summary>
    Public Function BreakIntoChunks(ByVal sql As String) As List(Of String)
        Dim list As New List(Of String)
        Try
            Dim ch() As Char = {";"c, " "c, ControlChars.Tab, ControlChars.Lf, ControlChars.Cr}
            Dim sb As New System.Text.StringBuilder
            Using sr As New StringReader(sql)
                Dim line As String = sr.ReadLine()
                Do While Not (line Is Nothing)
                    If line.Trim(ch).Equals("GO", StringComparison.CurrentCultureIgnoreCase) Then
                        Dim chunk As String = sb.ToString
                        If chunk.Trim(ch).Length > 0 Then
                            list.Add(chunk)
                        End If
                        sb = New System.Text.StringBuilder
                    Else
                        sb.AppendLine(line)
                    End If
                    line = sr.ReadLine
                Loop
                Dim finalChunk As String = sb.ToString
                If finalChunk.Trim(ch).Length > 0 Then
                    list.Add(finalChunk)
                End If
            End Using
        Catch ex As Exception
            ' Only the first 100 characters of the script are logged when it is longer than that.
            If sql.Length > 100 Then
                SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsSQLScript BreakIntoChunks:" & vbNewLine & ex.Message & vbNewLine & "SQL: " & sql.Substring(0, 100), EventLogEntryType.Error)
                SyncGlobals.SyncLog.SaveErrorLogEntry(ex, "clsSQLScript BreakIntoChunks", eErrorLevel.CriticalError, "SQL: " & sql.Substring(0, 100), False, 0)
            Else
                SystemGlobals.ErrLog.WriteToEventLog("ERROR in clsSQLScript BreakIntoChunks:" & vbNewLine & ex.Message & vbNewLine & "SQL: " & sql, EventLogEntryType.Error)
                SyncGlobals.SyncLog.SaveErrorLogEntry(ex, "clsSQLScript BreakIntoChunks", eErrorLevel.CriticalError, "SQL: " & sql, False, 0)
            End If
        End Try
        Return list
    End Function

End Class
''' <summary>
''' Holds the sync client, configuration and log shared by this module's callers, created once by
''' InitialiseModule.
''' </summary>
Public Module SyncGlobals
    Private SyncClient As clsSyncClient
    Public SyncConfig As clsSyncConfig
    Public SyncLog As clsSyncLog
    Private _initialised As Boolean = False
    Private ServiceURL As String

    ''' <summary>
    ''' Safe to call repeatedly. _initialised is set even when construction threw, so a failed start
    ''' is not retried and later members may find Nothing. Appending "" turns a missing
    ''' Sync_ServiceURL setting into an empty string.
    ''' </summary>
    Public Sub InitialiseModule()
        If _initialised Then Exit Sub
        Try
            SyncClient = New clsSyncClient
            SyncConfig = New clsSyncConfig
            SyncLog = New clsSyncLog
            ServiceURL = SyncConfig.GetConfigSetting("Sync_ServiceURL", SystemGlobals.myReg) & ""
        Catch ex As Exception
            If SyncLog IsNot Nothing Then
                SyncLog.SaveErrorLogEntry(ex, "SyncGlobals InitialiseModule", eErrorLevel.CriticalError, "", False, 0)
            Else
                SystemGlobals.ErrLog.WriteToEventLog("ERROR in SyncGlobals InitialiseModule:" & vbNewLine & ex.Message, EventLogEntryType.Error)
            End If
        End Try

        _initialised = True
    End Sub

    ''' <summary>
    ''' Returns False without attempting a download when the ping fails. Otherwise it points the
    ''' client at the shared database connection before DownloadSpec runs. Any exception is logged
    ''' and reported as False.
    ''' </summary>
    Public Function DownloadOfflineSpec(ByVal AssessmentGUID As Guid, ByVal strSpecFile As String) As Boolean
        InitialiseModule()
        Try
            If SyncClient.PingServer(ServiceURL) Then
                SyncClient.DatabaseConnection = SystemGlobals.myDb.cnn
                Return SyncClient.DownloadSpec(AssessmentGUID, strSpecFile)
            End If
            Return False
        Catch ex As Exception
            SyncLog.SaveErrorLogEntry(ex, "SyncGlobals DownloadOfflineSpec", eErrorLevel.CriticalError, "", False, 0)
            Return False
        End Try
    End Function


End Module
