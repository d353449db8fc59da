' Builds, queues and delivers e-mail alerts for the QC system. Report and notification routines
' fill the shared SendTo, SendCC, Subject, Message and Attachments fields and call CreateAlert,
' which saves one notification row through a stored procedure. SendPendingAlerts later reads the
' pending rows, reloads the same fields from each row and calls SendEmail, which delivers over
' SMTP using settings from myReg, then reports success or failure so the database decides on
' retries. Scheduling helpers work out the next hourly, daily, weekly or interval run from
' timestamps in myReg, and the batch routines write those timestamps back when they finish. Every
' routine reuses the same fields, so calls on one instance must not overlap, and each builder sets
' the fields just before CreateAlert or SendEmail and clears Attachments afterwards.
Imports System.Net.Mail
Imports C1.C1Report
Imports System.IO

Public Class clsActiveAlert

	''' <summary>
	''' Sender address. SendPendingAlerts fills it from each pending row, or from Alert_SendFrom
	''' when the row has none, before SendEmail builds the MailMessage from it.
	''' </summary>
	Public SendFrom As String
	''' <summary>
	''' Comma-delimited recipient list. CreateAlert queues nothing while it is empty, and
	''' FormatSendTo builds it from a table of users.
	''' </summary>
	Public SendTo As String
	''' <summary>
	''' Optional comma-delimited copy list. SendEmail splits it on commas and trims each entry
	''' before adding it to the message's CC collection.
	''' </summary>
	Public SendCC As String 'id 6935
	Public Subject As String
	Public Message As String
	''' <summary>
	''' User ID passed to the stored procedures as the acting user. When a notification setup has
	''' DoNotFilter set, it also replaces the recipient's own ID as the report filter user.
	''' </summary>
	Public AlertUserID As Integer = 0
    ''' <summary>
    ''' VB Collection of attachments, each either a file path String or a MemoryStream such as a
    ''' NamedMemoryStream. The Collection is 1-based, so CreateAlert's Item(1) is the first entry;
    ''' CreateAlert stores only that entry, while SendEmail attaches every valid one. SendEmail
    ''' clears the collection in its Finally block, and other callers clear it themselves after
    ''' CreateAlert.
    ''' </summary>
    Public Attachments As New Collection()

    ''' <summary>
    ''' Shared configuration reader used by ExportQcSummaryReport, CreatePeriodAlerts and several
    ''' batch routines; SendEmail, CreateDailyAlerts and some others create their own clsConfig
    ''' instead.
    ''' </summary>
    Private myConfig As New clsConfig() 'id 10040

	'**********************************************************
	'NB Messages only work in handling comma separated lists
	'fn formats email strings from the Lanvalor User table into a string delimited by commas. Necessary for Sendto.		
	'**********************************************************

#Region "Setup Alerts"
	'changes since v2.01 - converted from dataview to datatable for v3.0

	'id 3111 07-07-09 updated routine to allow for null and blank email addresses
	Public Sub FormatSendTo(dtUsers As DataTable)
		Try
			' Rows whose Email is null are dropped first. Each remaining Email value may hold
			' several comma-separated addresses, so FromCSV splits it, SelectMany flattens all the
			' pieces into one sequence and ToCSV joins them with commas. If anything throws, the
			' assignment never happens and SendTo keeps its previous value.
			SendTo = LocalizationFunctions.ToCSV(dtUsers.AsEnumerable().Where(Function(row) Not IsNull(row("Email"))).SelectMany(Function(row) LocalizationFunctions.FromCSV(ConvString(row("Email")), True)), ",")
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert FormatSendTo", eErrorLevel.Medium)
		End Try

	End Sub

	'fn sends an e-mail based on the properties passed to it. Returns true or false.
	Public Function CreateAlert() As Boolean 'added sendFrom v1.0.12
		' Starts False and becomes True only when the procedure returns a positive scalar. An
		' empty SendTo or Subject, an exception, or a zero or negative result all report failure.
		Dim blnret As Boolean = False
		Try
			' Exit Try jumps past the Catch straight to the Return, giving False without touching
			' the database.
			If SendTo = "" Then Exit Try
			If Subject = "" Then Exit Try

			' Nothing is sent here. SAVE_Notification stores the fields as a notification row, and
			' SendPendingAlerts reads rows back later using matching column names (SendFrom,
			' SendTo, SendCC, Subject, MessageBody, AttachmentTitle, Attachment) and delivers
			' them.
			Dim cmd As New SqlClient.SqlCommand
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "SAVE_Notification"

				'if sendfrom isn't blank then use it otherwise it will default to the default e-mail address
				If SendFrom <> "" Then .Parameters.AddWithValue("@SendFrom", SendFrom)

				.Parameters.AddWithValue("@SendTo", SendTo)
				'id 6935
				If SendCC <> "" Then .Parameters.AddWithValue("@SendCC", SendCC)
				.Parameters.AddWithValue("@Subject", Subject)
				If Message <> "" Then .Parameters.AddWithValue("@MessageBody", Message)
				' Only the first attachment is stored. Its bytes are copied now, which is why
				' callers can delete a temporary file as soon as this call returns. A path is read
				' with File.ReadAllBytes and a stream with ToArray, so a missing file throws and
				' the alert is not queued.
				If Attachments.Count > 0 Then
					Dim attachment As Object = Attachments.Item(1)
					Dim buff As Byte() = AttachmentGetBytes(attachment)
					Dim attachmentName As String = AttachmentGetName(attachment)


					.Parameters.AddWithValue("@AttachmentTitle", attachmentName)
					.Parameters.AddWithValue("@Attachment", buff)
				End If


				'run command - and assume failed

				If CInt(.ExecuteScalar) > 0 Then
					' CInt turns an empty result (Nothing) into 0, which leaves the result False.
					' A database null makes CInt throw, and the Catch handles it, also leaving
					' False.
					blnret = True
				End If 'successful
			End With 'cmd

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert CreateAlert", eErrorLevel.High)
		End Try

		Return blnret

	End Function

	''' <summary>
	''' Runs UP_Notification_Resend for the given notification as AlertUserID. Returns True when the
	''' procedure reports at least one affected row, and False on zero rows or any exception.
	''' </summary>
	Public Function Resend(notificationId As Integer) As Boolean

		Try
			Using cmd As New SqlClient.SqlCommand("UP_Notification_Resend", myDb.cnn) With {.CommandType = CommandType.StoredProcedure}
				cmd.Parameters.AddWithValue("@UserID", AlertUserID)
				cmd.Parameters.AddWithValue("@NotificationID", notificationId)
				Return cmd.ExecuteNonQuery() > 0
			End Using
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert Resend", eErrorLevel.High)
			Return False
		End Try
	End Function

	''' <summary>
	''' Delivers the current fields over SMTP at once, bypassing the queue. Returns True only when
	''' Send completes; a missing SMTP server setting or any exception gives False. Attachments is
	''' emptied on every exit, so a repeat call needs its attachments added again.
	''' </summary>
	Public Function SendEmail() As Boolean

		' The matching Hourglass(False) after the Try runs on every path, because both exception
		' types are caught inside it.
		Hourglass(True)

		Try
			SendEmail = False
			' Without an Alert_SmtpServer registry value nothing is sent and the function returns
			' False.
			If IsNull(myReg.GetValue("Alert_SmtpServer")) Then
				Exit Try
			End If

			' In debug mode the recipient is replaced with a fixed test address, and the
			' replacement stays in SendTo after the call.
			If blnDebug Then SendTo = "debug@mail.example" ' provide your email.

			' This MailMessage constructor parses the To argument as a comma-separated address
			' list, which is why FormatSendTo joins addresses with commas.
			Using Msg As New MailMessage(SendFrom, SendTo, Subject, Message)
				If Not IsNull(SendCC) Then
					'id 6935
					For Each cc As String In SendCC.Split(",")
						Msg.CC.Add(cc.Trim)
					Next
				End If
				Msg.IsBodyHtml = False

                Dim cfg As New clsConfig() 'id 10040

                ' A footer setting of "0" means no footer. Any other value is appended after a
                ' blank line, and the change is written into the Message field itself before the
                ' body is built.
                If cfg.GetSetting(clsConfig.eOptionID.AlertFooterText) <> "0" Then Message += vbCrLf & vbCrLf & cfg.GetSetting(clsConfig.eOptionID.AlertFooterText)

                ' The product footer with the current year is added after another blank line,
                ' unless the option to hide it is on.
                If cfg.GetBooleanSetting(clsConfig.eOptionID.AlertCopyrightFooterIsHidden) Then

                    Msg.Body = Message
                Else

                    Msg.Body = Message & vbCrLf & vbCrLf & "Powered by Lanvalor Active Alerts (c) RentaRio Software Limited " & Date.Today.Year

                End If

				' Entries that fail AttachmentIsValid are skipped silently. A NamedMemoryStream is
				' attached with its Name as the file name; any other entry goes through CStr and
				' is attached as a file path.
				For Each attachment As Object In Attachments
					If Not AttachmentIsValid(attachment) Then Continue For

					Dim ms As NamedMemoryStream = TryCast(attachment, NamedMemoryStream)
					If ms IsNot Nothing Then
						Msg.Attachments.Add(New Attachment(ms, ms.Name))
					Else
						Msg.Attachments.Add(New Attachment(CStr(attachment)))
					End If


				Next

				'replaced code (v2.02)
				Using SmtpMail As New SmtpClient(CStr(myReg.GetValue("Alert_SmtpServer")))

					' There are three cases. Default credentials are used when
					' Alert_SmtpDefaultCred is True. When it is False and Alert_SmtpAuth is True,
					' the user name and decrypted password are used. When both are False, the
					' client keeps its own credential settings.
					If myReg.GetValue("Alert_SmtpDefaultCred") = False Then
						If myReg.GetValue("Alert_SmtpAuth") = True Then
							SmtpMail.UseDefaultCredentials = False

							'v2.0.31
							SmtpMail.Credentials = New Net.NetworkCredential(CStr(myReg.GetValue("Alert_SmtpUser")), DecryptText(CStr(myReg.GetValue("Alert_SmtpPwd"))))
						End If
					Else
						SmtpMail.UseDefaultCredentials = True
					End If

					'10-02-09 Adapted for setting SMTP timeout. rw3211
					Dim timeout As Integer = NullToZero(myReg.GetValue("Alert_SmtpTimeout"))
					If timeout = 0 Then
						timeout = 30
					End If
					SmtpMail.Timeout = timeout * 1000 'From seconds to milliseconds.
					SmtpMail.Send(Msg)
				End Using

			End Using 'msg

			' Reached only after Send returns without throwing.
			SendEmail = True

		Catch smtpEx As SmtpException
            ' SMTP failures are logged apart from other errors, with the subject and recipients
            ' included so a failed delivery can be traced. Both catch paths leave the result
            ' False.
            ErrLog.WriteToErrLog(smtpEx, "clsActiveAlert.SendEmail SmtpException Subject: " & Subject & " SendTo: " & SendTo, eErrorLevel.High)
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert.SendEmail Subject: " & Subject & " SendTo: " & SendTo, eErrorLevel.High)
		Finally
			' Runs on success and failure alike, so every SendEmail call consumes the caller's
			' attachment collection.
			If Attachments.Count > 0 Then Attachments.Clear()

		End Try

		Hourglass(False)

	End Function

	''' <summary>
	''' A path is valid only if the file exists at this moment. A MemoryStream is valid only if its
	''' Length is above zero. Anything else, Nothing included, is invalid.
	''' </summary>
	Private Function AttachmentIsValid(attachment As Object) As Boolean
		If TypeOf attachment Is String Then
			Return IO.File.Exists(DirectCast(attachment, String))
		Else
			Dim ms As MemoryStream = TryCast(attachment, MemoryStream)
			If ms IsNot Nothing Then
				Return ms.Length > 0
			End If
		End If
		Return False
	End Function
	''' <summary>
	''' Returns the raw content CreateAlert stores. A path is resolved to a full path and read
	''' whole. A MemoryStream is copied with ToArray, which takes the whole buffer whatever the
	''' current Position. Any other type gives Nothing.
	''' </summary>
	Private Function AttachmentGetBytes(attachment As Object) As Byte()
		If TypeOf attachment Is String Then
			Return IO.File.ReadAllBytes(New FileInfo(DirectCast(attachment, String)).FullName)
		ElseIf TypeOf attachment Is MemoryStream Then
			Return DirectCast(attachment, MemoryStream).ToArray()
		End If
		Return Nothing
	End Function
	''' <summary>
	''' Gives the title stored with the attachment: the bare file name for a path, the stream's Name
	''' for a NamedMemoryStream, or the fixed text "MemoryAttachment" for any other MemoryStream.
	''' The NamedMemoryStream test comes before the MemoryStream test, so a named stream that is
	''' also a MemoryStream keeps its name.
	''' </summary>
	Private Function AttachmentGetName(attachment As Object) As String
		If TypeOf attachment Is String Then
			Return New IO.FileInfo(DirectCast(attachment, String)).Name
		ElseIf TypeOf attachment Is NamedMemoryStream Then
			Return DirectCast(attachment, NamedMemoryStream).Name
		ElseIf TypeOf attachment Is MemoryStream Then
			Return "MemoryAttachment"
		End If
		Return Nothing
	End Function

#End Region

#Region "Send Pending Alerts"
	''' <summary>
	''' Initiate send of pending alerts
	''' </summary>
	''' <returns>True if successful</returns>
	Public Function SendPendingAlerts() As Boolean

		' Delivers every pending notification returned by QRY_Notification_Pending. Each row is
		' loaded into the shared fields, sent with SendEmail, and reported back through
		' UP_Notification_Sent, which decides whether a failure is retried. The progress log in sb
		' goes to the event log at the end.
		Try
			' The connection is opened only if it is fully closed. If opening fails, the run ends
			' with False before anything is read.
			If myDb.cnn.State = ConnectionState.Closed Then
				If Not myDb.OpenConnection() Then
					Return False
				End If
			End If
			Dim sb As New Text.StringBuilder
			sb.AppendLine("Sending alerts: " & Now())

			Dim cmd As New SqlClient.SqlCommand With {
				.Connection = myDb.cnn,
				.CommandType = CommandType.StoredProcedure,
				.CommandText = "QRY_Notification_Pending"}

			Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)
			' Counts rows processed, whether or not each was delivered. It drives both the per-row
			' progress line and the final count message.
			Dim lngCount As Integer = 0

			For Each dr As DataRow In dt.Rows
				sb.AppendLine("Sending alert " & lngCount + 1 & " of " & dt.Rows.Count)
				' A row without a sender falls back to the Alert_SendFrom registry value.
				If IsNull(dr("SendFrom")) Then
					SendFrom = CStr(myReg.GetValue("Alert_SendFrom"))
				Else
					SendFrom = CStr(dr("SendFrom"))
				End If
				' SendTo is cast with CStr. SendCC below is concatenated onto an empty string
				' instead, which turns a database null into an empty string rather than failing
				' the conversion.
				SendTo = CStr(dr("SendTo"))
				'id 6935
				SendCC = "" & dr("SendCC")
				Subject = CStr(dr("Subject"))
				Message = CStr(dr("MessageBody"))

                'id 10040
                Attachments.Clear()

                ' Attachments was cleared just above, so nothing from an earlier row or an earlier
                ' call rides along. The stored bytes are wrapped in a NamedMemoryStream titled
                ' with the stored file name, and a zero-length attachment is dropped rather than
                ' sent.
                If Not IsNull(dr("Attachment")) Then
                    Dim AttachmentTitle As String = ConvString(dr("AttachmentTitle"))
                    Dim Attachment As Byte() = DirectCast(dr("Attachment"), Byte())
                    Dim ms As New NamedMemoryStream(AttachmentTitle, Attachment)
                    If AttachmentIsValid(ms) Then
                        Attachments.Add(ms)
                        sb.AppendLine("File attached to alert: " & ms.Name)
                    End If
                End If

                Dim cmdUpdate As New SqlClient.SqlCommand
                With cmdUpdate
                    .Connection = myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "UP_Notification_Sent"

                    .Parameters.AddWithValue("@NotificationID", dr("NotificationID"))

                    ' @AlertFailed is an output the procedure sets after recording the outcome. It
                    ' is read only on the failure path below.
                    .Parameters.Add("@AlertFailed", SqlDbType.Bit).Direction = ParameterDirection.Output

                    ' SendEmail empties Attachments in its Finally block, so nothing from this row
                    ' stays attached afterwards.
                    If SendEmail() Then

						.Parameters.AddWithValue("@Failed", False)
                        .ExecuteNonQuery()
                        sb.AppendLine("New alert sent to: " & SendTo)

                    Else

						.Parameters.AddWithValue("@Failed", True)

						.ExecuteNonQuery()
						' False means the procedure kept the notification and the log says it will
						' be retried. True produces a plain failure line and, if a monitor address
						' is configured, a copy to that address.
						If .Parameters("@AlertFailed").Value = False Then
							sb.AppendLine("Failed to send alert sent to: " & SendTo & vbCrLf & "E-mail will be retried on next send")
						Else
							sb.AppendLine("Failed to send alert sent to: " & SendTo)
							' The copy goes straight through SendEmail, not the queue. SendTo,
							' Subject and Message are overwritten here, but the next row reloads
							' every field. The failed send already cleared Attachments, so the
							' copy carries no attachment.
							If Not IsNull(myReg.GetValue("Alert_MonitorEmail")) Then
								Dim originalRecipient As String = SendTo
								SendTo = CStr(myReg.GetValue("Alert_MonitorEmail"))
								Subject = "ALERT FAILURE: " & Subject
								Message = "Original recipients: " & originalRecipient & vbCrLf & "Original message:" & vbCrLf & Message
								SendEmail()
							End If
						End If
					End If
                End With 'cmdUpdate
				lngCount += 1
			Next

			dt.Dispose()

			sb.AppendLine("Finished sending alerts: " & Now())
			' Recorded after the loop, so GetNextSendDate measures the next interval from the end
			' of this run. An exception before this line leaves the old timestamp in place.
			myReg.SetValue("Alert_LastChecked", Date.Now, True)

			' Interactive runs always show a count box and write the log. A service run writes to
			' the event log only when at least one row was processed, so idle polling leaves no
			' entries.
			If Not IsService Then
				If lngCount > 0 Then
					MessageBox.Show(lngCount & " alert(s) sent!", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
				Else
					MessageBox.Show("No alerts to send!", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
				End If
				ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)
				Return True
			Else
                If lngCount > 0 Then ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)

			End If

            Return True

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert.SendPendingAlerts", eErrorLevel.High)
			Return False
		End Try
	End Function

	''' <summary>
	''' Gives the next time pending notifications should be sent: Alert_LastChecked plus
	''' Alert_CheckEvery units, where Alert_CheckInterval 0 means minutes and 1 means hours. For
	''' example, a last check at 10:00 with CheckEvery 15 and interval 0 gives 10:15. A CheckEvery
	''' of zero returns Nothing, the minimum DateTime. A run that has never been recorded returns
	''' Now, so it is due at once.
	''' </summary>
	Public Function GetNextSendDate() As DateTime

		Try
			Dim lngCheckEvery As Integer = NullToZero(myReg.GetValue("Alert_CheckEvery"))
			If lngCheckEvery = 0 Then Return Nothing
			Dim dteLastChecked As Object = myReg.GetValue("Alert_LastChecked")
			If dteLastChecked = Nothing Then Return Now()
			Dim dteTemp As DateTime = dteLastChecked

			Select Case CInt(NullToZero(myReg.GetValue("Alert_CheckInterval")))
				Case 0 'minutes
					Return dteTemp.AddMinutes(lngCheckEvery)

				Case 1 'hours
					Return dteTemp.AddHours(lngCheckEvery)

			End Select

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert GetNextSendDate", eErrorLevel.Medium)
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Lists recent notifications for AlertUserID through QRY_Notification_ListRecent, optionally
	''' narrowed to one notification ID. Errors are logged and return Nothing, so callers must check
	''' for it.
	''' </summary>
	Public Function GetRecentEntries(Optional notificationId As Integer? = Nothing) As DataTable
		Try
			Using cmd As New SqlClient.SqlCommand("QRY_Notification_ListRecent", myDb.cnn) With {.CommandType = CommandType.StoredProcedure}
				cmd.Parameters.AddWithValue("@UserID", AlertUserID)
				cmd.Parameters.AddWithValue("@NotificationID", notificationId)
				Return DataFunctions.OpenDataTable(cmd)
			End Using

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert GetRecentEntries", eErrorLevel.Medium)
			Return Nothing
		End Try

	End Function

	'fn added v2.01 to handle daily, weekly and monthly summary reports
	Public Function GetNextDaily() As DateTime

		Try
			' Alert_DailyAlertTime is added as minutes after midnight, so 510 means 08:30 today.
			' If daily alerts have never run, that time today is returned even when it has passed,
			' which makes them due now.
			Dim intAlertHour As Integer = NullToZero(myReg.GetValue("Alert_DailyAlertTime"))
			Dim dteNextAlert As DateTime = Date.Today.AddMinutes(intAlertHour)
			Dim dteLastChecked As Object = myReg.GetValue("Alert_LastCheckedDaily")
			If dteLastChecked = Nothing Then Return dteNextAlert
			Dim dteLastSent As Date = CDate(dteLastChecked)
			' Round-tripping through ToShortDateString and CDate drops the time of day from the
			' last run.
			Dim dteShortDate As Date = CDate(dteLastSent.ToShortDateString)
			' When the last daily run is dated today or later, the next run is the same minute
			' offset on the following day; for example, a run today at 08:31 with 510 gives
			' tomorrow at 08:30. Otherwise today's time is returned, which counts as due once the
			' clock has passed it.
			If dteShortDate >= Date.Today Then 'already sent but may run again
				dteNextAlert = dteShortDate.AddDays(1).AddMinutes(intAlertHour)
				Return dteNextAlert 'send next date
			End If
			Return dteNextAlert 'if we get here it hasn't yet reached the send time so return the send time

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert DailyAlertDue", eErrorLevel.Medium)
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Finds the next weekly run. It starts from the day after the last weekly run at the
	''' Alert_DailyAlertTime offset, then moves forward a day at a time until DayOfWeek matches
	''' Alert_Weekday, where 0 is Sunday and 6 is Saturday. If weekly alerts never ran, today's time
	''' is returned so they are due now.
	''' </summary>
	Public Function GetNextWeekly() As DateTime

		Try
			Dim intAlertHour As Integer = NullToZero(myReg.GetValue("Alert_DailyAlertTime"))
			Dim dteWeeklySend As Date = Date.Today.AddMinutes(intAlertHour)
			Dim dteLastChecked As Object = myReg.GetValue("Alert_LastCheckedWeekly")
			If dteLastChecked = Nothing Then Return dteWeeklySend ' if never run then send
			Dim dteShortDate As Date = CDate(CDate(dteLastChecked).ToShortDateString)

			'find next date likely is a day but may change to weekly so use while
			'reports expects weeks to start on sunday
			'set date to next day
			dteWeeklySend = dteShortDate.AddDays(1).AddMinutes(intAlertHour)
			Dim intWeekday As Integer = NullToZero(myReg.GetValue("Alert_Weekday"))
			' For example, a last run on a Wednesday with Alert_Weekday 1 starts the search on
			' Thursday and stops on the following Monday. A last run on a Monday with weekday 1
			' gives the Monday a week later, because the search starts the next day.
			While dteWeeklySend.DayOfWeek <> intWeekday
				dteWeeklySend = dteWeeklySend.AddDays(1)
			End While
			Return dteWeeklySend

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert GetNextWeekly", eErrorLevel.Medium)
			Return Nothing
		End Try

	End Function

	'updated v2.01. Send daily alerts, including summary reports. Originally scheduled based in supplier daily alerts

	'changes since v1.0.18 
	'id 9077 2/4/17 Change to only get AssessmentID where specified
	Private Function CreateDailyAlerts() As Boolean
		' Builds the once-a-day alerts and queues them with CreateAlert: supplier QC reports
		' covering the previous day, assessment expiry notices to notification groups and
		' individual users, and finally the QAS specification cleanup. CreatePeriodAlerts calls it
		' after a scheduled daily run, and it stamps Alert_LastCheckedDaily, which GetNextDaily
		' reads.
		Try
			If myDb.cnn.State = ConnectionState.Closed Then
				If Not myDb.OpenConnection() Then
					Return False
				End If
			End If

			Dim sb As New Text.StringBuilder
			sb.AppendLine("Creating daily alerts: " & Now())
			Dim cmd As New SqlClient.SqlCommand
			Dim cfg As New clsConfig

			'suppliers now included as standard and only sent once a day
			Dim lngSupplierDailyQCReport As Integer = cfg.GetSetting(clsConfig.eOptionID.AlertSupplierDaily) '0 no, 1 only responses in previous day, 2 all responses from PI
			Dim r As DataRow
			Dim sAttachment As String 'id 9189

            If lngSupplierDailyQCReport > 0 Then
                Dim dtSuppliers As DataTable
                sb.AppendLine("Creating supplier daily alerts: " & Now())
                cmd = New SqlClient.SqlCommand
                With cmd
                    .Connection = myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_Supplier_DailyAlertList"
                    ' The window runs from the start of yesterday to now, with both ends converted
                    ' into the alert time zone. For example, a run at 10:00 covers yesterday 00:00
                    ' to today 10:00.
                    .Parameters.AddWithValue("@DateFrom", LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now.AddDays(-1))))
                    .Parameters.AddWithValue("@DateTo", ConvertToCurrentTimeZone(Date.Now))
                    dtSuppliers = DataFunctions.OpenDataTable(cmd)
                End With
                sb.AppendLine("" & dtSuppliers.Rows.Count & " supplier alert(s) to send")
                For Each r In dtSuppliers.Rows
                    SendTo = r.Item("EMail")
                    Subject = "Daily Supplier QC Report " & ConvertToCurrentTimeZone(Date.Today).ToShortDateString

                    'Set the filters for the outstanding reports for this supplier.
                    cmd = New SqlClient.SqlCommand()
                    With cmd
                        .Connection = myDb.cnn
                        .CommandType = CommandType.StoredProcedure
                        ' Two steps prepare the report selection for AlertUserID before any report
                        ' is built. APP_TEMP_SelectedItem_QAFlag applies the QA flag choice, and
                        ' RPT_ResponseSummary_FillSelected fills the selected responses for the
                        ' same one-day window, restricted to assessment type 2.
                        .CommandText = "APP_TEMP_SelectedItem_QAFlag"
                        .Parameters.AddWithValue("@UserID", AlertUserID)

                        If lngSupplierDailyQCReport = 1 Then .Parameters.AddWithValue("@QAFlagID", 3)  'id 9077  3 == Non Conformance

                        .ExecuteNonQuery()

                    End With


                    cmd = New SqlClient.SqlCommand()

                    With cmd
                        .Connection = myDb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "RPT_ResponseSummary_FillSelected"

                        .Parameters.AddWithValue("@DateFrom", LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now).AddDays(-1)))
                        .Parameters.AddWithValue("@DateTo", ConvertToCurrentTimeZone(Date.Now))
                        .Parameters.AddWithValue("@AssessmentTypeID_LIST", 2)   'Suppliers only
                        .Parameters.AddWithValue("@UserID", AlertUserID)

                        .ExecuteNonQuery()

                    End With

                    ' Reset for each supplier so a file from the previous supplier is never
                    ' attached again. A report type other than 1 or 2, a failed fill, or an empty
                    ' summary path leaves it empty, and that supplier gets no alert.
                    sAttachment = ""
                    Select Case r.Item("DailySupplierReport")
                        Case 1 'detailed
                            'id 9189 start of generate report
                            Dim ass As New clsAssessmentAdmin(AlertUserID)
                            ' Suppliers whose assessment type suits the multi-check report get it
                            ' filled for their own QA flag and assessment. Others fall back to a
                            ' plain response report over the current selection. A failed fill
                            ' exits the Select with no attachment, and a failed export moves on to
                            ' the next supplier.
                            If clsMultiCheck_ResponseReport.IsSuitableForAssessmentType(NullToZero(r.Item("AssessmentTypeID")), False) Then
                                'Instantiate report with all required tokens

                                Dim report As New clsMultiCheck_ResponseReport
                                report.AssessmentTypeId = NullToZero(r.Item("AssessmentTypeID"))
                                report.UserID = AlertUserID

                                If Not report.FillSelected_PeriodAlerts(NullToZero(r.Item("QAFlagID")), NullToZero(r.Item("AssessmentID")), LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now).AddDays(-1)), ConvertToCurrentTimeZone(Date.Now)) Then
                                    Exit Select
                                End If

                                ' The file name includes the current file time, so each export
                                ' gets its own name in the temporary folder.
                                sAttachment = GetTempDir() & "\QCCheck_" & Date.Now.ToFileTime().ToString() & ".pdf"
                                If Not report.ExportToPDF(sAttachment) Then Continue For

                                Message = "QC Report attached"

                            Else
                                Dim rep As New clsResponseReport(0)
                                rep.ShowCa = False
                                If NullToZero(cfg.GetSetting(clsConfig.eOptionID.ResponseReportShowGuidance)) = 0 Then rep.ShowGuidance = False Else rep.ShowGuidance = True
                                rep.AssessmentTypeId = 0  'task 9189
                                rep.UserID = AlertUserID
                                rep.AppId = 4
                                sAttachment = GetTempDir() & "\QCCheck_" & Date.Now.ToFileTime().ToString() & ".pdf" 'id 9189
                                If Not rep.ExportToPDF(sAttachment) Then Continue For

                                Message = "QC Report attached"

                            End If
                        Case 2  'summary
                            ' ExportQcSummaryReport returns an empty string on failure, and
                            ' File.Exists rejects that below.
                            sAttachment = ExportQcSummaryReport(LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now.AddDays(-1))), {2})
                            Message = "QC Summary Report attached"
                    End Select

                    ' An alert is queued only when a report file exists. CreateAlert copies the
                    ' file's bytes into the notification, so the file can be deleted right after;
                    ' a failed delete is only logged.
                    If IO.File.Exists(sAttachment) Then
                        Attachments.Add(sAttachment) 'task 9189
                        If CreateAlert() Then
                            sb.AppendLine("New alert created to : " & SendTo)
                        Else
                            sb.AppendLine("Failed to create alert to : " & SendTo)
                        End If
                        If IO.File.Exists(sAttachment) Then 'task 9189
                            Try
                                IO.File.Delete(sAttachment)
                            Catch ex As Exception
                                ErrLog.WriteToErrLog(ex, "clsActiveAlert CreateDailyAlert Delete attachment", eErrorLevel.Low, "", True)
                            End Try
                        End If
                        Attachments.Clear()
                    End If
                Next
            End If

			' 1. Create alerts for any assessments that are about to expire

			cmd = New SqlClient.SqlCommand
			' The expiry procedure returns a DataSet. The first table lists notification groups,
			' the second the expiring assessments tagged with their group ID, and an optional
			' third table holds per-user rows.
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "QRY_Assessment_AlertExpiry"
			End With
			Dim ds As DataSet = DataFunctions.OpenDataSet(cmd, False)
			Dim dt As DataTable = ds.Tables(0)
			sb.AppendLine("" & dt.Rows.Count & " assessment group expiry alert(s) to send")

			For Each r In dt.Rows
				'get a list of users for this group
                cmd = New SqlClient.SqlCommand()
				With cmd
					.Connection = myDb.cnn
					.CommandType = CommandType.StoredProcedure
					.CommandText = "QRY_NotificationGroup_Users"
					.Parameters.AddWithValue("@NotificationGroupID", r("NotificationGroupID"))
				End With

				Dim dtUsers As DataTable = DataFunctions.OpenDataTable(cmd)
				' A group with no users is logged and skipped before SendTo is touched.
				If dtUsers.Rows.Count = 0 Then
					sb.AppendLine("No valid users for group: " & r("NotificationGroup"))
					Continue For
				End If

				' SendTo is rebuilt from all of this group's users.
				FormatSendTo(dtUsers)
				Subject = "Assessment Expiry Alert " & ConvertToCurrentTimeZone(Date.Today).ToShortDateString
				' Keeps only this group's assessments, soonest expiry first, with the ID quoted
				' inside the filter expression. A group with no matching rows gets no alert.
				Dim drs As DataRow() = ds.Tables(1).Select("NotificationGroupID = '" & r("NotificationGroupID") & "'", "ValidTo ASC")
				If drs.Length = 0 Then
					sb.AppendLine("No assessments to alert for group: " & r("NotificationGroup"))
					Continue For
				End If

				Dim sbMsg As New Text.StringBuilder()
				For Each dr In drs
					' The extra vbCrLf after AppendLine leaves a blank line between assessments in
					' the message.
					sbMsg.AppendLine(dr.Item("AssessmentName") & " v" & dr.Item("Version") & " - expires " & dr.Item("ValidTo") & IIf(dr.Item("AutoExpire") = True, " (Auto-expiry enabled)", "") & vbCrLf)
				Next
				Message = sbMsg.ToString()

				'create the alert
				If CreateAlert() Then
					sb.AppendLine("New assessment expiry alert created to : " & r("NotificationGroup"))
				Else
					sb.AppendLine("Failed to assessment expiry create alert to : " & r("NotificationGroup"))
				End If
			Next

			'reports to automated users
			'===================================
			If ds.Tables.Count >= 3 Then
				' The third table is optional, so per-user expiry alerts go out only when the
				' procedure returned it.
				dt = ds.Tables(2)
				sb.AppendLine("" & dt.Rows.Count & " assessment user expiry alert(s) to send")
                For Each r In dt.Rows
                    SendTo = r("EMail")
                    Subject = "Assessment Expiry Alert " & ConvertToCurrentTimeZone(Date.Today).ToShortDateString
                    'r has dr fields
                    Dim sbMsg As New Text.StringBuilder()
                    sbMsg.AppendLine(r("AssessmentName") & " v" & r("Version") & " - expires " & r("ValidTo") & IIf(r("AutoExpire") = True, " (Auto-expiry enabled)", ""))

                    ' Each user row carries a change summary for the new version. Header and
                    ' question text are listed when either exists; otherwise a single no-changes
                    ' line is written.
                    If Not IsNull(r("HeaderText")) Or Not IsNull(r("QuestionText")) Then
                        sbMsg.AppendLine("Changes since previous version:")
                        If Not IsNull(r("HeaderText")) Then sbMsg.AppendLine("Header: " & r("HeaderText"))
                        If Not IsNull(r("QuestionText")) Then sbMsg.AppendLine("Questions: " & r("QuestionText"))
                    Else
                        sbMsg.AppendLine("No changes since previous version")
                    End If 'no changes

                    Message = sbMsg.ToString
                    'create the alert
                    If CreateAlert() Then
                        sb.AppendLine("New assessment expiry alert created to : " & r("EMail"))
                    Else
                        sb.AppendLine("Failed to assessment expiry create alert to : " & r("EMail"))
                    End If
                Next
            End If

			sb.AppendLine("Finished creating daily alerts: " & Now())
			' Stamped before the cleanup, so GetNextDaily moves on to the next day even if the
			' cleanup then throws.
			myReg.SetValue("Alert_LastCheckedDaily", Date.Now, True)

            'edit v2.01 removed myreport not set fix - rw3729
            ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)

			cmd = New SqlClient.SqlCommand()
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "UP_QAS_Specification_Cleanup"
			End With
			' The cleanup's row count is appended to the same log builder, so this second
			' event-log entry repeats everything above with the count added.
			Dim i As Integer = cmd.ExecuteNonQuery()
			sb.AppendLine("Removed " & i & " records from QAS_Specification table")
			ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)

			Return True

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert.CreateDailyAlerts", eErrorLevel.High)
			Return False
		End Try
	End Function

	'fn added v2.01 to handle daily, weekly and monthly summary reports
	Public Function GetNextHourly() As DateTime
		' The next hourly run is the top of the hour after the last run. Only whole minutes are
		' removed, so a last run at 09:17:40 gives 10:00:40. If hourly alerts have never run, Now
		' is returned, so they are due at once.
		Try
			Dim lngMinutes As Integer = Minute(Now())
			Dim dteNextSend As DateTime = DateTime.Now.AddMinutes(60 - lngMinutes)

			Dim dteLastSend As Object = myReg.GetValue("Alert_LastCheckedHourly")
			If dteLastSend = Nothing Then Return DateTime.Now
			Dim dteLastMinutes As Date = CDate(dteLastSend)
			Dim lngLastMinutes As Integer = Minute(dteLastMinutes)

			' When the stored time is later than now, the fallback is the top of the next hour
			' from now, computed the same way.
			If dteLastMinutes <= DateTime.Now Then Return dteLastMinutes.AddMinutes(60 - lngLastMinutes)
			Return dteNextSend
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert GetNextHourly", eErrorLevel.Medium)
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Return a Quality Control Summary Report
	''' </summary>
	''' <returns>Filename of exported report</returns>
	Private Function ExportQcSummaryReport(dteLastSent As DateTime, assessmentTypeIds As IEnumerable(Of Integer)) As String

		' Exports a response summary report from dteLastSent to now for the given assessment
		' types, with ShowAttachments taken from the shared config, into a time-stamped PDF in the
		' temporary folder. The path is returned only when the file really exists. Otherwise an
		' error is logged and String.Empty is returned, which callers treat as no attachment.
		Try

			Dim dteNow As DateTime = DateTime.Now
			Dim exportFile As String = GetTempDir() & "\QCSummary_" & dteNow.ToFileTime().ToString() & ".pdf"
			Dim reportSummaryReport As New clsResponseSummaryReport() With {
				.UserID = AlertUserID,
                .ShowAttachments = myConfig.GetBooleanSetting(clsConfig.eOptionID.ResponseSummaryAttachmentsInAlerts), 'id 10040
				.DateFrom = dteLastSent,
				.DateTo = dteNow,
				.AssessmentTypeIDs = assessmentTypeIds.ToList()
			}

			reportSummaryReport.ExportToPDF(exportFile) 'add an attachment
			If IO.File.Exists(exportFile) Then
				'daily alerts includes summary reports
				Return exportFile.ToString()
			Else
				'daily alerts includes summary report
				ErrLog.WriteToEventLog("Unable to create file: " & exportFile.ToString(), EventLogEntryType.Error)
			End If

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert ExportQCSummaryReport", eErrorLevel.Medium)
		End Try
		Return String.Empty

	End Function

    ''' <summary>
    ''' Creates the alerts for one period. With notificationSetupId 0 it processes every setup
    ''' QRY_NotificationSetup_Period returns for that frequency and then updates the period's
    ''' scheduling state. With a positive ID it processes only that setup and leaves the scheduling
    ''' state alone, which is how CreateAlertsByTime reruns single setups. Each setup's report
    ''' window starts at its last-sent time, each recipient gets one or more queued alerts, and the
    ''' setup is then marked as sent.
    ''' </summary>
    Public Function CreatePeriodAlerts(pPeriod As eAlertPeriod, Optional notificationSetupId As Integer = 0) As Boolean
		Try
			If myDb.cnn.State = ConnectionState.Closed Then
				If Not myDb.OpenConnection() Then
					Return False
				End If
			End If

			Dim lstAttachments As List(Of Object)

            Dim AlertName As String = ""

            ' Immediate has no case here, so it would leave AlertName empty in the subjects and
            ' the log.
            Select Case pPeriod
                Case eAlertPeriod.Hourly
                    AlertName = "Hourly"
                Case eAlertPeriod.Daily
                    AlertName = "Daily"
                Case eAlertPeriod.Weekly
                    AlertName = "Weekly"
                Case eAlertPeriod.Monthly
                    AlertName = "Monthly"
                Case eAlertPeriod.Weekend
                    AlertName = "Weekend"
                Case eAlertPeriod.DailyWeekday
                    AlertName = "Weekday"
                Case eAlertPeriod.Quarterly
                    AlertName = "Quarterly"
            End Select

            Dim sb As New Text.StringBuilder
            ' The header is plural for a full run, and names the setup ID when a single setup was
            ' requested.
            sb.AppendLine("Creating " & AlertName & " alert" & IIf(notificationSetupId = 0, "s", " for ID " & notificationSetupId) & ": " & Now())

            'Get the list of notification setups for this period
            Dim cmd As New SqlClient.SqlCommand()
            'Added in notificationsetupid param to enable alert reports to be re-run via AG for specific task (deliberate arg passed to func - sometimes 0 sometimes actual id)
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_NotificationSetup_Period"
                .Parameters.AddWithValue("@Frequency", CInt(pPeriod))

                If notificationSetupId > 0 Then
                    .Parameters.AddWithValue("@NotificationSetupID", notificationSetupId)
                End If
            End With
            Dim dtNotificationSetups As DataTable = DataFunctions.OpenDataTable(cmd)
            sb.AppendLine("" & dtNotificationSetups.Rows.Count & " alert(s) to send")

            'modify code (v2.02 and v3.0)
            'Loop through the setups creating an alert for each one


            Dim dtUsers As DataTable
            Dim drNS As DataRow
            Dim dLastSent As DateTime 'parameter for report to start


            For Each drNS In dtNotificationSetups.Rows
                ' The connection is checked before each setup because report generation can take a
                ' long time. If reconnecting fails, the log gathered so far is written and the run
                ' ends, leaving later setups unmarked.
                If (myDb.cnn.State = ConnectionState.Closed) = True Then
                    sb.AppendLine("DB Connection has been dropped - now reconnecting...")
                    If Not myDb.OpenConnection() Then
                        sb.AppendLine("Unable to reconnection to DB connection")
                        ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)
                        Return False
                    End If
                End If

                'id 6935
                cmd = New SqlClient.SqlCommand()
                With cmd
                    .Connection = myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_NotificationSetup_Users"
                    .Parameters.AddWithValue("@NotificationSetupID", drNS("NotificationSetupID"))
                End With
                dtUsers = DataFunctions.OpenDataTable(cmd)

                ' A setup with no recipients is skipped before the sent marker at the end of the
                ' loop, so it is not marked as sent.
                If dtUsers.Rows.Count = 0 Then
                    sb.AppendLine("No valid users for alert ID: " & drNS("NotificationSetupID"))
                    Continue For
                End If

                ' A setup that was never sent gets a default window for its period: one hour, one
                ' day, or seven days or one month back (the last two from the start of that day);
                ' the last two days for weekend alerts; and, for quarterly alerts, from the
                ' quarter end three months before the current one. For example, a weekly first run
                ' on a Wednesday at 09:30 starts from 00:00 on the previous Wednesday.
                If IsNull(drNS("LastSent")) Then
                    'Edit V2.04 - Fix to issue whereby new alerts fail if sent on the anniversary of their setup
                    Select Case pPeriod
                        Case eAlertPeriod.Hourly
                            dLastSent = ConvertToCurrentTimeZone(Date.Now).AddHours(-1)
                        Case eAlertPeriod.Daily
                            dLastSent = ConvertToCurrentTimeZone(Date.Now).AddDays(-1)
                        Case eAlertPeriod.Weekly
                            dLastSent = LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now).AddDays(-7)) 'id 11997 change to start of day
                        Case eAlertPeriod.Monthly
                            dLastSent = LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now).AddMonths(-1)) 'id 11997 change to start of day
                        Case eAlertPeriod.Weekend
                            dLastSent = LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now).AddDays(-2))
                        Case eAlertPeriod.DailyWeekday
                            ' Weekday alerts run on a Monday start from midnight today instead of
                            ' covering the weekend; on other days they cover the previous 24
                            ' hours.
                            If Date.Today.DayOfWeek = DayOfWeek.Monday Then
                                dLastSent = LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now))
                            Else
                                dLastSent = ConvertToCurrentTimeZone(Date.Now).AddDays(-1)
                            End If
                        Case eAlertPeriod.Quarterly
                            Dim dLastQuarter As Date = QuarterEndCurrent()
                            dLastQuarter = dLastQuarter.AddMonths(-3)
                            dLastSent = LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(dLastQuarter))
                        Case Else

                    End Select

                 'End of Edit V2.04
                Else
                    'NB if the weekend report is set to run on a weekend day, then it will overlap with the daily weekday report for that day
                    Select Case pPeriod
                        ' Weekend alerts always use the fixed two-day window, and Monday weekday
                        ' alerts always start at midnight today, whatever LastSent says. Every
                        ' other period continues from the stored LastSent converted to the alert
                        ' time zone, so consecutive windows join up.
                        Case eAlertPeriod.Weekend
                            dLastSent = LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now).AddDays(-2))
                        Case eAlertPeriod.DailyWeekday
                            If Date.Today.DayOfWeek = DayOfWeek.Monday Then
                                dLastSent = LocalizationFunctions.StartOfDate(ConvertToCurrentTimeZone(Date.Now))
                            Else
                                dLastSent = ConvertToCurrentTimeZone(drNS("LastSent"))
                            End If
                        Case Else
                            dLastSent = ConvertToCurrentTimeZone(drNS("LastSent"))
                    End Select
                End If

                sb.AppendLine("LastSent for " & AlertName & " alerts for ID " & ConvString(drNS("NotificationSetupID")) & ": " & dLastSent)

                'Loop through the users set up to receive this periodic alert from notification setup
                For Each drUser As DataRow In dtUsers.Rows

                    'used for generating multiple attachments based on report filters (e.g. group by PO, group by supplier)
                    lstAttachments = New List(Of Object)()

                    'Override display filter if setting on NotificationSetup record set
                    Dim useForDisplayFilter As Integer

                    ' With DoNotFilter set, the report is produced as AlertUserID, so every
                    ' recipient gets the same content. Otherwise each recipient's own UserID
                    ' filters what the report shows.
                    If drNS("DoNotFilter") = True Then
                        useForDisplayFilter = AlertUserID
                    Else
                        useForDisplayFilter = drUser("UserID")
                    End If

                    'Set the to email details
                    SendTo = drUser("EMail")

                    'Send attachment data
                    Dim sAttachment As Object = ""
                    ' sAttachment ends up as a file path String, as the marker "MESSAGE_BODY" when
                    ' an automated report put its result into the message text, or as a
                    ' MemoryStream. An empty string means nothing was produced, and the recipient
                    ' is skipped later.
                    Select Case drNS("NotificationTypeID")
                        Case 1, 2 'Standard daily, weekly alert, test report
                            Subject = AlertName & " QC Report " & ConvertToCurrentTimeZone(Date.Today).ToShortDateString

                            'Set the default subject of the alert if the QAFlag and/or AssessmentType for this report is set
                            Dim sFilter As String = ""
                            ' The subject gets a bracketed filter suffix: the QA flag lookup text
                            ' first, then the assessment type lookup, or the assessment lookup
                            ' only when no type is set. So flag text F with type text T gives "...
                            ' (F T)", and with neither set no brackets are added.
                            If NullToZero(drNS("QAFlagID")) > 0 Then sFilter = drNS.Item("Lookup_QAFlagID")

                            If NullToZero(drNS("AssessmentTypeID")) > 0 Then
                                If sFilter.Length = 0 Then sFilter = drNS.Item("Lookup_AssessmentTypeID") Else sFilter += " " & drNS.Item("Lookup_AssessmentTypeID") 'id 12350
                            ElseIf NullToZero(drNS("AssessmentID")) > 0 Then
                                If sFilter.Length = 0 Then sFilter = drNS.Item("Lookup_AssessmentID") Else sFilter += " " & drNS.Item("Lookup_AssessmentID") 'id 12350
                            End If

                            If sFilter.Length > 0 Then Subject &= " (" & sFilter & ")"

                            'Export the report and set the attachment variable
                            Message = "QC Summary Report attached"

                            Dim message1 As String = ""
                            Dim message2 As String = ""
                            ' ReportType picks the report: 0 or 1 gives a summary, 2 a detailed
                            ' report, and 3 one detailed report per purchase order in the window.
                            ' Any other value produces nothing.
                            Select Case NullToZero(drNS("ReportType")) 'id 11997
                                Case 0, 1 'summary report
                                    Dim rep As New clsResponseSummaryReport()

                                    rep.ShowAttachments = myConfig.GetBooleanSetting(clsConfig.eOptionID.ResponseSummaryAttachmentsInAlerts) 'id 10040
                                    rep.DateFrom = dLastSent
                                    rep.DateTo = ConvertToCurrentTimeZone(Date.Now)
                                    rep.AssessmentTypeIdList = NullToZero(drNS("AssessmentTypeID"))
                                    rep.AssessmentId = NullToZero(drNS("AssessmentID")) 'id 9125
                                    rep.UserID = useForDisplayFilter
                                    rep.AlertPeriod = pPeriod
                                    rep.FillSelectedQAFlag(NullToZero(drNS("QAFlagID")))

                                    Dim summaryFile As String = GetTempDir() & "\QCSummary_" & Date.Now.ToFileTime().ToString() & ".pdf"
                                    ' message1 and message2 are passed into the export here and
                                    ' into SetupMessage in the other branches, and may come back
                                    ' filled in.
                                    If rep.ExportToPDF(summaryFile, message1, message2) Then
                                        sAttachment = summaryFile
                                    End If
                                Case 2  'detailed report id 11997
                                    Message = "QC Detail Report attached"
                                    Dim ass As New clsAssessmentAdmin(useForDisplayFilter)
                                    If clsMultiCheck_ResponseReport.IsSuitableForAssessmentType(NullToZero(drNS("AssessmentTypeID")), False) Then
                                        'Instantiate report with all required tokens

                                        Dim report As New clsMultiCheck_ResponseReport
                                        report.AssessmentTypeId = NullToZero(drNS("AssessmentTypeID"))
                                        report.UserID = useForDisplayFilter

                                        ' A failed fill exits the Select with no attachment, so
                                        ' the recipient is later logged as having no report.
                                        If Not report.FillSelected_PeriodAlerts(NullToZero(drNS("QAFlagID")), NullToZero(drNS("AssessmentID")), dLastSent, ConvertToCurrentTimeZone(Date.Now)) Then
                                            Exit Select
                                        End If

                                        sAttachment = GetTempDir() & "\QCCheck_" & Date.Now.ToFileTime().ToString() & ".pdf"
                                        ' This Continue For, and the one after SetupMessage below,
                                        ' abandon the current recipient, so no alert is queued for
                                        ' them.
                                        If Not report.ExportToPDF(sAttachment) Then Continue For

                                    Else
                                        'Instantiate report with all required tokens
                                        Dim report As New clsResponseReport(0)

                                        'ShowGuidance and ShowCa driven by custom option
                                        If NullToZero(myConfig.GetSetting(clsConfig.eOptionID.ResponseReportShowGuidance)) = 0 Then
                                            report.ShowGuidance = False
                                        Else
                                            report.ShowGuidance = True
                                        End If

                                        If NullToZero(myConfig.GetSetting(clsConfig.eOptionID.ResponseReportShowCA)) = 0 Then
                                            report.ShowCa = False
                                        Else
                                            report.ShowCa = True
                                        End If

                                        report.AssessmentTypeId = NullToZero(drNS("AssessmentTypeID"))
                                        report.UserID = useForDisplayFilter
                                        report.AlertPeriod = pPeriod
                                        report.AppId = 4

                                        If Not report.FillSelected_PeriodAlerts(NullToZero(drNS("QAFlagID")), NullToZero(drNS("AssessmentID")), dLastSent, ConvertToCurrentTimeZone(Date.Now)) Then
                                            Exit Select
                                        End If

                                        sAttachment = GetTempDir() & "\QCCheck_" & Date.Now.ToFileTime().ToString() & ".pdf"

                                        'export report changes
                                        Dim bResult As Boolean = report.ExportToPDF(sAttachment)
                                        Dim bSuccess As Boolean = IO.File.Exists(sAttachment)
                                        If Not report.SetupMessage(message1, message2, bResult, bSuccess) Then Continue For

                                    End If
                                Case Else 'Response reports group by all, Detailed, Summary

                                    ' Each purchase order returned for the window and recipient
                                    ' gets its own export. Every successful one becomes a separate
                                    ' entry in lstAttachments. Its subject defaults to the base
                                    ' subject plus " PO:" and the order number, and SetupMessage's
                                    ' subject or body replaces the defaults when supplied.
                                    If NullToZero(drNS("ReportType")) = 3 Then
                                        Message = "QC Detail Report attached"
                                        Dim ass As New clsAssessmentAdmin(useForDisplayFilter)
                                        Dim rep As New clsResponseReport(0)
                                        If NullToZero(myConfig.GetSetting(clsConfig.eOptionID.ResponseReportShowGuidance)) = 0 Then
                                            rep.ShowGuidance = False
                                        Else
                                            rep.ShowGuidance = True
                                        End If
                                        If NullToZero(myConfig.GetSetting(clsConfig.eOptionID.ResponseReportShowCA)) = 0 Then
                                            rep.ShowCa = False
                                        Else
                                            rep.ShowCa = True
                                        End If
                                        ' id 9292 Fix TypeID on report
                                        rep.AssessmentTypeId = NullToZero(drNS("AssessmentTypeID"))
                                        rep.UserID = useForDisplayFilter
                                        rep.AlertPeriod = pPeriod
                                        rep.AppId = 4
                                        Dim dtList As DataTable = GetListOfPosInDateRange(dLastSent, ConvertToCurrentTimeZone(Date.Now), useForDisplayFilter)

                                        For Each row In dtList.Rows
                                            If rep.FillSelected_FromPO(CStr(row("PO"))) Then
                                                sAttachment = GetTempDir() & "\QCCheck_" & Date.Now.ToFileTime().ToString() & ".pdf"
                                                Dim bResult As Boolean = rep.ExportToPDF(sAttachment)
                                                Dim bSuccess As Boolean = IO.File.Exists(sAttachment)
                                                If rep.SetupMessage(message1, message2, bResult, bSuccess) Then
                                                    lstAttachments.Add(New With {.Attachment = sAttachment, .Subject = IIf(message1 = "", Subject & " PO:" & row("PO").ToString(), message1), .Message = IIf(message2 = "", Message, message2)}) 'id 10782 error when custom action made multiple attachments 
                                                End If
                                            End If
                                        Next
                                    End If
                            End Select

                            ' Applied after the report branch, so the report routine's own subject
                            ' and body replace the defaults built above, unless IsNull judges them
                            ' null.
                            If Not IsNull(message1) Then Subject = message1
                            If Not IsNull(message2) Then Message = message2

                        Case 3  'Automated Report
                            ' Automated reports end at the end of today in the alert time zone, or
                            ' at the end of yesterday for weekly alerts. They start at the
                            ' beginning of the day of dLastSent.
                            Dim test As Date = LocalizationFunctions.EndOfDate(ConvertToCurrentTimeZone(Date.Now))
                            If pPeriod = eAlertPeriod.Weekly Then test = test.AddDays(-1)
                            Select Case drNS("AutomatedReportID")
                                Case 1 'Daily Summary Report
                                    Subject = AlertName & " Overall Summary Report " & ConvertToCurrentTimeZone(Date.Today).ToShortDateString
                                    Message = AlertName & " Overall Summary Report attached"
                                    Dim report As New clsDailySummaryReport()

                                    report.DateFrom = LocalizationFunctions.StartOfDate(dLastSent)
                                    report.DateTo = test
                                    report.UserID = useForDisplayFilter
                                    report.ReportFilterContent = New clsReportFilterContent() With {
                                        .AssessmentTypeIDs = New List(Of Integer)({0}),
                                        .DateFrom = report.DateFrom,
                                        .DateTo = report.DateTo}

                                    Dim fileName As String = GetTempDir() & "\" & AlertName & "Summary_" & Date.Now.ToFileTime().ToString() & ".pdf"
                                    If report.ExportToPDF(fileName) Then
                                        sAttachment = fileName
                                    End If
                                Case 2 'Supplier Performance
                                    Subject = AlertName & " Supplier Performance Report " & ConvertToCurrentTimeZone(Date.Today).ToShortDateString
                                    Message = AlertName & " Supplier Performance Report attached"
                                    Dim rep As New clsPerformanceReport With {
                                        .UserID = useForDisplayFilter,
                                        .DateFrom = LocalizationFunctions.StartOfDate(dLastSent),
                                        .DateTo = test,
                                        .AssessmentTypeId = 2,
                                        .ReportFilterIdGroupBy = 1,
                                        .SortBy = clsPerformanceReport.eSortBy.RejectPer}

                                    rep.ReportFilterContent = New clsReportFilterContent() With {
                                            .AssessmentTypeIDs = New List(Of Integer)({2}),
                                            .DateFrom = rep.DateFrom,
                                            .DateTo = rep.DateTo}
                                    Dim fileName As String = GetTempDir() & "\SupplierPerformance_" & Date.Now.ToFileTime().ToString() & ".pdf"
                                    If rep.ExportToPDF(fileName) Then
                                        sAttachment = fileName
                                    End If

                                Case 3 'User Scorecard
                                    Subject = AlertName & " User Scorecard Report " & ConvertToCurrentTimeZone(Date.Today).ToShortDateString
                                    Message = AlertName & " User Scorecard Report attached"
                                    Dim rep As New clsUserScorecardReport With {
                                            .ReportBy = clsUserScorecardReport.eReportBy.User,
                                            .DateFrom = LocalizationFunctions.StartOfDate(dLastSent),
                                            .DateTo = test
                                        }

                                    ' Monthly scorecards group dates by week; every other period
                                    ' groups by day.
                                    If pPeriod = eAlertPeriod.Monthly Then
                                        rep.GroupDatesBy = clsUserScorecardReport.eGroupDatesBy.Week
                                    Else
                                        rep.GroupDatesBy = clsUserScorecardReport.eGroupDatesBy.Day
                                    End If

                                    rep.GroupDetailBy = 2
                                    rep.UserID = useForDisplayFilter
                                    rep.ReportFilterContent = New clsReportFilterContent() With {
                                            .AssessmentTypeIDs = New List(Of Integer)({0}),
                                            .DateFrom = rep.DateFrom,
                                            .DateTo = rep.DateTo}
                                    Dim fileName As String = GetTempDir() & "\UserScorecard_" & Date.Now.ToFileTime().ToString() & ".pdf"
                                    If rep.ExportToPDF(fileName) Then
                                        sAttachment = fileName
                                    End If

                                ' Any other automated report is driven by ReportCommand, a
                                ' semicolon-separated list. The first three parts are the
                                ' namespace, class and method for RunModuleCode, the fourth is an
                                ' optional comma list of argument tokens, and the fifth is an
                                ' optional file extension, with ".pdf" as the default.
                                Case Else
                                    Dim strParameter() As String
                                    Dim AttachmentData = Nothing

                                    'We split this parameter string here to preserve the multivalue (commas) TokenValues that are passed to the report code

                                    strParameter = drNS("ReportCommand").ToString().Split(";")

                                    ' strParameter is a String array, so Contains compares whole
                                    ' elements. One semicolon-separated part must be exactly
                                    ' MESSAGE_BODY for the result to be used as the message text.
                                    Dim blnIsMBReturnedViaToken As Boolean = strParameter.Contains("MESSAGE_BODY")

                                    Subject = AlertName & " " & drNS.Item("AutomatedReport") & " " & ConvertToCurrentTimeZone(Date.Today).ToShortDateString

                                    ' Spaces, parentheses and slashes are stripped from the report
                                    ' name to form the temporary file name.
                                    Dim cleanFileName As String = drNS("AutomatedReport").ToString().Replace(" ", "").Replace("(", "").Replace(")", "").Replace("/", "")

                                    Dim FileExtension As String = ".pdf"
                                    ' A fifth part replaces the extension, so a command can write
                                    ' a file that is not a PDF.
                                    If strParameter.Length > 4 Then FileExtension = strParameter(4)
                                    Dim strFilename2 As String = cleanFileName & "_" & Date.Now.ToFileTime().ToString() + FileExtension

                                    Dim strFilename As String = GetTempDir() & "\" & strFilename2

                                    If strParameter.Length >= 3 Then

                                        If strParameter.Length > 3 Then
                                            'vars declared as Management action token - don't change
                                            Dim tOb As Object() = strParameter(3).Split(",")
                                            Dim lparam(tOb.Length - 1) As Object

                                            Dim indOb As Integer = -1
                                            ' Tokens become typed arguments in order: @ReportFile
                                            ' is the temporary path, @UserID the filter user,
                                            ' @DateFrom and @DateTo the alert window, True and
                                            ' False booleans, numeric text an Integer, and
                                            ' anything else the text itself. For example,
                                            ' "A;B;C;@ReportFile,@UserID,5;.xlsx" calls A, B, C
                                            ' with a path ending in .xlsx, the user ID and the
                                            ' number 5.
                                            For Each aOb As Object In tOb
                                                indOb = indOb + 1
                                                Select Case aOb.ToString()
                                                    Case "@ReportFile"
                                                        lparam.SetValue(strFilename, indOb)
                                                    Case "@UserID"
                                                        lparam.SetValue(useForDisplayFilter, indOb)
                                                    Case "@DateFrom"
                                                        lparam.SetValue(dLastSent, indOb)
                                                    Case "@DateTo"
                                                        lparam.SetValue(ConvertToCurrentTimeZone(Date.Now), indOb)
                                                    Case "True"
                                                        lparam.SetValue(True, indOb)
                                                    Case "False"
                                                        lparam.SetValue(False, indOb)
                                                    Case Else
                                                        If IsNumeric(aOb) Then
                                                            lparam.SetValue(CInt(aOb), indOb)
                                                        Else
                                                            lparam.SetValue(aOb, indOb)
                                                        End If
                                                End Select
                                            Next
                                            ' AttachmentData is an output of RunModuleCode; the
                                            ' code below handles it as a stream, as text for the
                                            ' message body, or as Nothing when the report only
                                            ' wrote the file.
                                            RunModuleCode(CStr(strParameter(0)), CStr(strParameter(1)), CStr(strParameter(2)), lparam, AttachmentData)

                                        Else
                                            RunModuleCode(CStr(strParameter(0)), CStr(strParameter(1)), CStr(strParameter(2)), Nothing, AttachmentData)
                                        End If


                                        'All report code delegates will need updating to accommodate for the fact that DEF data occurs in some code and not others
                                        'This is because the legacy reports used .TotDays" and did not support the DateTo property


                                        If TypeOf AttachmentData Is NamedMemoryStream Then
                                            ' A returned NamedMemoryStream without a name gets the
                                            ' generated file name, so the attachment is not
                                            ' nameless.
                                            If String.IsNullOrEmpty(CType(AttachmentData, NamedMemoryStream).Name) Then
                                                CType(AttachmentData, NamedMemoryStream).Name = strFilename2
                                            End If

                                        End If

                                        ' Order of precedence: a stream is attached. Otherwise, a
                                        ' MESSAGE_BODY command with a non-null result puts that
                                        ' result's text in the body, and failing that a standard
                                        ' body is used. A file found at the generated path
                                        ' afterwards replaces any of these as the attachment.
                                        If TypeOf AttachmentData Is MemoryStream Then
                                            Message = AlertName & " " & drNS.Item("AutomatedReport") & " attached"
                                            sAttachment = AttachmentData
                                        Else
                                            If blnIsMBReturnedViaToken And AttachmentData IsNot Nothing Then
                                                sAttachment = "MESSAGE_BODY"
                                                Message = AttachmentData.ToString
                                            Else
                                                Message = AlertName & " " & drNS.Item("AutomatedReport") & " attached"
                                            End If

                                        End If

                                        If IO.File.Exists(strFilename) Then
                                            sAttachment = strFilename
                                        End If
                                    Else
                                        ' Fewer than three parts cannot name a method. The setup
                                        ' is logged, sAttachment stays empty, and the recipient
                                        ' gets a no-report line.
                                        ErrLog.WriteToErrLog(Nothing, "clsActiveAlert CreatePeriodAlerts CustomReport", eErrorLevel.Low, "Invalid action for NotificationSetupID " & drNS("NotificationSetupID"), True)
                                    End If

                            End Select

                    End Select

                    'To handle non attachment based actions
                    If lstAttachments.Count = 0 Then
                        ' When no per-PO entries were produced, the single report, or the empty
                        ' result, becomes the one entry, so the send loop below always has at
                        ' least one item.
                        lstAttachments.Add(New With {.Attachment = sAttachment, .Subject = Subject, .Message = Message})  'id 10782 error when custom action made multiple attachments 
                    End If

                    ' lstAttachments is a List(Of Object) of anonymous objects. Attachment,
                    ' Subject and Message are therefore read late-bound here, and their names
                    ' match without regard to case.
                    For Each toSend In lstAttachments

                        If TypeOf toSend.Attachment Is MemoryStream Then

                            If AttachmentIsValid(toSend.Attachment) Then
                                Attachments.Add(toSend.Attachment)
                            Else
                                sb.AppendLine("No memory based report to attach for alert ID: " & drNS("NotificationSetupID"))
                                Continue For
                            End If
                        Else

                            ' Entries carrying the MESSAGE_BODY marker are queued with no
                            ' attachment. An empty path, or a file missing at this moment, skips
                            ' just that entry and logs why.
                            If toSend.Attachment = "MESSAGE_BODY" Then
                                'nop

                            ElseIf toSend.Attachment = "" Then
                                sb.AppendLine("No report to attach for alert ID: " & drNS("NotificationSetupID"))
                                Continue For
                            Else

                                If Not IO.File.Exists(CStr(toSend.Attachment)) Then
                                    sb.AppendLine("Unable to export report for alert ID: " & drNS("NotificationSetupID"))
                                    sb.AppendLine("File: " & toSend.Attachment)
                                    Continue For
                                End If

                                Attachments.Add(toSend.Attachment)
                            End If

                        End If


                        ' Subject and Message come from the entry, so each purchase-order
                        ' attachment carries its own text.
                        Subject = toSend.subject
                        Message = toSend.message
                        'create the alert
                        If CreateAlert() Then
                            sb.AppendLine("New alert created to : " & SendTo & " (ID: " & drNS("NotificationSetupID") & ")")
                        Else
                            sb.AppendLine("Failed to create alert to : " & SendTo & " (ID: " & drNS("NotificationSetupID") & ")")
                        End If


                        'Remove temporary file attachments
                        If TypeOf toSend.Attachment Is String AndAlso IO.File.Exists(CStr(toSend.Attachment)) Then

                            ' Temporary report files are removed after queueing, because
                            ' CreateAlert has already stored their bytes. A failed delete is only
                            ' logged.
                            Try
                                IO.File.Delete(CStr(toSend.Attachment))

                            Catch ex As Exception
                                ErrLog.WriteToErrLog(ex, "clsActiveAlert CreateWeeklyAlert Delete attachment", eErrorLevel.Low, "", True)
                            End Try
                        End If

                        ' Cleared here because CreateAlert leaves the collection filled.
                        Attachments.Clear()

                    Next
                Next 'drUser

                ' Checked again before the sent marker, because reports for all the recipients may
                ' have run long enough for the connection to drop.
                If (myDb.cnn.State = ConnectionState.Closed) = True Then
                    sb.AppendLine("DB Connection has been dropped - now reconnecting...")
                    If Not myDb.OpenConnection() Then
                        sb.AppendLine("Unable to reconnection to DB connection")
                        ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)
                        Return False
                    End If
                End If

                'Now mark this NotificationSetup record as notified
                Dim cmdNS As New SqlClient.SqlCommand()
                With cmdNS
                    .Connection = myDb.cnn
                    .CommandType = CommandType.StoredProcedure
                    ' The setup is marked as sent once all its recipients were processed, even
                    ' when some were skipped or their alerts failed.
                    .CommandText = "UP_NotificationSetup_NotificationSent"
                    .Parameters.AddWithValue("@NotificationSetupID", drNS("NotificationSetupID"))

                    .ExecuteNonQuery()
                End With

            Next

            'Set the last checked value for application scheduling hourly, daily, weekly only (user metric is a quarterly alert, but triggered from AG because control values are stored in registry)
            If notificationSetupId = 0 Then
                ' Only a scheduled run covering all setups updates scheduling state. Hourly and
                ' Weekly stamp their registry timestamps, Daily goes on to CreateDailyAlerts
                ' (which stamps its own), and Quarterly may send the user metric report. Monthly,
                ' Weekend and DailyWeekday record nothing here.
                Select Case pPeriod
                    Case eAlertPeriod.Hourly
                        myReg.SetValue("Alert_LastCheckedHourly", Date.Now, True)

                    Case eAlertPeriod.Daily
                        CreateDailyAlerts() 'calls hourly

                    Case eAlertPeriod.Weekly
                        myReg.SetValue("Alert_LastCheckedWeekly", Date.Now, True)

                    Case eAlertPeriod.Quarterly
                        'id 6298
                        Dim bSendMetric As Boolean = False
                        ' The user metric report is attempted at most once per calendar day: when
                        ' it was never sent, or last sent before today. It also needs an account
                        ' manager address that is neither null nor "0".
                        Dim valLastMetric As Object = myReg.GetValue("Alert_LastUserMetric")

                        If valLastMetric = Nothing Then
                            bSendMetric = True
                        Else
                            Dim dteLastMetric As Date = valLastMetric
                            If dteLastMetric.Date < Date.Today Then
                                bSendMetric = True
                            End If
                        End If

                        If bSendMetric Then
                            If SystemGlobals.IsNull(myConfig.GetSetting(clsConfig.eOptionID.AccountManagerEmail)) Or myConfig.GetSetting(clsConfig.eOptionID.AccountManagerEmail) = "0" Then
                                sb.AppendLine("No Account Manager E-mail Set")
                            Else
                                sb.AppendLine("Creating User Metric Report: " & Now())
                                CreateUserMetricReport()
                            End If
                        End If

                End Select
            End If

            sb.AppendLine("Finished creating " & AlertName & " alerts: " & Now())
            ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)


            Return True

        Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert.CreatePeriodAlerts", eErrorLevel.High)
			Return False
		End Try
	End Function

	''' <summary>
	''' Runs setups due at a particular time. Each row from QRY_NotificationSetup_TimePending is
	''' passed to CreatePeriodAlerts with its own frequency and ID, so only that setup is processed
	''' and no scheduling timestamps change. The per-setup results are ignored; True only means the
	''' list was read.
	''' </summary>
	Public Function CreateAlertsByTime() As Boolean

        'reports to users

		Try

            If myDb.cnn.State = ConnectionState.Closed Then
                If Not myDb.OpenConnection() Then
                    Return False
                End If
            End If

			Dim cmd As New SqlClient.SqlCommand
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "QRY_NotificationSetup_TimePending"
			End With
			Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)
            Dim dr As DataRow
			If dt.Rows.Count > 0 Then
				For Each dr In dt.Rows
					' Frequency is read as a number and converted to eAlertPeriod, so stored
					' values must match the enum's numbers.
					CreatePeriodAlerts(dr.Item("Frequency"), dr.Item("NotificationSetupID"))
				Next
			End If
			dt.Dispose()
            Return True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsActiveAlert CreateAlertsByTime", eErrorLevel.Medium)
            Return False
        End Try
	End Function

	''' <summary>
	''' Returns the folder for exported report files: Alert_TempDir when that folder exists,
	''' otherwise the user's temporary folder, and as a last resort the application's own folder.
	''' There is no trailing separator, which is why callers add a backslash before the file name.
	''' </summary>
	Public Function GetTempDir() As String
		Dim tempdir As String = "" & CStr(myReg.GetValue("Alert_TempDir"))
		If Not Directory.Exists(tempdir) Then
			Try
				tempdir = My.Computer.FileSystem.SpecialDirectories.Temp
			Catch ex As Exception
				tempdir = ""
			End Try
			If Not Directory.Exists(tempdir) Then tempdir = My.Application.Info.DirectoryPath
		End If
		Return tempdir
	End Function

#End Region

#Region "User Defined Functions"
	'
	' F U N C T I O N S
	'
	'**********************************************************
	'**********************************************************
	'amendments
	' changes since v1.0.12 (rw3947) version 3 1/5/09
	' changes since v1.02 (rw3818) new v2.0
	'**********************************************************
	'**********************************************************
	'**********************************************************
    'fn added v1.1.21
	'changes since 1.0.20 (rw3875) includes new superseded fields

    Public Function EscalateCorrectiveActions() As Boolean
		' Runs four independent stages, each in its own Try so one failure does not stop the rest:
		' the escalation procedure, corrective action alerts by type, the assessment task
		' schedule, and task failure alerts. Only a closed connection that cannot be opened stops
		' it early, with False. The result is True when the alert stage or the task-failure stage
		' completes, since only those two set it.
		Try
            If myDb.cnn.State = ConnectionState.Closed Then
                If Not myDb.OpenConnection() Then
                    Return False
                End If
            End If

			Dim cmd As New SqlClient.SqlCommand
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "APP_CorrectiveAction_Escalation"
				.ExecuteNonQuery()
			End With

		Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsActiveAlert EscalateCorrectiveActions 1", eErrorLevel.Medium)
        End Try

        Try

            ' A custom pending-alert procedure can replace the default one. An empty setting or
            ' "0" means the default is used.
            Dim sCommand As String = CType(myConfig.GetSetting(clsConfig.eOptionID.CAAlertPendingCommand), String)
            If String.IsNullOrEmpty(sCommand) Or sCommand = "0" Then sCommand = "QRY_CorrectiveAction_AlertPending"

            Dim cmd As New SqlClient.SqlCommand
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
                .CommandText = sCommand
            End With
			Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)
			Dim dr As DataRow
			If dt.Rows.Count > 0 Then
				' Each query's rows get a corrective action alert of the matching type; for
				' example, rows from the sign-off query get SignedOff alerts.
				Dim ca As New clsCorrectiveAction(AlertUserID)
				For Each dr In dt.Rows
					ca.CorrectiveActionAlert(dr.Item("CorrectiveActionID"), clsCorrectiveAction.MessageAlertType.New)
				Next
			End If

			' The same parameterless command object is reused for each query, with only
			' CommandText changed.
			cmd.CommandText = "QRY_CorrectiveAction_CompletePending"
			dt = DataFunctions.OpenDataTable(cmd)
			If dt.Rows.Count > 0 Then
				Dim ca As New clsCorrectiveAction(AlertUserID)
				For Each dr In dt.Rows
					ca.CorrectiveActionAlert(dr.Item("CorrectiveActionID"), clsCorrectiveAction.MessageAlertType.Completed)
				Next
			End If

			cmd.CommandText = "QRY_CorrectiveAction_SignOffPending"
			dt = DataFunctions.OpenDataTable(cmd)
			If dt.Rows.Count > 0 Then
				Dim ca As New clsCorrectiveAction(AlertUserID)
				For Each dr In dt.Rows
					ca.CorrectiveActionAlert(dr.Item("CorrectiveActionID"), clsCorrectiveAction.MessageAlertType.SignedOff)
				Next
			End If

			cmd.CommandText = "QRY_CorrectiveAction_ReminderPending"
			dt = DataFunctions.OpenDataTable(cmd)
			If dt.Rows.Count > 0 Then
				Dim ca As New clsCorrectiveAction(AlertUserID)
				For Each dr In dt.Rows
					ca.CorrectiveActionAlert(dr.Item("CorrectiveActionID"), clsCorrectiveAction.MessageAlertType.Reminder)
				Next
			End If

			cmd.CommandText = "QRY_CorrectiveAction_FailurePending"
			dt = DataFunctions.OpenDataTable(cmd)
			If dt.Rows.Count > 0 Then
				Dim ca As New clsCorrectiveAction(AlertUserID)
				For Each dr In dt.Rows
					ca.CorrectiveActionAlert(dr.Item("CorrectiveActionID"), clsCorrectiveAction.MessageAlertType.Failure)
				Next
			End If

			'v2.04 added new rejected alert
			cmd.CommandText = "QRY_CorrectiveAction_Rejected"
			dt = DataFunctions.OpenDataTable(cmd)
			If dt.Rows.Count > 0 Then
				Dim ca As New clsCorrectiveAction(AlertUserID)
				For Each dr In dt.Rows
					ca.CorrectiveActionAlert(dr.Item("CorrectiveActionID"), clsCorrectiveAction.MessageAlertType.Rejected)
				Next
			End If

			EscalateCorrectiveActions = True

			dt.Dispose()

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert EscalateCorrectiveActions 2", eErrorLevel.High)
		End Try


        'created for v1.0.18
        Try
			Dim cmd As New SqlClient.SqlCommand
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "APP_Task_AssessmentSchedule"
				.ExecuteNonQuery()
			End With
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert EscalateCorrectiveActions 3", eErrorLevel.High)
		End Try

        Try
			Dim cmd As New SqlClient.SqlCommand
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "QRY_Task_FailureAlertPending"
			End With
			Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)
			If dt.Rows.Count > 0 Then
				For Each dr As DataRow In dt.Rows
					' Each failing task is loaded by its ID and sends its own failure alert.
					Dim failedTask As New clsTask(CInt(dr.Item("TaskID")))
					failedTask.FailureAlert()
				Next
			End If
			dt.Dispose()

			EscalateCorrectiveActions = True

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert EscalateCorrectiveActions 2", eErrorLevel.High)
		End Try
    End Function

    ''' <summary>
    ''' Builds the quarterly user metric PDF from a report definition file, a main data table and
    ''' three sub-reports, all cut off at the end of the current quarter. It adds a weekly check
    ''' chart and queues the result to the account manager address. Alert_LastUserMetric is stamped
    ''' only when CreateAlert succeeds, so CreatePeriodAlerts tries again on a later day after a
    ''' failure.
    ''' </summary>
    Public Sub CreateUserMetricReport()

        Try
            Dim report As New clsReport
            report.LoadReportXmlFile("Lanvalor.QC.Common.dll", "AlertReports.xml")

            'Add datatable to be used as report datasource
            Dim cmd As New SqlClient.SqlCommand()

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_UserMetric"
                ' All four data procedures take the end of the current quarter as @DateTo; the
                ' chart procedure further down takes no date.
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(QuarterEndCurrent()))
            End With


            report.ReportDataTable = DataFunctions.OpenDataTable(cmd)
            report.ReportName = "UserMetricReport"

            'Add subtable of offices and number of app users
            cmd = New SqlClient.SqlCommand()

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_UserMetric_OfficeUsers"
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(QuarterEndCurrent()))
            End With

            Dim sr As New clsSubReport(DataFunctions.OpenDataTable(cmd), "UserMetricReport_SubOffice")

            report.SubReports.Add(sr)

            'Add subtable of mobile users and the number and types of devices being used
            cmd = New SqlClient.SqlCommand()

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_UserMetric_ByDevice"
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(QuarterEndCurrent()))
            End With

            Dim dtChecks As DataTable
            Dim ds As DataSet = DataFunctions.OpenDataSet(cmd, False)
            dtChecks = ds.Tables(0)
            ' The device procedure returns two tables: device rows for the sub-report, and a
            ' single row whose NumberOfMobiles is quoted in the message body.
            Dim ActiveMobiles As String = ds.Tables(1).Rows(0)("NumberOfMobiles")

            sr = New clsSubReport(dtChecks, "UserMetricReport_SubDevice")

            report.SubReports.Add(sr)

            'Add subtable of checks by recurring type
            cmd = New SqlClient.SqlCommand()

            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_UserMetric_ByAssessmentType"
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(QuarterEndCurrent()))
            End With

            sr = New clsSubReport(DataFunctions.OpenDataTable(cmd), "UserMetricReport_SubType")

            report.SubReports.Add(sr)


            If blnDebug Then report.GenerateSchemaFiles()

            'Add RAG Arrival Checks per week chart
            cmd = New SqlClient.SqlCommand()
            With cmd
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_UserMetric_RAGArrivalChecks"
            End With
            Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)

            Dim ch As New Infragistics.Win.UltraWinChart.UltraChart()
            FormatWinChart(ch)

            ' Without chart data the routine ends here, so no report is queued and
            ' Alert_LastUserMetric is not stamped.
            If dt.Rows.Count = 0 Then
                ch.DataSource = Nothing
                Exit Sub
            End If

            ' Weekly rows are charted by CheckWeek, with the three semicolon-separated count
            ' columns as the series.
            FillChartFromTable(dt, ch, CType(3, Infragistics.UltraChart.Shared.Styles.ChartType), "CheckWeek", "NumGreen;NumAmber;NumRed", 0)

            Dim strTempImage As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & "UserMetric" & ".jpg"

            If myDb.cnn.State = ConnectionState.Closed Then
				myDb.OpenConnection()
			End If

            ' The chart can only be sized and placed once the report definition is initialised.
            ' Its size follows the field's size so the image fits the layout.
            If report.InitialiseReport Then
                Dim fld As Field = report.Report.Fields("fldChart")

                If IO.File.Exists(strTempImage) Then
                    Try
                        IO.File.Delete(strTempImage)
                    Catch ex As Exception
                        ' If the old image cannot be deleted, a binary timestamp is inserted
                        ' before the four-character ".jpg" ending to make a fresh name.
                        strTempImage = strTempImage.Insert(strTempImage.Length - 4, Date.Now.ToBinary())
                    End Try
                End If

                ch.Legend.Visible = False
                ch.Data.SwapRowsAndColumns = True

                'Do not draw a border to the chart
                ch.Border.Color = Drawing.Color.Transparent

                'Set the dimensions to those of the field
                ch.Width = CInt(fld.Width / 15)
                ch.Height = CInt(fld.Height / 15)

                'Draw the chart and export it as a memorystream
                fld.Picture = ImageViaStream(ch, System.Drawing.Imaging.ImageFormat.Jpeg)

            End If

            Dim sreport As String = GetTempDir() & "\UserMetric_" & Date.Now.ToFileTime.ToString() & ".pdf" 'id 9189

            report.SaveReportToPDF(sreport)

            SendTo = myConfig.GetSetting(clsConfig.eOptionID.AccountManagerEmail)
            Subject = "User Metric Report " & Date.Today.ToShortDateString
            Message = "User Metric Report attached" & vbCrLf & "Total number of active offline Mobile devices: " & ActiveMobiles 'id 5286
            Attachments.Add(sreport)

            ' The connection is reopened if chart and PDF generation left it closed, because
            ' CreateAlert needs it open.
            If myDb.cnn.State = ConnectionState.Closed Then
                myDb.OpenConnection()
            End If

            If CreateAlert() Then
                myReg.SetValue("Alert_LastUserMetric", Date.Now, True)
            End If
            ' The file is deleted whether or not queueing worked; on success CreateAlert has
            ' already copied its bytes.
            If IO.File.Exists(sreport) Then
                Try
                    IO.File.Delete(sreport)
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "clsActiveAlert CreateUserMetricReport Delete attachment", eErrorLevel.Low, "", True)
                End Try
            End If

            Attachments.Clear()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsActiveAlert CreateUserMetricReport", eErrorLevel.Medium)
        End Try

    End Sub

    ''' <summary>
    ''' Expires each assessment that QRY_Assessment_AutoExpiry returns, setting it to Shelved, or to
    ''' Archive when the temporary-assessment option is on. It then reactivates the predecessor
    ''' where its status allows, and queues a notice to the assessment's expiry notification group.
    ''' Only assessments whose status update succeeded go on to reactivation and notice.
    ''' </summary>
    Public Sub AutoExpireAssessments()
		Try
			'open connection if it isn't already open
			If myDb.cnn.State = ConnectionState.Closed Then
				If Not myDb.OpenConnection() Then
					Exit Sub
				End If
			End If

			Dim cmd As New SqlClient.SqlCommand
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "QRY_Assessment_AutoExpiry"
			End With
			Dim dt As DataTable = DataFunctions.OpenDataSet(cmd, False).Tables(0)
			If dt.Rows.Count > 0 Then
				Dim ast As New clsAssessmentAdmin(AlertUserID)
				Dim sb As New Text.StringBuilder
				sb.AppendLine("" & dt.Rows.Count & " assessment(s) to expire")
				Dim eStatus As clsAssessmentAdmin.eAssessmentStatus = clsAssessmentAdmin.eAssessmentStatus.Shelved
				Dim cfg As New clsConfig() 'id 6450
				If cfg.GetBooleanSetting(clsConfig.eOptionID.SetAssessmentStatusOnExpiredTemporaryAssessments) Then
					eStatus = clsAssessmentAdmin.eAssessmentStatus.Archive
				End If
				' The target status's display name comes from the status list by taking the first
				' match. A status missing from the list throws, which is logged and ends the whole
				' run.
				Dim statusList As String = ast.GetAssessmentStatusList.Select("AssessmentStatusID=" & eStatus)(0)("AssessmentStatus").ToString()

				For Each r As DataRow In dt.Rows
					If ast.UpdateAssessmentStatus(CInt(r("AssessmentID")), eStatus) Then
						'task id 5281 re-active any previous assessments
						If Not IsNull(r("PreviousAssessmentID")) Then
							'check if previous assessment was not expired or shelved - if it was then archived, suspended or replaced  then do not re-activate 
							If NullToZero(r("PreviousAssessmentStatusID")) < 3 Then ast.UpdateAssessmentStatus(CInt(r("PreviousAssessmentID")), clsAssessmentAdmin.eAssessmentStatus.Active)
						End If
						' Assessments without an expiry group are only logged. A group with no
						' users is logged and gets no alert.
						If Not IsNull(r("Expired_NotificationGroupID")) Then
							'get a list of users for this group
							cmd = New SqlClient.SqlCommand
							With cmd
								.Connection = myDb.cnn
								.CommandType = CommandType.StoredProcedure
								.CommandText = "QRY_NotificationGroup_Users"
								.Parameters.AddWithValue("@NotificationGroupID", r("Expired_NotificationGroupID"))
							End With
							Dim dtUsers As DataTable = DataFunctions.OpenDataTable(cmd)

							If dtUsers.Rows.Count = 0 Then
								sb.AppendLine("No valid users for group: " & r("NotificationGroup"))
							Else

								FormatSendTo(dtUsers)

								Subject = "Assessment Expiry Alert: " & r("AssessmentName") & " v" & ConvString(r("Version"))

								Dim sbMsg As New Text.StringBuilder()
								sbMsg.AppendLine(r("AssessmentName") & " v" & r("Version") & " has expired and been set to " & statusList & vbCrLf)
								If Not IsNull(r("PreviousAssessmentID")) Then
									sbMsg.AppendLine(r("PreviousAssessmentName") & " v" & r("PreviousVersion") & " has been re-activated")
								Else
									sbMsg.AppendLine("There is no previous assessment to re-activate!")
								End If
								Message = sbMsg.ToString()

								'create the alert
								If CreateAlert() Then
									sb.AppendLine("New assessment expiry alert created for : " & r("AssessmentName"))
								Else
									sb.AppendLine("Failed to assessment expiry create alert for : " & r("AssessmentName"))
								End If 'created alert
								dtUsers.Dispose()
							End If 'users
						Else
							sb.AppendLine("No group to notify for assessment : " & r("AssessmentName"))
						End If 'group
					End If 'successful
				Next

				sb.AppendLine("Finished creating assessment expiry alerts: " & Now())
				ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)
			End If

        Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert AutoExpireAssessments", eErrorLevel.Medium)
		End Try
	End Sub

	''' <summary>
	''' Works in two passes. First, check alerts are raised for the responses returned by the
	''' configurable pending query. Then response action alerts are raised, and each action is
	''' marked with UP_ResponseAction_NotificationSent once its alert succeeds. Failed ones are
	''' logged and left unmarked.
	''' </summary>
	Public Sub CreateResponseAlerts()
		Try
			If myDb.cnn.State = ConnectionState.Closed Then
				If Not myDb.OpenConnection() Then
					Exit Sub
				End If
			End If

			Dim cfg As New clsConfig
			Dim cmd As New SqlClient.SqlCommand
			Dim ds As DataSet
			Dim dt As DataTable
			Dim dr As DataRow
			Dim comKey As String = CStr(cfg.GetSetting(clsConfig.eOptionID.ResponseAlertPendingCommand))
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				' A setting of "0" means the default pending-response procedure.
				If comKey <> "0" Then
					.CommandText = comKey
				Else
					.CommandText = "QRY_Response_NotificationPending"
				End If
			End With

			ds = DataFunctions.OpenDataSet(cmd, False)
			dt = ds.Tables(0)
			If dt.Rows.Count > 0 Then

                Dim resp As New clsResponse(AlertUserID)
                Dim sb As New Text.StringBuilder
                sb.AppendLine("" & dt.Rows.Count & " check(s) to notify")

                For Each dr In dt.Rows
                    ' One clsResponse object is reused; only its ResponseID changes from row to
                    ' row.
                    resp.ResponseID = dr.Item("ResponseID")
                    If Not resp.ResponseAlert(False, False, 0, False) Then
                        sb.AppendLine("Failed to create alert for Check no: " & dr.Item("ResponseID"))
                        Continue For
                    End If
                Next

                sb.AppendLine("Finished creating check alerts: " & Now())
                ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)

            End If

            dt.Dispose()
            ds.Dispose()

            '***********************************************************************
            'Create the response action alerts
            '***********************************************************************
            ds = DataFunctions.OpenDataSet(New SqlClient.SqlCommand With {
                .Connection = myDb.cnn,
                .CommandType = CommandType.StoredProcedure,
                .CommandText = "QRY_ResponseAction_NotificationPending"
                }, False)

            dt = ds.Tables(0)
            If dt.Rows.Count > 0 Then

                Dim resp As New clsResponse(AlertUserID)
                Dim sb As New Text.StringBuilder
                sb.AppendLine("" & dt.Rows.Count & " check(s) to notify")

                For Each dr In dt.Rows
                    resp.ResponseID = dr.Item("ResponseID")
                    resp.ResponseActionID = dr.Item("ResponseActionID")
                    ' The row's NotifySupplier and NotifyAssessor flags count as set when
                    ' non-zero, and a null NotificationGroupID is passed as 0.
                    If Not resp.ResponseAlert(True, NullToZero(dr("NotifySupplier")) <> 0, NullToZero(dr("NotificationGroupID")), NullToZero(dr("NotifyAssessor")) <> 0) Then
                        sb.AppendLine("Failed to create alert for Check no: " & dr.Item("ResponseID"))
                        Continue For
                    Else
                        Dim responseactionAlertCmd As New SqlClient.SqlCommand With {
                            .Connection = myDb.cnn,
                            .CommandType = CommandType.StoredProcedure,
                            .CommandText = "UP_ResponseAction_NotificationSent"
                        }
                        responseactionAlertCmd.Parameters.AddWithValue("@ResponseActionID", dr.Item("ResponseActionID"))

                        ' Marking happens only after a successful alert, so a failed action stays
                        ' unmarked.
                        responseactionAlertCmd.ExecuteScalar()
                    End If
                Next

                sb.AppendLine("Finished creating check alerts: " & Now())
                ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)

            End If

            dt.Dispose()
            ds.Dispose()

         Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsActiveAlert CreateResponseAlerts", eErrorLevel.Medium)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the ServerUTCOffset setting in step with the current offset of the Alert_TimeZone
    ''' zone, writing only when the value differs. Because the offset is read at call time, a
    ''' daylight saving change is picked up on the next call.
    ''' </summary>
    Public Sub UpdateServerUTCOffset()

		Try
			'open connection if it isn't already open
			If myDb.cnn.State = ConnectionState.Closed Then
				If Not myDb.OpenConnection() Then
					Exit Sub
				End If
			End If
			Dim cfg As New clsConfig
			Dim lngOffset As Single = NullToZero(cfg.GetSetting(clsConfig.eOptionID.ServerUTCOffset))

			' Without a configured alert time zone, the stored offset is left unchanged.
			Dim alertTimeZone As String = CStr(myReg.GetValue("Alert_TimeZone"))
			'added a check here if timezone is null V2.0.46
			If IsNull(alertTimeZone) Then Exit Sub


			Dim timeZone As TimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById(alertTimeZone)
			' TimeSpan.Hours keeps only the whole-hour part, so a zone at UTC+5:30 stores 5.
			Dim serverOffset As Single = timeZone.GetUtcOffset(DateTime.Now).Hours
			If serverOffset <> lngOffset Then cfg.UpdateSetting(clsConfig.eOptionID.ServerUTCOffset, serverOffset)

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert UpdateServerUTCOffset", eErrorLevel.Medium)
		End Try

	End Sub

	''' <summary>
	''' Converts a time into the Alert_TimeZone zone. It returns the time unchanged when no zone is
	''' configured or the conversion throws, for example on an unknown zone ID. ConvertTime treats
	''' Local or Unspecified input as machine-local time, so DateTime.Now values shift by the
	''' difference between the server's zone and the alert zone.
	''' </summary>
	Private Function ConvertToCurrentTimeZone(pDate As DateTime) As DateTime

		Try
			Dim alertTimeZone As String = CStr(myReg.GetValue("Alert_TimeZone"))
			If Not IsNull(alertTimeZone) Then
				Dim timeZone As TimeZoneInfo = TimeZoneInfo.FindSystemTimeZoneById(alertTimeZone)
				Return TimeZoneInfo.ConvertTime(pDate, timeZone)
			Else
				Return pDate
			End If
		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert ConvertToCurrentTimeZone", eErrorLevel.Medium)
			Return pDate
		End Try
	End Function

	''' <summary>
	''' Runs each automated task returned by QRY_AutomatedTask_Pending. Type 1 runs CommandText as
	''' SQL, and type 2 calls a namespace;class;method through RunModuleCode. For non-zero types,
	''' the completion is recorded whether or not the task succeeded, and a monitor alert may be
	''' queued.
	''' </summary>
	Public Function RunAutomatedTasks() As Boolean

		Try
			If myDb.cnn.State = ConnectionState.Closed Then
                If Not myDb.OpenConnection() Then
                    Return False
                End If
            End If

			Dim cmd As New SqlClient.SqlCommand()
			With cmd
				.Connection = myDb.cnn
				.CommandType = CommandType.StoredProcedure
				.CommandText = "QRY_AutomatedTask_Pending"
			End With

			Dim dt As DataTable = DataFunctions.OpenDataTable(cmd)

			If dt.Rows.Count > 0 Then
                Dim blnCompleted As Boolean = False 'Set a value for whether the task completed successfully or not

                Dim sb As New Text.StringBuilder
                sb.AppendLine("" & dt.Rows.Count & " task(s) to run")

                Dim dtStart As Date
                Dim dtCompleted As Date
                Dim lSecsDuration As Long
                Dim strErrText As String = ""

                For Each dr As DataRow In dt.Rows
                    dtStart = Date.Now
                    strErrText = ""
                    blnCompleted = False

                    sb.AppendLine("Running task: " & dr.Item("TaskDescription") & ", started at: " & dtStart)

                    ' A TaskType of zero or null is skipped entirely: nothing runs, no completion
                    ' is recorded and no alert is sent.
                    If NullToZero(dr("TaskType")) <> 0 Then
                        Select Case dr.Item("TaskType")
                            Case 1

                                ' The task's own timeout only ever raises the command's default,
                                ' never lowers it. A null or zero value keeps the default.
                                Dim timeout As Integer = NullToZero(dr("CommandTimeout"))

                                cmd = New SqlClient.SqlCommand()

                                With cmd
                                    .Connection = myDb.cnn
                                    .CommandType = CommandType.Text
                                    .CommandText = dr.Item("CommandText")

                                    'If command timeout value exists in DB then use it if it is greater than the default timeout (or if default timeout has been set in connection string - not sure you can set timeout at connection level)
                                    If .CommandTimeout < timeout Then .CommandTimeout = timeout

                                    Try
                                        .ExecuteNonQuery()

										dtCompleted = Date.Now()
                                        lSecsDuration = DateDiff(DateInterval.Second, dtStart, Date.Now())

                                        sb.AppendLine("Completed task: " & dr.Item("TaskDescription") & ", finished at: " & dtCompleted & ", execution time: " & lSecsDuration & " secs")

                                        blnCompleted = True 'set that the task was successful

									Catch sqlEx As Exception
										' SQL failures are caught per task, so one failing task
										' does not stop the rest of the list. The error text goes
										' into the failure alert.
										dtCompleted = Date.Now()
                                        lSecsDuration = DateDiff(DateInterval.Second, dtStart, Date.Now())
                                        strErrText = sqlEx.ToString

                                        sb.AppendLine("ERROR completing task: " & dr.Item("TaskDescription") & ", error at: " & dtCompleted & ", execution time: " & lSecsDuration & " secs")
                                        ErrLog.WriteToErrLog(sqlEx, "clsActiveAlert RunAutomatedTasks SQL Command", eErrorLevel.High, "", False)

                                    End Try

                                End With

                            Case 2  'call module command
                                Dim tArr() As String = dr.Item("CommandText").ToString.Split(";")
                                If tArr.Length >= 3 Then
                                    Dim strNSpace As String = tArr(0)
                                    Dim strClass As String = tArr(1)
                                    Dim strMeth As String = tArr(2)
                                    Dim ret As Object = Nothing
                                    ' Any result or exception handling is left to RunModuleCode;
                                    ' reaching the next line counts as success.
                                    RunModuleCode(strNSpace, strClass, strMeth, Nothing, ret)

                                    dtCompleted = Date.Now()
                                    lSecsDuration = DateDiff(DateInterval.Second, dtStart, Date.Now())

                                    sb.AppendLine("Completed task: " & dr.Item("TaskDescription") & ", finished at: " & dtCompleted & ", execution time: " & lSecsDuration & " secs")

                                    blnCompleted = True 'set that the task was successful
                                Else
                                    sb.AppendLine("ERROR completing task: " & dr.Item("TaskDescription") & ", Invalid action specified")


                                End If
                        End Select

                        ' A task type other than 1 or 2 arrives here with blnCompleted False, so
                        ' it is treated as failed.
                        cmd = New SqlClient.SqlCommand()

                        With cmd
                            .Connection = myDb.cnn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "UP_AutomatedTask_LastCompletion"
                            .Parameters.AddWithValue("@AutomatedTaskID", dr.Item("AutomatedTaskID"))

                            .ExecuteNonQuery()
                            .Dispose()
                        End With

                        'Add the required alerts for Success/Failure
                        If blnCompleted Then

                            'Add an alert if a success or notify - no need to check for no validation as if an alert was set for notify then the task can't be saved without a check for a valid monitor email address
                            If dr.Item("EnableAlerts") = 1 AndAlso Not IsNull(myConfig.GetSetting(clsConfig.eOptionID.AlertMonitorEmail)) Then

                                ' EnableAlerts 1 queues a success notice to the monitor address,
                                ' and 3 queues a failure notice in the branch below. Other values
                                ' send nothing.
                                SendTo = myConfig.GetSetting(clsConfig.eOptionID.AlertMonitorEmail)

                                Dim sbMsg As New Text.StringBuilder
                                sbMsg.AppendLine(dr.Item("TaskDescription") & " completed on " & dtCompleted & vbCrLf)
                                sbMsg.AppendLine(dr.Item("CommandText") & " was executed on " & dtStart & " and completed on " & Date.Now() & ". Execution time: " & lSecsDuration.ToString() & " secs")

                                Subject = dr.Item("TaskDescription") & " Completed Successfully"
                                Message = sbMsg.ToString()

                                CreateAlert()

                            End If

                        Else
                            'Add an alert if a failure or notify
                            If dr.Item("EnableAlerts") = 3 AndAlso Not IsNull(myReg.GetValue("Alert_MonitorEmail")) Then
                                SendTo = myConfig.GetSetting(clsConfig.eOptionID.AlertMonitorEmail)

                                Dim sbMsg As New Text.StringBuilder
                                sbMsg.AppendLine(dr.Item("TaskDescription") & " failed on " & dtCompleted & vbCrLf)
                                sbMsg.AppendLine(dr.Item("CommandText") & " was executed on " & dtStart & " and failed on " & Date.Now() & vbCrLf)
                                sbMsg.AppendLine("Error: " & strErrText)

                                Subject = dr.Item("TaskDescription") & " Execution FAILED"
                                Message = sbMsg.ToString()

                                CreateAlert()

                            End If

                        End If

                    End If
                Next

                sb.AppendLine("Finished running tasks at: " & Now())
                ErrLog.WriteToEventLog(sb.ToString, EventLogEntryType.Information)

            End If

            dt.Dispose()

            Return True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsActiveAlert RunAutomatedTasks", eErrorLevel.High)
            Return False
        End Try

    End Function


#End Region


	Public Enum eAlertPeriod As Integer
		Immediate = 1
		Daily = 2
		Weekly = 3
		Monthly = 4
		Weekend = 5
		DailyWeekday = 6
		Hourly = 7
        Quarterly = 8
    End Enum

#Region "Common Reports"
#Region "Quarterly Routines"
    'added v1.2 to handle quarterly reports
    Public Function QuarterEndCurrent() As DateTime
        ' Returns the first quarter end of this calendar year that is not before today.
        ' TimeSpan.Days truncates toward zero, so on a quarter-end day any time of day still gives
        ' 0 days and that same day is chosen. Any exception is logged and the default DateTime is
        ' returned.
        Try
            Dim dteTemp As DateTime() = {New DateTime(Now().Year, 3, 31), New DateTime(Now().Year, 6, 30), New DateTime(Now().Year, 9, 30), New DateTime(Now().Year, 12, 31)}
            'Get the next quarter we have data for looping through dates until we find one greater than today (i.e. Now)
            Return dteTemp.Where(Function(d) d.Subtract(Now()).Days >= 0).First()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsActiveAlert QuarterEndCurrent", eErrorLevel.Medium)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Stores a PDF specification for each active QAS assessment through SAVE_QAS_Specification,
    ''' keyed by the assessment GUID and named Assessment_&lt;id&gt;.pdf. When the filestream option
    ''' is 0 it does nothing and returns True. An exception is logged, and because no result is set,
    ''' the function then returns False.
    ''' </summary>
    Public Function WriteSpecsToTable() As Boolean

        Try

            If myConfig.GetSetting(clsConfig.eOptionID.UseFilestreamForQAS) = 0 Then 'id 10502 compare to zero as vs 4.0.7 value is returned as single
                Return True
            End If

            If myDb.cnn.State = ConnectionState.Closed Then
                If Not myDb.OpenConnection() Then
                    Return False
                End If
            End If

            Dim dt As DataTable = DataFunctions.OpenDataTable(New SqlClient.SqlCommand() With {
                .Connection = myDb.cnn,
                .CommandType = CommandType.StoredProcedure,
                .CommandText = "QRY_Assessment_ActiveQAS"})

            If dt.Rows.Count > 0 Then
                For Each ass In dt.Rows

                    Dim AssessmentID As Integer = ass("AssessmentID")
                    Dim report As New clsQASSpecReport
                    report.AssessmentId = AssessmentID

                    ' The report is exported into memory and the whole buffer is saved with
                    ' ToArray, so no temporary file is involved.
                    Dim ms As New MemoryStream

                    report.ExportToPDF(ms)

                    With New SqlClient.SqlCommand()

                        .Connection = myDb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "SAVE_QAS_Specification"

                        .Parameters.AddWithValue("@AssessmentGUID", ass("GUID"))

                        .Parameters.AddWithValue("@SpecReportFileName", "Assessment_" & AssessmentID & ".pdf")

                        .Parameters.AddWithValue("@SpecReportImage", ms.ToArray())

                        .ExecuteNonQuery()

                    End With

                Next

            End If

            Return True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsActiveAlert WriteSpecsToTable", eErrorLevel.Medium)
        End Try

    End Function

    ''' <summary>
    ''' Returns the purchase-order list for the date range and user from QRY_Response_GetPOList;
    ''' CreatePeriodAlerts reads its PO column. Errors are logged and give Nothing.
    ''' </summary>
    Private Function GetListOfPosInDateRange(startDate As DateTime, endDate As DateTime, UserID As Integer) As DataTable

        Try
			Using cmd As New SqlClient.SqlCommand("QRY_Response_GetPOList", myDb.cnn) With {.CommandType = CommandType.StoredProcedure}
				cmd.Parameters.AddWithValue("@UserID", UserID)
				cmd.Parameters.AddWithValue("@StartDate", startDate)
				cmd.Parameters.AddWithValue("@EndDate", endDate)
				Return DataFunctions.OpenDataTable(cmd)
			End Using

		Catch ex As Exception
			ErrLog.WriteToErrLog(ex, "clsActiveAlert GetListOfPosInDateRange", eErrorLevel.Medium)
			Return Nothing
		End Try

	End Function

#End Region


End Class
