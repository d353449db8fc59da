' Builds the supplier rejection report in summary or detailed form, chosen by ReportType. Both
' forms first run a fill procedure for the user, date range and assessment types. They then load
' the shared template and bind the rows of a summary or detail procedure, with a FilterText column
' added. The summary form also adds a chart subreport: for ranges up to 70 days it fills the
' chosen suppliers, reads the benchmark rows and pivots them into one row per supplier with a
' column per week, which become the chart's series; longer ranges get a hidden placeholder chart.
' Errors are logged and not rethrown.
Imports C1.C1Report
Imports C1.C1Report.CustomFields
Imports C1.C1Excel
Imports Infragistics.Win
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Public Class clsSupplierRejectionReport
    Inherits QCReport

#Region "Public Properties"
    Public Property ReportType As eReportType

    Public Property ChartOn As eSortBy

    Public Property ReportLogoFile As String

    ''' <summary>
    ''' Supplier IDs used only when ReportFilterContent is Nothing; otherwise the supplier IDs come
    ''' from the filter content.
    ''' </summary>
    Public Property FilterIDs As List(Of Integer)

    Public Enum eReportType
        Summary = 1
        Detailed = 2
    End Enum

    Public Enum eSortBy
        RedPer = 1
        RedCount = 2
        AveScore = 3
        RedVolumePer = 4
        RedVolume = 5
        AmberPer = 6
        AmberCount = 7
        AmberVolumePer = 8
        AmberVolume = 9
        RejectPer = 10
        RejectCount = 11
        RejectVolumePer = 12
        RejectVolume = 13
    End Enum
#End Region

    Protected Overrides Sub InitialiseReport()
        Try

            ' Any other value, including the default 0 when ReportType is never set, takes the
            ' Detailed branch.
            If ReportType = eReportType.Summary Then

                Dim ftpSuppliers = New SqlClient.SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_SupplierBenchmark_FillSelected"}
                ' The timeout is raised to at least 60 seconds: a command left at the standard 30
                ' becomes 60, and a larger value is kept.
                If ftpSuppliers.CommandTimeout < 60 Then
                    ftpSuppliers.CommandTimeout = 60
                End If
                ftpSuppliers.Parameters.AddWithValue("@UserID", UserID)
                ftpSuppliers.Parameters.AddWithValue("@DateFrom", DateFrom)
                ftpSuppliers.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))

                ' With a filter, both @ShowAllSuppliers True and @FilterApplied 1 are sent;
                ' without one, @FilterApplied is left out, so the procedure uses its own default.
                If IsFilterApplied Then
                    ftpSuppliers.Parameters.AddWithValue("@ShowAllSuppliers", True)
                    ftpSuppliers.Parameters.AddWithValue("@FilterApplied", 1)
                Else
                    ftpSuppliers.Parameters.AddWithValue("@ShowAllSuppliers", False)
                End If
                ftpSuppliers.Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
                ftpSuppliers.ExecuteNonQuery()
                ftpSuppliers = Nothing

                'Load report template

                Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

                Dim commandLines = New SqlClient.SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_SupplierRejection_Summary"}
                commandLines.Parameters.AddWithValue("@UserID", UserID)
                commandLines.Parameters.AddWithValue("@DateFrom", DateFrom)
                commandLines.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))
                commandLines.Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
                Dim objData As DataTable = DataFunctions.OpenDataTable(commandLines)
                ' This local FilterText hides the inherited member in this branch; the Detailed
                ' branch uses the inherited FilterText instead.
                Dim FilterText = Me.TranslateFilteredText().ToString

                objData.Columns.Add(New DataColumn With {.ColumnName = "FilterText", .DataType = GetType(String), .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)})

                Rpt.ReportDataTable = objData
                Rpt.ReportName = "SupplierRejectionSummaryReport"

                'Weekly data for more than 10 weeks is too much for the chart, so reports over 70 days are shown without a chart
                If (DateDiff(DateInterval.Day, DateFrom, DateTo) > 70) Then
                    ' The placeholder gives the subreport a supplier name column and one week
                    ' column but no rows; the field is hidden after initialisation, and Exit Sub
                    ' skips the supplier fill and the benchmark query.
                    Dim objData2 As DataTable = New DataTable("SupplierRejectionSummary")
                    'Create columns
                    objData2.Columns.Add("SupplierName", GetType(String))
                    objData2.Columns.Add("Week 1", GetType(Double))

                    Dim objSubO As New clsSubReport(objData2, "SupplierRejectionSummaryReport_SubChart")
                    Rpt.SubReports.Add(objSubO)
                    Rpt.ReportLogoFile = ReportLogoFile
                    If Rpt.InitialiseReport() Then
                        Dim MyFieldO = Rpt.Report.Fields("SupplierRejectionSummaryReport_SubChart")
                        MyFieldO.Visible = False
                    End If
                    Exit Sub
                End If
                Dim objSupplierIDs As List(Of Integer) = Nothing

                If ReportFilterContent Is Nothing Then
                    objSupplierIDs = FilterIDs
                Else
                    objSupplierIDs = ReportFilterContent.IDs(eReportFilterID.Supplier)
                End If

                ' A missing list becomes empty, so the ID list sent below is an empty string
                ' rather than a failure.
                If objSupplierIDs Is Nothing Then objSupplierIDs = New List(Of Integer)

                Dim filterCMD = New SqlClient.SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_SupplierRejection_FillSelectedItem"}
                filterCMD.Parameters.AddWithValue("@UserID", UserID)
                ' IDs are joined as comma-separated text, e.g. 12, 40 and 7 give "12,40,7".
                filterCMD.Parameters.AddWithValue("@FilterID_LIST", String.Join(",", (From s In objSupplierIDs Select Id = s.ToString()).ToArray))
                filterCMD.ExecuteNonQuery()

                filterCMD = New SqlClient.SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_SupplierBenchmark"}
                filterCMD.Parameters.AddWithValue("@UserID", UserID)
                filterCMD.Parameters.AddWithValue("@SortBy", CInt(Me.ChartOn))
                filterCMD.Parameters.AddWithValue("@ShowAllSuppliers", False)
                filterCMD.Parameters.AddWithValue("@GroupBy", 1)
                ' Rows from every table in the returned DataSet are merged into the pivot below.
                Dim ds As DataSet = DataFunctions.OpenDataSet(filterCMD, False)

                Dim objData1 As DataTable = New DataTable("SupplierRejectionSummary")
                Dim ChartData As String = String.Empty
                Dim Week As Date

                'Create columns
                objData1.Columns.Add("SupplierName", GetType(String))
                ' Columns start at the week that GetWeekStartDate gives for DateFrom and advance 7
                ' days at a time; the loop body runs at least once, so there is always one week
                ' column.
                Week = SystemGlobals.GetWeekStartDate(DateFrom)

                ' For example, with DateTo 20 days after the first week start, week starts at 0, 7
                ' and 14 days are added and 21 ends the loop, giving three columns and ChartData
                ' "[Week a];[Week b];[Week c]", where a, b and c are their GetWeekNo numbers.
                Do
                    Dim ColName = "Week " & SystemGlobals.GetWeekNo(Week)
                    objData1.Columns.Add(ColName, GetType(Double))
                    If String.IsNullOrEmpty(ChartData) Then
                        ChartData = "[" & ColName & "]"
                    Else
                        ChartData += ";[" & ColName & "]"
                    End If
                    Week = Week.AddDays(7)
                Loop Until Week > DateTo


                For Each dt As DataTable In ds.Tables
                    For Each r As DataRow In dt.Rows
                        Dim SupplerName As String = CStr(r("SupplierName"))

                        ' Single quotes are doubled for the Select filter, so a name such as A'B
                        ' is matched as 'A''B'.
                        Dim Rows() As DataRow = objData1.Select("SupplierName='" + SupplerName.Replace("'", "''") + "'")

                        ' The week column comes from the row's CheckWeek; a week number with no
                        ' column built above raises an error, which the catch logs.
                        Dim ColName = "Week " & SystemGlobals.GetWeekNo(CDate(r("CheckWeek")))

                        ' A supplier already in the pivot only has that week's cell set; a later
                        ' row for the same supplier and week overwrites the earlier value.
                        If Rows.Length > 0 Then
                            Rows(0)(ColName) = r("ChartData")
                        Else

                            Dim NewRow As DataRow = objData1.NewRow()
                            NewRow("SupplierName") = SupplerName
                            NewRow(ColName) = r("ChartData")

                            ' A new supplier row gets 0 in every column still null, so weeks
                            ' without data chart as zero rather than DBNull.
                            For Each col In objData1.Columns
                                If SystemGlobals.IsNull(NewRow(CType(col, DataColumn).ColumnName)) Then
                                    NewRow(CType(col, DataColumn).ColumnName) = 0
                                End If
                            Next
                            objData1.Rows.Add(NewRow)
                        End If
                        objData1.AcceptChanges()
                    Next
                Next

                Dim objSub As New clsSubReport(objData1, "SupplierRejectionSummaryReport_SubChart")
                Rpt.SubReports.Add(objSub)
                Rpt.ReportLogoFile = ReportLogoFile
                If Rpt.InitialiseReport() Then
                    Dim MyField1 As C1Report = Rpt.Report.Fields(objSub.SubReportName).Subreport

                    Dim T = MyField1.Fields("fldTitle")
                    T.Text = "SUPPLIER REJECTION REPORT ON "
                    ' The caption for ChartOn is looked up and appended in upper case; a value
                    ' outside the enum leaves only the fixed prefix.
                    Select Case ChartOn
                        Case eSortBy.RedPer
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_RejectPer").ToUpper
                        Case eSortBy.RedCount
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_RejectCount").ToUpper
                        Case eSortBy.AveScore
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_AveScore").ToUpper
                        Case eSortBy.RedVolume
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_RejectVolume").ToUpper
                        Case eSortBy.RedVolumePer
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_RejectByVolume").ToUpper
                        Case eSortBy.AmberPer
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_AmberPerByCount").ToUpper
                        Case eSortBy.AmberCount
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_TotalAmberCount").ToUpper
                        Case eSortBy.AmberVolumePer
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_AmberPerByVolume").ToUpper
                        Case eSortBy.AmberVolume
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_TotalAmberVolume").ToUpper
                        Case eSortBy.RejectPer
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_RejectPerByCount").ToUpper
                        Case eSortBy.RejectCount
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_TotalRejectCount").ToUpper
                        Case eSortBy.RejectVolumePer
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_RejectPerByVolume").ToUpper
                        Case eSortBy.RejectVolume
                            T.Text &= SystemGlobals.myResources.LookupResource("CAP_TotalRejectVolume").ToUpper
                    End Select

                    Dim SupRejectionSummaryReport As Chart = MyField1.Fields("fldChart")
                    ' Each week column becomes a Y series of the chart, in week order.
                    SupRejectionSummaryReport.DataY = ChartData
                End If

            Else

                Dim objData As DataTable
                Dim ftpSuppliers = New SqlClient.SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_SupplierRejection_FillSelected"}
                If ftpSuppliers.CommandTimeout < 60 Then
                    ftpSuppliers.CommandTimeout = 60
                End If

                ftpSuppliers.Parameters.AddWithValue("@UserID", UserID)
                ftpSuppliers.Parameters.AddWithValue("@DateFrom", DateFrom)
                ftpSuppliers.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))

                ' Unlike the summary fill, no @ShowAllSuppliers is sent, and @FilterApplied is
                ' sent only when a filter is applied.
                If IsFilterApplied Then
                    ftpSuppliers.Parameters.AddWithValue("@FilterApplied", 1)
                End If
                ftpSuppliers.Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
                ftpSuppliers.ExecuteNonQuery()
                ftpSuppliers = Nothing

                'Load report template

                Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

                'Open main data table

                Dim commandLines = New SqlClient.SqlCommand With {.Connection = SystemGlobals.myDb.cnn, .CommandType = CommandType.StoredProcedure, .CommandText = "RPT_SupplierRejection_Detail"}
                commandLines.Parameters.AddWithValue("@UserID", UserID)
                commandLines.Parameters.AddWithValue("@DateFrom", DateFrom)
                commandLines.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))
                commandLines.Parameters.AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
                objData = DataFunctions.OpenDataTable(commandLines)

                objData.Columns.Add(New DataColumn With {.ColumnName = "FilterText", .DataType = GetType(String), .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)})

                ' The detailed form binds only the main table and adds no subreport.
                Rpt.ReportDataTable = objData
                Rpt.ReportName = "SupplierRejectionDetailReport"
                Rpt.ReportLogoFile = ReportLogoFile

            End If

        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller continues without an error
            ' and with whatever the report holds at that point.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierRejectionReport InitialiseReport", eErrorLevel.High, "", False, 0)
        End Try

    End Sub

End Class
