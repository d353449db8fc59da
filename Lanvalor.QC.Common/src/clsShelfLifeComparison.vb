''' <summary>
''' Produces the shelf-life comparison report. It runs three procedures for the user's date range,
''' reads a summary table for the printed report, and draws a column chart of average days out of
''' spec per product or sub-type, for each day, week or month. Set the public fields and ReportBy
''' before InitialiseReport. ComparisonType 1 sends AssessmentSubTypeID with StockCode_List, 2 sends
''' StockCodeID with SubType_List, and any other value sends neither. Chart columns are named by
''' ExpectedDateColumnName when they are built from the date range and again when each row's
''' CheckDate is placed, so both paths must give the same text for a period. The chart is rendered
''' as a JPEG into the report's fldChart field.
''' </summary>
Public Class clsShelfLifeComparison
    Inherits QCReport


    ''' <summary>
    ''' Sent only when ComparisonType is 2.
    ''' </summary>
    Public StockCodeID As Integer
    Public AssessmentSubTypeID As Integer
    ''' <summary>
    ''' Any value other than 1 also makes chart rows take their label from the AssessmentSubType
    ''' column instead of Description.
    ''' </summary>
    Public ComparisonType As Byte

    Public StockCode_List As String
    Public SubType_List As String

    Public Enum eReportBy
        Day = 1
        Week = 2
        Month = 3
    End Enum

    Public ReportBy As eReportBy
    ''' <summary>
    ''' Created on the first InitialiseReport and reused on later calls, so settings made by an
    ''' earlier run remain on it.
    ''' </summary>
    Private chartShelfLifeComparison As Infragistics.Win.UltraWinChart.UltraChart

    ''' <summary>
    ''' Runs FillSelected first, then reads the summary table, then reads the chart rows. Each
    ''' receives DateTo passed through EndOfDate. Errors are logged at High level and rethrown.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()
        Try
            Dim sqlComm As New SqlClient.SqlCommand
            With sqlComm
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_ShelfLifeComparison_FillSelected"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))
                If ComparisonType = 1 Then
                    .Parameters.AddWithValue("@AssessmentSubTypeID", AssessmentSubTypeID)
                    .Parameters.AddWithValue("@StockCodeID_List", StockCode_List)
                    .Parameters.AddWithValue("@ProductComparison", 1)
                ElseIf ComparisonType = 2 Then
                    .Parameters.AddWithValue("@StockCodeID", StockCodeID)
                    .Parameters.AddWithValue("@SubType_List", SubType_List)
                    .Parameters.AddWithValue("@ProductComparison", 0)
                End If

                ' Only the value 1 is ever sent; with no filter applied, the parameter is left
                ' out.
                If IsFilterApplied Then
                    .Parameters.AddWithValue("@FilterApplied", 1)
                End If
                .ExecuteNonQuery()
            End With

            Dim sqlComm2 As New SqlClient.SqlCommand
            With sqlComm2
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_ShelfLifeComparison_Summary"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))

                If ComparisonType = 1 Then
                    .Parameters.AddWithValue("@SubType_List", AssessmentSubTypeID)
                    .Parameters.AddWithValue("@StockCodeID_List", StockCode_List)
                    .Parameters.AddWithValue("@ProductComparison", 1)
                ElseIf ComparisonType = 2 Then
                    .Parameters.AddWithValue("@SubType_List", SubType_List)
                    .Parameters.AddWithValue("@StockCodeID_List", StockCodeID)
                    .Parameters.AddWithValue("@ProductComparison", 0)
                End If
            End With


            Dim summaryTable As DataTable = DataFunctions.OpenDataTable(sqlComm2)

            ' create chart and source table for it

            Dim ReportTable As DataTable
            Dim sqlComm1 As New SqlClient.SqlCommand

            With sqlComm1
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_ShelfLifeComparison"
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(DateTo))
                If ComparisonType = 1 Then
                    .Parameters.AddWithValue("@SubType_List", AssessmentSubTypeID)
                    .Parameters.AddWithValue("@StockCodeID_List", StockCode_List)
                ElseIf ComparisonType = 2 Then
                    .Parameters.AddWithValue("@SubType_List", SubType_List)
                    .Parameters.AddWithValue("@StockCodeID_List", StockCodeID)
                End If
                .Parameters.AddWithValue("@ReportBy", ReportBy)

                If chartShelfLifeComparison Is Nothing Then
                    chartShelfLifeComparison = New Infragistics.Win.UltraWinChart.UltraChart
                    FormatWinChart(chartShelfLifeComparison)
                End If

                ReportTable = DataFunctions.OpenDataTable(sqlComm1) ' get data for report

                ' Ends the sub before the report is loaded, so fldChart gets no picture.
                If ReportTable.Rows.Count = 0 Then
                    chartShelfLifeComparison.DataSource = Nothing ' no data found for criteria chosen
                    Exit Sub
                End If


                ' establish maximum Average Days out of Spec
                Dim iMaxAverageDaysOutOfSpec As Integer = 0

                ' Each value is rounded up to a whole day, so 2.5 becomes 3 and 3.4
                ' becomes 4. The result becomes the Y axis maximum.
                For Each r As DataRow In ReportTable.Rows
                    Dim iAverageDaysOutOfSpec As Integer = CInt(Math.Ceiling(CDbl(SystemGlobals.NullToZero(r.Item("AvgDaysOutOfSpec")))))
                    If iAverageDaysOutOfSpec > iMaxAverageDaysOutOfSpec Then
                        iMaxAverageDaysOutOfSpec = iAverageDaysOutOfSpec
                    End If
                Next


                ' Each period column is Double with a default of 0, so periods with no data plot
                ' as zero.
                Dim dtChartData As New DataTable("ShelfLifeComparisonReport")

                ' The column names are joined by semicolons in creation order and passed to
                ' FillChartFromTable.
                Dim sColumnList As String = ""

                dtChartData.Columns.Add("TypeProduct", GetType(String))

                ' create a column for each date in range given
                Dim dtDateFromLocal As Date = DateFrom.Date

                ' The loop body runs at least once, so one column exists even when DateTo is
                ' before DateFrom. Columns continue until the period containing DateTo has one.
                Do
                    Dim dcDateColumn As New DataColumn(ExpectedDateColumnName(ReportBy, dtDateFromLocal), GetType(Double))
                    dcDateColumn.DefaultValue = 0
                    dtChartData.Columns.Add(dcDateColumn)

                    If sColumnList = "" Then
                        sColumnList = dcDateColumn.ColumnName
                    Else
                        sColumnList &= ";" & dcDateColumn.ColumnName
                    End If

                    ' increment by required interval to calculate loop exit condition
                    Select Case ReportBy
                        Case eReportBy.Day
                            dtDateFromLocal = dtDateFromLocal.AddDays(1)
                        Case eReportBy.Week
                            dtDateFromLocal = dtDateFromLocal.AddDays(7)
                        Case eReportBy.Month
                            dtDateFromLocal = dtDateFromLocal.AddMonths(1)
                    End Select
                    'until at or past the required end date
                Loop While PeriodStart(ReportBy, dtDateFromLocal) <= DateTo



                ' fill the chart data source table
                ' create row for the chart output table based on the report table output

                For Each resultTable As DataTable In DataFunctions.OpenDataSet(sqlComm1, False).Tables
                    For Each r As DataRow In resultTable.Rows
                        If ComparisonType = 1 Then

                            Dim sTypeProduct As String = CStr(r("Description"))
                            ' Apostrophes are removed so the name fits inside the quoted Select
                            ' filter. For example, Baker's Mix becomes Bakers Mix, and names that
                            ' differ only by apostrophes share one row.
                            sTypeProduct = sTypeProduct.Replace("'", "")

                            Dim aChartDataRow() As DataRow = dtChartData.Select("TypeProduct='" & sTypeProduct & "'")

                            ' A CheckDate that does not parse is used as the column name as it
                            ' stands. A name with no matching column throws, and the error is
                            ' logged and rethrown.
                            Dim sColumnName As String = ExpectedDateColumnName(ReportBy, r("CheckDate").ToString)

                            If aChartDataRow.Length > 0 Then
                                ' A later row for the same label and period overwrites the earlier
                                ' value. This branch stores the value as returned; the other
                                ' branch passes it through NullToZero.
                                aChartDataRow(0).Item(sColumnName) = r("AvgDaysOutOfSpec")
                            Else
                                Dim drChartData As DataRow = dtChartData.NewRow
                                drChartData.Item("TypeProduct") = sTypeProduct
                                drChartData.Item(sColumnName) = r("AvgDaysOutOfSpec")
                                dtChartData.Rows.Add(drChartData)
                            End If
                        Else
                            Dim sTypeProduct As String = CStr(r("AssessmentSubType"))
                            sTypeProduct = sTypeProduct.Replace("'", "")

                            Dim aChartDataRow() As DataRow = dtChartData.Select("TypeProduct='" & sTypeProduct & "'")
                            Dim sColumnName As String = ExpectedDateColumnName(ReportBy, r("CheckDate").ToString)

                            If aChartDataRow.Length > 0 Then
                                aChartDataRow(0).Item(sColumnName) = SystemGlobals.NullToZero(r("AvgDaysOutOfSpec"))
                            Else
                                Dim drChartData As DataRow = dtChartData.NewRow
                                drChartData.Item("TypeProduct") = sTypeProduct
                                drChartData.Item(sColumnName) = SystemGlobals.NullToZero(r("AvgDaysOutOfSpec"))

                                dtChartData.Rows.Add(drChartData)
                            End If
                        End If
                        dtChartData.AcceptChanges()
                    Next
                Next

                ' populate chart with created data table
                FillChartFromTable(dtChartData, chartShelfLifeComparison, Infragistics.UltraChart.Shared.Styles.ChartType.ColumnChart, "TypeProduct", sColumnList)

                With chartShelfLifeComparison
                    ' The Y axis tops out at the largest rounded average, or 0 when none exceeds
                    ' 0.
                    .Axis.Y.RangeMax = iMaxAverageDaysOutOfSpec
                    .Axis.Y.TickmarkInterval = 1
                    .ColumnChart.ColumnSpacing = 1

                    .TitleLeft.Visible = True
                    .TitleLeft.Text = SystemGlobals.myResources.LookupResource("CAP_AveDaysOutOfSpec")

                    .Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Custom
                    .Axis.X.Labels.SeriesLabels.OrientationAngle = 45

                    chartShelfLifeComparison.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.DataInterval
                    chartShelfLifeComparison.Axis.X.TickmarkInterval = 1

                    chartShelfLifeComparison.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.DataInterval
                    chartShelfLifeComparison.Axis.Y.TickmarkInterval = 1
                    ' reduce to 50 days at most
                    If (ReportBy = eReportBy.Day) Then
                        ' For example, 130 days gives 130 / 50 = 2.6, which rounds to a tick every
                        ' 3 days.
                        If (DateDiff(DateInterval.Day, DateFrom, DateTo) > 50) Then
                            chartShelfLifeComparison.Axis.X.TickmarkInterval = Math.Round(DateDiff(DateInterval.Day, DateFrom, DateTo) / 50, 0)

                        End If

                    End If


                    Dim fldChart As C1.C1Report.Field
                    ' The layout comes from CommonReports.xml in the named assembly. The summary
                    ' table is the report's data, and the chart appears only as a picture.
                    Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")
                    Rpt.ReportDataTable = summaryTable
                    Rpt.ReportName = "ShelfLifeComparison"
                    If Rpt.InitialiseReport() Then
                        fldChart = Rpt.Report.Fields("fldChart")
                        ' Inside this With, the dot means the chart, so this sets the chart's own
                        ' border.
                        .Border.Color = Color.Transparent  'set border transparent 
                        ' Field sizes are divided by 15. For example, a field 3000 wide gives a
                        ' chart 200 wide.
                        chartShelfLifeComparison.Width = CInt(fldChart.Width / 15)
                        chartShelfLifeComparison.Height = CInt(fldChart.Height / 15)

                        fldChart.Picture = SystemGlobals.ImageViaStream(chartShelfLifeComparison, System.Drawing.Imaging.ImageFormat.Jpeg)
                    End If
                End With
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsShelfLifeAnalysis InitialiseReport", eErrorLevel.High)
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Day gives the short date text, week gives the week number, a slash and GetYearNo, and any
    ''' other value gives the full month name, a slash and GetYearNo. Both the short date and the
    ''' month name follow the current culture.
    ''' </summary>
    Private Function ExpectedDateColumnName(period As eReportBy, checkDate As Date) As String
        Select Case period
            Case eReportBy.Day
                Return checkDate.ToShortDateString
            Case eReportBy.Week
                Return DatePart(DateInterval.WeekOfYear, checkDate) & "/" & SystemGlobals.GetYearNo(checkDate)
            Case Else
                Return checkDate.ToString("MMMM") & "/" & SystemGlobals.GetYearNo(checkDate)
        End Select
    End Function

    ''' <summary>
    ''' Weekday counts Sunday as 1 by default, so a Wednesday (4) moves back 3 days to its Sunday.
    ''' Months start on the 1st, and days come back unchanged.
    ''' </summary>
    Private Function PeriodStart(period As eReportBy, d As Date) As Date
        Select Case period
            Case eReportBy.Week
                Return d.AddDays(1 - Weekday(d))
            Case eReportBy.Month
                Return New Date(d.Year, d.Month, 1)
            Case Else
                Return d
        End Select
    End Function

    ''' <summary>
    ''' Parses with the current culture, then uses the Date overload; text that does not parse is
    ''' returned as given.
    ''' </summary>
    Private Function ExpectedDateColumnName(period As eReportBy, checkDate As String) As String
        Dim assessmentDate As DateTime = Nothing
        If DateTime.TryParse(checkDate, assessmentDate) Then
            Return ExpectedDateColumnName(period, assessmentDate)
        End If
        Return checkDate
    End Function


End Class
