Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>Report classes no screen creates (an outside program sets their properties and calls ViewReport): the QC
    ''' action summary, the response action report, the trend report, the temporary specification report and the comparison
    ''' of up to three checks.</summary>
    <Collection("QC")>
    Public Class ActionTrendReportTests
        ''' <summary>
        ''' Every test starts the shared QC session and signs in first. The xUnit collection "QC"
        ''' keeps these tests from running in parallel with the other tests of that collection,
        ''' which share the same database and session.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>Runs the report's preview and returns the viewer's report (closed again); <paramref name="chart"/> gets the
        ''' picture the report drew into its fldChart field, if it has one.</summary>
        Private Shared Function View(report As QCReport, Optional ByRef chart As Object = Nothing) As clsReport
            ' The results are collected in locals because the work runs inside a lambda. VB does
            ' not allow a ByRef parameter such as chart inside a lambda, so chart is assigned only
            ' after Run returns.
            Dim shown As clsReport = Nothing, picture As Object = Nothing
            ' Passing Nothing means no dialog gets an answer. If the preview raises a dialog, it
            ' ends up in Unexpected, and the assertion after the run fails.
            QcSession.Dialogs.Answer(Nothing)
            QcSession.Run(Sub()
                              report.ViewReport(Nothing)
                              ' ViewReport's result is not used. The viewer is looked up among the
                              ' open forms instead, and LastOrDefault takes the most recently
                              ' opened frmViewReport when more than one is open.
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().LastOrDefault()
                              If viewer IsNot Nothing Then
                                  shown = viewer.MyReport
                                  ' The null-conditional operator leaves picture as Nothing when
                                  ' Fields gives Nothing for fldChart, instead of throwing.
                                  picture = shown.Report.Fields("fldChart")?.Picture
                                  ' The viewer is closed after its report has been read, so open
                                  ' viewers do not build up across tests and a later View call
                                  ' cannot pick up this one.
                                  viewer.Close()
                              End If
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' If shown is still Nothing, no viewer opened, meaning the report produced no preview.
            Assert.NotNull(shown)
            chart = picture
            Return shown
        End Function

        ''' <summary>
        ''' Keeps the rows whose key column, compared as text, equals value. Each kept row is joined
        ''' into one string of the chosen columns separated by "|", e.g. columns holding 2 and 1
        ''' give "2|1". Comparing with ToString lets an integer id match a text column. A DBNull
        ''' cell becomes an empty string.
        ''' </summary>
        Private Shared Function Rows(dt As DataTable, key As String, value As Object, ParamArray columns As String()) As String()
            Return dt.AsEnumerable().Where(Function(r) Equals(r(key).ToString(), value.ToString())).
                Select(Function(r) String.Join("|", columns.Select(Function(c) r(c).ToString()))).ToArray()
        End Function

        ''' <summary>A new numeric question (of a new assessment of type 1) with acceptable limits.</summary>
        Private Shared Function NewQuestion() As (ID As Integer, Text As String)
            ' below 10000: the trend report packs question ids into its chart ids with that multiplier
            Dim id = CInt(QcSession.Scalar("SELECT COALESCE(MAX(AssessmentQuestionID), 9200) + 1 FROM tblAssessmentQuestion WHERE AssessmentQuestionID BETWEEN 9201 AND 9999"))
            ' The new assessment id is at least 92001 and always above every existing
            ' AssessmentID, so repeated runs on the same database do not collide.
            Dim aid = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(AssessmentID), 0), 92000) + 1 FROM tblAssessment"))
            QcSession.Execute("INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName) VALUES (@p0, 1, @p1)", aid, "Brix check " & aid)
            ' The question is the only one (order 1) of its new assessment, with acceptable limits
            ' 2 to 9. The returned text is what the trend and comparison tests use to find its row
            ' or column.
            QcSession.Execute("INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder, Acceptable_Numeric_Min, Acceptable_Numeric_Max) VALUES (@p0, @p1, @p2, 8, 1, 2, 9)", id, aid, "Brix " & id)
            Return (id, "Brix " & id)
        End Function

        ''' <summary>
        ''' Stores one numeric answer, with QAFlagID 1, for a question on an existing check. The
        ''' checks themselves come from ProfileReportTests.NewSupplierProduct.
        ''' </summary>
        Private Shared Sub Answer(responseID As Integer, questionID As Integer, value As Double)
            QcSession.Execute("INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response_Numeric, QAFlagID) VALUES (@p0, @p1, @p2, 1)", responseID, questionID, value)
        End Sub

        ''' <summary>
        ''' Previews today's action summary for assessment type 1, grouped by supplier. Red is
        ''' always shown; amber and green are shown only when red is False. The percentWithTotal
        ''' switch turns on both percentage sorting and the total row. Returns one
        ''' "action|Question1Count|Question3Count|Question3Perc" line per row of this supplier's
        ''' group.
        ''' </summary>
        Private Shared Function ActionSummary(p As (SupplierID As Integer, StockCodeID As Integer, StockCode As String, Checks As List(Of Integer)), red As Boolean, Optional percentWithTotal As Boolean = False) As String()
            Dim report As New clsQCActionSummaryReport With {.DateFrom = Today, .DateTo = Today, .AssessmentTypeIdList = "1",
                .ShowRed = True, .ShowAmber = Not red, .ShowGreen = Not red, .GroupBy = eReportFilterID.Supplier,
                .SortByPercentage = percentWithTotal, .ShowTotal = percentWithTotal}
            Dim chart As Object = Nothing
            Dim shown = View(report, chart)
            Assert.Equal("QCActionSummary", shown.Report.ReportName)
            ' Every action summary test requires the report to have drawn its chart picture.
            Assert.NotNull(chart)
            ' Rows are matched on the group text "Grower " plus the supplier id, which is how the
            ' report labels this test's supplier.
            Return Rows(shown.ReportDataTable, "GroupByText", "Grower " & p.SupplierID, "QAAction1Text", "Question1Count", "Question3Count", "Question3Perc")
        End Function

        ''' <summary>Two checks accepted as is and a red one rejected, for a new supplier.</summary>
        Private Shared Function ActionedChecks() As (SupplierID As Integer, StockCodeID As Integer, StockCode As String, Checks As List(Of Integer))
            ' Creates a new supplier and product with three checks, which the summary above
            ' describes as two green checks and one red.
            Dim p = ProfileReportTests.NewSupplierProduct(1, 1, 3)
            For i = 0 To 2
                ' Sets each check's recommended flag equal to its actual flag. The first two
                ' checks get action 1 and the third gets action 3.
                QcSession.Execute("UPDATE tblResponse SET Recommended_QAFlagID = Actual_QAFlagID, QAActionID = @p1 WHERE ResponseID = @p0", p.Checks(i), If(i < 2, 1, 3))
            Next
            Return p
        End Function

        <Fact>
        Public Sub QCActionSummary_CountsTheChecksByActionPerSupplier()
            Dim p = ActionedChecks()
            ' Expected: 2 in Question1Count and 1 in Question3Count. Question3Perc is 33 because 1
            ' of the 3 checks counted is 33%.
            Assert.Equal({"Accept as is|2|1|33"}, ActionSummary(p, red:=False))
        End Sub

        ''' <summary>Only the colours asked for count: with red alone, the green checks accepted as is drop out.</summary>
        <Fact>
        Public Sub QCActionSummary_KeepsOnlyTheColoursAskedFor()
            Dim p = ActionedChecks()
            ' With red only, the two green checks drop out. Question1Count becomes 0, and the one
            ' remaining check is 1 of 1, so the percentage is 100.
            Assert.Equal({"Accept as is|0|1|100"}, ActionSummary(p, red:=True))
        End Sub

        ''' <summary>In percentages with the total row (which has no group of its own in the report's rows), the chart is drawn.</summary>
        <Fact>
        Public Sub QCActionSummary_InPercentagesWithTheTotal_IsCharted()
            Dim p = ActionedChecks()
            ' The values are the same as without percentages. The total row has no GroupByText of
            ' this supplier, so Rows still returns a single line.
            Assert.Equal({"Accept as is|2|1|33"}, ActionSummary(p, red:=False, percentWithTotal:=True))
        End Sub

        <Fact>
        Public Sub ResponseAction_ListsTheActionsTakenOnTheType()
            ' Makes a single check for a new supplier. The comment is unique, so the action row
            ' can be told apart from rows left by earlier runs.
            Dim p = ProfileReportTests.NewSupplierProduct(3)
            Dim comment = "Rejected " & Guid.NewGuid().ToString("N").Substring(0, 8)
            QcSession.Execute("INSERT INTO tblResponseAction (ResponseID, QAActionID, Comments, Action_QAFlagID, QAActionReasonID, UserID) VALUES (@p0, 3, @p1, 3, 2, 1)", p.Checks(0), comment)
            Dim shown = View(New clsResponseActionReport With {.AssessmentTypeID = 1, .DateFrom = Today, .DateTo = Today})

            Assert.Equal("ResponseActionReport", shown.Report.ReportName)
            ' The expected texts are what the report shows for the inserted action 3, reason 2 and
            ' flag 3.
            Assert.Equal({p.Checks(0) & "|Grower " & p.SupplierID & "|Reject|Re-inspection|Red"},
                         Rows(shown.ReportDataTable, "Comments", comment, "ResponseID", "Supplier", "QAAction", "QAActionReason", "ActionFlag"))
        End Sub

        <Fact>
        Public Sub Trend_AveragesTheQuestionPerDayAndCharts()
            ' The answers 4 and 8 go on two checks made today, so their daily average is (4 + 8) /
            ' 2 = 6, as asserted below.
            Dim q = NewQuestion()
            Dim p = ProfileReportTests.NewSupplierProduct(1, 1)
            Answer(p.Checks(0), q.ID, 4)
            Answer(p.Checks(1), q.ID, 8)
            Dim shown As clsReport = Nothing
            ' The report is built inside QcSession.Run, the same way the other tests create report
            ' objects.
            Dim report = QcSession.Run(Function()
                                           Dim r As New clsQCTrendReport With {.GroupByDateID = 1, .ShowConstraintLines = True,
                                               .SelectedQuestionIDs = {q.ID}, .SelectedHeaderIDs = New Integer() {}}
                                           ' DateTo is the last second of today, so the whole
                                           ' day's checks are in range whatever time they were
                                           ' made.
                                           r.ReportFilterContent = New clsReportFilterContent With {.DateFrom = Today, .DateTo = Today.AddDays(1).AddSeconds(-1), .AssessmentTypeIDs = New List(Of Integer) From {1}}
                                           ' The UniqueID values of the rows ShowOnChart returns
                                           ' for type 1 and this question become the GraphingIDs
                                           ' the chart draws.
                                           r.GraphingIDs = r.ShowOnChart({1}, {q.ID}, New Integer() {}).AsEnumerable().Select(Function(x) CInt(x("UniqueID")))
                                           Return r
                                       End Function)
            Dim chart As Object = Nothing
            shown = View(report, chart)

            Assert.Equal("TrendReport", shown.Report.ReportName)
            ' With a single day in range and date grouping 1, the data table is expected to have
            ' exactly one row; Single throws otherwise.
            Dim row = shown.ReportDataTable.AsEnumerable().Single()
            ' The question can be in any of the ten Field_n columns. Its slot is found by matching
            ' Field_n_Name against the question text, and First throws if no column matches.
            Dim slot = Enumerable.Range(1, 10).First(Function(i) row("Field_" & i & "_Name").ToString() = q.Text)
            Assert.Equal({Today, 6.0}, {CDate(row("GroupDate")), CDbl(row("Field_" & slot))})
            Assert.NotNull(chart)
        End Sub

        ''' <summary>Two suppliers' checks on a new temporary version of an assessment; the report groups them by supplier.</summary>
        Private Shared Function TempSpec(filterFirstSupplier As Boolean) As (Rows As String(), SupplierA As Integer, SupplierB As Integer)
            ' Uses the same id scheme as NewQuestion. Version 2 with an expiry seven days ahead
            ' and previous assessment 1 is what makes this version temporary.
            Dim aid = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(AssessmentID), 0), 92000) + 1 FROM tblAssessment"))
            QcSession.Execute("INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, Version, ExpiryDate, PreviousAssessmentID) VALUES (@p0, 1, @p1, 2, NOW() + INTERVAL 7 DAY, 1)", aid, "Temp spec " & aid)
            ' Supplier a gets two checks and b gets one. The loop below moves all three onto the
            ' temporary assessment.
            Dim a = ProfileReportTests.NewSupplierProduct(1, 3), b = ProfileReportTests.NewSupplierProduct(1)
            For Each id In a.Checks.Concat(b.Checks)
                QcSession.Execute("UPDATE tblResponse SET AssessmentID = @p1 WHERE ResponseID = @p0", id, aid)
            Next
            Dim filter As New clsReportFilterContent With {.DateFrom = Today, .DateTo = Today}
            ' The filter tier is added only for supplier a, so b's checks should be left out.
            If filterFirstSupplier Then filter.Add(eReportFilterID.Supplier, a.SupplierID, "Grower " & a.SupplierID)
            Dim report = QcSession.Run(Function() New clsTempSpecReport With {.ReportFilterContent = filter, .ReportFilterID_GroupBy = eReportFilterID.Supplier})
            Dim shown = View(report)
            Assert.Equal("TempSpecReport", shown.Report.ReportName)
            ' Rows are picked by the temporary assessment's unique name. The counts of checks,
            ' green and red come out per supplier group.
            Return (Rows(shown.ReportDataTable, "AssessmentName", "Temp spec " & aid, "GroupByText", "GroupByText2", "NumChecks", "NumGreen", "NumRed"), a.SupplierID, b.SupplierID)
        End Function

        <Fact>
        Public Sub TempSpec_CountsTheChecksOnTemporarySpecsPerSupplier()
            Dim result = TempSpec(False)
            ' Supplier a: 2 checks, 1 green, 1 red. Supplier b: 1 check, 1 green, 0 red. The
            ' second grouping column reads All in both rows.
            Assert.Equal({"Grower " & result.SupplierA & "|All|2|1|1", "Grower " & result.SupplierB & "|All|1|1|0"}, result.Rows)
        End Sub

        ''' <summary>With a supplier filter tier, only that supplier's checks are reported.</summary>
        <Fact>
        Public Sub TempSpec_AppliesTheFilterTier()
            Dim result = TempSpec(True)
            ' Supplier b's row is gone and supplier a's counts are unchanged.
            Assert.Equal({"Grower " & result.SupplierA & "|All|2|1|1"}, result.Rows)
        End Sub

        <Fact>
        Public Sub ResponseComparison_PutsTheChecksSideBySide()
            ' NewSupplierProduct(1, 3) gives two checks here, answered 4 and 8.5.
            Dim q = NewQuestion()
            Dim p = ProfileReportTests.NewSupplierProduct(1, 3)
            Answer(p.Checks(0), q.ID, 4)
            Answer(p.Checks(1), q.ID, 8.5)
            ' The constructor takes the signed-in user's id. Two ResponseIDs are passed, so the
            ' report's third comparison column stays empty.
            Dim report = QcSession.Run(Function() New clsResponseComparisonReport(SystemGlobals.myUser.UserID) With {.ResponseIDs = p.Checks})
            Dim shown = View(report)

            Assert.Equal("ComparisonReport", shown.Report.ReportName)
            ' The main row holds each check's caption in CheckN, whose first word is "#" followed
            ' by the response id, and its flag name in FlagN.
            Dim main = shown.ReportDataTable.Rows(0)
            Assert.Equal({"#" & p.Checks(0), "#" & p.Checks(1), "Green", "Red"},
                         {main("Check1").ToString().Split(" "c)(0), main("Check2").ToString().Split(" "c)(0), main("Flag1").ToString(), main("Flag2").ToString()})
            Dim questions = shown.SubReports.First(Function(s) s.SubReportName = "ComparisonReport_SubQuestions").SubReportDataTable
            ' Only two checks are compared, so Check3 is empty and the joined line ends with "|".
            Assert.Equal({"4|8.5|"}, Rows(questions, "QuestionText", q.Text, "Check1", "Check2", "Check3"))
            Dim headers = shown.SubReports.First(Function(s) s.SubReportName = "ComparisonReport_SubHeader").SubReportDataTable
            ' Both checks show the same product, "SC" followed by the stock code id, in the
            ' Product header row.
            Assert.Equal({"SC" & p.StockCodeID & "|SC" & p.StockCodeID & "|"}, Rows(headers, "HeaderText", "Product", "Check1", "Check2", "Check3"))
        End Sub
    End Class
End Namespace
