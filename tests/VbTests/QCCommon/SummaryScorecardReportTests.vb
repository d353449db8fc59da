Imports System.IO
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The reports the alert engine mails (clsActiveAlert.CreatePeriodAlerts): the QC summary report
    ''' (clsResponseSummaryReport) of a standard alert, and the user scorecard (clsUserScorecardReport) of an automated one.</summary>
    <Collection("QC")>
    Public Class SummaryScorecardReportTests
        ''' <summary>
        ''' xUnit builds a new instance of the class for each Fact, so every test starts and signs
        ''' in to the session before its own steps run.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A weekly summary alert on intake checks: the checks completed since it was last sent, one line each with
        ''' supplier, product, flag and comments, as a PDF queued to the group.</summary>
        <Fact>
        Public Sub PeriodAlert_SummaryReportListsTheChecksSinceLastSent()
            Dim product = ProfileReportTests.NewSupplierProduct(3)
            ' The random six-character suffix keeps the setup name unique, so the lookup by name
            ' below finds only this test's row even when earlier runs left setups behind.
            Dim name = "Weekly summary " & Guid.NewGuid().ToString("N").Substring(0, 6)
            ' LastSent is one hour back, so the period the alert reports on begins before the
            ' checks just created and includes them.
            QcSession.Execute("INSERT INTO tblNotificationSetup (NotificationName, Frequency, NotificationTypeID, ReportType, AssessmentTypeID, NotificationGroupID, LastSent) VALUES (@p0, 3, 2, 1, 1, 2, DATE_SUB(NOW(3), INTERVAL 1 HOUR))", name)
            Dim setupId = CInt(QcSession.Scalar("SELECT NotificationSetupID FROM tblNotificationSetup WHERE NotificationName = @p0", name))
            ' COALESCE gives 0 on an empty table. Every mail queued by this run then has a
            ' NotificationID greater than this value.
            Dim last = CInt(QcSession.Scalar("SELECT COALESCE(MAX(NotificationID), 0) FROM tblNotification"))

            Assert.True(QcSession.Run(Function() New clsActiveAlert().CreatePeriodAlerts(clsActiveAlert.eAlertPeriod.Weekly, setupId)))

            ' Single() fails on zero rows or on several, so the alert must queue exactly one mail
            ' for this setup.
            Dim mail = QcSession.Query("SELECT SendTo, Subject, MessageBody, Attachment FROM tblNotification WHERE NotificationID > @p0", last).Rows.Cast(Of DataRow).Single()
            Assert.Equal("qc.admin@lanvalor.example", CStr(mail("SendTo")))
            Assert.Equal("QC Summary Report attached", CStr(mail("MessageBody")))
            Dim text = PdfText(DirectCast(mail("Attachment"), Byte()))
            Assert.Contains("QC Summary Report", text)
            ' The regex allows any two space-free tokens and any number between the check id and
            ' the stock code, so only the fixed words and this test's own ids must match exactly.
            Assert.Matches(product.Checks(0) & " \S+ \S+ Intake Check QC Inspector Grower \d+ " & product.StockCode & " Red Flag 3", text)
        End Sub

        ''' <summary>A daily automated user scorecard: today's checks per user (with the user's location), per day and stock
        ''' code, with how many were green, amber and red.</summary>
        <Fact>
        Public Sub PeriodAlert_UserScorecardCountsTheFlagsPerStockCode()
            ' The three checks counted in the assertion below give "3 1 0 2" for this stock code:
            ' three checks, one green, no amber and two red.
            Dim product = ProfileReportTests.NewSupplierProduct(1, 3, 3)
            Dim name = "Daily scorecard " & Guid.NewGuid().ToString("N").Substring(0, 6)
            ' This setup names an AutomatedReportID instead of a ReportType and AssessmentTypeID.
            ' LastSent is one minute back, so the checks made just before fall inside the period.
            QcSession.Execute("INSERT INTO tblNotificationSetup (NotificationName, Frequency, NotificationTypeID, AutomatedReportID, NotificationGroupID, LastSent) VALUES (@p0, 2, 3, 3, 2, DATE_SUB(NOW(3), INTERVAL 1 MINUTE))", name)
            Dim setupId = CInt(QcSession.Scalar("SELECT NotificationSetupID FROM tblNotificationSetup WHERE NotificationName = @p0", name))
            Dim last = CInt(QcSession.Scalar("SELECT COALESCE(MAX(NotificationID), 0) FROM tblNotification"))

            Assert.True(QcSession.Run(Function() New clsActiveAlert().CreatePeriodAlerts(clsActiveAlert.eAlertPeriod.Daily, setupId)))

            Dim mail = QcSession.Query("SELECT Subject, MessageBody, Attachment FROM tblNotification WHERE NotificationID > @p0", last).Rows.Cast(Of DataRow).Single()
            ' Only the prefix is fixed, so the rest of the subject is not compared.
            Assert.StartsWith("Daily User Scorecard Report ", CStr(mail("Subject")))
            Dim text = PdfText(DirectCast(mail("Attachment"), Byte()))
            Assert.Contains("USER SCORECARD", text)
            Assert.Contains("QC Inspector LOCATION: Packhouse 1", text)
            Assert.Contains(product.StockCode & " 3 1 0 2", text)
        End Sub

        ''' <summary>
        ''' Collects only the strings drawn by Tj operators, page by page, in content order. Text
        ''' drawn any other way is not returned. The pieces are joined with spaces and every
        ''' whitespace run becomes one space, so "QC" and "Summary  Report" read as "QC Summary
        ''' Report".
        ''' </summary>
        Private Shared Function PdfText(pdf As Byte()) As String
            Dim parts As New List(Of String)
            Using doc = PdfSharp.Pdf.IO.PdfReader.Open(New MemoryStream(pdf), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                For Each page As PdfSharp.Pdf.PdfPage In doc.Pages
                    For Each op In PdfSharp.Pdf.Content.ContentReader.ReadContent(page).OfType(Of PdfSharp.Pdf.Content.Objects.COperator)()
                        ' A Tj operator's first operand is the string it draws.
                        If op.OpCode.Name = "Tj" Then parts.Add(DirectCast(op.Operands(0), PdfSharp.Pdf.Content.Objects.CString).Value)
                    Next
                Next
            End Using
            Return Text.RegularExpressions.Regex.Replace(String.Join(" ", parts), "\s+", " ")
        End Function
    End Class
End Namespace
