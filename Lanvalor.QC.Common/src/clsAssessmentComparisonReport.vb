' Builds the assessment comparison report for one assessment and user, made of a main response
' table and two subreports. InitialiseReport loads the report definition and runs three stored
' procedures in turn on the shared connection. It attaches the header and question results as
' subreports. ViewReport and ExportToPDF both call it, then display the report or save it as PDF.
Imports System.Data.SqlClient
Public Class clsAssessmentComparisonReport
    Private ReadOnly _rpt As New clsReport
    Public AssessmentId As Integer
    Public UserID As Integer
    Private Sub InitialiseReport()
        Try
            _rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            Dim cmdToExecute As New SqlCommand

            With cmdToExecute
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_AssessmentComparison_Response"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@AssessmentID", AssessmentId)
            End With
            ' One queryError variable is passed to all three queries and is checked after the last
            ' one, before that subreport is added.
            Dim queryError As Exception = Nothing
            _rpt.ReportDataTable = OpenDataTable(cmdToExecute, queryError)
            _rpt.ReportName = "AssessmentComparisonReport"
            cmdToExecute = New SqlCommand
            With cmdToExecute
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                ' The header subreport query takes only the user ID, not the assessment.
                .CommandText = "RPT_Response_ResponseHeader"
                .Parameters.AddWithValue("@UserID", UserID)
            End With

            ' Each subreport pairs a data table with a subreport name; they are added header
            ' first, then questions.
            Dim s As New clsSubReport(OpenDataTable(cmdToExecute, queryError), "AssessmentComparisonReport_SubHeader")
            _rpt.SubReports.Add(s)

            cmdToExecute = New SqlCommand
            With cmdToExecute
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_AssessmentComparison_ResponseQuestion"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@AssessmentID", AssessmentId)
            End With
            s = New clsSubReport(OpenDataTable(cmdToExecute, queryError), "AssessmentComparisonReport_SubQuestions")
            If queryError IsNot Nothing Then Throw queryError

            _rpt.SubReports.Add(s)

        Catch ex As Exception
            ' Failures are logged and rethrown, so the report is not shown or exported with only
            ' part of the data.
            ErrLog.WriteToErrLog(ex, "clsAssessmentComparisonReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try
    End Sub
    Sub ViewReport(ByVal sourceForm As System.Windows.Forms.Form)
        Try
            Hourglass(True)

            InitialiseReport()

            ' In debug mode the report's schema files are generated before display.
            If blnDebug Then
                _rpt.GenerateSchemaFiles()
            End If
            _rpt.ViewReport(sourceForm)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentComparisonReport ViewReport", eErrorLevel.High, "", False, 0)
        Finally
            Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only if the file exists after saving; an error is logged and the function falls
    ''' through to its default of False.
    ''' </summary>
    Public Function ExportToPDF(ByVal strFile) As Boolean

        Try
            Hourglass(True)
            InitialiseReport()
            _rpt.SaveReportToPDF(strFile)
            Return IO.File.Exists(strFile)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAssessmentComparisonReport ExportToPDF", eErrorLevel.High, "", False, 0)
        Finally
            Hourglass(False)
        End Try
    End Function
End Class
