' Builds and shows a report comparing one response with a set of other checks for a user. The
' caller first runs PopulateReportData, which rewrites that user's temp selection, tagging the
' base response A and the others 1, 2 and so on. ViewReport or ExportToPDF then rebuild the report
' from scratch: they load the layout from CommonReports.xml and fill the main data and two
' subreports from stored procedures that read that selection by user ID. UserId and Connection,
' set by the constructors, carry the user and connection between the two steps.
Imports System.Data.SqlClient
Imports System.IO


Public Class clsResponseAQCReport

    ''' <summary>
    ''' Replaced by a fresh clsReport on each view or export, so every run reflects the current temp
    ''' selection.
    ''' </summary>
    Private _rpt As clsReport

    ''' <summary>
    ''' Defaults to the logged-in user and the shared connection.
    ''' </summary>
    Public Sub New()
        Setup(myUser.UserID, myDb.cnn)
    End Sub
    Public Sub New(userIdentifier As Integer)
        Setup(userIdentifier, myDb.cnn)
    End Sub

    Public Sub New(userIdentifier As Integer, connection As SqlConnection)
        Setup(userIdentifier, connection)
    End Sub

    Private Sub Setup(ByVal userIdentifier As Integer, sqlConnection As SqlConnection)
        Connection = sqlConnection
        UserId = userIdentifier
        _rpt = New clsReport()
    End Sub

    Public Property UserId As Integer
    Public Property Connection As SqlConnection

    Private Sub InitialiseReport()
        InitialiseReport(UserId, Connection)
    End Sub

    ''' <summary>
    ''' All three stored procedures take only the user id. PopulateReportData must run first for
    ''' that user, or the report shows whatever selection was stored before. Errors are logged
    ''' and raised to the caller.
    ''' </summary>
    Private Sub InitialiseReport(ByVal userIdentifier As Integer, sqlConnection As SqlConnection)

        Try

            _rpt = New clsReport()
            ' The report layout is read from CommonReports.xml inside the named assembly, and
            ' ReportName then picks the report within it.
            _rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            Dim cmd As New SqlClient.SqlCommand
            cmd.Connection = sqlConnection
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_Comparison_AQCResponse"

            cmd.Parameters.AddWithValue("@UserID", userIdentifier)
            _rpt.ReportDataTable = DataFunctions.OpenDataTable(cmd)

            _rpt.ReportName = "ComparisonAQCReport"

            'Header
            cmd = New SqlClient.SqlCommand
            cmd.Connection = sqlConnection
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_Comparison_AQCResponseHeader"
            cmd.Parameters.AddWithValue("@UserID", userIdentifier)
            Dim subReport As New clsSubReport(OpenDataTable(cmd), "ComparisonAQCReport_SubHeader")
            _rpt.SubReports.Add(subReport)

            ' Question Answer
            cmd = New SqlClient.SqlCommand
            cmd.Connection = sqlConnection
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_Comparison_AQCResponseQuestion"
            cmd.Parameters.AddWithValue("@UserID", userIdentifier)
            subReport = New clsSubReport(OpenDataTable(cmd), "ComparisonAQCReport_SubQuestions")
            _rpt.SubReports.Add(subReport)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseAQCReport InitialiseReport", eErrorLevel.High, "", False, 0)
            Throw
        End Try

    End Sub

    Public Sub PopulateReportData(responseId As Integer, comparisonAqcChecksList As List(Of Integer))
        PopulateReportData(responseId, comparisonAqcChecksList, UserId, Connection)
    End Sub

    ''' <summary>
    ''' Errors here are logged and swallowed rather than raised, so the caller is not told when the
    ''' selection failed to write.
    ''' </summary>
    Public Sub PopulateReportData(responseId As Integer, comparisonAqcChecksList As List(Of Integer), userIdentifier As Integer, sqlConnection As SqlConnection)

        Try


            Dim temp As New clsTempData(userIdentifier, Nothing)
            ' Clears the user's previous selection so that earlier checks do not appear in this
            ' report.
            temp.ClearTempSelected()
            temp.AddTempSelected(responseId, "A")

            'Populate Temp Data
            Dim index As Integer = 0
            ' Numbering skips the base response. For example, responseId 10 with checks 10, 4 and
            ' 7 stores 10 as A, 4 as 1 and 7 as 2. A check listed twice is stored twice with
            ' different labels.
            For Each checkId As Integer In comparisonAqcChecksList
                If checkId = responseId Then
                    'Skip the base check
                    Continue For
                End If
                index += 1
                temp.AddTempSelected(checkId, index.ToString)
            Next


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseAQCReport PopulateReportData", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    Public Sub ViewReport(pSourceForm As System.Windows.Forms.Form)

        Try
            SystemGlobals.Hourglass(True)

            ' An exception rethrown by InitialiseReport is caught and logged below, so a failed
            ' load shows no report and does not reach the caller.
            InitialiseReport()

            If blnDebug Then
                _rpt.GenerateSchemaFiles()
            End If

            _rpt.ViewReport(pSourceForm)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseAQCReport ViewReport", eErrorLevel.High, "", False, 0)
        Finally
            ' Restores the cursor whether the report opened or failed.
            SystemGlobals.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the file exists after saving. Any exception is logged, and the
    ''' function then returns False, its default value.
    ''' </summary>
    Public Function ExportToPDF(ByVal strFile) As Boolean
        Try

            SystemGlobals.Hourglass(True)

            InitialiseReport()

            _rpt.SaveReportToPDF(strFile)

            Return File.Exists(strFile)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "clsResponseAQCReport ExportToPDF", eErrorLevel.High, "", False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Function

End Class
