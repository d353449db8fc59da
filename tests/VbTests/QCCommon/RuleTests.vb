Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>Password rules: strength and reuse (clsUserAdmin.ValidatePassword), expiry with its grace period and the
    ''' lock after repeated failed log-ons (clsUser).</summary>
    <Collection("QC")>
    Public Class PasswordRuleTests
        Public Sub New()
            ' Unlike the other test classes, no user is signed in here; each test resets qcuser
            ' itself.
            QcSession.Start()
        End Sub

        <Fact>
        Public Sub WeakOrRecentPasswordsAreRefused()
            LogOnTests.ResetUser("qcuser")
            Dim userID = CInt(QcSession.Scalar("SELECT UserID FROM tblUser WHERE UserName = 'qcuser'"))
            Dim results = QcSession.Run(Function()
                                            Dim admin As New clsUserAdmin(userID)
                                            Dim r As New List(Of String)
                                            ' There is one candidate per outcome: too short,
                                            ' letters only, AdminPassword (which the expected
                                            ' result shows as recent for qcuser after the reset),
                                            ' and a strong new password.
                                            For Each candidate In {"Ab1!", "alllowercaseletters", QcSession.AdminPassword, "Fresh#Pass2027"}
                                                Dim warning As String = ""
                                                ' The warning comes back through the third argument
                                                ' and is joined to the result, e.g. 'False:<weak
                                                ' text>'. An accepted password leaves it empty,
                                                ' giving 'True:'.
                                                r.Add(admin.ValidatePassword(candidate, userID, warning) & ":" & warning)
                                            Next
                                            Return r
                                        End Function)
            Dim weak = SystemGlobals.GetCaption("MSG_UserWeakPassword"), recent = SystemGlobals.GetCaption("MSG_UserRecentPassword")
            Assert.Equal({"False:" & weak, "False:" & weak, "False:" & recent, "True:"}, results.ToArray())
        End Sub

        <Fact>
        Public Sub ExpiryGivesGraceThenDisables()
            LogOnTests.ResetUser("qcuser")
            Dim outcomes As New List(Of Integer)
            ' Worked against the 90 valid days and 14 days of grace: 10 days is still valid (0),
            ' 95 is 5 days into the grace (1), and 120 is 30 days past expiry, beyond the grace
            ' (2).
            For Each daysAgo In {10, 95, 120}         ' valid 90 days (option 46), grace 14 (option 51)
                ' NOW(3) is the database server's clock, so the age is counted on the same clock
                ' the expiry check reads.
                QcSession.Execute("UPDATE tblUser SET PasswordChanged = DATE_SUB(NOW(3), INTERVAL @p0 DAY) WHERE UserName = 'qcuser'", daysAgo)
                outcomes.Add(QcSession.Run(Function() SystemGlobals.myUser.CheckPasswordExpiryDate("qcuser")))
            Next
            Assert.Equal({0, 1, 2}, outcomes.ToArray())
        End Sub

        <Fact>
        Public Sub RepeatedFailedLogOnsLockTheAccount()
            LogOnTests.ResetUser("qcuser")
            Dim results As New List(Of Integer)
            QcSession.Run(Sub()
                              ' Four wrong passwords in a row; the expected 0,0,0,2 puts the lock
                              ' at the fourth attempt.
                              For attempt = 1 To 4
                                  Dim r = SystemGlobals.myUser.ValidateUser("qcuser", "Wrong#Guess" & attempt)
                                  ' Only a plain failure (0) is logged; an attempt that already
                                  ' reports the lock is not logged again.
                                  If r = 0 Then SystemGlobals.myUser.LogFailedLogin("qcuser", String.Empty, "")   ' as frmLogin does
                                  results.Add(r)
                              Next
                              ' Once the account is locked, even the right password returns 2.
                              results.Add(SystemGlobals.myUser.ValidateUser("qcuser", QcSession.AdminPassword))
                          End Sub)
            Assert.Equal({0, 0, 0, 2, 2}, results.ToArray())
            ' Locking also clears the stored password to NULL, so the account can't be used again
            ' until it is reset.
            Assert.Equal(DBNull.Value, QcSession.Scalar("SELECT Password FROM tblUser WHERE UserName = 'qcuser'"))
            Assert.True(QcSession.Run(Function() clsUserAdmin.IsUserLocked("qcuser")))
            ' Resetting again keeps the locked account from carrying over into other tests.
            LogOnTests.ResetUser("qcuser")
        End Sub
    End Class

    ''' <summary>Corrective action status changes: the workflow the status list offers, sign-off needing the signer's
    ''' credentials, and the record-lock audit trail (clsRecordLock) written by review and sign-off.</summary>
    <Collection("QC")>
    Public Class CorrectiveActionRuleTests
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub StatusListFollowsTheWorkflow()
            Dim offered = QcSession.Run(Function()
                                            Dim lookup As New clsDataLookup
                                            ' Each status's offered list is turned into the first
                                            ' column of each row, joined by commas. The assert
                                            ' fixes the order the command returns as well as the
                                            ' set; from status 5 only 5 itself is offered.
                                            Return {1, 4, 5}.Select(Function(s) String.Join(",", DataFunctions.OpenDataTable(lookup.GetCAStatusCommand(s)).AsEnumerable().Select(Function(r) CInt(r(0))))).ToArray()
                                        End Function)
            Assert.Equal({"1,2,4,3,8", "4,5,6", "5"}, offered)
        End Sub

        <Fact>
        Public Sub SignOffNeedsCredentialsAndIsAudited()
            ' The corrective action starts as Completed, the state that sign-off is tried from.
            Dim id = CorrectiveActionTests.NewCorrectiveAction("Sign me off", status:=CInt(eCorrectiveActionStatus.Completed))
            Dim password = QcSession.AdminPassword
            Dim saved = SystemGlobals.myResources.LookupResource("MSG_SaveComplete")
            Dim reviewed = SystemGlobals.myResources.LookupResource("MSG_CAReviewed")
            Dim invalid = SystemGlobals.myResources.LookupResource("MSG_InvalidUser")
            ' The login dialog is filled with whatever password holds when the dialog appears. The
            ' lambda captures the variable, so changing it between clicks changes the credentials
            ' given.
            QcSession.Dialogs.Answer(Function(d)
                                         If TypeOf d Is frmLogin Then
                                             DialogDriver.Ctl(Of TextBox)(d, "txtUsername").Text = "admin"
                                             DialogDriver.Ctl(Of TextBox)(d, "txtPassword").Text = password
                                             DialogDriver.Ctl(Of Button)(d, "btnLogin").PerformClick()
                                             ' If the form is still showing after the click
                                             ' (credentials refused), it is cancelled so the modal
                                             ' call returns.
                                             If d.Visible Then d.DialogResult = DialogResult.Cancel
                                             Return True
                                         End If
                                         ' The invalid-user message comes from the wrong-password
                                         ' attempt and is acknowledged with OK.
                                         If d.GetType().Name = "MessageBoxForm" Then Return DialogDriver.TextOf(d).Contains(invalid) AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                         ' For frmMessageBox the text must equal a resource
                                         ' exactly, not just contain it.
                                         Return TypeOf d Is frmMessageBox AndAlso {saved, reviewed}.Contains(DialogDriver.TextOf(d)) AndAlso DialogDriver.Reply(d, DialogResult.OK)
                                     End Function)
            QcSession.Run(Sub()
                              Dim f As New frmLogCorrectiveAction With {.CorrectiveActionID = id}
                              f.Show()
                              password = "Not#ThePassword1"                      ' a wrong password: nothing is signed off
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboStatus").Value = CInt(eCorrectiveActionStatus.Signed_Off)
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSave").PerformClick()
                              ' The status is unchanged after the refused sign-off, so a failed
                              ' credential check saves nothing.
                              Assert.Equal(4, CInt(QcSession.Scalar("SELECT CAStatusID FROM tblCorrectiveAction WHERE CorrectiveActionID = @p0", id)))
                              password = QcSession.AdminPassword
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnReview").PerformClick()
                              ' With the right password now in place, review and then save and
                              ' close carry the sign-off through.
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnSaveClose").PerformClick()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Dim row = QcSession.Query("SELECT CAStatusID, SignOff_UserID, DateSignedOff FROM tblCorrectiveAction WHERE CorrectiveActionID = @p0", id).Rows(0)
            Assert.Equal(5, CInt(row("CAStatusID")))
            ' User 1 is the one who signed in through the login dialog, not only the session's
            ' user.
            Assert.Equal(1, CInt(row("SignOff_UserID")))
            Dim trail = QcSession.Query("SELECT LockStatus FROM tblRecordLock_CorrectiveAction WHERE CorrectiveActionID = @p0 ORDER BY RecordLockID", id)
            ' Ordered by RecordLockID, the trail must be exactly created, reviewed, signed off:
            ' the refused attempt writes no row.
            Assert.Equal({CInt(clsRecordLock.eLockStatus.Created), CInt(clsRecordLock.eLockStatus.Reviewed), CInt(clsRecordLock.eLockStatus.SignedOff)},
                         trail.AsEnumerable().Select(Function(r) CInt(r(0))).ToArray())
        End Sub
    End Class

    ''' <summary>Scheduling: due assessment schedules raise their task once and move on; an overdue scheduled task fails.</summary>
    <Collection("QC")>
    Public Class SchedulingRuleTests
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub DueScheduleRaisesOneTaskAndMovesOn()
            Dim title = "Weekly pest check " & Guid.NewGuid().ToString("N").Substring(0, 6)
            ' NextDue is 15 days back with a 7-day interval, so two intervals have passed. Only
            ' one task is expected, and one step of 7 would still leave NextDue 8 days in the
            ' past; the assert below needs it within the coming 7 days.
            QcSession.Execute("INSERT INTO tblTaskSchedule (AssessmentTypeID, TaskTitle, NotificationGroupID, IntervalDays, DurationHours, NextDue) VALUES (2, @p0, 1, 7, 48, DATE_SUB(NOW(3), INTERVAL 15 DAY))", title)
            ' An open task whose deadline passed an hour ago; it is expected to end as status 3.
            QcSession.Execute("INSERT INTO tblTask (TaskTypeID, TaskTitle, NotificationGroupID, DateDeadline, CAStatusID) VALUES (1, @p0, 1, DATE_SUB(NOW(3), INTERVAL 1 HOUR), 1)", title & " (last)")
            QcSession.Run(Sub()
                              ' Building a task view is what raises due tasks; building a second
                              ' one checks that the same due schedule is not raised twice.
                              Dim view As New clsTaskView
                              Dim again As New clsTaskView                 ' a second look raises nothing more
                          End Sub)
            Assert.Equal(1, CInt(QcSession.Scalar("SELECT COUNT(*) FROM tblTask WHERE TaskTitle = @p0 AND TaskTypeID = 1 AND CAStatusID = 1", title)))
            Dim nextDue = CDate(QcSession.Scalar("SELECT NextDue FROM tblTaskSchedule WHERE TaskTitle = @p0", title))
            Assert.InRange(nextDue, Date.Now, Date.Now.AddDays(7))
            Assert.Equal(3, CInt(QcSession.Scalar("SELECT CAStatusID FROM tblTask WHERE TaskTitle = @p0", title & " (last)")))
        End Sub

        <Fact>
        Public Sub ReminderFallsHalfwayToTheDeadline()
            Dim deadline = Date.Today.AddDays(10).AddHours(9)
            ' A deadline 10 days and 9 hours out gives a reminder exactly 5 days earlier at
            ' whatever hour the test runs. The half is counted in whole days and keeps the
            ' deadline's time of day.
            Assert.Equal(deadline.AddDays(-5), clsCorrectiveAction.DefaultReminderDate(deadline).Value)
            ' A deadline only one day off gives no reminder at all.
            Assert.Null(clsCorrectiveAction.DefaultReminderDate(Date.Today.AddDays(1)))
        End Sub
    End Class
End Namespace
