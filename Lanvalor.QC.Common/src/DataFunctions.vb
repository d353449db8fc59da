Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports System.Text

Public Module DataFunctions
#Region "Parameters, Command etc"


    '********************************************************************************
    '* Sets all parameters values in a parameters collection to null
    'The reason is need for this is because some parameters may not be
    'overwritten when another call is made. If they are not overwritten * but left
    'as the default setting, they would not be set to null.*


    Public Function Reset(ByVal parameters As SqlParameterCollection) As SqlParameterCollection


        Try

            If parameters Is Nothing Then Return parameters

            For Each parameter As SqlParameter In parameters

                ' Nothing rather than DBNull. A parameter left at Nothing is not sent, so a value
                ' from an earlier call never leaks into the next one, and ToText omits it.
                parameter.Value = Nothing

            Next

        Catch e As Exception
            SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions PoplulateParameters parameterName", eErrorLevel.High)
        End Try


        Return parameters
    End Function
    '*********************************************************************************
    '* Derive the parameter defenitions from the database
    '*

    <Extension>
    Public Function DeriveParameters(ByVal cmd As SqlCommand) As SqlCommand

        If cmd Is Nothing Then Return cmd

        Try

            Dim cmdParamCache As New clsCache(Of List(Of SqlParameter))("DeriveParameters", TimeSpan.FromHours(1))

            ' Cached by CommandText for an hour, so a procedure's signature change can take up to
            ' that long to be seen.
            Dim source As List(Of SqlParameter) = cmdParamCache(cmd.CommandText)

            If (source Is Nothing) Then
                ' Requires an open connection and CommandType StoredProcedure; it replaces
                ' whatever parameters the command held.
                SqlCommandBuilder.DeriveParameters(cmd)

                Dim parameters As List(Of SqlParameter) = New List(Of SqlParameter)

                For Each p As SqlParameter In cmd.Parameters
                    ' Clones are cached because a SqlParameter can belong to only one collection;
                    ' adding the command's own instances to another command would throw.
                    parameters.Add(DirectCast(CType(p, ICloneable).Clone, SqlParameter))
                Next
                cmdParamCache(cmd.CommandText) = parameters
            Else

                ' Cleared first so parameters from the cache are not added twice next to existing
                ' ones.
                cmd.Parameters.Clear()
                For Each p As SqlParameter In source
                    ' Cloned again so each command gets its own instances and the cached list is
                    ' never attached to a collection.
                    Dim p1 As SqlParameter = DirectCast(CType(p, ICloneable).Clone, SqlParameter)
                    cmd.Parameters.Add(p1)
                Next


            End If


        Catch e As Exception
            SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions DeriveParameters " & cmd.ToText(), eErrorLevel.High)
        End Try


        Return cmd

    End Function

    '********************************************************************************
    '* Fill Parameters from the specifid datarowd to *
    '* create a values in the SQL command for execution on the database
    '* 


    <Extension>
    Public Function FillParameters(ByVal cmd As SqlCommand, ByVal dr As DataRow) As SqlCommand


        Try

            If cmd Is Nothing Then Return cmd
            If cmd.Parameters IsNot Nothing Then
                DataFunctions.Reset(cmd.Parameters)
            End If

            If dr IsNot Nothing Then

                Dim sourceTable As DataTable = dr.Table

                For Each p As SqlParameter In cmd.Parameters

                    ' Per-parameter Try so one bad value is logged at low level and the rest are
                    ' still filled.
                    Try
                        'fetch only the value to be input from the data row ignoring the first character (@)
                        Dim paramDataValue As String
                        paramDataValue = p.ParameterName.TrimStart("@"c)

                        ' DataColumnCollection.Contains ignores case, so @OrderId matches column
                        ' ORDERID. Parameters with no column stay Nothing.
                        If sourceTable.Columns.Contains(paramDataValue) Then
                            p.Value = dr(paramDataValue)

                        End If
                    Catch e As Exception
                        SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions PoplulateParameters read_parameter", eErrorLevel.Low)
                    End Try
                Next

            End If


        Catch e As Exception
            SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions PoplulateParameters parameterName", eErrorLevel.High)
        End Try


        Return cmd

    End Function

    ''' <summary>
    ''' loops the sql parameters and pulls values back into the object
    ''' handles the mapping based on the parameter name to object property name
    ''' </summary>
    ''' <param name="destination">destination object to set the parameters</param>
    ''' <param name="sourceCommand">source command to harvest output parameters from</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FillObjectFromOutputParameters(ByVal destination As Object, ByVal sourceCommand As SqlCommand) As Object

        Try

            If destination Is Nothing Then Return destination
            ' A null sourceCommand throws here and ends in the outer catch, logged at high level.
            If sourceCommand.Parameters Is Nothing Then Return destination

            If destination IsNot Nothing Then

                Dim sourceType As Type = destination.GetType()

                For Each p As SqlParameter In sourceCommand.Parameters

                    Try
                        'only parameters that return a value are copied back into the object
                        If p.Direction <> ParameterDirection.Input Then
                            Dim paramName As String
                            paramName = p.ParameterName.TrimStart("@"c)

                            Dim pi As Reflection.PropertyInfo
                            ' An exact-case match is tried first. The ignore-case lookup throws
                            ' AmbiguousMatchException when two properties differ only by case, and
                            ' that lands in the per-parameter catch.
                            pi = sourceType.GetProperty(paramName)
                            If pi Is Nothing Then
                                pi = sourceType.GetProperty(paramName, System.Reflection.BindingFlags.Public Or
                                                            System.Reflection.BindingFlags.Instance Or
                                                            System.Reflection.BindingFlags.IgnoreCase)
                            End If

                            If pi IsNot Nothing Then
                                If pi.CanWrite Then
                                    pi.SetValue(destination, If(p.Value Is DBNull.Value, Nothing, p.Value), Nothing)
                                End If
                            End If

                        End If
                    Catch e As Exception
                        SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions FillParameters read_parameter", eErrorLevel.Low)
                    End Try
                Next

            End If


        Catch e As Exception
            SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions FillParameters parameterName", eErrorLevel.High)
        End Try


        Return destination

    End Function

    <Extension>
    Public Function FillParameters(ByVal cmd As SqlCommand, ByVal source As Object) As SqlCommand


        Try

            If cmd Is Nothing Then Return cmd
            If cmd.Parameters IsNot Nothing Then
                DataFunctions.Reset(cmd.Parameters)
            End If

            If source IsNot Nothing Then

                Dim sourceType As Type = source.GetType()

                For Each p As SqlParameter In cmd.Parameters

                    Try
                        'fetch only the value to be input from the data source ignoring the first character (@)
                        Dim paramName As String
                        paramName = p.ParameterName.TrimStart("@"c)

                        Dim pi As Reflection.PropertyInfo
                        ' Exact case first, so a property whose name exactly matches the parameter
                        ' is used even when another differs from it only by case.
                        pi = sourceType.GetProperty(paramName)
                        If pi Is Nothing Then
                            pi = sourceType.GetProperty(paramName, System.Reflection.BindingFlags.Public Or
                                                        System.Reflection.BindingFlags.Instance Or
                                                        System.Reflection.BindingFlags.IgnoreCase)
                        End If

                        If pi IsNot Nothing AndAlso pi.CanRead Then
                            ' A property holding Nothing leaves the parameter at Nothing, so it is
                            ' not sent.
                            p.Value = pi.GetValue(source, Nothing)
                        End If

                    Catch e As Exception
                        SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions FillParameters read_parameter", eErrorLevel.Low)
                    End Try
                Next

            End If


        Catch e As Exception
            SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions FillParameters parameterName", eErrorLevel.High)
        End Try


        Return cmd

    End Function


    ''' <summary>
    ''' Derives parameters and fills using parameter name of command object to map to property names of object
    ''' Pattern replaces lots of code like this 
    ''' OrderId = _connection.Execute("INT_INSERT_ORDER", New With {.OrderTypeId = OrderType.Standard, .DestinationOrgVaultId = DestinationOrgVaultId, .AuthorId = AuthorId, .Notes = Notes, .IsCustomerRequestedRush = IsCustomerRequestedRush, .RequestedByDate = RequestedByDate, .CustomerOrderDate = CustomerOrderDate.ToNullable(), .CustomerOrderNumber = CustomerOrderNumber})
    ''' </summary>
    ''' <param name="cmd">The storedprocedure command</param>
    ''' <param name="source">any object containing properties matching the command parameter names</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function DeriveAndFillParameters(ByVal cmd As SqlCommand, ByVal source As Object) As SqlCommand
        ' Derive must come first: it replaces the collection, so any values filled earlier would
        ' be lost.
        Return cmd.DeriveParameters().FillParameters(source)
    End Function
#End Region
#Region "Rendering - commands etc to text"

    <Extension>
    Public Function ToText(ByVal this As DataColumnCollection) As String
        Dim columns As New List(Of String)
        For Each col As DataColumn In this
            columns.Add(col.ColumnName)
        Next
        Return columns.ToCSV(",")
    End Function


    ''' <summary>
    ''' New compact syntax to help with simple debugging by converting a command to command text
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function ToText(ByVal cmd As SqlCommand, Optional includeParameters As Boolean = True) As String

        Dim tx As New StringBuilder()

        Try
            If cmd IsNot Nothing Then
                If cmd.CommandType = Data.CommandType.StoredProcedure Then
                    tx.Append("EXEC ")
                    tx.Append(cmd.CommandText)
                    If includeParameters Then
                        Dim hasParameters As Boolean = False
                        For Each p As SqlParameter In cmd.Parameters
                            ' Return values and unfilled (Nothing) parameters are omitted from the
                            ' rendered text.
                            If Not (p.Direction = ParameterDirection.ReturnValue Or p.Value Is Nothing) Then
                                If hasParameters Then
                                    tx.Append(", ")
                                Else
                                    hasParameters = True
                                End If
                                ' The leading space gives "EXEC proc @a = 1,  @b = 2", a double
                                ' space after each comma.
                                tx.Append(" ")
                                tx.Append(p.ParameterName)
                                tx.Append(" = ")
                                If p.Value Is DBNull.Value Then
                                    tx.Append("NULL")
                                Else
                                    If p.DbType = DbType.Boolean Then
                                        ' Booleans are written as 1 or 0, the SQL bit literal.
                                        tx.Append(IIf(CBool(p.Value), 1, 0))
                                    ElseIf {DbType.Date, DbType.DateTime, DbType.DateTime2}.Contains(p.DbType) Then
                                        tx.Append("'")
                                        ' Milliseconds are dropped, so the logged time can differ
                                        ' from the value sent.
                                        tx.Append(CDate(p.Value).ToString("d MMM yyyy HH:mm:ss"))
                                        tx.Append("'")
                                    ElseIf {DbType.String, DbType.StringFixedLength, DbType.AnsiString, DbType.AnsiStringFixedLength, DbType.Guid}.Contains(p.DbType) Then
                                        tx.Append("'")
                                        ' Quotes are doubled, so it's renders as 'it''s'.
                                        tx.Append(p.Value.ToString().Replace("'", "''"))
                                        tx.Append("'")
                                    ElseIf {SqlDbType.TinyInt}.Contains(p.SqlDbType) Then ' does not need quotes
                                        tx.Append(p.Value)

                                    ElseIf {DbType.Byte, DbType.Binary}.Contains(p.DbType) Then ' sql server syntax for hex value
                                        tx.Append("0x")
                                        ' Bytes 0A and FF render as 0x0AFF; BitConverter emits
                                        ' "0A-FF", hence the dash removal.
                                        tx.Append(BitConverter.ToString(DirectCast(p.Value, Byte())).Replace("-", ""))
                                    Else
                                        tx.Append(p.Value)
                                    End If
                                End If
                            End If
                        Next
                    End If
                ElseIf cmd.CommandType = Data.CommandType.Text Then
                    tx.Append(cmd.CommandText)
                ElseIf cmd.CommandType = Data.CommandType.TableDirect Then
                    tx.Append("Table: ")
                    tx.Append(cmd.CommandText)
                End If
            End If
        Catch ex As Exception
            ' Rendering runs inside error logging, so it appends a marker instead of throwing.
            tx.Append("(Error in ToText)")
        End Try
        Return tx.ToString
    End Function
#End Region

#Region "Database open"
    ''' <summary>
    ''' Returns only the distinct values in one column, sorted ascending
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="columnName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function TakeDistinctColumn(ByVal dt As System.Data.DataTable, ByVal columnName As String) As System.Data.DataTable
        ' Distinct applies only to the named column, e.g. values 3,1,3 give a one-column table
        ' 1,3.
        Return New DataView(dt) With {.Sort = columnName & " ASC"}.ToTable(True, columnName)
    End Function

    Private Function ReaderToDataTableStructure(ByVal reader As SqlDataReader) As DataTable

        Dim FieldCount As Integer = reader.FieldCount
        Dim dt As New DataTable

        For n As Integer = 0 To FieldCount - 1
            Dim colName = reader.GetName(n)


            If dt.Columns.Contains(colName) Then
                ' DataTable names must be unique regardless of case, so a second Id at ordinal 3
                ' becomes Id_duplicate_3. Columns are added in reader order, so index n matches
                ' ordinal n.
                colName = colName & "_duplicate_" & n
            End If
            dt.Columns.Add(colName, reader.GetFieldType(n))
        Next

        Return dt

    End Function

    Private Function ReaderToDataRow(ByVal reader As SqlDataReader, ByVal dt As DataTable, ByVal fc As Integer) As DataRow

        Dim dr As DataRow = dt.NewRow()

        For n As Integer = 0 To fc - 1

            ' Positional copy; it relies on the table's columns being in reader order. The row is
            ' not added here.
            dr.Item(n) = reader(n)

        Next

        Return dr

    End Function


    ''' <summary>
    ''' Using the commandText to work out if a command is suitable for retry in the event of a deadlock
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks>Errring on the side of caution so if in doubt don't retry</remarks>
    Private Function IsCommandSuitableForRetry(cmd As SqlCommand) As Boolean
        If cmd Is Nothing Then Return False
        Dim prohibitedIfStartWith() As String = {"APP_TEMP", "SYNC_Client_SyncComplete"}
        Dim allowIfStartWith() As String = {"APP_", "SAVE_", "INT_", "QAS_APP_", "QAS_SAVE_", "SP_", "SYNC_", "sys_"}

        'Safety net for edge case #5283
        If prohibitedIfStartWith.Any(Function(prefix) cmd.CommandText.StartsWith(prefix, StringComparison.CurrentCultureIgnoreCase)) Then Return False

        ' Returns True for text starting with any of these prefixes (case-insensitive) and False
        ' for all other text. A False result sets the retry limit to zero.
        Return allowIfStartWith.Any(Function(prefix) cmd.CommandText.StartsWith(prefix, StringComparison.CurrentCultureIgnoreCase))
    End Function

    ''' <summary>
    ''' ATTEMPTS to re-try opening a dataset on a deadlock
    ''' 
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DeadlockRetryOpenDataSet(cmd As SqlCommand) As DataSet
        ' With a limit of 3 the command can run up to 4 times: the first try plus three retries
        ' after deadlocks. A limit of 0 gives exactly one attempt.
        Dim DeadlockRetryLimit = 3
        If Not IsCommandSuitableForRetry(cmd) Then DeadlockRetryLimit = 0

        Dim retryCounter = 0
        While retryCounter <= DeadlockRetryLimit
            Try
                ' Each retry executes the whole command again and rebuilds the DataSet from
                ' nothing, so no partial results carry over.
                Return OpenDSThroughDataReader(cmd)
            Catch ex As SqlException
                ' 1205 is the SQL Server deadlock-victim error. Any other SqlException is rethrown
                ' at once without a retry.
                If ex.Number = 1205 Then 'Deadlock
                    retryCounter += 1
                    If retryCounter > DeadlockRetryLimit Then
                        'pass it down and let it get logged
                        Throw
                    End If
                Else
                    Throw
                End If
            End Try
        End While
        Throw New Exception("Number of deadock retries exceeded")
    End Function

    Private Function OpenDSThroughDataReader(cmd As SqlCommand) As DataSet
        Dim ds As New DataSet
        ' ExecuteReader needs the command's connection to be open already; nothing here opens it.
        Using reader = cmd.ExecuteReader()
            ' One table per result set, including empty ones, in the order the reader returns
            ' them.
            Do
                Dim dt = ReaderToDataTableStructure(reader)
                Dim fieldCount = reader.FieldCount
                While reader.Read
                    dt.Rows.Add(ReaderToDataRow(reader, dt, fieldCount))
                End While
                ' Marks loaded rows Unchanged, so IsDataTableModified and HasChanges report no
                ' changes on fresh data.
                dt.AcceptChanges()
                ds.Tables.Add(dt)
            Loop While reader.NextResult

            reader.Close()
        End Using
        ds.AcceptChanges()

        Return ds

    End Function


    ''' <summary>
    ''' opens the given command and returns the first data table
    ''' if error occurs or no datatable is found then returns nothing
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="errorRaised">optional parameter that returns the exception that happened while attempting opening the datatable</param>
    ''' <returns>datatable or nothing</returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function OpenDataTable(ByVal cmd As SqlCommand, ByRef errorRaised As Exception) As DataTable

        Try
            Dim ds As DataSet = DeadlockRetryOpenDataSet(cmd)
            If ds.Tables.Count > 0 Then Return ds.Tables(0)
        Catch ex As SqlException
            ' Only the command text is logged, without parameter values.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "DataFunctions OpenDataTable SqlException " & ToText(cmd, includeParameters:=False), eErrorLevel.Low)
            ' errorRaised is only assigned on failure. On success or when there is no result set
            ' it keeps the caller's value.
            errorRaised = ex
        Catch e As Exception
            SystemGlobals.ErrLog.WriteToErrLog(e, " DataFunctions OpenDataTable " & ToText(cmd, includeParameters:=False), eErrorLevel.Low)
            errorRaised = e
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' opens the given command and returns the first data table
    ''' if error occurs or no datatable is found then returns nothing
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns>datatable or nothing</returns>
    ''' <remarks></remarks>
    Public Function OpenDataTable(ByVal cmd As SqlCommand) As DataTable

        ' The exception is discarded; callers that need it use the ByRef overload.
        Return OpenDataTable(cmd, Nothing)
    End Function


    ''' <summary>
    ''' returns a dataset from the command or if error occurs returns nothing
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <param name="throwErrors"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function OpenDataSet(ByVal cmd As SqlCommand, Optional ByVal throwErrors As Boolean = False) As DataSet

        Try

            Return DeadlockRetryOpenDataSet(cmd)

        Catch ex As SqlException
            ' Throw keeps the original stack trace; without throwErrors the error is logged and
            ' Nothing is returned.
            If throwErrors Then Throw
            SystemGlobals.ErrLog.WriteToErrLog(ex, "DataFunctions OpenDataSet SqlException " & ToText(cmd, includeParameters:=False), eErrorLevel.Low)

        Catch e As Exception
            If throwErrors Then Throw
            SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions OpenDataSet " & ToText(cmd, includeParameters:=False), eErrorLevel.Low)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' Check if a datatable contains changes.  
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks>If you are checking all datatables it is quicker to use the ds.HasChanges function</remarks>
    Public Function IsDataTableModified(ByVal dt As DataTable) As Boolean

        Dim changed As Boolean = False

        Try
            If dt Is Nothing Then Exit Function
            ' An empty table reports False, and Deleted rows are never counted as changes.
            If dt.Rows.Count > 0 Then ' avoid check on hidden tables
                For Each dr As DataRow In dt.Rows
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            changed = True
                            Exit For
                    End Select
                Next
            End If
        Catch e As Exception
            SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions IsDataTableModified", eErrorLevel.Medium)
        End Try

        Return changed

    End Function

    ''' <summary>
    ''' gets the size of the table in memory
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetDataTableSize(ByVal dt As DataTable) As Integer

        Try

            ' firstly convert the datatable to a byte array

            Dim Stream As New System.IO.MemoryStream
            Dim Formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Formatter.Serialize(Stream, dt)

            ' GetBuffer returns the whole internal buffer, which can be longer than the bytes
            ' written, so the figure is at least the serialized size. Failure gives 0.
            Return Stream.GetBuffer.Length

        Catch e As Exception
            SystemGlobals.ErrLog.WriteToErrLog(e, "DataFunctions ConvertDataTableToByte", eErrorLevel.Low)
            Return 0
        End Try

    End Function


#End Region

    ''' <summary>
    ''' Re-usable strongly typed serialization for a command. Uses the same mechanism as the bulk serialization
    ''' Used by clients communicating with office QA
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function SerializeToDictionary(ByVal cmd As SqlCommand) As List(Of Dictionary(Of String, Object))

        Dim dt = OpenDataTable(cmd)
        ' Nothing on error or when no result set is returned, versus an empty list for zero rows.
        If dt Is Nothing Then Return Nothing
        Dim result As New List(Of Dictionary(Of String, Object))
        For Each dr As DataRow In dt.Rows
            result.Add(SerializeToDictionaryRow(dt, dr))
        Next

        ' Rows are already copied into dictionaries, so the table is no longer needed.
        dt.Dispose()
        Return result

    End Function

    Private Function SerializeToDictionaryRow(ByVal table As DataTable, ByVal row As DataRow) As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)

        For Each column As DataColumn In table.Columns
            ' DBNull values stay DBNull; keys include any renamed _duplicate_ columns.
            result.Add(column.ColumnName, row(column.ColumnName))
        Next
        Return result
    End Function


#Region "Map datatable to class"


    ''' <summary>
    ''' Opens a data table and then serializes the resulting table to a collection of objects of the specified type
    ''' </summary>
    ''' <typeparam name="T">The Type of object to serialize the results into</typeparam>
    ''' <param name="sqlCommand">The sql command that returns a resultset</param>
    ''' <returns>List of items based on T or throws an exception of the command does not return a resultset</returns>
    ''' <remarks></remarks>
    <Extension>
    Public Function GetResults(Of T As {Class, New})(ByVal sqlCommand As SqlCommand) As IList(Of T)
        If sqlCommand Is Nothing Then Throw New ArgumentNullException("sqlCommand")
        ' OpenDataTable returns Nothing on a database error or when there is no result set, so
        ' such failures surface here as ArgumentNullException for sourceTable after being logged.
        Return MapTableToType(Of T)(OpenDataTable(sqlCommand))
    End Function

    ''' <summary>
    ''' Generic mapping of table into IList of type T
    ''' </summary>
    ''' <typeparam name="T">Type of the being created</typeparam>
    ''' <param name="sourceTable">Table containing the source data</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MapTableToType(Of T As {Class, New})(ByVal sourceTable As DataTable) As IList(Of T)
        If sourceTable Is Nothing Then Throw New ArgumentNullException("sourceTable")
        Dim result As IList(Of T) = New List(Of T)
        For Each row In sourceTable.Rows
            result.Add(MapRowToType(Of T)(row))
        Next
        Return result
    End Function

    Private _mapToObjectExceptionDiagnosis As List(Of ObjectMappingException) = New List(Of ObjectMappingException)
    Public ReadOnly Property MapToObjectExceptionDiagnosis As List(Of ObjectMappingException)
        Get
            Return _mapToObjectExceptionDiagnosis
        End Get
    End Property

    ''' <summary>
    ''' Generic mapping of table to type T
    ''' </summary>
    ''' <typeparam name="T">Type of the object being mapped into</typeparam>
    ''' <param name="sourceRow">row containing the source data</param>
    ''' <param name="destinationObject">optional pre-instantiated object to use</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MapRowToType(Of T As {Class, New})(ByVal sourceRow As DataRow, Optional ByVal destinationObject As T = Nothing) As T

        If sourceRow Is Nothing Then Throw New ArgumentNullException("sourceRow")

        ' This module-level list is shared by every caller and replaced on each row. After
        ' MapTableToType it holds only the last row's failures.
        _mapToObjectExceptionDiagnosis = New List(Of ObjectMappingException)

        Dim objectProperties As Reflection.PropertyInfo() = GetType(T).GetProperties()

        ' IIf evaluates both arguments, so T's constructor always runs, even when
        ' destinationObject is supplied.
        Dim result = IIf(destinationObject Is Nothing, New T(), destinationObject)
        For Each p In objectProperties

            Dim pName = p.Name.ToLower.Replace("_", "")
            Dim column As DataColumn = Nothing
            For Each col As DataColumn In sourceRow.Table.Columns
                ' Lower-cases and drops underscores on both sides, so property Order_Id matches
                ' ORDERID or order_id. The loop does not stop early, so the last matching column
                ' wins.
                If col.ColumnName.ToLower.Replace("_", "") = pName Then column = col
            Next

            'If we found the matching column for the property
            'Set the property value accordingly 
            If column IsNot Nothing Then
                Try
                    Dim val = sourceRow(column.ColumnName)
                    If TypeOf (val) Is DBNull Then
                        val = Nothing
                    End If
                    ' A null from DBNull sets a value-type property to its default. A type
                    ' mismatch or a property with no setter throws here and is recorded in the
                    ' diagnosis list instead of being raised.
                    p.SetValue(result, val, Nothing)
                Catch ex As Exception
                    Dim x As New ObjectMappingException(p.Name, GetType(T).Name, column.ColumnName, ex)
                    MapToObjectExceptionDiagnosis.Add(x)
                End Try
            End If

        Next

        Return CType(result, T)

    End Function

#End Region

End Module
