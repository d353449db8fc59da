' Builds the AQC summary comparison report for one assessment and date range over a set of
' location and supplier pairs chosen by the caller. Callers first add pairs through
' AddSupplierLocationPair, which stages them in a per-user temp table. ViewReport or ExportToPDF
' then run InitialiseReport, which executes a fill procedure and then the report query on the
' shared connection. The resulting table is handed to the report object.
Imports System.Data.SqlClient
Public Class clsAQCSummaryComparisonReport
    Public Property UserId As Integer
    Private ReadOnly _rpt As New clsReport
    ''' <summary>
    ''' Created on the first added pair and kept for later ones, so the temp table is set up only
    ''' once per instance.
    ''' </summary>
    Private _temp As clsTempData
    ''' <summary>
    ''' Count of pairs accepted so far; the next pair is given sequence number _nrPairs + 1.
    ''' </summary>
    Private _nrPairs As Integer = 0
    Public Property AssessmentId As Integer
    Public Property DateFrom As DateTime
    Public Property DateTo As DateTime
    Sub AddSupplierLocationPair(ByVal locationId As Integer, ByVal supplierId As Integer)
        ' Only the first call calls ClearTempSelected on TEMP_ResponseHeader and restarts
        ' numbering; later calls keep adding to the same table.
        If _temp Is Nothing Then
            _temp = New clsTempData(UserId, Nothing)
            _temp.TempTable = "TEMP_ResponseHeader"
            _temp.ClearTempSelected()
            _nrPairs = 0
        End If
        ' The counter moves only when the add reports success, so numbers stay contiguous: if the
        ' first and third pairs succeed but the second fails, they are numbered 1 and 2.
        If _temp.AddTempResponseHeader(_nrPairs + 1, locationId, supplierId) Then
            _nrPairs = _nrPairs + 1
        End If
    End Sub
    Private Sub InitialiseReport()
        Try
            _rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            ' The fill procedure runs to completion before the report query is opened, and it
            ' takes the same four parameters.
            Dim cmdToExec As New SqlCommand
            With cmdToExec
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Comparison_AQCSummary_FillSelected"
                .Parameters.AddWithValue("@UserID", UserId)
                .Parameters.AddWithValue("@AssessmentID", AssessmentId)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", DateTo)
                .ExecuteNonQuery()
            End With

            Dim cmdToExecute As New SqlCommand

            With cmdToExecute
                .Connection = myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Comparison_AQCSummary"
                .Parameters.AddWithValue("@UserID", UserId)
                .Parameters.AddWithValue("@AssessmentID", AssessmentId)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", DateTo)
            End With
            Dim queryError As Exception = Nothing
            _rpt.ReportDataTable = OpenDataTable(cmdToExecute, queryError)
            ' A failure passed back through queryError is rethrown, so it is logged and propagated
            ' like any other error.
            If queryError IsNot Nothing Then Throw queryError
            _rpt.ReportName = "SummaryAQCComparisonReport"
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAQCSummaryComparisonReport InitialiseReport", eErrorLevel.High, "", False, 0)
            ' Rethrown after logging, so ViewReport and ExportToPDF skip the display or save step.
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
            ErrLog.WriteToErrLog(ex, "clsAQCSummaryComparisonReport ViewReport", eErrorLevel.High, "", False, 0)
        Finally
            Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the target file exists after the save; on any error it logs and falls
    ''' through, so the function returns False.
    ''' </summary>
    Public Function ExportToPDF(ByVal strFile) As Boolean
        Try
            Hourglass(True)
            InitialiseReport()
            _rpt.SaveReportToPDF(strFile)
            Return IO.File.Exists(strFile)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsAQCSummaryComparisonReport ExportToPDF", eErrorLevel.High, "", False, 0)
        Finally
            Hourglass(False)
        End Try
    End Function
End Class
