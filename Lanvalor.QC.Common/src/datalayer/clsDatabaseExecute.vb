' Runs stored procedures on a fresh connection for each call, taking parameter values from a plain
' object and copying output parameters back into it. The instance methods bind a connection string
' given at construction and forward to the shared methods. Each shared method opens its
' connection, turns ARITHABORT on, fills parameters, raises the timeout to a floor, executes and
' closes. Query and Scalar follow the same pattern, cutting the result down to a first table or a
' single value.
Imports System.Data.SqlClient

Namespace datalayer
	Public Class clsDatabaseExecute
		Private ReadOnly _poolConnectionString as string
		
		Sub New(poolConnectionString as string)
			_poolConnectionString = poolConnectionString
		End Sub
		
		Function QueryToDataSet(storedProcedureName As String, parameters As Object, Optional minimumConnectionTimeout As Integer = 0) As DataSet
			Return QueryToDataSet(_poolConnectionString, storedProcedureName, parameters, minimumConnectionTimeout)
		End Function

		Function Query(storedProcedureName As String, parameters As Object, Optional minimumConnectionTimeout As Integer = 0) As DataTable
			Return Query(_poolConnectionString, storedProcedureName, parameters, minimumConnectionTimeout)
		End Function
		
		Function NonQuery(storedProcedureName As String, parameters As Object, Optional minimumConnectionTimeout As Integer = 0) As integer
			Return NonQuery(_poolConnectionString, storedProcedureName, parameters, minimumConnectionTimeout)
		End Function
		
		Function Scalar(storedProcedureName As String, parameters As Object, Optional minimumConnectionTimeout As Integer = 0) As Object
			Return Scalar(_poolConnectionString, storedProcedureName, parameters, minimumConnectionTimeout)
		End Function
		
		Public Shared Function QueryToDataSet(poolConnectionString As String, storedProcedureName As String, parameters As Object, Optional minimumConnectionTimeout As Integer = 0) As DataSet
			Using cn As New SqlConnection(poolConnectionString)
				cn.Open()
				SetArithAbortOn(cn)
				Using cmd As New SqlCommand(storedProcedureName, cn)
					cmd.CommandType = CommandType.StoredProcedure
					DataFunctions.DeriveAndFillParameters(cmd, parameters)
					' The timeout is only raised, never lowered. Example: with the default of 30
					' seconds, a floor of 120 gives 120, while a floor of 10 or the default 0
					' leaves 30.
					If cmd.CommandTimeout < minimumConnectionTimeout Then
						cmd.CommandTimeout = minimumConnectionTimeout
					End If
					QueryToDataSet = DataFunctions.OpenDataSet(cmd, True)
					' Output parameter values are read only after execution, so this call must
					' follow OpenDataSet.
					DataFunctions.FillObjectFromOutputParameters(parameters, cmd)
				End Using
				cn.Close()
			End Using
		End Function

		Public Shared Function Query(poolConnectionString As String, storedProcedureName As String, parameters As Object, Optional minimumConnectionTimeout As Integer = 0) As DataTable
			Dim dataSet As DataSet = QueryToDataSet(poolConnectionString, storedProcedureName, parameters, minimumConnectionTimeout)
			
			' A procedure that returns no result set yields Nothing rather than an empty table.
			If (dataSet.Tables.Count > 0) Then
				Return dataSet.Tables(0)
			Else
				Return Nothing
			End If
		End Function
		
		Public Shared Function NonQuery(poolConnectionString As String, storedProcedureName As String, parameters As Object, Optional minimumConnectionTimeout As Integer = 0) As integer
			Using cn As New SqlConnection(poolConnectionString)
				cn.Open()
				SetArithAbortOn(cn)
				Using cmd As New SqlCommand(storedProcedureName, cn)
					cmd.CommandType = CommandType.StoredProcedure
					DataFunctions.DeriveAndFillParameters(cmd, parameters)
					If cmd.CommandTimeout < minimumConnectionTimeout Then
						cmd.CommandTimeout = minimumConnectionTimeout
					End If
					NonQuery = cmd.ExecuteNonQuery()
					DataFunctions.FillObjectFromOutputParameters(parameters, cmd)
				End Using
				cn.Close()
			End Using
		End Function
		
		Public Shared Function Scalar(poolConnectionString As String, storedProcedureName As String, parameters As Object, Optional minimumConnectionTimeout As Integer = 0) As Object
			Dim returnValue As Object
			
			Using cn As New SqlConnection(poolConnectionString)
				cn.Open()
				SetArithAbortOn(cn)
				Using cmd As New SqlCommand(storedProcedureName, cn)
					cmd.CommandType = CommandType.StoredProcedure
					DataFunctions.DeriveAndFillParameters(cmd, parameters)
					If cmd.CommandTimeout < minimumConnectionTimeout Then
						cmd.CommandTimeout = minimumConnectionTimeout
					End If
					returnValue = cmd.ExecuteScalar()
					DataFunctions.FillObjectFromOutputParameters(parameters, cmd)
				End Using
				cn.Close()
			End Using
			
			' Both a NULL value and, from ExecuteScalar, an empty result come back as Nothing.
			If returnValue Is DBNull.Value Then
				returnValue = Nothing
			End If
			Return returnValue
		End Function
		
		''' <summary>
		''' The setting applies to the session of the given connection, which must already be open.
		''' That is why each shared method calls this right after Open and before running its own
		''' command.
		''' </summary>
		Public Shared Sub SetArithAbortOn(connection As SqlConnection)
			Using cmd As New SqlCommand("SET ARITHABORT ON;", connection)
				cmd.CommandType = CommandType.Text
				cmd.ExecuteNonQuery()
			End Using
		End Sub

	End Class
End Namespace
