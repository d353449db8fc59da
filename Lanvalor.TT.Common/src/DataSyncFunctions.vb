' Reads a per-table version value through a stored procedure, maps .NET column types to SQL Server
' type names, rebuilds a dbo table whose columns mirror a DataTable, and loads table rows into a
' DataTable. CreateSQLTempTableFromDataTable calls GetSQLTypeName for each column while it builds
' a single drop-and-create batch. GetTableVersion uses the shared SystemGlobals.PMdb connection
' and opens it itself. The other two functions take a connection from the caller and do nothing
' unless it is already open.
Imports System.Data.SqlClient
Imports System.Text


Public Module DataSyncFunctions

    'VERSION - Get the version number for the table
    Public Function GetTableVersion(ByVal TableName As String) As Byte()
        Dim cmd As SqlCommand
        ' Stays Nothing when OpenConnection reports failure, so callers must handle a missing
        ' version.
        GetTableVersion = Nothing

        cmd = New SqlCommand("QRY_DataSync_GetTableVersion", SystemGlobals.PMdb.cnn)

        If SystemGlobals.PMdb.OpenConnection(True) Then
            With cmd
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add("@TableName", SqlDbType.NVarChar, 255).Value = TableName
                ' The version comes back in an 8-byte VarBinary output parameter, which is read
                ' only after ExecuteNonQuery has run.
                .Parameters.Add("@TableVersion", SqlDbType.VarBinary, 8).Direction = ParameterDirection.Output
                .ExecuteNonQuery()
                GetTableVersion = CType(.Parameters("@TableVersion").Value, Byte())
            End With
        End If
    End Function

    'DATA IMPORT - Accepts a datatable and will create an identical table on a SQL database based on the columns
    Function GetSQLTypeName(ByVal t As Type) As String
        ' The checks run top to bottom and the first match wins: a single Byte returns Int from
        ' the first Byte test, and a byte array matches no GetType test, so it reaches the
        ' FullName check and maps to Image. A type with no match raises an exception, which
        ' CreateSQLTempTableFromDataTable catches and logs.
        If t Is GetType(SByte) Then
            Return "Int"
        End If
        If t Is GetType(Int16) Then
            Return "Int"
        End If
        If t Is GetType(Int32) Then
            Return "Int"
        End If
        If t Is GetType(Int64) Then
            Return "BigInt"
        End If
        If t Is GetType(Byte) Then
            Return "Int"
        End If
        If t Is GetType(UInt16) Then
            Return "Int"
        End If
        If t Is GetType(UInt32) Then
            Return "BigInt"
        End If
        If t Is GetType(UInt64) Then
            Return "BigInt"
        End If
        If t Is GetType(Single) Then
            Return "Real"
        End If
        If t Is GetType(Double) Then
            Return "Float"
        End If
        If t Is GetType(Decimal) Then
            Return "Money"
        End If
        If t Is GetType(Boolean) Then
            Return "Bit"
        End If
        If t Is GetType(Guid) Then
            Return "UniqueIdentifier"
        End If
        If t Is GetType(Byte) Then
            Return "Image"
        End If
        If t Is GetType(String) Then
            Return "nvarchar"
        End If
        If t Is GetType(Date) Then
            Return "DateTime"
        End If
        If t Is GetType(Char) Then
            Return "NChar"
        End If
        If t Is GetType(Byte) Then
            Return "Binary"
        End If
        If t.FullName = "System.Byte[]" Then
            Return "Image"
        End If
        Throw New Exception("Unable to get matching SQL CE type for Type(" & t.ToString & ")")
    End Function

    Function CreateSQLTempTableFromDataTable(ByVal cnn As SqlConnection, ByVal dtImport As DataTable, ByVal strImportName As String) As Boolean
        ' Stays False when the connection is closed or any step throws, and becomes True only
        ' after the batch has executed.
        CreateSQLTempTableFromDataTable = False

        If cnn.State = ConnectionState.Open Then
            Try
                Dim col As DataColumn
                Dim cmd As SqlCommand
                Dim sb As StringBuilder
                Dim sbCols As StringBuilder
                Dim intMaxLength As Integer
                Dim blnNamed As Boolean
                Dim tblName As String
                cmd = cnn.CreateCommand

                sbCols = New StringBuilder(1024)
                sb = New StringBuilder(1024)
                blnNamed = False

                tblName = strImportName

                ' Dropping an existing dbo table of the same name first means a repeated import
                ' replaces it. The name is escaped with "]]" for the bracketed identifier and with
                ' doubled quotes inside the N'' literal.
                sbCols.AppendLine("if exists (select * from dbo.sysobjects where id = object_id(N'[dbo].[" & Replace(Replace(tblName, "]", "]]"), "'", "''") & "]') and OBJECTPROPERTY(id, N'IsUserTable') = 1)")
                sbCols.AppendLine("drop table [dbo].[" & Replace(tblName, "]", "]]") & "]")
                sbCols.Append("CREATE TABLE [" & Replace(tblName, "]", "]]") & "] (")   'Create the Table heading

                For Each col In dtImport.Columns                                'Cycle each column and add the correct data types
                    sbCols.Append(" [" & Replace(col.ColumnName, "]", "]]") & "] ")
                    If col.DataType Is GetType(String) Then
                        ' A MaxLength of -1 means the DataColumn has no limit, so it and anything
                        ' above 4000 are capped at 4000. For example, a column Name with MaxLength
                        ' 50 becomes " [Name] nvarchar (50)".
                        If col.MaxLength > 4000 Or col.MaxLength = -1 Then
                            intMaxLength = 4000
                        Else
                            intMaxLength = col.MaxLength
                        End If
                        sbCols.Append(GetSQLTypeName(col.DataType) & " (" & intMaxLength & ")")
                    Else
                        sbCols.Append(GetSQLTypeName(col.DataType))
                    End If
                    ' Defaults are always written as quoted string literals with embedded single
                    ' quotes doubled, so a default of 0 becomes Default '0'.
                    If Not col.DefaultValue Is DBNull.Value Then
                        sbCols.Append(String.Format(" Default '{0}'", Replace(col.DefaultValue.ToString, "'", "''")))
                    End If
                    If Not col.AllowDBNull Then
                        sbCols.Append(" Not Null")
                    End If
                    sbCols.Append(",")
                Next
                ' Only the final character is examined, so with no columns the last character is
                ' "(" and nothing is replaced.
                sbCols.Replace(",", ")", sbCols.Length - 1, 1)                  'Strips the last comma and adds the closing parentheis
                cmd.CommandText = sbCols.ToString                               'Adds the statement to the SQLCommand.CommentText
                cmd.ExecuteNonQuery()                                           'Executes the command on the SQL Server
                CreateSQLTempTableFromDataTable = True                          'Assigns a True value to the function

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "CreateSQLTempTableFromDataTable", eErrorLevel.Medium, "", False)
            End Try
        End If
    End Function

    Function GetTableData(ByVal cnn As SqlConnection, ByVal TableName As String, ByVal LastDays As Integer) As DataTable
        ' An empty table named after TableName is returned when the connection is not open.
        GetTableData = New DataTable(TableName)
        If cnn.State = ConnectionState.Open Then
            Dim strSQL As String
            ' When gMachineID is set, every row gets a constant MachineID column holding it, with
            ' quotes doubled for the literal.
            If gMachineID <> "" Then
                strSQL = "SELECT *, N'" & Replace(gMachineID, "'", "''") & "' AS MachineID FROM " & TableName
            Else
                strSQL = "SELECT * FROM " & TableName
            End If
            ' A LastDays of 0 or less returns all rows. A value of 7 keeps rows whose Updated
            ' value is at or after the current local time minus seven days, with the date text
            ' produced by SQLDate.
            If LastDays > 0 Then
                strSQL = strSQL & " WHERE (Updated >= " & SQLDate(Date.Now.AddDays(-LastDays), True) & ")"
            End If
            Dim adapterOrders As SqlDataAdapter = New SqlDataAdapter()
            With adapterOrders
                .SelectCommand = New SqlCommand(strSQL, cnn)
            End With
            adapterOrders.Fill(GetTableData)
            ' Only the adapter is disposed; Fill leaves an already open connection open for the
            ' caller to manage.
            adapterOrders.Dispose()
        End If
    End Function

End Module
