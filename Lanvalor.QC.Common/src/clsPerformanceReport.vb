' Builds the performance summary report from three stored procedures, all keyed by the current
' user ID. InitialiseReport first runs a procedure that fills the selected records' data, then
' loads the report definition, then fetches the summary table and a separate chart table. The
' chart table is drawn as a bar chart, turned into an image and placed in the report's fldChart
' field. ReportFilterIdGroupBy and SortBy read and write GroupByIDs and SortByID, so they must be
' set before InitialiseReport to affect grouping and order in both tables.
Imports C1.C1Report
Imports System.Data.SqlClient
Imports LanvalorStorage.Core
Imports Infragistics.Win.UltraWinChart

Public Class clsPerformanceReport
    Inherits QCReport

    ''' <summary>
    ''' Created on first use in InitialiseReport and then reused, so later runs keep its formatting
    ''' and only replace its data and labels.
    ''' </summary>
    Private _chartPerformance As UltraChart

#Region "Public Properties"

    Public Overrides Property IsGroupingRequired As Boolean = True

#End Region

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
    Public Property AssessmentTypeId As Integer = 0

    ''' <summary>
    ''' The getter gives the first group-by ID, or 0 when the list is empty. The setter replaces the
    ''' whole list with one ID, so only one grouping level passes through here.
    ''' </summary>
    Public Property ReportFilterIdGroupBy() As Integer

        Get
            Return GroupByIDs.FirstOrDefault
        End Get
        Set(value As Integer)
            GroupByIDs = New List(Of Integer) From {value}
        End Set

    End Property
    Public Property SortBy() As eSortBy
        Get
            Return SortByID
        End Get
        Set(value As eSortBy)
            SortByID = value
        End Set
    End Property
    Public Property SortHighToLow As Boolean = True
    ''' <summary>
    ''' Runs the fill procedure before the summary and chart queries, which take the same user ID.
    ''' Any failure is logged and then rethrown.
    ''' </summary>
    Protected Overrides Sub InitialiseReport()

        Try

            'Call the stored procedure to fill the clone tables with the selected records' personal data.
            Dim cmd As New SqlCommand
            cmd.CommandTimeout = 300
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_PerformanceSummary_FillSelected"
            With cmd
                .Parameters.AddWithValue("@UserID", UserID)
                ' Only the first assessment type ID is sent, and 0 when none is selected. The same
                ' value goes to the summary query below.
                .Parameters.AddWithValue("@AssessmentTypeID", ReportFilterContent.AssessmentTypeIDs.FirstOrDefault)
                .ExecuteNonQuery()
            End With

            'Get the definition of the report
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            'Get the datatable for the performance report
            cmd = New SqlCommand
            cmd.CommandTimeout = 300
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_PerformanceSummary"
            With cmd
                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@DateFrom", DateFrom)
                .Parameters.AddWithValue("@DateTo", DateTo)
                .Parameters.AddWithValue("@GroupBy", ReportFilterIdGroupBy)
                .Parameters.AddWithValue("@SortBy", CInt(SortBy))
                .Parameters.AddWithValue("@SortHighToLow", SortHighToLow)
                .Parameters.AddWithValue("@AssessmentTypeID", ReportFilterContent.AssessmentTypeIDs.FirstOrDefault)
            End With

            Dim perfdt As DataTable = OpenDataTable(cmd)
            ' Every row gets the same FilterText value: the filter text when a filter is applied,
            ' otherwise an empty string. This lets the report layout print it from the data.
            perfdt.Columns.Add(New DataColumn() With {.ColumnName = "FilterText", .DataType = GetType(System.String), .DefaultValue = IIf(IsFilterApplied, FilterText, String.Empty)})
            Rpt.ReportDataTable = perfdt
            Rpt.ReportName = "PerformanceSummaryReport"

            'Additional data table for chart
            cmd = New SqlCommand
            cmd.CommandTimeout = 300
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "RPT_PerformanceSummary_Chart"
            With cmd

                .Parameters.AddWithValue("@UserID", UserID)
                .Parameters.AddWithValue("@GroupBy", ReportFilterIdGroupBy)
                .Parameters.AddWithValue("@SortBy", CInt(SortBy))
                .Parameters.AddWithValue("@SortHighToLow", SortHighToLow)
            End With

            If _chartPerformance Is Nothing Then
                _chartPerformance = New UltraChart
                FormatWinChart(_chartPerformance)
            End If

            Dim ChartData As DataTable = OpenDataTable(cmd)

            ' With no chart rows the chart is cleared, and the labels and the fldChart picture
            ' below are skipped.
            If ChartData.Rows.Count = 0 Then
                _chartPerformance.DataSource = Nothing
            Else
                With _chartPerformance
                    FillChartFromTable(ChartData, _chartPerformance, CType(15, Infragistics.UltraChart.Shared.Styles.ChartType), "GroupByText", "Green;Red;Amber", 100)
                    .Axis.Y.Labels.SeriesLabels.Orientation = CType(3, Infragistics.UltraChart.Shared.Styles.TextOrientation)
                    .Axis.Y.Labels.OrientationAngle = 15
                    Dim chartTextFont As New Drawing.Font("Arial", 9)
                    .TitleBottom.Text = If(TranslationFunction Is Nothing, "Percentage (%)", $"{TranslationFunction("Percentage")} (%)")
                    .TitleBottom.Font = chartTextFont
                    .TitleBottom.HorizontalAlign = StringAlignment.Center
                    .BarChart.ChartText.Clear()
                    For Each r As DataRow In ChartData.Rows
                        ' Each row gets three value labels, one per stack segment 0 to 2. Segment
                        ' col takes its number from chart-table column col+3, so table columns 3
                        ' to 5 are read, and a null shows as 0.
                        For col As Integer = 0 To 2
                            'Only fill the data for the stack of the right level for the row
                            Dim txt As New Infragistics.UltraChart.Resources.Appearance.ChartTextAppearance
                            ' IndexOf searches the rows again for each label, which gives the
                            ' row's position in the table.
                            txt.Row = ChartData.Rows.IndexOf(r)
                            txt.Column = col
                            txt.ItemFormatString = CType(NullToZero(r(col + 3)), Integer)
                            txt.Visible = True
                            txt.ChartTextFont = chartTextFont
                            .BarChart.ChartText.Add(txt)
                        Next
                    Next
                    .TitleLeft.Visible = False
                    If Rpt.InitialiseReport() Then

                        Dim chartField As Field = Rpt.Report.Fields("fldChart")
                        _chartPerformance.Border.Color = Drawing.Color.Transparent
                        ' Treats the field width as twips at 15 per pixel. For example, a field
                        ' 3000 twips wide gives a chart 200 pixels wide.
                        _chartPerformance.Width = CInt(chartField.Width / 15)
                        'We want enough height in the chart to display all the bars satisfactorily
                        If ChartData.Rows.Count > 0 Then
                            ' Adds 28 pixels per bar on a 75 pixel base. For example, 4 rows give
                            ' 75 + 4 × 28 = 187 pixels.
                            _chartPerformance.Height = 75 + (ChartData.Rows.Count * 28)
                        End If
                        'Give the augment chart to the report field
                        chartField.Picture = ImageViaStream(_chartPerformance, Nothing)

                    End If

                End With
            End If

        Catch ex As Exception
            ' The error is logged as high level and then rethrown, so the caller still sees the
            ' failure.
            ErrLog.WriteToErrLog(ex, "clsPerformanceReport ViewReport", eErrorLevel.High)
            Throw
        End Try


    End Sub

End Class
