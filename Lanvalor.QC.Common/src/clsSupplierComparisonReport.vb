' Builds the supplier comparison report. A first stored procedure runs once for the user with the
' date range, supplier flag, filter flag and assessment-type list. Next, a summary procedure fills
' the main report table. Three drill-down procedures that take only the user and supplier flag
' then supply the chart data, the stock-code sub report and the question sub report, so they run
' only after that first step. The main table and both sub reports are attached to the inherited
' Rpt. The chart is drawn into the report's chart field as a picture. The filter ids read from
' ReportFilterContent when it is set, and errors are logged and rethrown.
Imports C1.C1Report
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.Infrastructure
Imports Infragistics.Win
Imports Infragistics.UltraChart.Shared.Styles
Imports System.IO
Imports System.Drawing.Color
Public Class clsSupplierComparisonReport
    Inherits QCReport

#Region " Properties "

    Public ShowAllSuppliers As Boolean

#End Region

    ''' <summary>
    ''' When ReportFilterContent is set, the getter reads the assessment-type detail and ignores any
    ''' value stored through the obsolete setter. Otherwise it returns that stored value.
    ''' </summary>
    Public Property ReportFilterId As Integer
        Get
            If ReportFilterContent IsNot Nothing Then
                Return ReportFilterContent.Detail(eReportFilterID.AssessmentType).ReportFilterId
            Else
                Return _reportFilterId
            End If
        End Get
        <Obsolete("Use ReportFilterContent to set filter details.")>
        Set(value As Integer)
            _reportFilterId = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the first ID of the assessment-type detail. FirstOrDefault yields 0 when that detail
    ''' holds no IDs, which the checks in InitialiseReport treat as no filter id.
    ''' </summary>
    Public Property FilterId As Integer
        Get
            If ReportFilterContent IsNot Nothing Then
                Return ReportFilterContent.Detail(eReportFilterID.AssessmentType).IDs.FirstOrDefault
            Else
                Return _filterId
            End If
        End Get
        <Obsolete("Use ReportFilterContent to set filter details.")>
        Set(value As Integer)
            _filterId = value
        End Set
    End Property

    Private _reportFilterId As Integer
    Private _filterId As Integer


    ''' <summary>
    ''' Takes the base spec and adds AssessmentType to its hidden filter IDs on each read, before
    ''' returning it.
    ''' </summary>
    Public Overrides ReadOnly Property ReportFilterSpec As clsReportFilterSpec
        Get
            Dim spec = MyBase.ReportFilterSpec
            spec.HiddenReportFilterIDs.Add(eReportFilterID.AssessmentType)
            Return spec
        End Get
    End Property

    Protected Overrides Sub InitialiseReport()
        Try

            ' This call only writes and returns no rows, so it uses ExecuteNonQuery. It is the
            ' only call that receives the filter flag, and it must finish before the commands
            ' below read their data.
            Dim cmdFill As New SqlClient.SqlCommand

            With cmdFill
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                ' 300 seconds, set on each command in this method.
                .CommandTimeout = 300
                .CommandText = "RPT_SupplierComparison_FillSelected"
                With .Parameters
                    .AddWithValue("@UserID", UserID)
                    .AddWithValue("@DateFrom", Me.DateFrom)
                    .AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Me.DateTo))
                    .AddWithValue("@ShowAllSuppliers", Me.ShowAllSuppliers)
                    .AddWithValue("@IsFilterApplied", IsFilterApplied)
                    .AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
                End With
                cmdFill.ExecuteNonQuery()
            End With


            ' Create the report
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            '' Create the command
            cmdFill = New SqlClient.SqlCommand
            With cmdFill
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_SupplierComparison"
                .CommandTimeout = 300
                With .Parameters
                    .AddWithValue("@UserID", UserID)
                    .AddWithValue("@DateFrom", Me.DateFrom)
                    .AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Me.DateTo))
                    .AddWithValue("@ShowAllSuppliers", Me.ShowAllSuppliers)

                    ' Both filter parameters are sent together or not at all. And and Or do not
                    ' short-circuit, so every operand is read. For example, ReportFilterId 4 with
                    ' FilterId 7 sends them, while ReportFilterId 0 sends neither, whatever the
                    ' FilterText.
                    If ReportFilterId > 0 And (FilterId > 0 Or Not SystemGlobals.IsNull(FilterText)) Then
                        .AddWithValue("@ReportFilterID", ReportFilterId)
                        .AddWithValue("@FilterText", FilterText)
                    End If

                    .AddWithValue("@AssessmentTypeID_LIST", AssessmentTypeIdList)
                End With
            End With

            ' The supplier summary table drives the main report body; ReportName picks the layout
            ' from the XML file loaded above.
            Dim dtSuppliers As DataTable = OpenDataTable(cmdFill)
            Rpt.ReportDataTable = dtSuppliers
            Rpt.ReportName = "SupplierComparison"


            Dim cmdData As SqlClient.SqlCommand
            Dim dtChartData As DataTable
            Dim dtStockCodes As DataTable
            Dim srStockCode As clsSubReport
            Dim dtQuestions As DataTable
            Dim srQuestion As clsSubReport
            Dim cht As UltraWinChart.UltraChart
            Dim strChartFile As String

            '' Get the sub data sources that we will use when drilling down

            '' data for the chart
            cmdData = New SqlClient.SqlCommand

            With cmdData
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_SupplierComparison_SubChart"
                .CommandTimeout = 300
                With .Parameters
                    .AddWithValue("@UserID", UserID)
                    .AddWithValue("@ShowAllSuppliers", Me.ShowAllSuppliers)
                End With
            End With

            dtChartData = OpenDataTable(cmdData)

            '' sub report for stock/ingredient codes
            cmdData = New SqlClient.SqlCommand

            With cmdData
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_SupplierComparison_SubStockCode"
                .CommandTimeout = 300
                With .Parameters
                    .AddWithValue("@UserID", UserID)
                    .AddWithValue("@ShowAllSuppliers", Me.ShowAllSuppliers)
                End With
            End With

            dtStockCodes = OpenDataTable(cmdData)
            ' AndAlso and And bind tighter than OrElse. The condition therefore reads as (content
            ' set and it holds stock-code IDs) or (legacy filter is stock code with a positive
            ' FilterId). In either case the stock-code sub report is left with no rows.
            If ReportFilterContent IsNot Nothing AndAlso ReportFilterContent.IDs(eReportFilterID.StockCode) IsNot Nothing OrElse ReportFilterId = eReportFilterID.StockCode And FilterId > 0 Then
                dtStockCodes.Clear()
            End If
            ' The sub report is still added when its table was just cleared.
            srStockCode = New clsSubReport(dtStockCodes, "SupplierComparison_SubStockCode")
            Rpt.SubReports.Add(srStockCode)

            ' sub report for Questions
            cmdData = New SqlClient.SqlCommand

            With cmdData
                .Connection = SystemGlobals.myDb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_SupplierComparison_SubQuestions"
                .CommandTimeout = 300
                With .Parameters
                    .AddWithValue("@UserID", UserID)
                    .AddWithValue("@ShowAllSuppliers", Me.ShowAllSuppliers)
                End With
            End With

            dtQuestions = OpenDataTable(cmdData)

            srQuestion = New clsSubReport(dtQuestions, "SupplierComparison_SubQuestions")
            Rpt.SubReports.Add(srQuestion)

            ''Add a chart:
            'Fill WinChart
            cht = New UltraWinChart.UltraChart
            FormatWinChart(cht)

            ' With no chart rows the method returns before Rpt.InitialiseReport runs, so fldChart
            ' gets no picture. The main table and both sub reports stay attached.
            If dtChartData.Rows.Count = 0 Then
                cht.DataSource = Nothing
                Exit Sub
            End If

            ' The three count columns are stacked per supplier and scaled so each column totals
            ' 100.
            FillChartFromTable(dtChartData, cht, ChartType.Stacked100ColumnChart, "SupplierName", "NumRed;NumAmber;NumGreen", 0)
            With cht
                .TitleLeft.Visible = False
                .Axis.X.Extent = 100
                .Axis.X.Labels.SeriesLabels.Orientation = TextOrientation.VerticalLeftFacing
                ' A top of 100 matches the percent scale of the stacked-100 chart, with tick marks
                ' every 10.
                .Axis.Y.RangeMax = 100
                .Axis.Y.TickmarkInterval = 10
                ' Set bar spacing
                .ColumnChart.ColumnSpacing = 1

            End With

            strChartFile = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "SupplierComparison.png")

            '' Add chart
            If Rpt.InitialiseReport Then
                Dim fldChart As Field = Rpt.Report.Fields("fldChart")

                '' This is an extremely nasty way of doing this. However, for the life of me I cannot figure out a way 
                '' to do it without saving and then reloading the chart.
                If File.Exists(strChartFile) Then
                    Try
                        File.Delete(strChartFile)
                    Catch
                    End Try
                End If


                cht.Border.Color = Transparent

                ' Report field sizes are in twips, and 15 twips make one pixel at 96 DPI. A field
                ' 9000 twips wide therefore gives a 600-pixel-wide chart.
                cht.Width = CInt(fldChart.Width / 15)
                cht.Height = CInt(fldChart.Height / 15)
                fldChart.Picture = SystemGlobals.ImageViaStream(cht, Nothing)

            End If

        Catch ex As Exception
            ' Errors are logged and rethrown, so the base report flow stops instead of carrying on
            ' with whatever was set up before the failure.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "clsSupplierComparisonReport InitialiseReport", eErrorLevel.High, String.Empty, False, 0)
            Throw
        End Try

    End Sub


End Class
