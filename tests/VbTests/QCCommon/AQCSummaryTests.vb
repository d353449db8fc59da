Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The AQC summary comparison (frmPrintAQCSummaryComparison, clsAQCSummaryComparisonReport): the supplier and
    ''' location pairs an AQC check was made for, and the chosen pairs compared by their checks' flags; one to four pairs.</summary>
    <Collection("QC")>
    Public Class AQCSummaryTests
        ''' <summary>
        ''' xUnit builds a new instance for each test, so every test starts a QC session and signs
        ''' in first.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A new AQC check made for two new suppliers at the Packhouse 1 site (flags per supplier).</summary>
        Private Shared Function NewAQC(flagsA As Integer(), flagsB As Integer()) As (AssessmentID As Integer, SupplierA As Integer, SupplierB As Integer)
            ' The ID is above every existing AssessmentID and never below 40001. The assessment
            ' and its responses both use type 16.
            Dim aid = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(AssessmentID), 0), 40000) + 1 FROM tblAssessment"))
            QcSession.Execute("INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, Version) VALUES (@p0, 16, @p1, 1)", aid, "AQC " & aid)
            ' Each flag becomes one new check. Its response is moved to this assessment with that
            ' flag, and its header source is set to the supplier, so each supplier has one check
            ' per flag.
            Dim a = ProfileReportTests.NewSupplierProduct().SupplierID, b = ProfileReportTests.NewSupplierProduct().SupplierID
            For Each pair In {(a, flagsA), (b, flagsB)}
                For Each flag In pair.Item2
                    Dim id = OverrideTests.NewCheck()
                    QcSession.Execute("UPDATE tblResponse SET AssessmentID = @p1, AssessmentTypeID = 16, Actual_QAFlagID = @p2 WHERE ResponseID = @p0", id, aid, flag)
                    QcSession.Execute("UPDATE tblResponseHeader SET SourceID = @p1 WHERE ResponseID = @p0", id, pair.Item1)
                Next
            Next
            Return (aid, a, b)
        End Function

        ''' <summary>
        ''' Picking the assessment fills the supplier/location grid. Each row is recorded as
        ''' name@location=count, and the rows that pick accepts are ticked before Preview. Report
        ''' stays Nothing when no viewer opened.
        ''' </summary>
        Private Shared Function Compare(aid As Integer, pick As Func(Of DataRow, Boolean)) As (Listed As String, Report As DataTable)
            Dim listed As String = Nothing, report As DataTable = Nothing
            QcSession.Run(Sub()
                              Dim f As New frmPrintAQCSummaryComparison
                              f.Show()
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboProduct").Value = aid
                              Dim table = DirectCast(DialogDriver.Ctl(Of UltraGrid)(f, "gridSupplierLocations").DataSource, DataTable)
                              listed = String.Join(",", table.AsEnumerable().Select(Function(r) r("SupplierName") & "@" & r("LocationName") & "=" & r("NumChecks")))
                              For Each r In table.AsEnumerable().Where(pick)
                                  r("Select") = True
                              Next
                              DialogDriver.Ctl(Of Button)(f, "btnPreview").PerformClick()
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().LastOrDefault()
                              If viewer IsNot Nothing Then
                                  Assert.Equal("SummaryAQCComparisonReport", viewer.MyReport.Report.ReportName)
                                  report = viewer.MyReport.ReportDataTable
                                  viewer.Close()
                              End If
                              f.Close()
                          End Sub)
            Return (listed, report)
        End Function

        <Fact>
        Public Sub AQCSummaryComparison_ComparesTheChosenPairs()
            ' Flags {1, 3} and {1, 1, 2} give 2 and 3 checks. The report rows then count flag 1 as
            ' green, 2 as amber and 3 as red: 1/0/1 for the first pair and 2/1/0 for the second.
            Dim q = NewAQC({1, 3}, {1, 1, 2})
            ' No dialog answer is set, and the test then expects that no dialog came up.
            QcSession.Dialogs.Answer(Nothing)
            Dim result = Compare(q.AssessmentID, Function(r) True)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal(String.Format("Grower {0}@Packhouse 1=2,Grower {1}@Packhouse 1=3", q.SupplierA, q.SupplierB), result.Listed)
            Assert.Equal({"1|Grower " & q.SupplierA & "|2|1|0|1", "2|Grower " & q.SupplierB & "|3|2|1|0"},
                         result.Report.AsEnumerable().Select(Function(r) String.Join("|", r("PairNo"), r("Supplier"), r("NumChecks"), r("NumGreen"), r("NumAmber"), r("NumRed"))))
        End Sub

        ''' <summary>No pair chosen: the screen asks for one to four locations and shows no report.</summary>
        <Fact>
        Public Sub AQCSummaryComparison_NeedsAPair()
            Dim q = NewAQC({1}, {1})
            Dim expected = SystemGlobals.myResources.LookupResource("MSG_LocationSelectNumber")
            ' The only dialog answered is the one whose text holds MSG_LocationSelectNumber,
            ' replied to with OK. The test expects it to be the single dialog seen.
            QcSession.Dialogs.Answer(Function(d) DialogDriver.TextOf(d).Contains(expected) AndAlso DialogDriver.Reply(d, DialogResult.OK))
            Dim result = Compare(q.AssessmentID, Function(r) False)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Single(QcSession.Dialogs.Seen)
            Assert.Null(result.Report)
        End Sub
    End Class
End Namespace
