Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The sample report (frmPrintSampleReport, clsSampleReport): the samples of the chosen questions taken in the
    ''' checks of an assessment in the period.</summary>
    <Collection("QC")>
    Public Class SampleReportTests
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub SampleReport_ListsTheChosenQuestionsSamples()
            ' Takes an id above both 30000 and the current maximum, e.g. a maximum of 30012 gives
            ' 30013. COALESCE covers an empty table, which gives 30001.
            Dim aid = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(AssessmentID), 0), 30000) + 1 FROM tblAssessment"))
            QcSession.Execute("INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, Version) VALUES (@p0, 3, @p1, 1)", aid, "Shelf life " & aid)
            ' The question ids are aid*10, +1 and +2 (30001 gives 300010 to 300012). Only the
            ' first two have HasSamples = 1, which is why the list is expected as Firmness,Mould
            ' and not Label.
            QcSession.Execute("INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder, HasSamples) VALUES (@p0, @p1, 'Firmness', 8, 1, 1), (@p0 + 1, @p1, 'Mould', 2, 2, 1), (@p0 + 2, @p1, 'Label', 6, 3, 0)", aid * 10, aid)
            QcSession.Execute("INSERT INTO tblResponse (AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Comments, Actual_QAFlagID) VALUES (@p0, 3, 2, NOW(3), NOW(3), 1, 'Day 3', 1)", aid)
            Dim rid = CInt(QcSession.Scalar("SELECT MAX(ResponseID) FROM tblResponse WHERE AssessmentID = @p0", aid))
            ' Two Firmness samples with flags 1 and 3, expected as a Green row and a Red row.
            QcSession.Execute("INSERT INTO tblResponseQuestionSample (ResponseID, AssessmentQuestionID, SampleNo, Sample_Numeric, Recommended_QAFlagID) VALUES (@p0, @p1, 1, 4.2, 1), (@p0, @p1, 2, 2.5, 3)", rid, aid * 10)
            ' A Mould sample is stored as well, so leaving Mould unchecked must keep it out of the
            ' report.
            QcSession.Execute("INSERT INTO tblResponseQuestionSample (ResponseID, AssessmentQuestionID, SampleNo, Sample_Boolean, Recommended_QAFlagID) VALUES (@p0, @p1, 1, 0, 1)", rid, aid * 10 + 1)
            QcSession.Dialogs.Answer(Nothing)
            Dim questions As String = Nothing, rows As New List(Of String)
            QcSession.Run(Sub()
                              Dim f As New frmPrintSampleReport
                              f.Show()
                              ' Type 3 matches the AssessmentTypeID of the new assessment, so it
                              ' can then be picked in cboAssessment.
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboType").Value = 3
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboAssessment").Value = aid
                              Dim list = DialogDriver.Ctl(Of CheckedListBox)(f, "clbQuestions")
                              questions = String.Join(",", list.Items.Cast(Of Object).Select(Function(i) i.ToString()))
                              ' Item 0 is Firmness, given the question order checked in the
                              ' asserts.
                              list.SetItemChecked(0, True)                         ' Firmness only
                              DialogDriver.Ctl(Of Button)(f, "btnPreview").PerformClick()
                              ' Last throws if Preview opened no viewer, which fails the test
                              ' here.
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().Last()
                              Assert.Equal("SampleReport", viewer.MyReport.Report.ReportName)
                              For Each r As DataRow In viewer.MyReport.ReportDataTable.Rows
                                  rows.Add(String.Join("|", r("Question"), r("ResponseID"), r("SampleNo"), r("SampleValue"), r("QAFlag")))
                              Next
                              viewer.Close()
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal("Firmness,Mould", questions)
            ' Only Firmness rows appear, in sample order, with their numeric values and flag
            ' names.
            Assert.Equal({"Firmness|" & rid & "|1|4.2|Green", "Firmness|" & rid & "|2|2.5|Red"}, rows)
        End Sub
    End Class
End Namespace
