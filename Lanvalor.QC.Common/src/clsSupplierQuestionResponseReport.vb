' Produces the supplier question response report for one assessment. A fill procedure first
' prepares the responses for the user, assessment type and assessment. A second procedure then
' returns the main rows, filtered by date and by the green, amber and red switches. A copy of that
' table feeds a chart subreport whose Question{n}Count columns are renamed to the question texts,
' and those names become the chart's Y series once the template is initialised.
Imports C1.C1Report.CustomFields
Imports RentaRio.Lanvalor.QC.Infrastructure


Public Class clsSupplierQuestionResponseReport
    Inherits QCReport

    Public Property AssessmentTypeId As Integer
    Public Property AssessmentId As Integer
    Public Property ShowGreen As Boolean = True
    Public Property ShowAmber As Boolean = True
    Public Property ShowRed As Boolean = True

    Protected Overrides Sub InitialiseReport()

        Try

            'Fill selected items table

            Dim ftpItems = New SqlClient.SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_QuestionResponse_FillResponses"}
            ftpItems.Parameters.AddWithValue("@UserID", UserID)
            ' Only the first assessment type in ReportFilterContent is used, so that list must
            ' hold at least one item; otherwise the error is logged and rethrown below.
            ftpItems.Parameters.AddWithValue("@AssessmentTypeID", ReportFilterContent.AssessmentTypeIDs(0))
            ftpItems.Parameters.AddWithValue("@AssessmentID", AssessmentId)
            ' Runs before the main query, which is built next but only executed by OpenDataTable
            ' after the template loads.
            ftpItems.ExecuteNonQuery()

            'Open main data table

            Dim QuestionResponses = New SqlClient.SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_SupplierQuestionResponse"}
            QuestionResponses.Parameters.AddWithValue("@DateFrom", ReportFilterContent.DateFrom)
            QuestionResponses.Parameters.AddWithValue("@DateTo", ReportFilterContent.DateTo)
            QuestionResponses.Parameters.AddWithValue("@UserID", UserID)
            QuestionResponses.Parameters.AddWithValue("@ShowGreen", ShowGreen)
            QuestionResponses.Parameters.AddWithValue("@ShowAmber", ShowAmber)
            QuestionResponses.Parameters.AddWithValue("@ShowRed", ShowRed)
            QuestionResponses.Parameters.AddWithValue("@AssessmentTypeID", ReportFilterContent.AssessmentTypeIDs(0))

            'Load report template

            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            Dim dtTop As DataTable = DataFunctions.OpenDataTable(QuestionResponses)

            dtTop.Columns.Add(New DataColumn With {.ColumnName = "FilterText", .DataType = GetType(String), .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)})

            Rpt.ReportDataTable = dtTop
            Rpt.ReportName = "SupplierQuestionResponseReport"


            ' Columns are renamed on a copy, so the main table keeps its Question{n}Count names.
            Dim dtSub As DataTable = dtTop.Copy
            Dim strChartFields As String = String.Empty
            ' Question texts come from the first row only; with no rows, no column is renamed and
            ' the chart gets an empty series list.
            If dtSub.Rows.Count > 0 Then
                Dim row As DataRow = dtSub.Rows(0)
                ' For example, texts Packaging for question 1, null for 2 and Labels for 3 rename
                ' Question1Count and Question3Count and give "[Packaging];[Labels]"; two questions
                ' with the same text would make the second rename fail.
                For intQuestion As Integer = 1 To 10
                    If SystemGlobals.IsNull(row(String.Format("Question{0}Text", intQuestion))) = False Then
                        dtSub.Columns(String.Format("Question{0}Count", intQuestion)).ColumnName = CStr(row(String.Format("Question{0}Text", intQuestion)))
                        If String.IsNullOrEmpty(strChartFields) Then
                            strChartFields = "[" & row(String.Format("Question{0}Text", intQuestion)) & "]"
                        Else
                            strChartFields += ";[" & row(String.Format("Question{0}Text", intQuestion)) & "]"
                        End If
                    End If
                Next
            End If
            Dim objSubReport As New clsSubReport(dtSub, "SupplierQuestionResponseReport_SubChart")
            Rpt.SubReports.Add(objSubReport)

            If Rpt.InitialiseReport() Then
                ' DataY is set after Rpt.InitialiseReport, so it applies to the chart field of the
                ' loaded subreport.
                Dim MyChart As Chart = Rpt.Report.Fields(objSubReport.SubReportName).Subreport.Fields("fldChart")
                MyChart.DataY = strChartFields
            End If


        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierQuestionResponseReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try

    End Sub

End Class
