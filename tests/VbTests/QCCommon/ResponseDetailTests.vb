Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>View question responses (frmViewResponseDetail): each answer of the checks of a type in the period, coloured by
    ''' its own flag with the check's overall flag beside it.</summary>
    <Collection("QC")>
    Public Class ResponseDetailTests
        ''' <summary>
        ''' Each test starts the session and signs in before touching data.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        <Fact>
        Public Sub ViewQuestionResponses_ListsAnswersWithTheirFlags()
            Dim id = OverrideTests.NewCheck()
            ' Overall flag 2 makes the check's overall flag show as Amber next to its answers.
            QcSession.Execute("UPDATE tblResponse SET Actual_QAFlagID = 2 WHERE ResponseID = @p0", id)
            ' INSERT IGNORE adds the two questions on assessment 1 once; later runs keep the
            ' existing rows.
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder) VALUES (9101, 1, 'Pulp temperature', 8, 1), (9102, 1, 'Packaging intact', 2, 2)")
            ' The numeric answer 7.5 carries flag 3, which the expected row shows as Red; the
            ' "Yes" answer carries flag 1, shown as Green.
            QcSession.Execute("INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response_Numeric, QAFlagID) VALUES (@p0, 9101, 7.5, 3)", id)
            QcSession.Execute("INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response, Response_Boolean, QAFlagID) VALUES (@p0, 9102, 'Yes', 1, 1)", id)
            QcSession.Dialogs.Answer(Nothing)
            Dim rows As New List(Of String)
            QcSession.Run(Sub()
                              Dim f As New frmViewResponseDetail
                              f.Show()
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboView").Value = 1
                              Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridResponses")
                              ' The flag id column must be hidden, since only the flag names are
                              ' shown.
                              Assert.True(grid.DisplayLayout.Bands(0).Columns("Question_QAFlagID").Hidden)
                              ' The grid lists every check of the period, so only this check's
                              ' rows are collected.
                              For Each r In grid.Rows.Cast(Of UltraGridRow).Where(Function(x) CInt(x.Cells("ResponseID").Value) = id)
                                  rows.Add(String.Join("|", r.Cells("Question").Value, r.Cells("Response").Value, r.Cells("Question_QAFlag").Value,
                                                       r.Cells("Overall_QAFlag").Value, r.Appearance.BackColor.Name, r.Cells("Overall_QAFlag").Appearance.BackColor.Name))
                              Next
                              f.Close()
                          End Sub)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            ' Each row's background follows its own answer's flag (Red, Green), while the overall
            ' cell shows Amber in Orange.
            Assert.Equal({"Pulp temperature|7.5|Red|Amber|Red|Orange", "Packaging intact|Yes|Green|Amber|Green|Orange"}, rows)
        End Sub
    End Class
End Namespace
