' Wraps the stored procedures behind corrective actions: loading them into DataTables, saving
' changed rows, building and sending alert messages, copying, deleting, bulk status updates, and
' looking up status and deadline dates. Every command runs on the shared connection
' SystemGlobals.myDb.cnn. The user ID captured at construction is sent as @UserID and stamped on
' record-lock entries. In the main save path, SaveCorrectiveActions stores each added or modified
' row, writes the returned ID back, may send an alert through CanSendCAAlert,
' MessageAlertTypeFromStatus and CorrectiveActionAlert, and then records a lock entry. The
' database methods log exceptions through ErrLog and return a default value instead of rethrowing.
Option Explicit On

Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Text

Public Class clsCorrectiveAction

#Region "Constructor"

    Dim UserID As Integer

    ''' <summary>
    ''' Lets a caller act for a given user ID instead of the currently logged-in user.
    ''' </summary>
    Public Sub New(ByVal pUserID As Integer)
        UserID = pUserID
    End Sub

    ''' <summary>
    ''' Reads SystemGlobals.myUser, so the logged-in user must already be set before this
    ''' constructor runs.
    ''' </summary>
    Public Sub New()
        UserID = SystemGlobals.myUser.UserID
    End Sub

#End Region

#Region "Get Data"
    ''' <summary>
    ''' Default reminder date based on a given deadline date
    ''' </summary>
    ''' <param name="deadlineDate">Deadline date used to calculate auto reminder date</param>
    ''' <returns>Default reminder date based on deadline date</returns>
    Public Shared Function DefaultReminderDate(ByVal deadlineDate As Date) As Date?
        ' Time of day is dropped on both sides, so only whole calendar days count. Example: a
        ' deadline 7 days away gives 7 / 2 = 3.5, floored to 3, so the reminder falls 3 days
        ' before the deadline. A deadline 1 day away floors to 0, and a past deadline gives a
        ' negative count; both return Nothing. The returned value keeps the deadline's own time of
        ' day.
        Dim span As TimeSpan = deadlineDate.Date - Now.Date
        Dim c As Integer = Math.Floor(span.Days / 2)
        If c < 1 Then
            Return Nothing
        Else
            Return deadlineDate.AddDays(-c)
        End If
    End Function

    ''' <summary>
    ''' Retrieve all the Corrective Actions for a given response
    ''' </summary>
    ''' <param name="intResponseID">Response ID we're retrieving the corrective actions.</param>
    Function GetCorrectiveActions_ByResponse(ByVal intResponseID As Integer) As DataTable
        ' Returns Nothing if the query fails. The two columns added after loading exist only on
        ' the client. SaveCorrectiveActions skips them by name, so they are never sent as
        ' parameters.
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_CorrectiveAction_ResponseList"
            cmd.Parameters.AddWithValue("@ResponseID", intResponseID)
            dt = DataFunctions.OpenDataTable(cmd)

            ' The procedure's result must not already contain either column name, because
            ' DataColumnCollection.Add throws on a duplicate. That exception is logged and the
            ' table comes back without the remaining added column.
            Dim aqCol As New DataColumn("AssessmentQuestionID", GetType(Integer))
            dt.Columns.Add(aqCol)
            dt.Columns.Add("TempID", GetType(Integer))

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction GetCorrectiveActions_ByResponse")
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Create an "empty" table with all the needed columns.
    ''' </summary>
    Function GetCorrectiveActions_Empty() As DataTable
        ' Gives callers a table to add new rows to before passing it to SaveCorrectiveActions. It
        ' gets the same two client-side columns as the other loaders, and returns Nothing on
        ' failure.
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_CorrectiveAction_EmptyList"
            dt = DataFunctions.OpenDataTable(cmd)

            Dim aqCol As New DataColumn("AssessmentQuestionID", GetType(Integer))
            dt.Columns.Add(aqCol)
            dt.Columns.Add("TempID", GetType(Integer))

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction GetCorrectiveActions_Empty")
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Retrieve Individual Corrective Action from a given CorrectiveActionID.
    ''' </summary>
    ''' <param name="intCorrectiveActionID">Corrective Action ID used to retrieve the CA record.</param>
    Function GetCorrectiveActions_Individual(ByVal intCorrectiveActionID As Integer) As DataTable
        ' Same pattern as the response loader, keyed by a single corrective action ID.
        Dim dt As DataTable = Nothing
        Try
            Dim cmd As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_CorrectiveAction_IndividualList"
            cmd.Parameters.AddWithValue("@CorrectiveActionID", intCorrectiveActionID)
            dt = DataFunctions.OpenDataTable(cmd)

            Dim aqCol As New DataColumn("AssessmentQuestionID", GetType(Integer))
            dt.Columns.Add(aqCol)
            dt.Columns.Add("TempID", GetType(Integer))

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction GetCorrectiveActions_Individual")
        End Try

        Return dt
    End Function

    ''' <summary>
    ''' Loads the escalation rows for a corrective action type. No client-side columns are added,
    ''' and it returns Nothing if the query throws.
    ''' </summary>
    Function GetCAEscalation(ByVal intTypeID As Integer) As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim myCmd As New System.Data.SqlClient.SqlCommand
            myCmd.Connection = SystemGlobals.myDb.cnn
            myCmd.CommandType = CommandType.StoredProcedure
            myCmd.CommandText = "QRY_CorrectiveActionEscalation_List"
            myCmd.Parameters.AddWithValue("@CorrectiveActionTypeID", intTypeID)
            dt = DataFunctions.OpenDataTable(myCmd)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction GetCAEscalation")
        End Try

        Return dt
    End Function

#End Region

#Region "Save Data"

    ''' <summary>
    ''' Determine whether we can send a corrective action alert or not
    ''' </summary>
    ''' <returns>Syncing allowed, Yes if app is "WEB" not "NO" if app is "mobile"</returns>
    Public Function CanSendCAAlert() As Boolean
        ' Any app other than Mobile always gets True. Mobile gets True only when syncing is
        ' disabled and the MobileResponseAlert setting equals 1. Any exception is logged at low
        ' level and yields False, so no alert is sent.
        Try
            If SystemGlobals.myForms.AppID = eAppType.Mobile Then
                Dim config As New clsConfig
                ' VB And does not short-circuit, so GetSetting is read even when syncing is
                ' enabled.
                If Not SystemGlobals.SyncEnabled And SystemGlobals.NullToZero(config.GetSetting(clsConfig.eOptionID.MobileResponseAlert)) = 1 Then
                    Return True
                End If
                Return False
            End If
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction CanSendCAAlert", eErrorLevel.Low)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Save the contents of the given data table as Corrective Actions.
    ''' </summary>
    ''' <param name="correctiveActions">Table containing information about the Corrective Action</param>
    ''' <param name="computerName">Computer name we're doing the save from</param>
    ''' <returns>TRUE is SAVED successfully</returns>
    Public Function SaveCorrectiveActions(ByVal correctiveActions As DataTable, Optional ByVal computerName As String = Nothing) As Boolean
        ' One SqlCommand is reused for every row, with its parameters rebuilt each pass. Only
        ' Added and Modified rows are executed; Unchanged rows build parameters but run nothing.
        ' There is no transaction: returning False or hitting an exception partway leaves earlier
        ' rows saved and accepted.
        Dim bolRet As Boolean = False
        Try

            Dim rLock As New clsRecordLock
            rLock.UserID = UserID

            Dim saveCmd As New System.Data.SqlClient.SqlCommand
            saveCmd.Connection = SystemGlobals.myDb.cnn
            saveCmd.CommandType = CommandType.StoredProcedure
            saveCmd.CommandText = "SAVE_CorrectiveAction"

            ' Calling AcceptChanges on Added or Modified rows inside this loop does not remove
            ' them from Rows, so the enumeration stays valid.
            For Each dr As DataRow In correctiveActions.Rows

                ' Reading a column of a Deleted row throws, so deleted rows are skipped entirely;
                ' nothing here deletes them from the database.
                If dr.RowState <> DataRowState.Deleted Then
                    saveCmd.Parameters.Clear()

                    ' User is lost for responses saved and synced with SyncAgent...
                    ' This places the changeTracking.LastChgUser as the user who synced instead.
                    ' (Anyone can sync)
                    ' Defaults to correct user
                    saveCmd.Parameters.AddWithValue("@UserID", UserID)

                    ' Each remaining column becomes a parameter named "@" plus the column name, so
                    ' the table's column names must match the procedure's parameters.
                    ' AssessmentQuestionID, TempID and Postfix are client-only and excluded.
                    For Each dc As DataColumn In correctiveActions.Columns
                        Select Case dc.ColumnName
                            Case "AssessmentQuestionID", "TempID", "Postfix"
                                ' do nothing
                            Case Else
                                saveCmd.Parameters.AddWithValue("@" & dc.ColumnName, dr.Item(dc.ColumnName))
                        End Select
                    Next

                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            ' The procedure must return the saved ID. An empty result converts to
                            ' 0, and 0 or a negative value aborts the whole save with False.
                            Dim caID As Integer = saveCmd.ExecuteScalar
                            If caID <= 0 Then
                                Return False
                            End If

                            ' New-ness must be read before the ID is overwritten on the next line.
                            ' Otherwise every row would look existing and get an Updated or
                            ' SignedOff lock instead of Created.
                            Dim isNew As Boolean = (SystemGlobals.NullToZero(dr("CorrectiveActionID")) = 0)
                            dr("CorrectiveActionID") = caID
                            ' Marks the row Unchanged, so saving the same table again does not
                            ' resend this row.
                            dr.AcceptChanges()

                            ' determine whether we need to send alert or not (mobile vs web)
                            If CanSendCAAlert() Then
                                CorrectiveActionAlert(caID, MessageAlertTypeFromStatus((dr("CAStatusID"))))
                            End If

                            ' Lock status depends on whether the row was new, not on its status. A
                            ' new row is always Created, even if saved as signed off; an existing
                            ' row is SignedOff or Updated.
                            If isNew Then
                                rLock.SaveRecordLock_CorrectiveAction(caID, clsRecordLock.eLockStatus.Created, computerName)
                            Else
                                If dr("CAStatusID") = eCorrectiveActionStatus.Signed_Off Then
                                    rLock.SaveRecordLock_CorrectiveAction(caID, clsRecordLock.eLockStatus.SignedOff, computerName)
                                Else
                                    rLock.SaveRecordLock_CorrectiveAction(caID, clsRecordLock.eLockStatus.Updated, computerName)
                                End If
                            End If

                    End Select

                End If

            Next

            bolRet = True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction SaveCorrectiveActions")
        End Try

        ' Stays False when any exception was caught, even if some rows were already written.
        SaveCorrectiveActions = bolRet
    End Function

#End Region

#Region "Other"

    ''' <summary>
    ''' MessageAlertTypeFromStatus never yields Reminder or Rejected; callers must pass those to
    ''' CorrectiveActionAlert explicitly.
    ''' </summary>
    Enum MessageAlertType
        Standard
        [New]
        Completed
        SignedOff
        Reminder
        Failure
        Rejected
    End Enum

    ''' <summary>
    ''' Lookup the status of the corrective action and determine what type
    ''' of message alert will be used.
    ''' </summary>
    ''' <param name="statusID">Corrective Action status ID</param>
    ''' <returns>Message alert type</returns>
    Public Function MessageAlertTypeFromStatus(ByVal statusID As Integer) As MessageAlertType
        ' Rejected and Cancelled statuses both map to Failure, not to the Rejected alert type. Any
        ' status not listed gets the Standard alert.
        Select Case statusID
            Case eCorrectiveActionStatus.Completed
                Return MessageAlertType.Completed
            Case eCorrectiveActionStatus.Signed_Off
                Return MessageAlertType.SignedOff
            Case eCorrectiveActionStatus.Failed, eCorrectiveActionStatus.Rejected, eCorrectiveActionStatus.Cancelled
                Return MessageAlertType.Failure
            Case eCorrectiveActionStatus._New, eCorrectiveActionStatus.Assigned
                Return MessageAlertType.New
            Case Else
                Return MessageAlertType.Standard
        End Select
    End Function

    ''' <summary>
    ''' Send a CA Alert...  The default is set to a NEW alert.
    ''' </summary>
    ''' <param name="intCorrectiveActionID">Corrective Action ID we're sending an alert for</param>
    ''' <param name="alertType">Type of corrective action alert message to send</param>
    ''' <returns>TRUE if alert was created and sent successfully</returns>
    Function CorrectiveActionAlert(ByVal intCorrectiveActionID As Integer, Optional ByVal alertType As MessageAlertType = MessageAlertType.New) As Boolean
        ' QRY_CorrectiveAction_Alert must return at least two tables: corrective action details
        ' first, recipients second. An alert is built only when both have rows. Returns True even
        ' when fewer than two tables come back and nothing is sent; only an exception gives False.
        Try

            Dim isReminderAlert As Boolean = (alertType = MessageAlertType.Reminder)

            Dim cmd As New System.Data.SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_CorrectiveAction_Alert"
            With cmd
                .Parameters.AddWithValue("@CorrectiveActionID", intCorrectiveActionID)
                .Parameters.AddWithValue("@IsReminderAlert", isReminderAlert)
            End With

            Dim ds As DataSet = DataFunctions.OpenDataSet(cmd, False)

            If ds.Tables.Count >= 2 Then
                Dim caTable As DataTable = ds.Tables(0)
                Dim userTable As DataTable = ds.Tables(1)

                If caTable.Rows.Count > 0 And userTable.Rows.Count > 0 Then

                    Dim alert As New clsActiveAlert
                    alert.FormatSendTo(userTable)

                    Dim caDataRow As DataRow = caTable.Rows(0)
                    ' Every alert starts with the shared body from DefaultMessageBody. Each branch
                    ' appends its own lines and a link to the edit page.
                    Dim sb As New StringBuilder(DefaultMessageBody(intCorrectiveActionID, caDataRow))

                    Dim configFunctions As New clsConfig()

                    ' The link is the BaseURL setting joined directly to the edit path with no
                    ' separator; for ID 42 it ends in
                    ' "CorrectiveActions/CorrectiveAction/Edit/42". BaseURL therefore needs its
                    ' own trailing slash.
                    If alertType = MessageAlertType.Completed Then
                        alert.Subject = "Corrective Action [" & caDataRow("CAStatus") & "]: " & caDataRow("CATitle")
                        sb.AppendLine("Action taken       : " & caDataRow("ActionTaken"))
                        sb.AppendLine("Completed by       : " & caDataRow("CompletedByUser"))
                        sb.AppendLine(configFunctions.GetSetting(clsConfig.eOptionID.BaseURL) & "CorrectiveActions/CorrectiveAction/Edit/" & intCorrectiveActionID.ToString())
                        alert.Message = sb.ToString
                    ElseIf alertType = MessageAlertType.SignedOff Then
                        alert.Subject = "Corrective Action [" & caDataRow("CAStatus") & "]: " & caDataRow("CATitle")
                        sb.AppendLine("Signed-off By       : " & caDataRow("UserName"))
                        sb.AppendLine(configFunctions.GetSetting(clsConfig.eOptionID.BaseURL) & "CorrectiveActions/CorrectiveAction/Edit/" & intCorrectiveActionID.ToString())
                        alert.Message = sb.ToString
                    ElseIf alertType = MessageAlertType.Reminder Then
                        alert.Subject = "Reminder for Corrective Action [" & caDataRow("CAStatus") & "]: " & caDataRow("CATitle")
                        sb.AppendLine(configFunctions.GetSetting(clsConfig.eOptionID.BaseURL) & "CorrectiveActions/CorrectiveAction/Edit/" & intCorrectiveActionID.ToString())
                        alert.Message = sb.ToString
                    ElseIf alertType = MessageAlertType.Failure Then
                        ' Only Failure alerts show the status in upper case in the subject.
                        alert.Subject = "Corrective Action [" & caDataRow("CAStatus").ToString().ToUpper() & "]: " & caDataRow("CATitle") ' changed CA Failed to CA FAILED (when failed)
                        sb.AppendLine(configFunctions.GetSetting(clsConfig.eOptionID.BaseURL) & "CorrectiveActions/CorrectiveAction/Edit/" & intCorrectiveActionID.ToString())
                        alert.Message = sb.ToString
                    ElseIf alertType = MessageAlertType.Standard Then
                        alert.Subject = "Corrective Action [" & caDataRow("CAStatus").ToString() & "]: " & caDataRow("CATitle")
                        sb.AppendLine(configFunctions.GetSetting(clsConfig.eOptionID.BaseURL) & "CorrectiveActions/CorrectiveAction/Edit/" & intCorrectiveActionID.ToString())
                        alert.Message = sb.ToString
                    ElseIf alertType = MessageAlertType.Rejected Then
                        alert.Subject = "Corrective Action [" & caDataRow("CAStatus").ToString() & "]: " & caDataRow("CATitle")
                        sb.AppendLine("Rejected By       : " & caDataRow("UserName"))
                        sb.AppendLine(configFunctions.GetSetting(clsConfig.eOptionID.BaseURL) & "CorrectiveActions/CorrectiveAction/Edit/" & intCorrectiveActionID.ToString())
                        alert.Message = sb.ToString
                    Else
                        ' Reached for the New type, which is also the parameter's default.
                        alert.Subject = "New Corrective Action: " + caDataRow("CATitle")
                        sb.AppendLine(configFunctions.GetSetting(clsConfig.eOptionID.BaseURL) & "CorrectiveActions/CorrectiveAction/Edit/" & intCorrectiveActionID.ToString())
                        alert.Message = sb.ToString
                    End If

                    ' Sends only after FormatSendTo has filled recipients from the second result
                    ' table.
                    alert.CreateAlert()
                End If

                ' always mark the notification as sent
                cmd.CommandText = "UP_CorrectiveAction_NotificationSent"
                ' Reuses the same command and parameters, so the update procedure receives both
                ' @CorrectiveActionID and @IsReminderAlert. It runs whenever two tables came back,
                ' even if no alert was created.
                cmd.ExecuteNonQuery()
            End If

            Return True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction CorrectiveActionAlert")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Formats the UTC offset ("-07:00", for example)
    ''' </summary>
    ''' <param name="utcOffset">UTC offset in fractional hours</param>
    Private Function FormatUTCOffset(utcOffset As Double) As String
        ' Negative spans give negative Hours and Minutes, so the sign comes from the input and
        ' Math.Abs strips it from the parts. Examples: -7 gives "UTC-07" (minutes are omitted when
        ' zero), 5.5 gives "UTC+05:30", and -3.5 gives "UTC-03:30".
        Dim timeSpan As New TimeSpan(utcOffset * TimeSpan.TicksPerHour)

        Dim sign As String = If(utcOffset >= 0, "+", "-")

        Dim minutesPart As String = If(timeSpan.Minutes = 0, "", ":" & Math.Abs(timeSpan.Minutes).ToString().PadLeft(2, "0"c))

        Return "UTC" & sign & Math.Abs(timeSpan.Hours).ToString().PadLeft(2, "0"c) & minutesPart
    End Function

    ''' <summary>
    ''' Create a message body for Corrective Action.
    ''' </summary>
    ''' <param name="correctiveActionID">Corrective Action ID shown in the message</param>
    ''' <param name="dr">Data Row that contains all the corrective action information</param>
    Private Function DefaultMessageBody(correctiveActionID As Integer, dr As DataRow) As String

        ' Labels are padded so the values line up in plain text. The time-zone suffix goes after
        ' both date lines and only when UTCOffset is not null. Dates are turned into text by
        ' implicit conversion.
        Dim sb As New StringBuilder

        Dim tzInfo As String = ""
        If Not IsDBNull(dr("UTCOffset")) Then
            tzInfo = " (" & FormatUTCOffset(dr("UTCOffset")) & ")"
        End If

        sb.AppendLine("CA No.             : " & correctiveActionID.ToString)
        sb.AppendLine("Status             : " & dr("CAStatus"))
        ' The subtitle is shown in parentheses after the reason only when it is present.
        sb.AppendLine("Reason             : " & dr("CAReason") & IIf(SystemGlobals.IsNull(dr("CASubTitle")), "", " (" & dr("CASubTitle") & ")"))
        sb.AppendLine("Action required    : " & dr("CARequired"))
        sb.AppendLine("Date logged        : " & dr("DateLogged") & tzInfo)
        ' Escalation and priority lines are left out entirely when their values are null.
        If Not SystemGlobals.IsNull(dr("EscalationLevel")) Then sb.AppendLine("Escalation level   : " & dr("EscalationLevel"))
        If Not SystemGlobals.IsNull(dr("PriorityLevel")) Then sb.AppendLine("Priority           : " & dr("PriorityLevel"))
        sb.AppendLine("Deadline date      : " & dr("DateDeadline") & tzInfo)

        Return sb.ToString()
    End Function


    ''' <summary>
    ''' Creates a Related Corrective Action
    ''' </summary>
    ''' <param name="intOriginalCorrectiveActionID">Corrective Action ID from the original record</param>
    ''' <returns>Corrective Action ID from the created related record</returns>
    Function CreateRelatedCA(ByVal intOriginalCorrectiveActionID As Integer) As Integer
        ' Copies a corrective action through APP_CorrectiveAction_Copy under this instance's user
        ' and returns the ID the procedure returns. Returns 0 if the call throws or returns no
        ' value.
        Dim intCorrectiveActionID As Integer = 0
        Try
            Dim cmd As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "APP_CorrectiveAction_Copy"
            cmd.Parameters.AddWithValue("@CorrectiveActionID", intOriginalCorrectiveActionID)
            cmd.Parameters.AddWithValue("@UserID", UserID)

            intCorrectiveActionID = cmd.ExecuteScalar()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction CreateRelatedCA")
        End Try

        CreateRelatedCA = intCorrectiveActionID
    End Function

    ''' <summary>
    ''' NullToZero turns a missing row into 0, and an exception also leaves 0, so callers cannot
    ''' tell an unknown ID from a failed query.
    ''' </summary>
    Function GetCorrectiveActionStatus(ByVal intCorrectiveActionID As Integer) As Integer
        Dim status As Integer
        Try
            Dim cmd As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_CorrectiveAction_GetCAStatusID"
            cmd.Parameters.AddWithValue("@CorrectiveActionID", intCorrectiveActionID)
            status = SystemGlobals.NullToZero(cmd.ExecuteScalar())
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction GetCorrectiveActionStatus", eErrorLevel.Medium)
        End Try
        Return status
    End Function

    ''' <summary>
    ''' Returns True whenever the procedure ran without throwing; the number of affected rows is not
    ''' checked.
    ''' </summary>
    Function DeleteCorrectiveAction(ByVal intCorrectiveActionID As Integer) As Boolean
        Dim bolStatus As Boolean = False
        Try
            Dim cmd As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_CorrectiveAction_Delete"
            cmd.Parameters.AddWithValue("@CorrectiveActionID", intCorrectiveActionID)
            cmd.Parameters.AddWithValue("@UserID", UserID)
            cmd.ExecuteNonQuery()

            bolStatus = True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction DeleteCorrectiveAction", eErrorLevel.Medium)
        End Try
        Return bolStatus
    End Function

    ''' <summary>
    ''' Update Multiple corrective actions with the given information.
    ''' </summary>
    ''' <param name="intCAStatusID">Corrective Action status ID</param>
    ''' <param name="strActionTaken">Taken to address corrective action</param>
    ''' <param name="strComments">Resolution comments about the corrective action</param>
    ''' <param name="strCAUpdateList">List of Corrective Action IDs that will be updated</param>
    ''' <returns>TRUE if successfully, false otherwise</returns>
    Public Function UpdateMultipleCorrectiveAction(ByVal intCAStatusID As Integer, ByVal strActionTaken As String, _
        ByVal strComments As String, ByVal strCAUpdateList As String, _
        Optional ByVal computerName As String = Nothing) As Boolean
        ' strCAUpdateList is a CSV of IDs. It goes to the procedure as a single @CAList value and
        ' is split again on the client for record locks. Unlike SaveCorrectiveActions, this path
        ' sends no alerts. computerName falls back to this machine's name.
        Dim bolStatus As Boolean = False

        Try

            If computerName Is Nothing Then
                computerName = My.Computer.Name
            End If

            Dim cmd As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "UP_CorrectiveAction_Multiple"

            cmd.Parameters.AddWithValue("@CAStatusID", intCAStatusID)
            cmd.Parameters.AddWithValue("@ActionTaken", strActionTaken)
            cmd.Parameters.AddWithValue("@Comments", strComments)
            cmd.Parameters.AddWithValue("@CAList", strCAUpdateList)

            ' depending on what status is being saved we will add the current date and time into one of our fields
            If intCAStatusID = eCorrectiveActionStatus.Failed Then
                cmd.Parameters.AddWithValue("@DateFailed", DateTime.Now)
            End If
            ' Only one of these blocks can match, because the status is a single value. Failed
            ' adds only a date, while Completed and Signed_Off also send user and machine. Any
            ' other status sends no timestamp parameters. DateTime.Now is the client's local time.
            If intCAStatusID = eCorrectiveActionStatus.Completed Then
                cmd.Parameters.AddWithValue("@DateCompleted", DateTime.Now)
                cmd.Parameters.AddWithValue("@Completed_UserID", UserID)
                cmd.Parameters.AddWithValue("@Completed_MachineName", computerName)
            End If
            If intCAStatusID = eCorrectiveActionStatus.Signed_Off Then
                cmd.Parameters.AddWithValue("@DateSignedOff", DateTime.Now)
                cmd.Parameters.AddWithValue("@SignOff_UserID", UserID)
                cmd.Parameters.AddWithValue("@SignOff_MachineName", computerName)
            End If

            cmd.ExecuteNonQuery()
            cmd = Nothing

            'update corrective action record lock table for every item that was updated (CSV string)
            Dim rLock As New clsRecordLock
            rLock.UserID = UserID

            'need to first convert the eCorrectiveActionStatus to the proper eLockStatus 
            Dim eStatus As clsRecordLock.eLockStatus
            ' This mapping keys on the target status, so _New gives Created; SaveCorrectiveActions
            ' instead chooses Created by whether the row was new.
            Select Case intCAStatusID
                Case eCorrectiveActionStatus._New
                    eStatus = clsRecordLock.eLockStatus.Created
                Case eCorrectiveActionStatus.Signed_Off
                    eStatus = clsRecordLock.eLockStatus.SignedOff
                Case Else
                    eStatus = clsRecordLock.eLockStatus.Updated
            End Select

            ' Each CSV entry is passed as it stands. The bulk update has already run, so an
            ' exception in this loop returns False even though the statuses changed.
            For Each i As String In LocalizationFunctions.FromCSV(strCAUpdateList, True)
                rLock.SaveRecordLock_CorrectiveAction(i, eStatus, computerName)
            Next

            bolStatus = True

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction UpdateMultipleCorrectiveAction", eErrorLevel.Medium)
        End Try

        UpdateMultipleCorrectiveAction = bolStatus

    End Function

    ''' <summary>
    ''' Asks QRY_PriorityLevel_DeadlineDate for the deadline of a priority measured from
    ''' dteCurrentDate. If the call throws, the uninitialised Date (Date.MinValue) is returned.
    ''' </summary>
    Function GetCorrectiveActionDeadline(ByVal intPriority As Integer, ByVal dteCurrentDate As Date) As Date
        Dim dteDeadlineDate As Date
        Try
            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = SystemGlobals.myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_PriorityLevel_DeadlineDate"
            cmd.Parameters.AddWithValue("@Priority", intPriority)
            cmd.Parameters.AddWithValue("@CurrentDate", dteCurrentDate)
            ' An empty result converts to Date.MinValue; a DBNull result throws and is logged,
            ' also leaving Date.MinValue.
            dteDeadlineDate = cmd.ExecuteScalar()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsCorrectiveAction GetCorrectiveActionDeadline", eErrorLevel.Medium)
        End Try

        GetCorrectiveActionDeadline = dteDeadlineDate
    End Function

#End Region

End Class
