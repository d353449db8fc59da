''' <summary>
''' Loads the whole task schedule list and saves edited rows back through SAVE_TaskSchedule, with a
''' separate delete by ID. Saving turns every column of each Added or Modified row into a parameter,
''' sends no user ID, and stops with False at the first row whose procedure returns zero or less.
''' Deleted rows are skipped, so removal goes only through DeleteTaskSchedule.
''' </summary>
Public Class clsTaskSchedule

    Public Function GetTaskSchedule() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_TaskSchedule_AdminList"
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskSchedule GetTaskSchedule", eErrorLevel.High)
        End Try
        Return dt
    End Function
    Public Function SaveTaskSchedule(ByVal dt As DataTable) As Boolean
        Dim bolStatus As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_TaskSchedule"
            For Each dr As DataRow In dt.Rows
                If dr.RowState <> DataRowState.Deleted Then
                    cmd.Parameters.Clear()
                    For Each dc As DataColumn In dt.Columns
                        ' There is no column filter, so every column in the table, including any
                        ' extra ones, must match a SAVE_TaskSchedule parameter.
                        cmd.Parameters.AddWithValue("@" & dc.ColumnName, dr(dc.ColumnName))
                    Next
                    If dr.RowState = DataRowState.Added OrElse dr.RowState = DataRowState.Modified Then 'Saves provided at least one value is supplied
                        ' The jump skips bolStatus = True. Rows already executed earlier in the
                        ' loop are not undone here.
                        If CInt(cmd.ExecuteScalar) <= 0 Then GoTo AbortSave
                    End If
                End If
            Next
            bolStatus = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskSchedule SaveTaskSchedule", eErrorLevel.High)
        End Try
AbortSave:
        Return bolStatus
    End Function
    Public Function DeleteTaskSchedule(ByVal intTaskScheduleID As Integer) As Boolean
        Dim bolStatus As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_TaskSchedule_Delete"
            cmd.Parameters.AddWithValue("@TaskScheduleID", intTaskScheduleID)
            cmd.ExecuteNonQuery()
            bolStatus = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskSchedule DeleteTaskSchedule", eErrorLevel.Medium)
        End Try
        Return bolStatus
    End Function
End Class
