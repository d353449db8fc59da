Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The alert engine's public calls: CreateAlert queues a message, SendPendingAlerts e-mails the queue over SMTP
    ''' (registry Alert_* settings) and records each send; a failed one is retried and given up after three attempts.</summary>
    <Collection("QC")>
    Public Class AlertTests
        ''' <summary>
        ''' Every unsent notification is marked as sent, so SendPendingAlerts sees only what this
        ''' test queues. SMTP goes to the loopback address, where SmtpSink listens.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
            QcSession.Execute("UPDATE tblNotification SET DateSent = NOW(3) WHERE DateSent IS NULL")
            SystemGlobals.myReg.SetValue("Alert_SmtpServer", "127.0.0.1")
            SystemGlobals.myReg.SetValue("Alert_SendFrom", "qc.alerts@lanvalor.example")
        End Sub

        ''' <summary>
        ''' Queues an alert with one CSV attachment through CreateAlert. Returns its notification
        ''' id, found by the unique subject.
        ''' </summary>
        Private Shared Function Queue(subject As String) As Integer
            QcSession.Run(Sub()
                              Dim alert As New clsActiveAlert With {.SendTo = "qc.inspector@lanvalor.example", .Subject = subject, .Message = "Please check intake bay 2."}
                              alert.Attachments.Add(New NamedMemoryStream("readings.csv", Text.Encoding.ASCII.GetBytes("probe,4.5" & vbCrLf)))
                              Assert.True(alert.CreateAlert())
                          End Sub)
            Return CInt(QcSession.Scalar("SELECT NotificationID FROM tblNotification WHERE Subject = @p0", subject))
        End Function

        <Fact>
        Public Sub CreateAndSendAlert_DeliversByMailAndMarksSent()
            Dim subject = "Intake temperature " & Guid.NewGuid().ToString("N").Substring(0, 6)
            Dim id = Queue(subject)
            ' Port 25 is the standard SMTP port. Leaving the Using block stops the listener.
            Using smtp As New SmtpSink(25)
                ' Only the message box reporting exactly one sent alert is answered. That count
                ' relies on the constructor having cleared older pending mail.
                QcSession.Dialogs.Answer(Function(d) d.GetType().Name = "MessageBoxForm" AndAlso DialogDriver.TextOf(d).Contains("1 alert(s) sent!") AndAlso DialogDriver.Reply(d, DialogResult.OK))
                Assert.True(QcSession.Run(Function() New clsActiveAlert().SendPendingAlerts()))
                Assert.Empty(QcSession.Dialogs.Unexpected)
                ' Single requires the sink to have received exactly one message.
                Dim mail = smtp.Messages.Single()
                Assert.Contains("Subject: " & subject, mail)
                Assert.Contains("To: qc.inspector@lanvalor.example", mail)
                Assert.Contains("readings.csv", mail)
            End Using
            Assert.NotEqual(DBNull.Value, QcSession.Scalar("SELECT DateSent FROM tblNotification WHERE NotificationID = @p0", id))
        End Sub

        <Fact>
        Public Sub FailedAlert_IsRetriedThenGivenUp()
            ' No SmtpSink runs in this test, so connecting to the loopback fails. The registry
            ' timeout of 2 keeps each failed attempt short.
            Dim id = Queue("Undeliverable " & Guid.NewGuid().ToString("N").Substring(0, 6))
            SystemGlobals.myReg.SetValue("Alert_SmtpTimeout", 2)
            ' Any message box is answered OK, so failure messages do not block the three runs.
            QcSession.Dialogs.Answer(Function(d) (TypeOf d Is frmMessageBox OrElse d.GetType().Name = "MessageBoxForm") AndAlso DialogDriver.Reply(d, DialogResult.OK))
            For attempt = 1 To 3
                QcSession.Run(Function() New clsActiveAlert().SendPendingAlerts())      ' nothing listens for SMTP
                ' Each run adds exactly one to SendAttempts: 1, then 2, then 3.
                Assert.Equal(attempt, CInt(QcSession.Scalar("SELECT SendAttempts FROM tblNotification WHERE NotificationID = @p0", id)))
            Next
            ' After the third failure the pending procedure no longer lists the notification.
            ' DateSent stays NULL, so it was given up, not sent.
            Dim pending = QcSession.Run(Function() DataFunctions.OpenDataTable(New SqlClient.SqlCommand("QRY_Notification_Pending", SystemGlobals.myDb.cnn) With {.CommandType = CommandType.StoredProcedure}))
            Assert.DoesNotContain(pending.AsEnumerable(), Function(r) CInt(r("NotificationID")) = id)
            Assert.Equal(DBNull.Value, QcSession.Scalar("SELECT DateSent FROM tblNotification WHERE NotificationID = @p0", id))
        End Sub

        <Fact>
        Public Sub EscalateCorrectiveActions_AlertsEachPendingStatusOnce()
            Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
            ' as QC Mobile leaves them when it cannot alert: not yet notified
            QcSession.Execute("INSERT INTO tblCorrectiveAction (CASourceID, CATitle, CAReason, CARequired, AssignUserID, CAStatusID, DateDeadline) VALUES (4, @p0, 'r', 'q', 2, 1, DATE_ADD(NOW(3), INTERVAL 2 DAY))", "Logged offline " & tag)
            ' Three actions are set up: status 1 never notified, status 4 with an action taken,
            ' and status 2 with a past reminder date and a notification already sent.
            QcSession.Execute("INSERT INTO tblCorrectiveAction (CASourceID, CATitle, CAReason, CARequired, AssignUserID, CAStatusID, ActionTaken, DateDeadline) VALUES (4, @p0, 'r', 'q', 2, 4, 'done', DATE_ADD(NOW(3), INTERVAL 2 DAY))", "Completed offline " & tag)
            QcSession.Execute("INSERT INTO tblCorrectiveAction (CASourceID, CATitle, CAReason, CARequired, AssignUserID, CAStatusID, DateDeadline, ReminderDate, NotificationSent) VALUES (4, @p0, 'r', 'q', 2, 2, DATE_ADD(NOW(3), INTERVAL 2 DAY), DATE_SUB(NOW(3), INTERVAL 1 HOUR), NOW(3))", "Remind me " & tag)
            QcSession.Dialogs.Answer(Nothing)
            QcSession.Run(Sub()
                              ' The escalation runs twice. Expecting exactly three subjects
                              ' afterwards proves the second run queues nothing new.
                              Assert.True(New clsActiveAlert().EscalateCorrectiveActions())
                              Assert.True(New clsActiveAlert().EscalateCorrectiveActions())
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Dim subjects = QcSession.Query("SELECT Subject FROM tblNotification WHERE Subject LIKE @p0 ORDER BY Subject", "%" & tag).AsEnumerable().Select(Function(r) CStr(r(0))).ToArray()
            ' The expected order is alphabetical because of ORDER BY Subject.
            Assert.Equal({"Corrective Action [Completed]: Completed offline " & tag,
                          "New Corrective Action: Logged offline " & tag,
                          "Reminder for Corrective Action [In Progress]: Remind me " & tag}, subjects)
        End Sub

        <Fact>
        Public Sub AutomatedTaskRunsItsCommandWhenDue()
            ' Every existing task is deactivated, so only the task inserted below can run.
            QcSession.Execute("UPDATE tblAutomatedTask SET Active = 0")
            QcSession.Execute("DELETE FROM TEMP_Selected WHERE UserID = 4242")
            QcSession.Execute("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES (4242, 1), (4242, 2)")
            ' Task type 1 runs its SQL command. IntervalMinutes 60 makes it due again only an hour
            ' after completing.
            QcSession.Execute("INSERT INTO tblAutomatedTask (TaskDescription, TaskType, CommandText, IntervalMinutes) VALUES ('Purge old selections', 1, 'DELETE FROM TEMP_Selected WHERE UserID = 4242', 60)")
            QcSession.Dialogs.Answer(Nothing)
            QcSession.Run(Sub() Assert.True(New clsActiveAlert().RunAutomatedTasks()))
            Assert.Equal(0, CInt(QcSession.Scalar("SELECT COUNT(*) FROM TEMP_Selected WHERE UserID = 4242")))
            ' CDate throws if LastCompletion is NULL, so this also checks that the run recorded a
            ' completion on an active task.
            Dim done = CDate(QcSession.Scalar("SELECT LastCompletion FROM tblAutomatedTask WHERE TaskDescription = 'Purge old selections' AND Active = 1"))
            QcSession.Execute("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES (4242, 3)")
            ' The new row survives because the task completed less than an hour ago.
            QcSession.Run(Sub() Assert.True(New clsActiveAlert().RunAutomatedTasks()))           ' not due again for an hour
            Assert.Equal(1, CInt(QcSession.Scalar("SELECT COUNT(*) FROM TEMP_Selected WHERE UserID = 4242")))
            Assert.Empty(QcSession.Dialogs.Unexpected)
        End Sub

        ''' <summary>A task that fails after another task of the same run succeeded still gets its failure alert.</summary>
        <Fact>
        Public Sub AutomatedTaskFailingAfterASuccessfulOneIsReported()
            Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
            QcSession.Execute("UPDATE tblAutomatedTask SET Active = 0")
            QcSession.Execute("INSERT INTO tblAutomatedTask (TaskDescription, TaskType, CommandText) VALUES (@p0, 1, 'DELETE FROM TEMP_Selected WHERE UserID = 4242')", "Purge " & tag)
            ' The second task has type 2 with the command "no action" and EnableAlerts 3. It runs
            ' after the first task, which succeeds.
            QcSession.Execute("INSERT INTO tblAutomatedTask (TaskDescription, TaskType, CommandText, EnableAlerts) VALUES (@p0, 2, 'no action', 3)", "Broken " & tag)
            ' The monitoring address is set in both config option 32 and the registry. The config
            ' value is reset to NULL in Finally.
            QcSession.Execute("UPDATE tblConfig SET OptionValue = 'qc.monitor@lanvalor.example' WHERE OptionID = 32")
            SystemGlobals.myReg.SetValue("Alert_MonitorEmail", "qc.monitor@lanvalor.example")
            QcSession.Dialogs.Answer(Nothing)
            Try
                QcSession.Run(Sub()
                                  Call New clsCache(Of Object)("Config").Clear()
                                  Assert.True(New clsActiveAlert().RunAutomatedTasks())
                              End Sub)
            Finally
                QcSession.Execute("UPDATE tblConfig SET OptionValue = NULL WHERE OptionID = 32")
                QcSession.Run(Sub() Call New clsCache(Of Object)("Config").Clear())
            End Try
            ' The failure alert's subject is the task description followed by " Execution FAILED",
            ' and it goes to the monitoring address.
            Assert.Equal("qc.monitor@lanvalor.example", CStr(QcSession.Scalar("SELECT SendTo FROM tblNotification WHERE Subject = @p0", "Broken " & tag & " Execution FAILED")))
        End Sub
    End Class

    ''' <summary>A minimal SMTP receiver on 127.0.0.1 for the alert tests: accepts every message and keeps its text.</summary>
    Public NotInheritable Class SmtpSink
        Implements IDisposable
        Private ReadOnly _listener As TcpListener
        ''' <summary>
        ''' Received message texts are added under a lock on this list, because the serving thread
        ''' fills it while the test thread reads it.
        ''' </summary>
        Public ReadOnly Messages As New List(Of String)

        Public Sub New(port As Integer)
            ' Listens on the loopback address only, on the given port.
            _listener = New TcpListener(IPAddress.Loopback, port)
            _listener.Start()
            ' As a background thread it does not keep the test process alive after the tests end.
            Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start()
        End Sub

        Private Sub Serve()
            ' When Dispose stops the listener, the blocked AcceptTcpClient throws, and the Catch
            ' ends the thread.
            Try
                While True
                    ' Serves one client at a time. It sends the 220 greeting, then answers each
                    ' command line until QUIT or until the connection closes.
                    Using client = _listener.AcceptTcpClient(), stream = client.GetStream(),
                          reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                        writer.WriteLine("220 localhost ready")
                        Dim line As String = reader.ReadLine()
                        While line IsNot Nothing
                            ' Only the first word of the line decides the reply, compared in upper
                            ' case.
                            Dim verb = line.Split(" "c)(0).ToUpperInvariant()
                            If verb = "DATA" Then
                                writer.WriteLine("354 go ahead")
                                Dim body As New Text.StringBuilder
                                Dim l = reader.ReadLine()
                                ' A message body runs until a line holding just "." or until the
                                ' connection closes, when ReadLine returns Nothing.
                                While l IsNot Nothing AndAlso l <> "."
                                    body.AppendLine(l)
                                    l = reader.ReadLine()
                                End While
                                SyncLock Messages
                                    Messages.Add(body.ToString())
                                End SyncLock
                                writer.WriteLine("250 queued")
                            ElseIf verb = "QUIT" Then
                                writer.WriteLine("221 bye")
                                ' Exit While leaves only the inner command loop. Leaving the Using
                                ' block closes this client, and the outer loop waits for the next
                                ' one.
                                Exit While
                            ElseIf verb = "EHLO" Then
                                writer.WriteLine("250 localhost")
                            Else
                                ' Every other command, such as MAIL FROM or RCPT TO, gets a plain
                                ' 250.
                                writer.WriteLine("250 ok")
                            End If
                            line = reader.ReadLine()
                        End While
                    End Using
                End While
            Catch ex As Exception
                ' listener stopped
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stopping the listener makes the serving thread's pending accept fail, which ends
            ' that thread.
            _listener.Stop()
        End Sub
    End Class
End Namespace
