' Loads and saves notification groups and their user memberships for an admin screen, using stored
' procedures on the shared connection in SystemGlobals.myDb. Fetch methods return DataTables that
' the caller edits. The matching save methods walk the rows, skip deleted ones and make one save
' call per added or modified row, stopping with False when a call returns an ID of zero or less.
' Deletes take a single ID and run at once. Every method logs exceptions through
' SystemGlobals.ErrLog and reports failure as Nothing or False rather than throwing.
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.Reporting

Public Class clsNotificationAdmin
	
	'==============================================
	'==================	F E T C H	================
	'==============================================
	Public Function GetNotificationGroups() As DataTable
		Dim dtGroups As DataTable = Nothing

		Try

			Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_NotificationGroup_AdminList"

			dtGroups = DataFunctions.OpenDataTable(cmd)
			
			' New rows the caller adds start out enabled.
			dtGroups.Columns("Enabled").DefaultValue = True
					    
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin GetNotificationGroups", eErrorLevel.High, "", False, 0)
		End Try

		Return dtGroups

	End Function
	
	'==============================================
	'=====================	S A V E	================
	'==============================================
	Public Function SaveNotificationGroups(ByVal dtGroups As DataTable) As Boolean
		Dim passed As Boolean = False
		
        Try
        	
        	Dim drGroup As DataRow
        	Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "SAVE_NotificationGroup"
			' The parameter collection is built once for the procedure and reused for every row.
			' Each row calls DataFunctions.Reset on it before new values are assigned.
			DataFunctions.DeriveParameters(cmd)
			
			For Each drGroup In dtGroups.Rows
				If drGroup.RowState = DataRowState.Deleted Then Continue For
				
				DataFunctions.Reset(cmd.Parameters)
				
				Dim dcParam As DataColumn
				For Each dcParam In dtGroups.Columns
					' Only columns whose name matches a parameter already in the collection are
					' sent; any other column is ignored without error. Example: a column Enabled
					' fills @Enabled if that parameter exists.
					If (cmd.Parameters.Contains("@" & dcParam.ColumnName)) Then
						cmd.Parameters("@" & dcParam.ColumnName).Value = (drGroup.Item(dcParam.ColumnName))
					End If
				Next
				
				Select Case drGroup.RowState
						
					Case DataRowState.Added, DataRowState.Modified
						' Rows saved earlier in the loop stay saved when a later one returns zero
						' or less, since no transaction wraps the loop.
						Dim groupID As Integer = CType(cmd.ExecuteScalar(), Integer)
						If groupID <= 0 Then Exit Function
				End Select
				
				
			Next
			
			passed = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin SaveNotificationGroups", eErrorLevel.High, "", False, 0)
        End Try

		Return passed

	End Function
	
	'==============================================
	'=================	D E L E T E	================
	'==============================================
	Public Function DeleteNotificationGroup(ByVal intGroupID As Integer) As Boolean
		
		Dim passed As Boolean = False

		Try

			Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "UP_NotificationGroup_Delete"

			cmd.Parameters.AddWithValue("@NotificationGroupID", intGroupID)

			cmd.ExecuteNonQuery()

			passed = True

		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin DeleteNotificationGroup", eErrorLevel.Medium, "", False, 0)
		End Try

		Return passed

	End Function

	Public Function GetNotificationGroupUsers(ByVal intGroupID As Integer) As DataTable

		Dim dt As DataTable = Nothing
		Try

			Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_NotificationGroupUser_AdminList"

			cmd.Parameters.AddWithValue("@NotificationGroupID", intGroupID)

			dt = DataFunctions.OpenDataTable(cmd)
			
			' Rows the caller adds already carry this group's ID, which SaveNotificationGroupUsers
			' then sends as @NotificationGroupID.
			dt.Columns("NotificationGroupID").DefaultValue = intGroupID

		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin GetNotificationGroupUsers", eErrorLevel.High, "", False, 0)
		End Try

		Return dt

	End Function

	Public Function SaveNotificationGroupUsers(ByVal dtUsers As DataTable) As Boolean

		Dim passed As Boolean = False
		
		Try
			Dim drUser As DataRow
			Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "SAVE_NotificationGroupUser"

			For Each drUser In dtUsers.Rows
				If drUser.RowState = DataRowState.Deleted Then Continue For

				' Unlike SaveNotificationGroups, parameters here are rebuilt for each row from the
				' table's columns instead of being derived from the procedure.
				cmd.Parameters.Clear()

				Dim dcParam As DataColumn
				For Each dcParam In dtUsers.Columns
					' Columns prefixed Lookup_ are skipped and all others are sent. Example:
					' Lookup_UserName is dropped and UserID goes as @UserID. The check is
					' case-sensitive, so a column named lookup_Name would still be sent.
					If (Not dcParam.ColumnName.StartsWith("Lookup_")) Then
						cmd.Parameters.AddWithValue("@" & dcParam.ColumnName, (drUser.Item(dcParam.ColumnName)))
					End If
				Next

				Select Case drUser.RowState

					Case DataRowState.Added, DataRowState.Modified
						' Holds the ID the save procedure returns, not the row's user column; zero
						' or less ends the method with False.
						Dim userID As Integer = CInt(cmd.ExecuteScalar())
						If userID <= 0 Then Exit Function
				End Select


			Next

			passed = True
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin SaveNotificationGroupUsers", eErrorLevel.High, "", False, 0)
		End Try

		Return passed
	End Function
	
	Public Function DeleteNotificationGroupUser(ByVal intItemID As Integer) As Boolean
		
		Dim passed As Boolean = False

		Try
			Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "UP_NotificationGroupUser_Delete"

			cmd.Parameters.AddWithValue("@NotificationGroupUserID", intItemID)

			cmd.ExecuteNonQuery()
			
			passed = True
			
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin DeleteNotificationGroupUser", eErrorLevel.Medium, "", False, 0)
		End Try
		
		Return passed
		
	End Function
	
	''' <summary>
	''' Returns the command configured but not executed, for the caller to run on the shared
	''' connection. If setup fails, the error is logged and the partly set command is still
	''' returned.
	''' </summary>
	Public Function GetNotificationGroupsCopyCommand(ByVal intNotificationGroupID As Integer) As SqlCommand
		Dim cmd As New SqlClient.SqlCommand
		Try

			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_NotificationGroup_CopyCombo"

			cmd.Parameters.AddWithValue("@FilterNotificationGroupID", intNotificationGroupID)


		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin GetNotificationGroupsCopyCommand", eErrorLevel.Medium, "", False, 0)
		End Try
		Return cmd
	End Function

	Public Function GetNotificationGroupUsers_Multiple(ByVal intGroupID As Integer) As DataTable

		Dim dt As DataTable = Nothing
		Try

			Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "QRY_NotificationGroupUser_AdminListMultiple"

			cmd.Parameters.AddWithValue("@NotificationGroupID", intGroupID)

			dt = DataFunctions.OpenDataTable(cmd)

		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin GetNotificationGroupUsers_Multiple", eErrorLevel.High, "", False, 0)
		End Try

		Return dt

	End Function

	''' <summary>
	''' Makes one call for a group and user pair and ignores the affected-row count, so True means
	''' only that no exception was raised.
	''' </summary>
	Public Function SaveNotificationGroupUsers_Multiple(ByVal intGroupID As Integer, ByVal intUserID As Integer) As Boolean

		Dim passed As Boolean = False
		
		Try
			Dim cmd As New SqlClient.SqlCommand
			cmd.Connection = SystemGlobals.myDb.cnn
			cmd.CommandType = CommandType.StoredProcedure
			cmd.CommandText = "SAVE_NotificationGroupUser_Multiple"

			cmd.Parameters.AddWithValue("@NotificationGroupID", intGroupID)
			cmd.Parameters.AddWithValue("@UserID", intUserID)

			cmd.ExecuteNonQuery()

			passed = True
		Catch ex As Exception
			SystemGlobals.ErrLog.WriteToErrLog(ex, "clsNotificationAdmin SaveNotificationGroupUsers_Multiple", eErrorLevel.High, "", False, 0)
		End Try

		Return passed
	End Function

End Class
