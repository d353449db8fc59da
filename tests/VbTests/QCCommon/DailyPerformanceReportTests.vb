Imports System.IO
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The alert engine's automated reports (clsActiveAlert.CreatePeriodAlerts, notification type 3): the overall
    ''' summary (AutomatedReportID 1, clsDailySummaryReport) and the supplier performance summary (2, clsPerformanceReport),
    ''' each made as a PDF of the checks completed since the set-up was last sent and queued to its group.</summary>
    <Collection("QC")>
    Public Class DailyPerformanceReportTests
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A daily set-up of the automated report is run as the engine runs it; returns the text of the PDF queued to
        ''' the group's one member (qc.admin) and checks the mail around it.</summary>
        Private Shared Function RunDaily(automatedReportId As Integer, title As String) As String
            Dim name = title & " " & Guid.NewGuid().ToString("N").Substring(0, 6)
            QcSession.Execute("INSERT INTO tblNotificationSetup (NotificationName, Frequency, NotificationTypeID, AutomatedReportID, NotificationGroupID, LastSent) VALUES (@p0, 2, 3, @p1, 2, DATE_SUB(NOW(3), INTERVAL 1 MINUTE))", name, automatedReportId)
            Dim setupId = CInt(QcSession.Scalar("SELECT NotificationSetupID FROM tblNotificationSetup WHERE NotificationName = @p0", name))
            Dim last = CInt(QcSession.Scalar("SELECT COALESCE(MAX(NotificationID), 0) FROM tblNotification"))

            Assert.True(QcSession.Run(Function() New clsActiveAlert().CreatePeriodAlerts(clsActiveAlert.eAlertPeriod.Daily, setupId)))

            Dim mail = QcSession.Query("SELECT SendTo, Subject, MessageBody, Attachment FROM tblNotification WHERE NotificationID > @p0 AND Subject LIKE @p1", last, "Daily " & title & "%").Rows.Cast(Of DataRow).Single()
            Assert.Equal("qc.admin@lanvalor.example", CStr(mail("SendTo")))
            Assert.Equal("Daily " & title & " " & QcSession.Run(Function() Date.Today.ToShortDateString()), CStr(mail("Subject")))
            Assert.Equal("Daily " & title & " attached", CStr(mail("MessageBody")))
            Return PdfText(DirectCast(mail("Attachment"), Byte()))
        End Function

        Private Shared Function PdfText(pdf As Byte()) As String
            Dim parts As New List(Of String)
            Using doc = PdfSharp.Pdf.IO.PdfReader.Open(New MemoryStream(pdf), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                For Each page As PdfSharp.Pdf.PdfPage In doc.Pages
                    For Each op In PdfSharp.Pdf.Content.ContentReader.ReadContent(page).OfType(Of PdfSharp.Pdf.Content.Objects.COperator)()
                        If op.OpCode.Name = "Tj" Then parts.Add(DirectCast(op.Operands(0), PdfSharp.Pdf.Content.Objects.CString).Value)
                    Next
                Next
            End Using
            Return Text.RegularExpressions.Regex.Replace(String.Join(" ", parts), "\s+", " ")
        End Function

        ''' <summary>Today's checks of a new check type (a green and a red one of a new supplier and product; one completed
        ''' yesterday is before the period): counted by flag per type, the red question, supplier and stock code listed.</summary>
        <Fact>
        Public Sub OverallSummary_SummarisesTodaysChecks()
            Dim typeId = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(AssessmentTypeID), 0), 9300) + 1 FROM tblAssessmentType"))
            Dim typeName = "Cold store audit " & typeId
            QcSession.Execute("INSERT INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName) VALUES (@p0, @p1)", typeId, typeName)
            Dim p = ProfileReportTests.NewSupplierProduct(1, 3, 3)
            QcSession.Execute("UPDATE tblResponse SET AssessmentTypeID = @p0 WHERE ResponseID IN (@p1, @p2, @p3)", typeId, p.Checks(0), p.Checks(1), p.Checks(2))
            QcSession.Execute("UPDATE tblResponse SET EndDate = DATE_SUB(CURDATE(), INTERVAL 1 HOUR) WHERE ResponseID = @p0", p.Checks(2))

            Dim pdf = RunDaily(1, "Overall Summary Report")

            Assert.Contains(typeName & " 2 1 0 1 50.0 0", pdf)
            Assert.Contains(typeName & " Pulp temperature 2 1", pdf)
            Assert.Contains("Grower " & p.SupplierID & " 2 1 50.0", pdf)
            Assert.Contains(p.StockCode & " Product " & p.StockCode & " 2 1", pdf)
        End Sub

        ''' <summary>Today's packhouse audits (type 2) by supplier: a new supplier's three (one green, two red, one with part of
        ''' its volume rejected) give its counts, percentages and volumes.</summary>
        <Fact>
        Public Sub SupplierPerformance_FiguresEachSupplier()
            Dim p = ProfileReportTests.NewSupplierProduct(1, 3, 3)
            QcSession.Execute("UPDATE tblResponse SET AssessmentTypeID = 2, Actual_Score = 80 WHERE ResponseID IN (@p0, @p1, @p2)", p.Checks(0), p.Checks(1), p.Checks(2))
            QcSession.Execute("UPDATE tblResponse SET QuantityRejected = 4 WHERE ResponseID = @p0", p.Checks(2))

            Dim pdf = RunDaily(2, "Supplier Performance Report")

            Assert.Contains("Grower " & p.SupplierID & " 3 2 66.7 0 0.0 1 33.3 30 4 13.3 80.00", pdf)
        End Sub
    End Class
End Namespace
