Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports VbTests.QCCommon
Imports Xunit

Namespace QCMobile

    ''' <summary>
    ''' The multi-check report (011 clsMultiCheck_ResponseReport) of a multi-check saved in QC Mobile's database, opened from
    ''' View Responses (frmViewResponses) as 011 opens it for a check type of the multi-check formats: the parent check with
    ''' its child checks laid out as check columns (variable header answers, question answers, their flags and the parent's
    ''' summary answer) and the child checks' comments numbered by check.
    ''' </summary>
    Public Class MultiCheckReportTests
        Inherits MobileTest

        ''' <summary>
        ''' Shared by the type, its assessment, header and question rows and the procedure call
        ''' below, so every ID the tests seed sits at 9601 or 9602 and the report and grid can be
        ''' pointed at it.
        ''' </summary>
        Private Const TypeID As Integer = 9601

        ''' <summary>A multi-check (format 6, one report per top level) of two child checks: the parent holds the grower and
        ''' the summary answer, each child its tray weight and its answer; returns the parent's and the children's IDs.</summary>
        Private Shared Function NewMultiCheck() As (Parent As Integer, Child1 As Integer, Child2 As Integer)
            ' INSERT IGNORE leaves rows already seeded by an earlier test in place, so the type,
            ' assessment, headers and questions are shared across runs while the responses below
            ' are fresh each time.
            Query("INSERT IGNORE INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName, AssessmentFormatID) VALUES (9601, 'Tray Multi Check', 6)")
            Query("INSERT IGNORE INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName) VALUES (9601, 9601, 'Tray check')")
            ' Grower is a fixed header answered once on the parent; Tray weight has VariableItem 1
            ' and is answered on each child, which is what the report lays out as Check1 and
            ' Check2 columns.
            Query("INSERT IGNORE INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, HeaderOrder, VariableItem) VALUES (9601, 9601, 'Grower', 1, 1, 0), (9602, 9601, 'Tray weight', 7, 2, 1)")
            Query("INSERT IGNORE INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder) VALUES (9601, 9601, 'Fruit firmness', 1, 1)")
            Dim ids As New List(Of Integer)
            ' The first tuple is the parent: its score, flag and answer "Mixed" become the
            ' summary, and its Weight is Nothing because only the Grower header is written for it.
            Dim checks As (Score As Integer, Flag As Integer, Weight As String, Answer As String, Flag2 As Integer, Comment As String)() =
                {(70, 2, Nothing, "Mixed", 2, Nothing), (100, 1, "4.1", "Firm", 1, Nothing), (40, 3, "4.3", "Soft", 3, "Bruising on tray 2")}
            For Each c In checks
                ' On the first pass the parent GUID is Nothing, which Query sends as DBNull, so
                ' the parent has no ParentResponseGUID; both later rows point at the first row's
                ' GUID.
                Dim parentGuid = If(ids.Count = 0, Nothing, Query("SELECT ResponseGUID FROM tblResponse WHERE ResponseID = @p0", ids(0)).Rows(0)(0))
                Dim guid = System.Guid.NewGuid().ToString()
                ' Parameters go by position: Score @p0, Flag @p1, Comment @p2, parentGuid @p3, and
                ' the new GUID @p4, which is how the row is found again at 161.
                Query("INSERT INTO tblResponse (ResponseGUID, AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Actual_Score, Actual_QAFlagID, Comments, ParentResponseGUID) " &
                      "VALUES (@p4, 9601, 9601, 1, NOW(3), NOW(3), 1, @p0, @p1, @p2, @p3)", c.Score, c.Flag, c.Comment, parentGuid, guid)
                Dim id = CInt(Query("SELECT ResponseID FROM tblResponse WHERE ResponseGUID = @p0", guid).Rows(0)(0))
                If ids.Count = 0 Then
                    Query("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response) VALUES (@p0, 9601, 'Greenfield Growers')", id)
                Else
                    ' The weight string fills both Response and Header_Numeric through the single
                    ' @p1, so child 1 shows 4.1 and child 2 shows 4.3.
                    Query("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, Header_Numeric) VALUES (@p0, 9602, @p1, @p1)", id, c.Weight)
                End If
                ' Flag2 is the question's own flag, which the report turns into the check's back
                ' colour: 1 gives Green and 3 gives Red in the assertions below.
                Query("INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response, QAFlagID) VALUES (@p0, 9601, @p1, @p2)", id, c.Answer, c.Flag2)
                ids.Add(id)
            Next
            ' IDs come back in insert order: the parent first, then child 1 and child 2.
            Return (ids(0), ids(1), ids(2))
        End Function

        ''' <summary>View Responses on the multi-check type, the row of <paramref name="rowId"/> picked, View Report clicked.</summary>
        Private Shared Function ViewReport(rowId As Integer) As (Name As String, Main As DataTable, Subs As Dictionary(Of String, DataTable))
            ' The results are filled inside the UI-thread lambda and read after it returns; with
            ' no viewer they stay Nothing and empty, so the asserts fail rather than this method.
            Dim name As String = Nothing, main As DataTable = Nothing, subs As New Dictionary(Of String, DataTable)
            QcSession.Run(Sub()
                              SystemGlobals.myUser.LoadScreenPermissions(106)
                              Dim f As New frmViewResponses
                              f.Show()
                              ' Choosing the type is what fills gridResponses, and the next line
                              ' depends on that.
                              DialogDriver.Ctl(Of UltraComboEditor)(f, "cboView").Value = TypeID
                              Dim grid = DialogDriver.Ctl(Of UltraGrid)(f, "gridResponses")
                              ' First throws if the wanted ResponseID is not listed; making one of
                              ' its cells active is how the row is picked for View Report.
                              grid.ActiveCell = grid.Rows.Cast(Of UltraGridRow).First(Function(r) CInt(r.Cells("ResponseID").Value) = rowId).Cells("ResponseID")
                              DialogDriver.Ctl(Of ToolStripButton)(f, "tbtnViewReport").PerformClick()
                              ' The report opens as a frmViewReport among the application's open
                              ' forms, and the most recent one is taken.
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().LastOrDefault()
                              If viewer IsNot Nothing Then
                                  name = viewer.MyReport.Report.ReportName
                                  main = viewer.MyReport.ReportDataTable
                                  ' Each subreport's table is keyed by its name, which the tests
                                  ' index directly.
                                  For Each s In viewer.MyReport.SubReports
                                      subs(s.SubReportName) = s.SubReportDataTable
                                  Next
                                  viewer.Close()
                              End If
                              ' Both screens are closed here, so none is left listed for the next
                              ' test.
                              f.Close()
                          End Sub)
            Return (name, main, subs)
        End Function

        <Fact>
        Public Sub MultiCheckReport_ShowsTheChildChecksAsColumnsUnderTheirParent()
            Dim m = NewMultiCheck()
            QcSession.Dialogs.Answer(Nothing)
            Dim shown = ViewReport(m.Parent)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal("MultiCheck_ResponseReport", shown.Name)
            ' Exactly one main row is expected: the parent, the type name and NoOfChildChecks 2.
            Assert.Equal(m.Parent & "|Tray Multi Check|2", String.Join("|", shown.Main.AsEnumerable().Select(Function(r) String.Join("|", r("ResponseID"), r("AssessmentType"), r("NoOfChildChecks")))))
            Assert.Equal({"Grower=Greenfield Growers"}, shown.Subs("MultiCheck_ResponseReport_SubHeader").AsEnumerable().Select(Function(h) h("HeaderText") & "=" & h("Header_Text")).ToArray())
            Assert.Equal({m.Parent & "|Tray weight|4.1|4.3"}, shown.Subs("MultiCheck_ResponseReport_SubVariableHeader").AsEnumerable().
                         Select(Function(h) String.Join("|", h("SelectedValue"), h("HeaderText"), h("Check1"), h("Check2"))).ToArray())
            ' Check1 is child 1 (Firm, Green, 100) and Check2 is child 2 (Soft, Red, 40);
            ' SummaryResponse is the parent's own answer, Mixed.
            Assert.Equal({m.Parent & "|Fruit firmness|Firm|Green|100|Green|Soft|Red|40|Red|Mixed"}, shown.Subs("MultiCheck_ResponseReport_SubQuestions").AsEnumerable().
                         Select(Function(q) String.Join("|", q("SelectedValue"), q("Question"), q("ResponseCheck1"), q("QAFlag_BackColour1"), q("OverallScore_ResponseCheck1"), q("QAFlag_ResponseCheck1"),
                                                        q("ResponseCheck2"), q("QAFlag_BackColour2"), q("OverallScore_ResponseCheck2"), q("QAFlag_ResponseCheck2"), q("SummaryResponse"))).ToArray())
            ' Only child 2 has a comment, so it is numbered by its check position, 2; the parent's
            ' and child 1's null comments produce no row.
            Assert.Equal({"2|Bruising on tray 2"}, shown.Subs("MultiCheck_ResponseReport_SubComments").AsEnumerable().Select(Function(c) c("CheckNo") & "|" & c("Comments")).ToArray())
        End Sub

        ''' <summary>A child check's row picked: the report is its parent's, whole (ResponseIDs takes each ID's parent).</summary>
        <Fact>
        Public Sub MultiCheckReport_FromAChildCheck_ReportsItsParent()
            Dim m = NewMultiCheck()
            QcSession.Dialogs.Answer(Nothing)
            ' Child 2's ID is picked, yet the report must still cover the parent with both
            ' children in order.
            Dim shown = ViewReport(m.Child2)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.Equal({m.Parent}, shown.Main.AsEnumerable().Select(Function(r) CInt(r("ResponseID"))).ToArray())
            Assert.Equal({"Firm|Soft"}, shown.Subs("MultiCheck_ResponseReport_SubQuestions").AsEnumerable().Select(Function(q) q("ResponseCheck1") & "|" & q("ResponseCheck2")).ToArray())
        End Sub

        ''' <summary>A yes/no question answered Yes on one child check and left unanswered on the other: the report shows
        ''' Yes and nothing, not No.</summary>
        <Fact>
        Public Sub MultiCheckReport_AnUnansweredYesNoQuestionShowsNoAnswer()
            Dim m = NewMultiCheck()
            Query("INSERT IGNORE INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder) VALUES (9602, 9601, 'Trays labelled', 2, 2)")
            ' Child 1 answers Yes through Response_Boolean 1, and child 2's NULL must print as
            ' nothing rather than fall to No.
            Query("INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response, Response_Boolean) VALUES (@p0, 9602, NULL, 1), (@p1, 9602, NULL, NULL)", m.Child1, m.Child2)
            QcSession.Dialogs.Answer(Nothing)
            Dim shown = ViewReport(m.Parent)

            Assert.Empty(QcSession.Dialogs.Unexpected)
            Dim labelled = shown.Subs("MultiCheck_ResponseReport_SubQuestions").AsEnumerable().Single(Function(q) q("Question").ToString = "Trays labelled")
            Assert.Equal("Yes|", labelled("ResponseCheck1").ToString & "|" & labelled("ResponseCheck2").ToString)
        End Sub

        ''' <summary>QC Mobile's grid of a saved multi-check (011 GetAssessment_Multi), its child checks read through the
        ''' multi lists made here: a fractional overall score is kept for the first check as for the others.</summary>
        <Fact>
        Public Sub MultiCheckGrid_AFractionalOverallScoreIsKeptForTheFirstCheckToo()
            Dim m = NewMultiCheck()
            ' Both children get the same fraction, so a first column rounded or cut differently
            ' from the second shows up as a mismatch.
            Query("UPDATE tblResponse SET Actual_Score = 82.5 WHERE ResponseID IN (@p0, @p1)", m.Child1, m.Child2)
            Dim lists = {"QRY_Response_MultiList", "QRY_ResponseHeader_MultiList", "QRY_ResponseQuestion_MultiList"}
            ' Any earlier copy is dropped first, so the CREATE statements below do not fail on
            ' leftovers from an aborted run.
            For Each name In lists
                Query("IF OBJECT_ID('" & name & "') IS NOT NULL DROP PROCEDURE " & name)
            Next
            ' Children are listed in ResponseID order, so child 1 fills the _1 columns and child 2
            ' the _2 columns.
            Query("CREATE PROCEDURE QRY_Response_MultiList(ResponseID INT) SELECT c.ResponseID, c.Actual_Score, c.Actual_QAFlagID, c.Comments " &
                  "FROM tblResponse p JOIN tblResponse c ON c.ParentResponseGUID = p.ResponseGUID WHERE p.ResponseID = ResponseID ORDER BY c.ResponseID")
            ' WHERE 1 = 0 returns the columns with no rows, so the grid's header and question
            ' parts come out empty and only the scores are under test.
            Query("CREATE PROCEDURE QRY_ResponseHeader_MultiList(ResponseID INT) SELECT h.ResponseID, h.AssessmentHeaderID FROM tblResponseHeader h WHERE 1 = 0")
            Query("CREATE PROCEDURE QRY_ResponseQuestion_MultiList(ResponseID INT) SELECT q.ResponseID, q.AssessmentQuestionID FROM tblResponseQuestion q WHERE 1 = 0")
            ' Finally drops the procedures even when the assertion fails, so no later test reads
            ' these stand-alone definitions.
            Try
                Dim grid = QcSession.Run(Function() New clsResponse().GetAssessment_Multi(TypeID, 9601, m.Parent))
                ' The grid carries the checks' scores in the row whose Sys_Question is
                ' Actual_Score, one Response_Numeric_n column per child check.
                Dim score = grid.AsEnumerable().Single(Function(r) r("Sys_Question").ToString = "Actual_Score")
                Assert.Equal("82.5|82.5", score("Response_Numeric_1").ToString & "|" & score("Response_Numeric_2").ToString)
            Finally
                For Each name In lists
                    Query("IF OBJECT_ID('" & name & "') IS NOT NULL DROP PROCEDURE " & name)
                Next
            End Try
        End Sub

    End Class

End Namespace
