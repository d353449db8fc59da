Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The alert engine's scheduled calls (clsActiveAlert, run by the alert service host): assessment expiry.</summary>
    <Collection("QC")>
    Public Class AlertEngineTests
        ''' <summary>
        ''' Starts and signs in to the shared session, like the other tests in the "QC" collection.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A temporary version past its expiry is shelved, its previous version is put back in force, and the
        ''' group named for expiry and the administrators are told.</summary>
        <Fact>
        Public Sub AutoExpireAssessments_ShelvesExpiredVersionAndRestoresPrevious()
            ' The random suffix makes the notification subjects built from the name match only
            ' this run's rows.
            Dim name = "Intake check " & Guid.NewGuid().ToString("N").Substring(0, 6)
            ' The previous version is inserted with status 2. Version 2 goes in with status 3, an
            ' expiry one hour in the past, the previous version's id and expiry group 1.
            Dim prevId = CInt(QcSession.Scalar("SELECT COALESCE(MAX(AssessmentID), 9200) + 1 FROM tblAssessment WHERE AssessmentID > 9200"))
            QcSession.Execute("INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, Version, AssessmentStatusID) VALUES (@p0, 1, @p1, 1, 2)", prevId, name)
            QcSession.Execute("INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, Version, AssessmentStatusID, ExpiryDate, PreviousAssessmentID, Expired_NotificationGroupID) VALUES (@p0, 1, @p1, 2, 3, DATE_SUB(NOW(3), INTERVAL 1 HOUR), @p2, 1)", prevId + 1, name, prevId)

            ' Call New ... invokes the method on a fresh instance without keeping it.
            QcSession.Run(Sub() Call New clsActiveAlert().AutoExpireAssessments())

            ' The order is by descending id, so "2|3" means the two versions have swapped status
            ' ids: version 2 now holds 2 and version 1 holds 3.
            Assert.Equal("2|3", String.Join("|", QcSession.Query("SELECT AssessmentStatusID FROM tblAssessment WHERE AssessmentID IN (@p0, @p1) ORDER BY AssessmentID DESC", prevId, prevId + 1).AsEnumerable().Select(Function(r) r(0))))
            ' Rows(0) throws if no expiry notification with this subject was queued.
            Dim expiry = QcSession.Query("SELECT SendTo, MessageBody FROM tblNotification WHERE Subject = @p0", "Assessment Expiry Alert: " & name & " v2").Rows(0)
            ' SendTo lists two recipients, comma separated, for the expiry group and the
            ' administrators.
            Assert.Equal("qc.admin@lanvalor.example,qc.inspector@lanvalor.example", CStr(expiry("SendTo")))
            Assert.Contains(name & " v2 has expired and been set to Shelved", CStr(expiry("MessageBody")))
            Assert.Contains(name & " v1 has been re-activated", CStr(expiry("MessageBody")))
            ' The shelved alert is a separate notification with a fixed subject, so the latest one
            ' by id is taken.
            Assert.Contains("Assessment: " & name, CStr(QcSession.Scalar("SELECT MessageBody FROM tblNotification WHERE Subject = 'Assessment Shelved Alert' ORDER BY NotificationID DESC")))
        End Sub

        ''' <summary>A weekly detailed alert: the checks of its type completed since it was last sent, as the response report in
        ''' PDF, queued to each member of its group; the set-up is marked sent.</summary>
        <Fact>
        Public Sub CreatePeriodAlerts_QueuesTheDetailedReportToTheGroup()
            ' A fresh check is made so that the hour since LastSent holds at least one check for
            ' the report.
            OverrideTests.NewCheck()
            Dim name = "Weekly intake " & Guid.NewGuid().ToString("N").Substring(0, 6)
            QcSession.Execute("INSERT INTO tblNotificationSetup (NotificationName, Frequency, NotificationTypeID, ReportType, AssessmentTypeID, NotificationGroupID, LastSent) VALUES (@p0, 3, 2, 2, 1, 2, DATE_SUB(NOW(3), INTERVAL 1 HOUR))", name)
            Dim setupId = CInt(QcSession.Scalar("SELECT NotificationSetupID FROM tblNotificationSetup WHERE NotificationName = @p0", name))
            ' Only notifications above this id are read afterwards. Single then requires that
            ' exactly one mail was queued.
            Dim last = CInt(QcSession.Scalar("SELECT COALESCE(MAX(NotificationID), 0) FROM tblNotification"))

            Assert.True(QcSession.Run(Function() New clsActiveAlert().CreatePeriodAlerts(clsActiveAlert.eAlertPeriod.Weekly, setupId)))

            Dim mail = QcSession.Query("SELECT SendTo, Subject, MessageBody, AttachmentTitle, Attachment FROM tblNotification WHERE NotificationID > @p0", last).Rows.Cast(Of DataRow).Single()
            Assert.Equal("qc.admin@lanvalor.example", CStr(mail("SendTo")))
            ' The date is formatted inside Run so that it uses the same culture as the code that
            ' builds the subject.
            Assert.Equal("Weekly QC Report " & QcSession.Run(Function() Date.Today.ToShortDateString()) & " (Intake Check)", CStr(mail("Subject")))   ' in the UI thread's culture
            Assert.Equal("QC Detail Report attached", CStr(mail("MessageBody")))
            Assert.StartsWith("QCCheck_", CStr(mail("AttachmentTitle")))
            ' A PDF file starts with the four ASCII bytes "%PDF".
            Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(DirectCast(mail("Attachment"), Byte()), 0, 4))
            ' LastSent within the last five minutes shows the setup was marked as sent.
            Assert.True(CDate(QcSession.Scalar("SELECT LastSent FROM tblNotificationSetup WHERE NotificationSetupID = @p0", setupId)) > Date.Now.AddMinutes(-5))
        End Sub

        ''' <summary>An alert due at a time of day goes once that time has passed today (and not again the same day); one due
        ''' later today waits.</summary>
        <Fact>
        Public Sub CreateAlertsByTime_SendsOnlyTheAlertsWhoseTimeHasCome()
            OverrideTests.NewCheck()
            Dim tag = Guid.NewGuid().ToString("N").Substring(0, 6)
            ' Two setups, both last sent a day ago. "Due" has a send time one minute ago, and
            ' "Later" has 23:59:59.
            QcSession.Execute("INSERT INTO tblNotificationSetup (NotificationName, Frequency, NotificationTypeID, ReportType, AssessmentTypeID, NotificationGroupID, SendTime, LastSent) VALUES (@p0, 3, 2, 2, 1, 2, TIME(DATE_SUB(NOW(), INTERVAL 1 MINUTE)), DATE_SUB(NOW(3), INTERVAL 1 DAY)), (@p1, 3, 2, 2, 1, 2, '23:59:59', DATE_SUB(NOW(3), INTERVAL 1 DAY))", "Due " & tag, "Later " & tag)
            ' Within two minutes after midnight, one minute ago still lies in yesterday. After
            ' 23:58, Later's time is close to passing. In either window the test returns without
            ' asserting.
            If Date.Now.TimeOfDay < TimeSpan.FromMinutes(2) OrElse Date.Now.TimeOfDay > New TimeSpan(23, 58, 0) Then Return   ' around midnight "today" is ambiguous
            Assert.True(QcSession.Run(Function() New clsActiveAlert().CreateAlertsByTime()))

            ' Only names ending in this run's tag whose LastSent moved into the last five minutes
            ' were sent by this call.
            Dim sent = QcSession.Query("SELECT NotificationName FROM tblNotificationSetup WHERE NotificationName LIKE @p0 AND LastSent > DATE_SUB(NOW(3), INTERVAL 5 MINUTE)", "% " & tag)
            Assert.Equal({"Due " & tag}, sent.AsEnumerable().Select(Function(r) CStr(r(0))))
            ' Repeats the due condition: no setup of this run whose send time has passed today may
            ' still be unsent.
            Assert.Empty(QcSession.Query("SELECT NotificationSetupID FROM tblNotificationSetup WHERE NotificationName LIKE @p0 AND SendTime IS NOT NULL AND TIMESTAMP(CURDATE(), SendTime) <= NOW(3) AND (LastSent IS NULL OR LastSent < TIMESTAMP(CURDATE(), SendTime))", "% " & tag).Rows)
        End Sub

        ''' <summary>The quarterly user metric report goes to the account manager (option 97) as a PDF, with the count of active
        ''' mobile devices.</summary>
        <Fact>
        Public Sub CreateUserMetricReport_MailsTheAccountManager()
            OverrideTests.NewCheck()
            ' Option 97 is set for this test only. The Finally block below puts it back to NULL.
            QcSession.Execute("UPDATE tblConfig SET OptionValue = 'account.manager@lanvalor.example' WHERE OptionID = 97")
            Dim last = CInt(QcSession.Scalar("SELECT COALESCE(MAX(NotificationID), 0) FROM tblNotification"))
            Try
                QcSession.Run(Sub()
                                  ' The "Config" cache is cleared so the new option value is read.
                                  ' It is cleared again after the restore, so later tests do not
                                  ' see the old value.
                                  Call New clsCache(Of Object)("Config").Clear()
                                  Call New clsActiveAlert().CreateUserMetricReport()
                              End Sub)
            Finally
                QcSession.Execute("UPDATE tblConfig SET OptionValue = NULL WHERE OptionID = 97")
                QcSession.Run(Sub() Call New clsCache(Of Object)("Config").Clear())
            End Try

            ' Single requires exactly one notification queued since the id taken before the call.
            Dim mail = QcSession.Query("SELECT SendTo, Subject, MessageBody, Attachment FROM tblNotification WHERE NotificationID > @p0", last).Rows.Cast(Of DataRow).Single()
            Assert.Equal("account.manager@lanvalor.example", CStr(mail("SendTo")))
            Assert.StartsWith("User Metric Report ", CStr(mail("Subject")))
            Assert.Contains("Total number of active offline Mobile devices: ", CStr(mail("MessageBody")))
            Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(DirectCast(mail("Attachment"), Byte()), 0, 4))
        End Sub
    End Class
End Namespace
