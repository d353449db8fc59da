Public Class clsTaskView
    Dim UserID As Integer
    Sub New(ByVal pUserID As Integer)
        UserID = pUserID
        ' Failures are only logged, so the object is still constructed if the schedule update
        ' fails.
        Call UpdateTaskSchedule()
    End Sub
    Sub New()
        UserID = SystemGlobals.myUser.UserID
        Call UpdateTaskSchedule()
    End Sub
    Private Sub UpdateTaskSchedule()
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "APP_Task_AssessmentSchedule"
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskView UpdateTaskSchedule", eErrorLevel.Medium)
        End Try
    End Sub
    ''' <summary>
    ''' On an exception the partly set-up command is still returned rather than Nothing.
    ''' </summary>
    Function GetLookupComboCommand() As SqlClient.SqlCommand
        Dim cmd As New SqlClient.SqlCommand
        Try
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_TaskView_Combo"
            cmd.Parameters.AddWithValue("@UserID", UserID)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskView GetLookupComboCommand", eErrorLevel.Medium)
        End Try
        Return cmd
    End Function
    Public Function GetLookupDataCommand(ByVal intViewID As Integer) As SqlClient.SqlCommand
        Dim cmd As New SqlClient.SqlCommand
        Try
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_TaskView_SourceCommand"
            With cmd
                .Parameters.AddWithValue("@TaskViewID", intViewID)
                ' The procedure name for the view is looked up first. When none comes back, the
                ' method returns Nothing, as it also does after any exception, so callers must
                ' check for Nothing.
                Dim strCmd As String = ConvString(.ExecuteScalar())
                If strCmd = "" Then
                    cmd = Nothing
                Else
                    cmd = New SqlClient.SqlCommand
                    cmd.Connection = myDb.cnn
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = strCmd
                    ' DeriveParameters fills in the stored procedure's parameter list. Only
                    ' @UserID is given a value here; any other parameters are left for the caller
                    ' to set.
                    SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
                    For x As Integer = 0 To cmd.Parameters.Count - 1
                        Select Case cmd.Parameters(x).ParameterName
                            Case "@UserID"
                                cmd.Parameters(x).Value = Me.UserID
                        End Select
                    Next
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskView GetLookupDataCommand", eErrorLevel.Medium)
            cmd = Nothing
        End Try
        Return cmd
    End Function
    Public Function GetUserOutstandingActions() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_User_OutstandingActions"
            cmd.Parameters.AddWithValue("@UserID", UserID)
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskView GetUserOutstandingActions", eErrorLevel.High)
        End Try
        Return dt
    End Function
    Public Function GetUserIncompleteChecks() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_User_IncompleteChecks"
            cmd.Parameters.AddWithValue("@UserID", UserID)
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskView GetUserIncompleteChecks", eErrorLevel.Medium)
        End Try
        Return dt
    End Function
    Public Function GetUnsynchronisedChecks() As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SYNC_Warning_Response"
            ' This call sends no @UserID, unlike the two user lists above.
            dt = OpenDataTable(cmd)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTaskView GetUnsynchronisedChecks", eErrorLevel.Medium)
        End Try
        Return dt
    End Function

End Class
