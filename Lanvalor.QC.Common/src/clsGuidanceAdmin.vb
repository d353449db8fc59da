' Wraps the stored procedures that list, save and delete guidance items for an admin screen. The
' three fetch methods return DataTables whose Hide column defaults to False. The caller edits that
' table, and SaveGuidance sends its added and modified rows back with one stored-procedure call
' per row. Every method runs on the shared connection in SystemGlobals.myDb and logs exceptions
' through SystemGlobals.ErrLog instead of throwing, so failure shows up as Nothing or False.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class clsGuidanceAdmin
	Public GuidanceID_New As Integer
	Public GuidanceID_Updated As Integer
	Dim UserID As Integer
	Sub New(pUserID As Integer)
		UserID = pUserID
	End Sub
	Sub New()
		UserID = SystemGlobals.myUser.UserID
	End Sub
	''' <summary>
	''' Gets recently added Guidance items for Admin List
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Function GetRecentGuidance() As DataTable
		Dim dt As DataTable = Nothing
		Try
			Dim cmd As New SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_Guidance_Recent_AdminList"
			dt = DataFunctions.OpenDataTable(cmd)
			' Rows the caller adds to the table start with Hide = False. The table is assigned
			' before this line, so if the column is missing the error is logged but the filled
			' table is still returned.
			dt.Columns("Hide").DefaultValue = False
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, NameOf(clsGuidanceAdmin) & " " & NameOf(GetRecentGuidance), eErrorLevel.High, "", False, 0)
		End Try
		Return dt
	End Function
	''' <summary>
	''' Gets Guidance item for Admin List
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Function GetGuidanceByID(guidanceID As Integer) As DataTable
		Dim dt As DataTable = Nothing
		Try
			Dim cmd As New SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_Guidance_ByID_AdminList"
			cmd.Parameters.AddWithValue("@GuidanceID", guidanceID)
			cmd.Parameters.AddWithValue("@UserID", UserID)
			dt = DataFunctions.OpenDataTable(cmd)
			dt.Columns("Hide").DefaultValue = False
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, NameOf(clsGuidanceAdmin) & " " & NameOf(GetGuidance), eErrorLevel.High, "", False, 0)
		End Try
		Return dt
	End Function
	''' <summary>
	''' Gets Guidance for Admin List
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Function GetGuidance() As DataTable
		Dim dt As DataTable = Nothing
		Try
			Dim cmd As New SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_Guidance_AdminList"
			dt = DataFunctions.OpenDataTable(cmd)
			dt.Columns("Hide").DefaultValue = False
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, NameOf(clsGuidanceAdmin) & " " & NameOf(GetGuidance), eErrorLevel.High, "", False, 0)
		End Try
		Return dt
	End Function
	''' <summary>
	''' Saves added and modified Guidance rows
	''' </summary>
	''' <param name="dtGuidance"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Function SaveGuidance(dtGuidance As DataTable) As Boolean
		Dim passed As Boolean = False
		Try
			Dim row As DataRow
			Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "SAVE_Guidance"
			For Each row In dtGuidance.Rows
				' A deleted row's fields can't be read, so deleted rows are skipped before the
				' column loop. This method never sends deletions; DeleteGuidance takes an ID for
				' those.
				If row.RowState = DataRowState.Deleted Then Continue For
				cmd.Parameters.Clear()
				cmd.Parameters.AddWithValue("@UserID", UserID)
				' Every other column becomes a parameter named after it, so column names must
				' match the procedure's parameters; the three listed columns are left out.
				' Unchanged rows still build parameters but are never executed.
				For Each col As DataColumn In dtGuidance.Columns
					Select Case col.ColumnName
						Case NameOf(clsGuidanceListItem.ActiveQuestionCount),
										NameOf(clsGuidanceListItem.HasAttachment),
										NameOf(clsGuidanceListItem.Assessment)
							Continue For
						Case Else
							cmd.Parameters.AddWithValue("@" & col.ColumnName, row.Item(col.ColumnName))
					End Select
				Next
				Select Case row.RowState
					Case DataRowState.Added, DataRowState.Modified
						' A result with no rows converts to 0 and ends the method with False.
						' Example: for rows Added then Modified, GuidanceID_New is set from the
						' first and GuidanceID_Updated from the second. If the second returns 0,
						' the first stays saved, because no transaction wraps the loop.
						Dim guidanceID As Integer = cmd.ExecuteScalar()
						If row.RowState = DataRowState.Added Then
							GuidanceID_New = guidanceID
						Else
							GuidanceID_Updated = guidanceID
						End If
						If guidanceID <= 0 Then Exit Function
				End Select
			Next
			passed = True
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, NameOf(clsGuidanceAdmin) & " " & NameOf(SaveGuidance), eErrorLevel.High, "", False, 0)
		End Try
		Return passed
	End Function
	''' <summary>
	''' Deletes Guidance
	''' </summary>
	''' <param name="intGuidanceID"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Function DeleteGuidance(intGuidanceID As Integer) As Boolean
		Dim passed As Boolean = False
		Try
			Dim cmd As New SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "UP_Guidance_Delete"
			cmd.Parameters.AddWithValue("@GuidanceID", intGuidanceID)
			cmd.Parameters.AddWithValue("@UserID", UserID)
			cmd.ExecuteNonQuery()
			passed = True
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, NameOf(clsGuidanceAdmin) & " " & NameOf(DeleteGuidance), eErrorLevel.Medium, "", False, 0)
		End Try
		Return passed
	End Function
End Class
