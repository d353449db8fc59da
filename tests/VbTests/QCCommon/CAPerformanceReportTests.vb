Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The corrective action performance report (clsCorrectiveActionPerformanceReport, no screen creates it: the
    ''' caller sets the dates and up to two list filters): the corrective actions logged in the period summed up per assignee,
    ''' with the on time / late / not completed chart.</summary>
    <Collection("QC")>
    Public Class CAPerformanceReportTests
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub CAPerformance_SumsUpTheFilteredSuppliersActions()
            Dim supplier = ProfileReportTests.NewSupplierProduct().SupplierID
            ' Logged today for the new supplier: one completed before its deadline, one after it, one still open.
            For Each c In {"NOW(3) - INTERVAL 1 HOUR, NOW(3) + INTERVAL 1 DAY", "NOW(3) - INTERVAL 1 HOUR, NOW(3) - INTERVAL 2 HOUR", "NULL, NOW(3) + INTERVAL 1 DAY"}
                QcSession.Execute("INSERT INTO tblCorrectiveAction (CASourceID, CATitle, AssignSupplierID, CAStatusID, DateCompleted, DateDeadline) VALUES (3, 'Perf test', @p0, 1, " & c & ")", supplier)
            Next
            Dim report As New clsCorrectiveActionPerformanceReport(1) With {.DateFrom = Today, .DateTo = Today,
                .ReportFilterID_FilterBy = 1, .ReportFilterIDs = New List(Of Integer) From {supplier}, .ReportFilterText = New List(Of String) From {"Grower " & supplier}}
            Dim data As DataTable = Nothing, name As String = Nothing, chart As Object = Nothing
            QcSession.Dialogs.Answer(Nothing)
            QcSession.Run(Sub()
                              report.ViewReport(Nothing)
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().LastOrDefault()
                              If viewer IsNot Nothing Then
                                  name = viewer.MyReport.Report.ReportName
                                  data = viewer.MyReport.ReportDataTable
                                  chart = viewer.MyReport.Report.Fields("fldChart").Picture
                                  viewer.Close()
                              End If
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal("CorrectiveActionPerformanceReport", name)
            ' Only the filtered supplier's actions: 3 logged, 2 completed (1 on time, 1 late), 1 outstanding.
            Assert.Equal({"Grower " & supplier & "|3|2|1|1|1|33.3|Grower " & supplier},
                         data.AsEnumerable().Select(Function(r) String.Join("|", r("AssignedTo"), r("NumberOfCAs"), r("Completed"), r("CompletedOnTime"),
                                                                                  r("CompletedLate"), r("Outstanding"), CDec(r("PercentOnTime")).ToString("0.0"), r("FilterText"))).ToArray())
            Assert.NotNull(chart)
        End Sub

    End Class

End Namespace
