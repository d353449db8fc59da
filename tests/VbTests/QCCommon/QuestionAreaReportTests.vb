Imports System.Windows.Forms
Imports Lanvalor.QC.Common
Imports Xunit

Namespace QCCommon

    ''' <summary>The report classes an outside program creates: question performance, question response,
    ''' supplier question response and area reports, each set up as its caller would and previewed (frmViewReport).
    ''' Each test makes a check type of its own, so only its own checks are counted.</summary>
    <Collection("QC")>
    Public Class QuestionAreaReportTests
        ''' <summary>
        ''' xUnit builds a new instance for every test, so each test starts the session and then
        ''' signs in, in that order, before it inserts any rows.
        ''' </summary>
        Public Sub New()
            QcSession.Start()
            QcSession.SignIn()
        End Sub

        ''' <summary>A new check type with one assessment (on the given stock code) and a question group "Quality" holding
        ''' the questions "Colour" and "Firmness" (texts end with the type id).</summary>
        Private Shared Function NewType(Optional stockCodeID As Object = Nothing) As (TypeID As Integer, AssessmentID As Integer, Group As Integer, Colour As Integer, Firmness As Integer)
            ' The new id is one above the table's largest, and never below 60001: an empty table
            ' gives 60001, and a largest id of 60005 gives 60006. Each call therefore adds a type
            ' that no earlier test or seed row uses.
            Dim t = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(AssessmentTypeID), 0), 60000) + 1 FROM tblAssessmentType"))
            QcSession.Execute("INSERT INTO tblAssessmentType (AssessmentTypeID, AssessmentTypeName) VALUES (@p0, @p1)", t, "Question type " & t)
            Dim a = NewAssessment(t, stockCodeID)
            Dim q = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(AssessmentQuestionID), 0), 60000) + 1 FROM tblAssessmentQuestion"))
            ' One insert writes three consecutive ids. q is the group "Quality" with no parent,
            ' and q+1 and q+2 are its children "Colour" and "Firmness", whose parent id is q.
            ' Every text ends with the type id, so type 60001 gives "Colour 60001", and that keeps
            ' the report rows of separate tests apart.
            QcSession.Execute("INSERT INTO tblAssessmentQuestion (AssessmentQuestionID, AssessmentID, QuestionText, DataTypeID, QuestionOrder, ParentQuestionID) VALUES " &
                              "(@p0, @p1, CONCAT('Quality ', @p2), 8, 0, NULL), (@p0 + 1, @p1, CONCAT('Colour ', @p2), 8, 1, @p0), (@p0 + 2, @p1, CONCAT('Firmness ', @p2), 8, 2, @p0)", q, a, t)
            ' The returned fields follow the insert order: Group is q, Colour is q+1 and Firmness
            ' is q+2.
            Return (t, a, q, q + 1, q + 2)
        End Function

        ''' <summary>
        ''' This uses the same above-60000 id scheme as the new type. A stock code of Nothing is
        ''' stored as DBNull, so the assessment has no stock code.
        ''' </summary>
        Private Shared Function NewAssessment(typeID As Integer, stockCodeID As Object) As Integer
            Dim a = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(AssessmentID), 0), 60000) + 1 FROM tblAssessment"))
            QcSession.Execute("INSERT INTO tblAssessment (AssessmentID, AssessmentTypeID, AssessmentName, StockCodeID) VALUES (@p0, @p1, @p2, @p3)", a, typeID, "Check " & a, If(stockCodeID, DBNull.Value))
            Return a
        End Function

        ''' <summary>
        ''' Returns the numeric id as text. NewCheck turns it back into a number for the header's
        ''' SourceID, and the reports show the supplier as "Grower " followed by that id.
        ''' </summary>
        Private Shared Function NewSupplier() As String
            Dim n = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(SupplierID), 0), 60000) + 1 FROM tblSupplier"))
            QcSession.Execute("INSERT INTO tblSupplier (SupplierID, SupplierCode, SupplierName) VALUES (@p0, @p1, @p2)", n, "S" & n, "Grower " & n)
            Return n.ToString()
        End Function

        ''' <summary>A completed check today with its flag and supplier, and answers as (question, flag) pairs.</summary>
        Private Shared Sub NewCheck(type As (TypeID As Integer, AssessmentID As Integer, Group As Integer, Colour As Integer, Firmness As Integer),
                                    flag As Integer, supplier As String, ParamArray answers As Integer())
            ' Unpacks the tuple so that the area tests can use the same code with an assessment
            ' that is not the type's first one.
            NewCheck(type.TypeID, type.AssessmentID, flag, supplier, answers)
        End Sub

        Private Shared Sub NewCheck(typeID As Integer, assessmentID As Integer, flag As Integer, supplier As String, ParamArray answers As Integer())
            ' The GUID makes the comment unique, so the lookup below finds exactly this check's
            ' ResponseID; the insert itself returns no id.
            Dim comment = "Question report " & Guid.NewGuid().ToString("N")
            ' Start and end are both now, which places every check inside TypeFilter's today-only
            ' range. Actual_QAFlagID carries the check's overall flag.
            QcSession.Execute("INSERT INTO tblResponse (AssessmentID, AssessmentTypeID, UserID, StartDate, EndDate, ResponseStatus, Comments, Actual_QAFlagID) VALUES (@p0, @p1, 2, NOW(3), NOW(3), 1, @p2, @p3)",
                              assessmentID, typeID, comment, flag)
            Dim id = CInt(QcSession.Scalar("SELECT ResponseID FROM tblResponse WHERE Comments = @p0", comment))
            ' Every check shares header 9101. INSERT IGNORE creates it on the first call and skips
            ' the duplicate key on later calls.
            QcSession.Execute("INSERT IGNORE INTO tblAssessmentHeader (AssessmentHeaderID, AssessmentTypeID, HeaderText, DataTypeID, DataLookupID, HeaderOrder) VALUES (9101, 1, 'Supplier', 9, 1, 1)")
            ' CInt fails unless supplier is numeric text, such as the value NewSupplier returns.
            QcSession.Execute("INSERT INTO tblResponseHeader (ResponseID, AssessmentHeaderID, Response, SourceID) VALUES (@p0, 9101, 'Grower', @p1)", id, CInt(supplier))
            ' Answers are read in pairs of question id and flag: (Colour, 3, Firmness, 1) writes
            ' two rows. An empty list writes none, as in the area tests. An odd count indexes past
            ' the end.
            For i = 0 To answers.Length - 1 Step 2
                QcSession.Execute("INSERT INTO tblResponseQuestion (ResponseID, AssessmentQuestionID, Response, QAFlagID) VALUES (@p0, @p1, 'x', @p2)", id, answers(i), answers(i + 1))
            Next
        End Sub

        ''' <summary>
        ''' Covers today only and this single type, so other tests' checks and rows from earlier
        ''' days stay out of the report.
        ''' </summary>
        Private Shared Function TypeFilter(typeID As Integer) As clsReportFilterContent
            Return New clsReportFilterContent With {.DateFrom = Today, .DateTo = Today, .AssessmentTypeIDs = New List(Of Integer) From {typeID}}
        End Function

        ''' <summary>Previews the report and hands back the viewer's report (its name, data and the viewer's clsReport).</summary>
        Private Shared Function Preview(report As QCReport, read As Func(Of clsReport, String())) As String()
            ' This stays Nothing if no viewer opened, and the NotNull assert then fails the test.
            Dim result As String() = Nothing
            ' No dialog answerer is set, so the Unexpected check after the run requires the
            ' preview to raise no dialog at all.
            QcSession.Dialogs.Answer(Nothing)
            QcSession.Run(Sub()
                              report.ViewReport(Nothing)
                              ' The most recently opened viewer is the one ViewReport just showed.
                              Dim viewer = Application.OpenForms.OfType(Of frmViewReport)().LastOrDefault()
                              If viewer IsNot Nothing Then
                                  ' The viewer's report is read before Close, while the viewer is
                                  ' still open.
                                  result = read(viewer.MyReport)
                                  viewer.Close()
                              End If
                          End Sub)
            Assert.Empty(QcSession.Dialogs.Unexpected)
            Assert.NotNull(result)
            Return result
        End Function

        ''' <summary>
        ''' Joins each row's chosen columns with "|" in the order given. A DBNull prints as an empty
        ''' string, which is why an ungrouped row begins with "|".
        ''' </summary>
        Private Shared Function Rows(data As DataTable, ParamArray columns As String()) As String()
            Return data.AsEnumerable().Select(Function(r) String.Join("|", columns.Select(Function(c) r(c)))).ToArray()
        End Function

        ''' <summary>
        ''' Asks the report for the question options of reportOn and keeps the rows the predicate
        ''' picks as SelectedQuestions. CopyToDataTable throws if the predicate picks no row, so
        ''' pick must match at least one.
        ''' </summary>
        Private Shared Function PerformanceReport(type As (TypeID As Integer, AssessmentID As Integer, Group As Integer, Colour As Integer, Firmness As Integer),
                                                  reportOn As Integer, byCheck As Boolean, groupBy As Integer, pick As Func(Of DataRow, Boolean)) As String()
            Dim report = New clsQuestionPerformanceReport With {.ReportFilterContent = TypeFilter(type.TypeID), .DateFrom = Today, .DateTo = Today,
                                                                .ReportOn = reportOn, .ByCheck = byCheck, .GroupBy = groupBy}
            Dim options As DataTable = Nothing
            QcSession.Run(Sub() options = report.GetQuestions(reportOn))
            report.SelectedQuestions = options.AsEnumerable().Where(pick).CopyToDataTable()
            Return Preview(report, Function(r)
                                       Assert.Equal("QuestionPerformanceReport", r.Report.ReportName)
                                       ' The chart field must have a rendered picture, so the
                                       ' chart was drawn and not only the table.
                                       Assert.NotNull(r.Report.Fields("fldChart").Picture)
                                       Return Rows(r.ReportDataTable, "GroupBy", "ReportOn", "RedQuestions", "AmberQuestions", "GreenQuestions")
                                   End Function)
        End Function

        <Fact>
        Public Sub QuestionPerformance_CountsTheChosenQuestionsAnswersByFlag()
            Dim q = NewType()
            Dim s = NewSupplier()
            NewCheck(q, 3, s, q.Colour, 3, q.Firmness, 1)
            NewCheck(q, 2, s, q.Colour, 2, q.Firmness, 1)
            NewCheck(q, 3, s, q.Colour, 3, q.Firmness, 2)

            ' Colour's answers carry flags 3, 2 and 3, and Firmness is not picked. The expected
            ' row reads flag 3 as red, 2 as amber and 1 as green, so the columns are 2 red, 1
            ' amber and 0 green. GroupBy 0 leaves the GroupBy column empty.
            Dim result = PerformanceReport(q, 3, False, 0, Function(r) CInt(r("ID")) = q.Colour)

            Assert.Equal({"|Colour " & q.TypeID & "|2|1|0"}, result)
        End Sub

        ''' <summary>By check, a check counts once per item, by its worst answer there; grouped by supplier, each group keeps
        ''' its own rows, most reds first.</summary>
        <Fact>
        Public Sub QuestionPerformance_ByCheckCountsEachChecksWorstAnswerPerSupplier()
            Dim q = NewType()
            Dim a = NewSupplier(), b = NewSupplier()
            NewCheck(q, 3, a, q.Colour, 3, q.Firmness, 1)
            NewCheck(q, 2, a, q.Colour, 1, q.Firmness, 2)
            NewCheck(q, 1, b, q.Colour, 1, q.Firmness, 1)
            NewCheck(q, 3, b, q.Colour, 3, q.Firmness, 3)

            ' With ReportOn 1 and by check, each check counts once through its highest flag in the
            ' group. Supplier a's checks give max(3,1)=3 red and max(1,2)=2 amber, so 1|1|0.
            ' Supplier b's checks give 1 green and 3 red, so 1|0|1.
            Dim result = PerformanceReport(q, 1, True, 1, Function(r) True)   ' on the question group "Quality"

            Assert.Equal({"Grower " & a & "|Quality " & q.TypeID & "|1|1|0", "Grower " & b & "|Quality " & q.TypeID & "|1|0|1"}, result)
        End Sub

        <Fact>
        Public Sub QuestionResponse_CountsEachQuestionsAnswersOfTheShownChecks()
            Dim q = NewType()
            Dim s = NewSupplier()
            NewCheck(q, 1, s, q.Colour, 1, q.Firmness, 2)
            NewCheck(q, 3, s, q.Colour, 3, q.Firmness, 3)
            NewCheck(q, 2, s, q.Colour, 1, q.Firmness, 1)
            ' With ShowRed False the overall-red check is dropped, leaving the flag 1 and flag 2
            ' checks. Colour is answered 1 and 1, giving 2 answers and 2 green. Firmness is
            ' answered 2 and 1, giving 2 answers with 1 green and 1 amber.
            Dim report = New clsQuestionResponseReport With {.ReportFilterContent = TypeFilter(q.TypeID), .ShowRed = False}

            Dim result = Preview(report, Function(r)
                                             Assert.Equal("QuestionResponseReport", r.Report.ReportName)
                                             Return Rows(r.ReportDataTable, "QuestionText", "NumAnswers", "NumGreen", "NumAmber", "NumRed")
                                         End Function)

            Assert.Equal({"Colour " & q.TypeID & "|2|2|0|0", "Firmness " & q.TypeID & "|2|1|1|0"}, result)   ' the red check is left out
        End Sub

        <Fact>
        Public Sub SupplierQuestionResponse_CountsEachSuppliersAnswersPerQuestion()
            Dim q = NewType()
            Dim a = NewSupplier(), b = NewSupplier()
            ' Supplier a has two checks; Colour is answered in both and Firmness in one, so the
            ' expected counts are 2 and 1. Supplier b has one check with each question answered
            ' once.
            NewCheck(q, 3, a, q.Colour, 3, q.Firmness, 1)
            NewCheck(q, 2, a, q.Colour, 2)
            NewCheck(q, 3, b, q.Colour, 1, q.Firmness, 3)
            Dim report = New clsSupplierQuestionResponseReport With {.ReportFilterContent = TypeFilter(q.TypeID)}

            Dim result = Preview(report, Function(r)
                                             Assert.Equal("SupplierQuestionResponseReport", r.Report.ReportName)
                                             ' DirectCast throws if the subreport's field is not a
                                             ' chart. That chart's DataY is added as the last
                                             ' element after the table rows.
                                             Dim chart = DirectCast(r.Report.Fields("SupplierQuestionResponseReport_SubChart").Subreport.Fields("fldChart"), C1.C1Report.CustomFields.Chart)
                                             Return Rows(r.ReportDataTable, "Supplier", "NumChecks", "Question1Text", "Question1Count", "Question2Text", "Question2Count", "Question3Text").
                                                 Concat({chart.DataY}).ToArray()
                                         End Function)

            Dim colour = "Colour " & q.TypeID, firmness = "Firmness " & q.TypeID
            ' There is no third question, so Question3Text is empty and each supplier row ends in
            ' "|". The chart's DataY lists the two question texts in brackets, separated by ";".
            Assert.Equal({$"Grower {a}|2|{colour}|2|{firmness}|1|", $"Grower {b}|1|{colour}|1|{firmness}|1|", $"[{colour}];[{firmness}]"}, result)
        End Sub

        ''' <summary>Two stock codes of their own, in two areas; a check type with one assessment on each.</summary>
        Private Shared Function NewAreas() As (TypeID As Integer, AreaA As String, AssessmentA As Integer, AreaB As String, AssessmentB As Integer)
            Dim q = NewType()
            ' Two new stock codes, n and n+1, take their areas "North n" and "South n"; both area
            ' names use n itself.
            Dim n = CInt(QcSession.Scalar("SELECT GREATEST(COALESCE(MAX(StockCodeID), 0), 60000) + 1 FROM tblStockCode"))
            QcSession.Execute("INSERT INTO tblStockCode (StockCodeID, StockCode, StockCodeDescription, StockCodeArea) VALUES (@p0, CONCAT('SC', @p0), 'Area product', CONCAT('North ', @p0)), " &
                              "(@p0 + 1, CONCAT('SC', @p0 + 1), 'Area product', CONCAT('South ', @p0))", n)
            ' The type's own assessment moves onto stock code n in area A, and a second assessment
            ' on n+1 gives area B.
            QcSession.Execute("UPDATE tblAssessment SET StockCodeID = @p1 WHERE AssessmentID = @p0", q.AssessmentID, n)
            Return (q.TypeID, "North " & n, q.AssessmentID, "South " & n, NewAssessment(q.TypeID, n + 1))
        End Function

        Private Shared Function AreaReport(typeID As Integer, overall As Boolean, items As List(Of String)) As String()
            ' The type list is passed as text holding the single id. With GroupBy 1 the GroupBy
            ' column holds the supplier, as the expected rows show.
            Dim report = New clsAreaReport With {.DateFrom = Today, .DateTo = Today, .AssessmentTypeIdList = CStr(typeID), .ReportOn = clsAreaReport.eReportOn.StockCodeArea,
                                                 .GroupBy = 1, .OverallSummary = overall, .ReportOnItems = items}
            Return Preview(report, Function(r)
                                       Assert.Equal("AreaReport", r.Report.ReportName)
                                       Return Rows(r.ReportDataTable, "ReportOn", "GroupBy", "NumChecks", "NumGreen", "NumAmber", "NumRed")
                                   End Function)
        End Function

        <Fact>
        Public Sub Area_CountsTheChosenAreasChecksPerSupplier()
            Dim x = NewAreas()
            Dim a = NewSupplier(), b = NewSupplier()
            ' These checks carry no answers, so the area counts can come only from each check's
            ' own flag.
            NewCheck(x.TypeID, x.AssessmentA, 1, a)
            NewCheck(x.TypeID, x.AssessmentA, 3, a)
            NewCheck(x.TypeID, x.AssessmentA, 2, b)
            NewCheck(x.TypeID, x.AssessmentB, 3, b)

            ' Only area A is chosen. Supplier a's flags 1 and 3 give 2 checks, 1 green and 1 red;
            ' supplier b's flag 2 gives 1 amber; b's check in area B is left out.
            Dim result = AreaReport(x.TypeID, False, New List(Of String) From {x.AreaA})

            Assert.Equal({$"{x.AreaA}|Grower {a}|2|1|0|1", $"{x.AreaA}|Grower {b}|1|0|1|0"}, result)
        End Sub

        ''' <summary>The overall summary takes every area's checks as one, whatever items were chosen.</summary>
        <Fact>
        Public Sub Area_OverallSummaryTakesEveryArea()
            Dim x = NewAreas()
            Dim a = NewSupplier()
            NewCheck(x.TypeID, x.AssessmentA, 1, a)
            NewCheck(x.TypeID, x.AssessmentB, 3, a)

            ' Area B's red check is counted even though only area A was chosen: one row,
            ' "Overall", with 2 checks, 1 green and 1 red.
            Dim result = AreaReport(x.TypeID, True, New List(Of String) From {x.AreaA})

            Assert.Equal({$"Overall|Grower {a}|2|1|0|1"}, result)
        End Sub
    End Class
End Namespace
