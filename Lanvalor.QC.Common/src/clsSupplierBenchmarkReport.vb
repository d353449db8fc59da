Imports System.Data.SqlClient
Imports System.IO
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports Infragistics.Win.UltraWinChart
Imports Infragistics.UltraChart.Shared.Styles
Imports C1.C1Report
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
''' <summary>
''' Builds the supplier benchmark chart and report: one row per supplier, one numeric column per
''' week or day between DateFrom and DateTo, and with YearOnYear an extra row per supplier for the
''' previous year.
''' </summary>
Public Class clsSupplierBenchmarkReport
    Private ReadOnly _rpt As New clsReport
    Private _chartBenchmark As Infragistics.Win.UltraWinChart.UltraChart

#Region " Properties "
    Private _UserId As Integer

    Public Property UserId As Integer
        Get
            Return _UserId
        End Get
        Set(value As Integer)
            _UserId = value
        End Set
    End Property

    Private _DateFrom As Date
    Public Property DateFrom As Date
        Get
            Return _DateFrom
        End Get
        Set(ByVal value As Date)
            _DateFrom = value
        End Set
    End Property

    Private _DateTo As Date
    Public Property DateTo As Date
        Get
            Return _DateTo
        End Get
        Set(ByVal value As Date)
            _DateTo = value
        End Set
    End Property

    Private _ShowAllSuppliers As Boolean
    Public Property ShowAllSuppliers As Boolean
        Get
            Return _ShowAllSuppliers
        End Get
        Set(ByVal value As Boolean)
            _ShowAllSuppliers = value
        End Set
    End Property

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

    Private _SortBy As eSortBy
    Public Property SortBy As eSortBy
        Get
            Return _SortBy
        End Get
        Set(ByVal value As eSortBy)
            _SortBy = value
        End Set
    End Property

    Private _YearOnYear As Boolean
    Public Property YearOnYear As Boolean
        Get
            Return _YearOnYear
        End Get
        Set(ByVal value As Boolean)
            _YearOnYear = value
        End Set
    End Property

    ''' <summary>
    ''' Sent to the fill procedure and, when True, appends FilterText to the report subtitle.
    ''' </summary>
    Public Property IsFilterApplied As Boolean = False
    Public Property FilterText As String
#End Region

    Private Enum GroupBy
        NotSet = 0
        Week = 1
        Day = 2
    End Enum

    ''' <summary>
    ''' Create the datatable that we will use as the basis for the report/chart data.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitialiseReport(chartFileName As String)

        Dim eGroup As GroupBy
        Dim dt As DataTable
        Dim strChartXColumns As String
        Dim dtCurrentWeek As Date
        Dim dsReport As DataSet
        Dim dcNew As DataColumn
        Dim strSupplier As String
        Dim strFilter As String
        Dim drSelect() As DataRow
        Dim drNew As DataRow
        Dim strCurColName As String


        Try

            '' See how long a time period we have to show
            If DateDiff(DateInterval.Day, Me.DateFrom, Me.DateTo) > 14 Then
                ' A span over 14 days groups by week. For example, a 20-day span gives weekly
                ' columns and a 10-day span gives daily ones.
                eGroup = GroupBy.Week
            Else
                eGroup = GroupBy.Day
            End If

            ' Create data table
            dt = New DataTable("SupplierBenchmarkReport")
            strChartXColumns = String.Empty

            '' Add the columns - one week at a time.
            dt.Columns.Add("SupplierName", GetType(System.String))
            If eGroup = GroupBy.Week Then
                ' Weekly columns start on the week start, so the first column can fall before
                ' DateFrom.
                dtCurrentWeek = GetWeekStartDate(Me.DateFrom)
            Else
                dtCurrentWeek = Me.DateFrom
            End If
            ' Do...Loop While always adds at least one column, even when DateTo is before
            ' DateFrom.
            Do
                ' Column names are short date strings. Rows are later matched to them with the
                ' same conversion of CheckWeek, so both must use the same culture.
                dcNew = New DataColumn(dtCurrentWeek.ToShortDateString, GetType(System.Double))
                ' Periods with no data chart as zero rather than DBNull.
                dcNew.DefaultValue = 0
                dt.Columns.Add(dcNew)

                ' Build up string of week start dates - used to add series to chart
                If strChartXColumns = String.Empty Then
                    strChartXColumns = dtCurrentWeek.ToShortDateString
                Else
                    strChartXColumns = strChartXColumns & ";" & dtCurrentWeek.ToShortDateString
                End If
                If eGroup = GroupBy.Week Then
                    dtCurrentWeek = dtCurrentWeek.AddDays(7)
                Else
                    dtCurrentWeek = dtCurrentWeek.AddDays(1)
                End If
            Loop While dtCurrentWeek <= Me.DateTo

            ''Get the report data
            dsReport = GetReportDataSet(eGroup, False)

            '' This datatable will either have one or two weeks worth of data, depending on the grouping used. 
            For Each dtTable As DataTable In dsReport.Tables
                For Each drData As DataRow In dtTable.Rows

                    strSupplier = CStr(drData("SupplierName"))
                    If YearOnYear Then
                        ' The year suffix keeps current-year rows apart from the previous-year
                        ' rows added below.
                        strSupplier &= String.Format(" ({0})", DateTo.Year)
                    End If

                    ' This reomves apostrophe from supplier name - the filter statement throws errors with this apostrophe
                    strSupplier = strSupplier.Replace("'", String.Empty)

                    strFilter = String.Format("SupplierName='{0}'", strSupplier)
                    drSelect = dt.Select(strFilter)

                    ' CheckWeek must equal one of the generated column dates. Otherwise the column
                    ' lookup throws, the whole method ends in the catch below, and no chart is
                    ' produced.
                    dtCurrentWeek = CDate(drData("CheckWeek"))
                    strCurColName = dtCurrentWeek.ToShortDateString

                    If drSelect.Length > 0 Then
                        '' Ok, row exists - add new column value 
                        drSelect(0)(strCurColName) = drData("ChartData")
                    Else
                        '' Create new row
                        drNew = dt.NewRow
                        drNew("SupplierName") = strSupplier
                        drNew(strCurColName) = drData("ChartData")
                        dt.Rows.Add(drNew)
                    End If
                    dt.AcceptChanges()

                Next
            Next

            ''Get the year on year report data
            If YearOnYear Then
                dsReport = GetReportDataSet(eGroup, True)
                For Each dtTable As DataTable In dsReport.Tables
                    For Each drData As DataRow In dtTable.Rows

                        strSupplier = String.Format("{0} ({1})", drData("SupplierName"), DateTo.AddYears(-1).Year)

                        ' This reomves apostrophe from supplier name - the filter statement throws errors with this apostrophe
                        strSupplier = strSupplier.Replace("'", String.Empty)

                        strFilter = String.Format("SupplierName='{0}'", strSupplier)
                        drSelect = dt.Select(strFilter)

                        dtCurrentWeek = CDate(drData("CheckWeek"))
                        ' Moves the previous year's week to the same week number in the current
                        ' year, and a previous-year day to the same date in the current year, so
                        ' both years' bars fall in the same columns.
                        If eGroup = GroupBy.Day Then
                            strCurColName = dtCurrentWeek.AddYears(1).ToShortDateString
                        Else
                            Dim yoyWeekNumber = GetWeekNo(dtCurrentWeek)
                            Dim yoyWeekStart = GetWeekStart(yoyWeekNumber, dtCurrentWeek.AddYears(1).Year)
                            strCurColName = yoyWeekStart.ToShortDateString
                        End If

                        ' Previous-year periods that map to no generated column are dropped
                        ' instead of failing.
                        If dt.Columns.Contains(strCurColName) Then
                            If drSelect.Length > 0 Then
                                '' Ok, row exists - add new column value
                                drSelect(0)(strCurColName) = drData("ChartData")
                            Else
                                '' Create new row
                                drNew = dt.NewRow
                                drNew("SupplierName") = strSupplier
                                drNew(strCurColName) = drData("ChartData")
                                dt.Rows.Add(drNew)
                            End If
                            dt.AcceptChanges()
                        End If
                    Next
                Next
            End If

            '' Fill the chart
            If _chartBenchmark Is Nothing Then
                ' The chart is created and formatted only once. A chart passed in through
                ' FillChart keeps its own formatting.
                _chartBenchmark = New UltraChart
                FormatWinChart(_chartBenchmark)
            End If

            FillChartFromTable(dt, _chartBenchmark, ChartType.ColumnChart, "SupplierName", strChartXColumns, 0)

            ' Additional formatting for this specific chart
            With _chartBenchmark
                ' Every case replaces the axis title.
                Select Case SortBy
                    Case eSortBy.RedPer
                        .TitleLeft.Text = myResources.LookupResource("CAP_RejectPer")
                    Case eSortBy.RedCount, eSortBy.RejectCount
                        .TitleLeft.Text = myResources.LookupResource("CAP_RejectCount")
                    Case eSortBy.AveScore
                        .TitleLeft.Text = myResources.LookupResource("CAP_AveScore")
                    Case eSortBy.RedVolume
                        .TitleLeft.Text = myResources.LookupResource("CAP_RejectVolume")
                    Case eSortBy.RedVolumePer
                        .TitleLeft.Text = myResources.LookupResource("CAP_RejectByVolume")
                    Case eSortBy.AmberPer
                        .TitleLeft.Text = myResources.LookupResource("CAP_AmberPerByCount").ToUpper
                    Case eSortBy.AmberCount
                        .TitleLeft.Text = myResources.LookupResource("CAP_TotalAmberCount").ToUpper
                    Case eSortBy.AmberVolumePer
                        .TitleLeft.Text = myResources.LookupResource("CAP_AmberPerByVolume").ToUpper
                    Case eSortBy.AmberVolume
                        .TitleLeft.Text = myResources.LookupResource("CAP_TotalAmberVolume").ToUpper
                    Case eSortBy.RejectPer
                        .TitleLeft.Text = myResources.LookupResource("CAP_RejectPerByCount").ToUpper
                    Case eSortBy.RejectVolumePer
                        .TitleLeft.Text = myResources.LookupResource("CAP_RejectPerByVolume").ToUpper
                    Case eSortBy.RejectVolume
                        .TitleLeft.Text = myResources.LookupResource("CAP_TotalRejectVolume").ToUpper
                End Select

                .TitleLeft.Visible = True

                ' Add data label override ie assign colour to column label
                If ShowAllSuppliers Then
                    .Override.Overrides.Clear()

                    Dim ovrRowLabels As New Infragistics.UltraChart.Resources.Appearance.Override
                    ovrRowLabels.Column = -2
                    ' Targets the last row added to the table, which is a previous-year row when
                    ' YearOnYear is on. With no rows this is -1.
                    ovrRowLabels.Row = dt.Rows.Count - 1
                    ovrRowLabels.PE = New Infragistics.UltraChart.Resources.Appearance.PaintElement(Color.Red)
                    .Override.Add(ovrRowLabels)

                    .InvalidateLayers()
                End If
            End With

            ' FillChart passes Nothing, so only the chart is filled and no report is built.
            If Not String.IsNullOrEmpty(chartFileName) Then

                ' Create the report
                _rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
                _rpt.ReportDataTable = dt
                _rpt.ReportName = "SupplierBenchmark"
                ' When the report fails to initialise, the subtitle and chart picture are skipped.
                If _rpt.InitialiseReport Then

                    ' Subtitles
                    With _rpt.Report.Fields("fldSubTitle")
                        .Text = .Text.Replace("<DATEFROM>", Me.DateFrom.ToShortDateString)
                        .Text = .Text.Replace("<DATETO>", Me.DateTo.ToShortDateString)

                        If IsFilterApplied Then
                            .Text &= String.Format(" (FILTER: {0})", FilterText)
                        End If
                    End With

                    ''ADD CHART
                    ' http://webhelp.componentone.com/c1winpack9/index.htm?page=C1Report/Properties/Field/Picture%20Property_Field.htm
                    Dim fldChart As Field = _rpt.Report.Fields("fldChart")

                    '' This is an extremely nasty way of doing this. However, for the life of me I cannot figure out a way 
                    '' to do it without saving and then reloading the chart.
                    If File.Exists(chartFileName) Then
                        ' A locked or undeletable file is ignored.
                        Try
                            File.Delete(chartFileName)
                        Catch
                        End Try
                    End If

                    ' Keeps a frame out of the image placed in the report.
                    _chartBenchmark.Border.Color = Color.Transparent

                    ' C1Report field sizes are in twips, and 15 twips make one pixel at 96 DPI.
                    ' For example, a field 9000 twips wide gives a 600-pixel chart.
                    _chartBenchmark.Width = CInt(fldChart.Width / 15)
                    _chartBenchmark.Height = CInt(fldChart.Height / 15)
                    fldChart.Picture = ImageViaStream(_chartBenchmark, Imaging.ImageFormat.Jpeg)

                End If

            End If

        Catch ex As Exception
            ' Errors are logged and passed on, so ViewReport, ExportToPDF and FillChart do not
            ' go on as if the report were complete.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierBenchmarkReport InitialiseReport", eErrorLevel.High, String.Empty, False, 0)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Get the data set that we will use to report from
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetReportDataSet(intGroupBy As Integer, blnYearOnYear As Boolean) As DataSet

        Try

            'Fill selected assessments - this will also FILTER the data
            Dim cmdFill As New SqlClient.SqlCommand
            With cmdFill
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_SupplierBenchmark_FillSelected"
                .Parameters.AddWithValue("@UserID", UserId)
                ' Use this month last year as dates
                If Not blnYearOnYear Then
                    .Parameters.AddWithValue("@DateFrom", Me.DateFrom)
                    ' EndOfDate makes DateTo include the whole last day.
                    .Parameters.AddWithValue("@DateTo", EndOfDate(Me.DateTo))
                Else
                    .Parameters.AddWithValue("@DateFrom", Me.DateFrom.AddYears(-1))
                    .Parameters.AddWithValue("@DateTo", EndOfDate(Me.DateTo).AddYears(-1))
                End If

                .Parameters.AddWithValue("@ShowAllSuppliers", Me.ShowAllSuppliers)
                .Parameters.AddWithValue("@FilterApplied", IsFilterApplied)
                .ExecuteNonQuery()
            End With

            'Get raw data -needed for the graph, but the report expects summary data
            Dim cmdList As New SqlClient.SqlCommand
            With cmdList
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                ' Raises only a shorter timeout to 60 seconds and leaves a longer one unchanged.
                ' The fill command keeps the default timeout.
                If .CommandTimeout < 60 Then .CommandTimeout = 60

                'Fill report
                .CommandText = "RPT_SupplierBenchmark"
                .Parameters.AddWithValue("@UserID", UserId)
                .Parameters.AddWithValue("@SortBy", CInt(Me.SortBy))
                .Parameters.AddWithValue("@ShowAllSuppliers", Me.ShowAllSuppliers)
                .Parameters.AddWithValue("@GroupBy", intGroupBy)
            End With
            Return DataFunctions.OpenDataSet(cmdList, False)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierBenchmarkReport GetReportDataSet", eErrorLevel.High, String.Empty, False, 0)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Always uses the same temp file name. The hourglass is reset in Finally even when an error
    ''' occurs.
    ''' </summary>
    Public Sub ViewReport(ByVal pSourceForm As System.Windows.Forms.Form)
        Try
            SystemGlobals.Hourglass(True)
            InitialiseReport(Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "SupplierBenchmark.jpg"))
            If SystemGlobals.blnDebug Then _rpt.GenerateSchemaFiles()
            _rpt.ViewReport(pSourceForm)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierBenchmarkReport ViewReport", eErrorLevel.High, String.Empty, False, 0)
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Saves (exports) the report to a specified PDF file
    ''' </summary>
    ''' <param name="strFile">Location to save the PDF</param>
    ''' <returns>Success status: True if the file was created, else false</returns>
    ''' <remarks></remarks>
    Public Function ExportToPDF(ByVal strFile As String) As Boolean

        Try
            ' Every ".pdf" in the path becomes ".jpg". For example, C:\out\a.pdf gives
            ' C:\out\a.jpg.
            InitialiseReport(strFile.Replace(".pdf", ".jpg"))
            _rpt.SaveReportToPDF(strFile)
            ' Success is judged only by the file existing. After an exception the function returns
            ' False, the Boolean default.
            Return File.Exists(strFile)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierBenchmarkReport ExportToPDF", eErrorLevel.High, String.Empty, False, 0)
        End Try

    End Function

    ''' <summary>
    ''' The caller's chart replaces any chart held from before. Returns True when
    ''' InitialiseReport completes, and False when it throws.
    ''' </summary>
    Public Function FillChart(chart As Infragistics.Win.UltraWinChart.UltraChart) As Boolean
        Try
            SystemGlobals.Hourglass(True)
            _chartBenchmark = chart
            InitialiseReport(Nothing)
            Return True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierBenchmarkReport FillChart", eErrorLevel.High, String.Empty, False, 0)
            Return False
        Finally
            SystemGlobals.Hourglass(False)
        End Try
    End Function

End Class
