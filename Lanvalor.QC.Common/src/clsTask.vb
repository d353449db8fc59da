' Holds a single task row in CurrentTask for validation, saving and failure alerting. The
' constructor loads the row for the given ID and sets TaskID to that ID; if nothing is found it
' uses a blank row from the same schema and sets TaskID to 0, which IsNewTask reports.
' ValidationIssues can be called before SaveTask to catch string values longer than SAVE_Task's
' parameter sizes. SaveTask writes the returned ID back to both the row and TaskID, so IsNewTask
' turns False after the first successful save.
Imports System.Text

Public Class clsTask
    ''' <summary>
    ''' This stays Nothing if the constructor's query throws. ValidationIssues and SaveTask check
    ''' for Nothing; FailureAlert does not.
    ''' </summary>
    Public CurrentTask As DataRow
    Private _taskid As Integer
    Public Property TaskID As Integer
        Get
            Return _taskid
        End Get
        Private Set(ByVal value As Integer)
            _taskid = value
        End Set
    End Property

    Sub New(ByVal intTaskID As Integer)
        Try

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Task_IndividualList"
            cmd.Parameters.AddWithValue("@TaskID", intTaskID)
            Dim dt As DataTable = OpenDataTable(cmd)

            If dt.Rows.Count > 0 Then
                CurrentTask = dt.Rows(0)
                TaskID = intTaskID
            Else
                ' NewRow creates a detached row with the loaded table's columns. Its state is not
                ' Deleted, so SaveTask will send it.
                CurrentTask = dt.NewRow
                TaskID = 0
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTask New", eErrorLevel.High)
        End Try
    End Sub
    ''' <summary>
    ''' An empty list means no length problems were found. There is no Try block, so connection or
    ''' DeriveParameters errors reach the caller.
    ''' </summary>
    Function ValidationIssues() As List(Of ValidationIssue)
        Dim lstIssues As New List(Of ValidationIssue)
        If CurrentTask Is Nothing OrElse CurrentTask.RowState = DataRowState.Deleted Then
            lstIssues.Add(New ValidationIssue("Nothing to save", Nothing))
            Return lstIssues
        End If

        Dim cmd As New SqlClient.SqlCommand
        cmd.Connection = myDb.cnn
        cmd.CommandType = CommandType.StoredProcedure
        cmd.CommandText = "SAVE_Task"
        SqlClient.SqlCommandBuilder.DeriveParameters(cmd)
        For Each dc As DataColumn In CurrentTask.Table.Columns
            If cmd.Parameters.Contains("@" & dc.ColumnName) Then
                Dim prm As SqlClient.SqlParameter = cmd.Parameters("@" & dc.ColumnName)
                prm.Value = CurrentTask(dc.ColumnName)
                ' Size comes from the derived parameter's declared length. For example, a
                ' 60-character value for a 50-character parameter produces an issue, while sizes
                ' of 0 or less are not checked.
                If TypeOf prm.Value Is String AndAlso prm.Size > 0 AndAlso prm.Size < prm.Value.Length Then
                    lstIssues.Add(New ValidationIssue(GetDBCaption(dc.ColumnName) & " would be truncated. Maximum length allowed is " & prm.Size & ".", dc.ColumnName))
                End If
            End If
        Next
        Return lstIssues
    End Function

    Public Function SaveTask() As Boolean
        Dim bolStatus As Boolean = False
        Try
            If CurrentTask Is Nothing OrElse CurrentTask.RowState = DataRowState.Deleted Then GoTo AbortSave

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "SAVE_Task"
            cmd.Parameters.Clear()
            ' Every column except the two excluded ones becomes a parameter named "@" plus the
            ' column name, so each of those columns must match a SAVE_Task parameter.
            For Each dc As DataColumn In CurrentTask.Table.Columns
                Select Case dc.ColumnName
                    Case "RequiredQuantity", "NotificationSent" 'Not a source
                    Case Else
                        cmd.Parameters.AddWithValue("@" & dc.ColumnName, CurrentTask(dc.ColumnName))
                End Select
            Next
            ' An ID of zero or less jumps to AbortSave without updating the row, leaving TaskID
            ' unchanged.
            Dim intTaskID As Integer = cmd.ExecuteScalar
            If intTaskID <= 0 Then GoTo AbortSave
            CurrentTask.Item("TaskID") = intTaskID
            Me.TaskID = intTaskID

            bolStatus = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTask SaveTask", eErrorLevel.High)
        End Try
AbortSave:
        Return bolStatus
    End Function
    Function IsNewTask() As Boolean
        Return Me.TaskID = 0
    End Function
    ''' <summary>
    ''' Returns True even when no alert was sent; it returns False only when an exception is logged.
    ''' </summary>
    Function FailureAlert() As Boolean
        Dim bolStatus As Boolean = False
        Try
            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Task_FailureAlert"
            cmd.Parameters.AddWithValue("@TaskID", CurrentTask("TaskID"))
            Dim dt As DataTable = OpenDataTable(cmd)

            ' The recipient query must return rows and the task must have a positive ID before an
            ' alert is sent, so an unsaved task never triggers one.
            If dt.Rows.Count > 0 And NullToZero(CurrentTask("TaskID")) > 0 Then
                'Send alert
                Dim aa As New clsActiveAlert
                Call aa.FormatSendTo(dt)
                aa.Subject = "Failed Task: " + CurrentTask("TaskTitle")
                Dim sb As New StringBuilder
                With sb
                    .AppendLine("Title              : " & CurrentTask("TaskTitle"))
                    .AppendLine("Description        : " & CurrentTask("TaskDescription"))
                    .AppendLine("Date logged        : " & CurrentTask("DateLogged"))
                    .AppendLine("Date started       : " & CurrentTask("DateStart"))
                    .AppendLine("Deadline date      : " & CurrentTask("DateDeadline"))
                End With
                aa.Message = sb.ToString
                If aa.CreateAlert() Then
                    ' The same command is reused with only its procedure name changed, so the
                    ' @TaskID parameter carries over. The task is marked as notified only after
                    ' CreateAlert succeeds.
                    cmd.CommandText = "UP_Task_NotificationSent"
                    cmd.ExecuteNonQuery()
                End If
            End If
            bolStatus = True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsTask FailureAlert", eErrorLevel.High)
        End Try
        Return bolStatus
    End Function
End Class
