' Builds a trend report and line chart of question and header values over a date range, grouped by
' day, week or month. Setting any selection property clears the cached tables through
' ResetDataTables, and the next read of a table property runs SetupDataTables, which calls
' RPT_Trend twice: once with the report selections and once with the graphing selections.
' InitialiseReport loads the report layout and binds the columnized report table. It fills the
' placeholder captions, hides and widens the data field slots, and inserts the PNG chart that
' GraphImage renders. ShowOnChart and the GraphingIDs setter share one integer encoding, header ID
' times INTERNAL_MULTIPLIER plus question ID, for each chart choice.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Drawing.Imaging
Imports Infragistics.Win.UltraWinChart
Imports System.Windows.Forms
Imports System.Drawing
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.UltraChart.Shared.Events

Partial Public Class clsQCTrendReport
    Inherits QCReport


    ''' <summary>
    ''' When True, SetupDataTables keeps the graph query's second result set as the threshold table,
    ''' and GraphImage draws those values as dashed lines and widens the Y axis to include them.
    ''' </summary>
    Private _showConstraintLines As Boolean
    Public Property ShowConstraintLines() As Boolean
        Get
            Return _showConstraintLines
        End Get
        Set(ByVal value As Boolean)
            _showConstraintLines = value
            ' The reset runs on every set, even when the value is unchanged, so the next table
            ' read re-queries the database.
            ResetDataTables()
        End Set
    End Property

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Private _groupByDateID As Integer
    Public Property GroupByDateID() As Integer
        Get
            Return _groupByDateID
        End Get
        Set(ByVal value As Integer)
            _groupByDateID = value
            ResetDataTables()
        End Set
    End Property

    Public ReadOnly Property GroupByDateText As String
        Get
            ' FirstOrDefault yields Nothing when the selection returns no rows, and
            ' InitialiseReport then leaves the group-by caption placeholder untouched.
            Return (From x In LocalizationFunctions.SelectIDs(GroupByDates, {GroupByDateID}, Nothing).Select() Select CStr(x("GroupByDate"))).FirstOrDefault
        End Get
    End Property

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Private _selectedQuestionIDs As List(Of Integer)
    ''' <summary>
    ''' These IDs go as a comma-separated list to both RPT_Trend_FillSelected and the report run of
    ''' RPT_Trend; the graph run uses GraphingQuestionIDs instead.
    ''' </summary>
    Public Property SelectedQuestionIDs As IEnumerable(Of Integer)
        Get
            Return _selectedQuestionIDs
        End Get
        Set(ByVal value As IEnumerable(Of Integer))
            ' ToList stores a new list, so later changes to the caller's sequence do not change
            ' the selection used by the queries.
            _selectedQuestionIDs = value.ToList
            ResetDataTables()
        End Set
    End Property

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Private _selectedHeaderIDs As List(Of Integer)
    Public Property SelectedHeaderIDs As IEnumerable(Of Integer)
        Get
            Return _selectedHeaderIDs
        End Get
        Set(ByVal value As IEnumerable(Of Integer))
            _selectedHeaderIDs = value.ToList
            ResetDataTables()
        End Set
    End Property

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Public WriteOnly Property GraphingIDs As IEnumerable(Of Integer)
        Set(ByVal value As IEnumerable(Of Integer))
            ' The incoming values are UniqueID values from ShowOnChart; the list is built once
            ' because both extract calls below enumerate it.
            Dim _selectedGraphIDs = value.ToList

            ' Each setter call resets the tables, so assigning GraphingIDs clears the caches
            ' twice. Example: input {45, 70000} gives question IDs {45} and header IDs {7}.
            GraphingQuestionIDs = ExtractQuestionIDs(_selectedGraphIDs)
            GraphingHeaderIDs = ExtractHeaderIDs(_selectedGraphIDs)
        End Set
    End Property

    ''' <summary>
    ''' Question IDs used only for the graph run of RPT_Trend, separate from the report selection.
    ''' </summary>
    Private _graphingQuestionIDs As List(Of Integer)
    Public Property GraphingQuestionIDs As IEnumerable(Of Integer)
        Get
            Return _graphingQuestionIDs
        End Get
        Set(ByVal value As IEnumerable(Of Integer))
            _graphingQuestionIDs = value.ToList
            ResetDataTables()
        End Set
    End Property

    ''' <summary>
    ''' Header IDs used only for the graph run of RPT_Trend.
    ''' </summary>
    Private _graphingHeaderIDs As List(Of Integer)
    Public Property GraphingHeaderIDs As IEnumerable(Of Integer)
        Get
            Return _graphingHeaderIDs
        End Get
        Set(ByVal value As IEnumerable(Of Integer))
            _graphingHeaderIDs = value.ToList
            ResetDataTables()
        End Set
    End Property

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Private _reportDataTable As DataTable
    Public ReadOnly Property ReportDataTable() As DataTable
        Get
            ' The first read runs SetupDataTables, which fills the report, graph and threshold
            ' tables together; if that run fails and logs, the field stays Nothing and the next
            ' read queries again.
            If _reportDataTable Is Nothing Then SetupDataTables()
            Return _reportDataTable
        End Get
    End Property

    Private _graphDataTable As DataTable
    Public ReadOnly Property GraphDataTable() As DataTable
        Get
            ' Filled by the same SetupDataTables run as ReportDataTable; GraphImage reads its
            ' first column as the X axis and the rest as series.
            If _graphDataTable Is Nothing Then SetupDataTables()
            Return _graphDataTable
        End Get
    End Property

    Private _graphThresholdTable As DataTable
    Public ReadOnly Property GraphThresholdTable() As DataTable
        Get
            ' Holds the graph query's second result set when ShowConstraintLines is True;
            ' otherwise SetupDataTables sets it to Nothing.
            If _graphThresholdTable Is Nothing Then SetupDataTables()
            Return _graphThresholdTable
        End Get
    End Property

    Private _reportDataTableColumnized As DataTable
    Public ReadOnly Property ReportDataTableColumnized As DataTable
        Get
            ' Built once from ReportDataTable (querying if needed) and cached until
            ' ResetDataTables clears it.
            If _reportDataTableColumnized Is Nothing Then _reportDataTableColumnized = ReportColumnize(ReportDataTable)
            Return _reportDataTableColumnized
        End Get
    End Property

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Public Function GraphImage(ByVal widthInPixels As Double, heightInPixels As Double) As Image

        ' A chart needs the X-axis column plus at least one series column; with fewer columns no
        ' chart is built and Nothing is returned, which makes InitialiseReport hide the footer.
        If GraphDataTable.Columns.Count > 1 Then

            Dim chart As New UltraChart

            modWinChart.FormatWinChart(chart)

            Dim XAxisName As String = GraphDataTable.Columns(0).ColumnName
            ' Every column after the first becomes a series, and their names are joined with ";"
            ' to form the series list that FillChartFromTable receives.
            Dim YAxisSeries As String = (From x In GraphDataTable.Columns.ToList Skip 1 Select x.ColumnName).ToCSV(";")


            Call FillChartFromTable(GraphDataTable, chart, ChartType.LineChart, XAxisName, YAxisSeries, 0)

            ' ====================================================================================================================================================================================================

            If ShowConstraintLines Then
                ' The handler paints the threshold lines once the chart has laid out its scene.
                ' The two range calls make the Y axis span both the plotted values and the
                ' thresholds, so the lines land inside the plot area.
                AddHandler chart.FillSceneGraph, AddressOf UltraChart_FillSceneGraph
                ' This overload widens the axis over every numeric column of the graph table; the
                ' next call adds only the Threshold column of the threshold table.
                ChartSetYAxisRange(chart, GraphDataTable)
                ChartSetYAxisRange(chart, GraphThresholdTable, "Threshold")
            End If

            ' ====================================================================================================================================================================================================

            chart.Axis.X.TickmarkStyle = AxisTickStyle.DataInterval

            chart.Legend.SpanPercentage = 18
            ' Thickens the default line appearance for all plotted series.
            chart.LineChart.LineAppearances.FromKey("DefaultLine").Thickness = 5

            chart.Border.Color = Color.Transparent
            chart.Width = widthInPixels
            chart.Height = heightInPixels

            ' ====================================================================================================================================================================================================

            Dim imgStream As New MemoryStream
            ' The chart is rendered off-screen to PNG in memory and disposed, and only the bitmap
            ' made from those bytes is returned.
            chart.SaveTo(imgStream, ImageFormat.Png)
            chart.Dispose()
            Return Image.FromStream(imgStream)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Draws each Threshold value of GraphThresholdTable as a dashed line across the plot area.
    ''' </summary>
    Private Sub UltraChart_FillSceneGraph(sender As Object, e As Infragistics.UltraChart.Shared.Events.FillSceneGraphEventArgs)
        ' Reading the property can trigger SetupDataTables when the table is Nothing.
        Dim thresholds As DataTable = GraphThresholdTable
        If thresholds Is Nothing OrElse Not thresholds.Columns.Contains("Threshold") Then Exit Sub
        Using pen As New Pen(Color.Red, 2)
            pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            For Each dr As DataRow In thresholds.Rows
                If IsNull(dr("Threshold")) Then Continue For
                ' MapY converts the threshold value from data units to a pixel row, so the line
                ' sits at the same height as a data point of that value.
                Dim y As Single = e.MapY(CDbl(dr("Threshold")))
                e.Graphics.DrawLine(pen, e.PlotArea.Left, y, e.PlotArea.Right, y)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Applies the single-column overload to each column whose type IsNumericType accepts, so the
    ''' axis ends up covering the widest of them.
    ''' </summary>
    Protected Sub ChartSetYAxisRange(chart As UltraChart, dt As DataTable)
        If dt IsNot Nothing Then
            For Each c As DataColumn In dt.Columns
                If IsNumericType(c.DataType) Then ChartSetYAxisRange(chart, dt, c.ColumnName)
            Next
        End If
    End Sub

    Protected Sub ChartSetYAxisRange(chart As UltraChart, dt As DataTable, columnName As String)

        If dt IsNot Nothing AndAlso dt.Columns.Contains(columnName) Then

            ' An empty table leaves the axis untouched; Max and Min over no rows would throw.
            If dt.Rows.Count Then

                ' Each cell passes through NullToZero before Max and Min are taken.
                Dim max As Double = (From dr As DataRow In dt.AsEnumerable Select NullToZero(dr(columnName))).Max
                Dim min As Double = (From dr As DataRow In dt.AsEnumerable Select NullToZero(dr(columnName))).Min

                ' round...

                max = Math.Ceiling(max)
                ' The bounds are rounded outward to whole numbers. Example: values 3.2 and 7.6
                ' give min 3 and max 8.
                min = Math.Floor(min)

                Dim yAxis = chart.Axis.Y
                With yAxis
                    ' The axis honours RangeMin and RangeMax only in Custom mode.
                    If .RangeType <> AxisRangeType.Custom Then .RangeType = AxisRangeType.Custom
                    ' The range only ever widens, so repeated calls keep the overall extremes.
                    ' Example: a data max of 8 and then a threshold max of 10 leave RangeMax at
                    ' 10, and a bound the axis already had beyond either is kept.
                    If .RangeMax < max Then .RangeMax = max
                    If .RangeMin > min Then .RangeMin = min
                End With
            End If
        End If
    End Sub

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Protected Overrides Sub SetupDataTables()
        ' The base setup runs before this class's queries.
        MyBase.SetupDataTables()

        Try

            Dim lookup As New clsDataLookup(UserID)

            ' ====================================================================================================================================================================================================

            Dim cmdFillSelected As SqlCommand = lookup.GetCommand("RPT_Trend_FillSelected")
            ' RPT_Trend_FillSelected receives only the report selections, never the graphing ones,
            ' and is executed for its effect; it returns nothing to this code.
            cmdFillSelected.Parameters("@QuestionID_LIST").Value = SelectedQuestionIDs.ToCSV(",")
            cmdFillSelected.Parameters("@HeaderID_LIST").Value = SelectedHeaderIDs.ToCSV(",")
            cmdFillSelected.ExecuteNonQuery()

            ' ====================================================================================================================================================================================================

            Dim cmdTable As SqlCommand = lookup.GetCommand("RPT_Trend")
            cmdTable.Parameters("@DateFrom").Value = ReportFilterContent.DateFrom
            cmdTable.Parameters("@DateTo").Value = ReportFilterContent.DateTo
            cmdTable.Parameters("@AssessmentTypeID_LIST").Value = ReportFilterContent.AssessmentTypeIDs.ToCSV(",")
            cmdTable.Parameters("@QuestionID_LIST").Value = SelectedQuestionIDs.ToCSV(",")
            cmdTable.Parameters("@HeaderID_LIST").Value = SelectedHeaderIDs.ToCSV(",")
            cmdTable.Parameters("@GroupByDateID").Value = GroupByDateID
            ' The report run of RPT_Trend: dates, assessment types, report selections and
            ' grouping.
            Dim ds As DataSet = DataFunctions.OpenDataSet(cmdTable, False)

            ' ExtractReportSetupTable takes the setup part of the report result and passes it to
            ' SetReportData with no name.
            SetReportData(ExtractReportSetupTable(ds), Nothing)

            ' ====================================================================================================================================================================================================

            cmdTable.Parameters("@QuestionID_LIST").Value = GraphingQuestionIDs.ToCSV(",")
            cmdTable.Parameters("@HeaderID_LIST").Value = GraphingHeaderIDs.ToCSV(",")

            Dim dsGraph As DataSet = DataFunctions.OpenDataSet(cmdTable, False)

            ' ====================================================================================================================================================================================================

            Dim dt As DataTable = GetMainData(ds)
            ' Only the report data drops DateFrom and DateTo; the graph data reaches CrossTab with
            ' whatever columns the procedure returned.
            If dt.Columns.Contains("DateFrom") Then dt.Columns.Remove("DateFrom")
            If dt.Columns.Contains("DateTo") Then dt.Columns.Remove("DateTo")

            ' The report pivot uses GroupDate and Text with a plain "{0}" format and Nothing as
            ' the fill value.
            _reportDataTable = CrossTab(dt, "GroupDate", "Text", "Value", "{0}", Nothing)
            SetReportData(_reportDataTable, "Main")

            ' The graph pivot swaps the GroupDate and Text roles, formats with "{0:d}" (short
            ' date), and fills gaps with 0.0.
            _graphDataTable = CrossTab(GetMainData(dsGraph), "Text", "GroupDate", "Value", "{0:d}", 0.0)
            SetReportData(_graphDataTable, "Graph")

            ' The threshold data is the graph query's table at index 1, counted after any leading
            ' setup table.
            If ShowConstraintLines Then _graphThresholdTable = GetTableData(dsGraph, 1) Else _graphThresholdTable = Nothing
            SetReportData(_graphThresholdTable, "Threshold")

            ' ====================================================================================================================================================================================================

        Catch ex As Exception
            ' Errors are logged and swallowed, so any table not assigned before the failure stays
            ' Nothing.
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
        End Try

        ' ====================================================================================================================================================================================================
    End Sub

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Private Function ReportColumnize(ByVal dt As DataTable) As DataTable

        ' Column 0 is kept as it is; the names of the remaining columns are saved so they can be
        ' stored as data once the columns are renamed.
        Dim initialColumns As New List(Of String)
        For i As Integer = 1 To dt.Columns.Count - 1 ' this is when the first column is the Text
            initialColumns.Add(dt.Columns(i).ColumnName)
        Next

        Dim returnDataTable As DataTable = TakeCopy(dt, Integer.MaxValue, 0, False)
        For i As Integer = 1 To dt.Columns.Count - 1
            ' Data columns become Field_1 to Field_n, giving the report layout fixed names.
            ' Example: columns Text, A, B become Text, Field_1, Field_2.
            returnDataTable.Columns(i).ColumnName = "Field_" & i
        Next
        For i As Integer = 1 To dt.Columns.Count - 1
            ' In the example, Field_1_Name holds "A" and Field_2_Name holds "B" in every row, and
            ' ResizeDataFields treats a non-null name as a visible slot.
            returnDataTable.Columns.Add(New DataColumn With {.ColumnName = "Field_" & i & "_Name",
                                                         .DataType = GetType(String),
                                                         .DefaultValue = initialColumns(i - 1)})
        Next

        ' this is the order is very important: it ensures that the data and headers stay together if there are any blank columns at the end of the datatable...
        For i As Integer = 1 To MaximumItems
            ' Slots from the first missing index up to MaximumItems get an Int32 value column and
            ' a null name, so those slots are hidden. Example: with 2 data columns and
            ' MaximumItems 10, Field_3 to Field_10 are added. Data columns beyond MaximumItems are
            ' kept unchanged.
            If Not returnDataTable.Columns.Contains("Field_" & i) Then
                returnDataTable.Columns.Add("Field_" & i, GetType(Int32)).DefaultValue = DBNull.Value
                returnDataTable.Columns.Add("Field_" & i & "_Name", GetType(String)).DefaultValue = DBNull.Value
            End If
        Next

        Return returnDataTable
    End Function

    ''' <summary>
    ''' The index counts data tables only. Example: with a setup table first, index 1 returns
    ''' Tables(2).
    ''' </summary>
    Private Function GetTableData(ds As DataSet, Optional ByVal index As Integer = 0) As DataTable
        If ds.Tables.Count > 0 AndAlso ds.Tables(0).Columns.Contains("ExportSetupTable") Then index += 1
        ' Returns Nothing when the DataSet has too few tables for the shifted index.
        If ds.Tables.Count > index Then Return ds.Tables(index) Else Return Nothing
    End Function

    Private Function GetMainData(ds As DataSet) As DataTable
        ' When the setup table is the only table, this test fails and the next line returns the
        ' setup table itself.
        If ds.Tables.Count > 1 AndAlso ds.Tables(0).Columns.Contains("ExportSetupTable") Then Return ds.Tables(1)
        If ds.Tables.Count > 0 Then Return ds.Tables(0)
        Return Nothing
    End Function

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Protected Overrides Sub ResetDataTables()
        ' _graphThresholdTable is not cleared here; SetupDataTables reassigns it on its next run.
        MyBase.ResetDataTables()
        _reportDataTable = Nothing
        _reportDataTableColumnized = Nothing
        _graphDataTable = Nothing
    End Sub

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Private Sub ResizeDataFields(ByVal dtColumnized As DataTable)
        ' Only the first row is inspected, because each Field_i_Name holds the same value in every
        ' row.
        If dtColumnized IsNot Nothing Then
            If dtColumnized.Rows.Count Then

                ' this MUST be limited to 10 data fields

                Dim dr As DataRow = dtColumnized.Rows(0)

                Const fldNameString As String = "Field_{0}_Name"

                Const fldNameFieldName As String = "Field{0}Name"
                Const fldValueFieldName As String = "Field{0}Data"
                Const fldSumFieldName As String = "Field{0}Sum"

                Dim fieldCount As Integer = 0

                ' Reads Field_1_Name through Field_10_Name, so the table must have all ten
                ' columns; ReportColumnize pads only up to MaximumItems.
                For index As Integer = 1 To 10

                    Dim isVisible As Boolean = Not dr(String.Format(fldNameString, index)) Is DBNull.Value

                    ' fieldCount ends as the highest visible index; because ReportColumnize fills
                    ' names from 1 with no gaps, this equals the number of visible slots.
                    If isVisible Then fieldCount = index

                    Rpt.Report.Fields(String.Format(fldNameFieldName, index)).Visible = isVisible
                    Rpt.Report.Fields(String.Format(fldValueFieldName, index)).Visible = isVisible
                    Rpt.Report.Fields(String.Format(fldSumFieldName, index)).Visible = isVisible

                Next

                ' With no visible slot, the layout positions are left unchanged.
                If fieldCount Then

                    Dim leftField As C1.C1Report.Field = Rpt.Report.Fields(String.Format(fldValueFieldName, 1))
                    Dim rightField As C1.C1Report.Field = Rpt.Report.Fields(String.Format(fldValueFieldName, 10))

                    ' The span from the left edge of slot 1 to the right edge of slot 10 is split
                    ' evenly. Example: slot 1 Left 1000, slot 10 Left 8200 and Width 800 give a
                    ' span of 8000; with 4 fields each is 2000 wide.
                    Dim maxWidth As Double = ((rightField.Width + rightField.Left) - leftField.Left) / fieldCount

                    Dim runningPosition As Double = leftField.Left
                    ' Visible slots are laid side by side from slot 1's left edge. In the example
                    ' they start at 1000, 3000, 5000 and 7000, so they fill the whole band that
                    ' ten slots would fill.
                    For index As Integer = 1 To fieldCount
                        Rpt.Report.Fields(String.Format(fldNameFieldName, index)).Left = runningPosition
                        Rpt.Report.Fields(String.Format(fldValueFieldName, index)).Left = runningPosition
                        Rpt.Report.Fields(String.Format(fldSumFieldName, index)).Left = runningPosition

                        Rpt.Report.Fields(String.Format(fldNameFieldName, index)).Width = maxWidth
                        Rpt.Report.Fields(String.Format(fldValueFieldName, index)).Width = maxWidth
                        Rpt.Report.Fields(String.Format(fldSumFieldName, index)).Width = maxWidth
                        runningPosition += maxWidth
                    Next
                End If
            End If
        End If
    End Sub

    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================
    ' ====================================================================================================================================================================================================

    Protected Overrides Sub InitialiseReport()
        Try

            ' Loads the report definitions from a resource of this assembly.
            Rpt.LoadReportXmlFile("Lanvalor.QC.Common.dll", "CommonReports.xml")

            ' Reading ReportDataTableColumnized runs the trend queries if they are not already
            ' cached.
            Rpt.ReportDataTable = ReportDataTableColumnized

            Rpt.ReportName = "TrendReport"

            If Rpt.InitialiseReport() Then

                ' Rpt.ReportDataTable is the columnized table assigned above, so its Field_i_Name
                ' values decide which slots show.
                ResizeDataFields(Rpt.ReportDataTable)

                Dim currentConfig As New clsConfig
                ' Subtitle dates use the configured culture's short date pattern, falling back to
                ' en-GB when no culture is set.
                Dim cultureName As String = currentConfig.GetStringSetting(clsConfig.eOptionID.CultureCode, "en-GB")
                Dim dateStr As String = Globalization.CultureInfo.GetCultureInfo(cultureName).DateTimeFormat.ShortDatePattern

                With Rpt.Report.Fields("fldSubTitle")
                    .Text = .Text.Replace("<DATEFROM>", ReportFilterContent.DateFrom.ToString(dateStr))
                    .Text = .Text.Replace("<DATETO>", ReportFilterContent.DateTo.ToString(dateStr))
                End With

                With Rpt.Report.Fields("fldFilterText")
                    ' IsFilterApplied and FilterText come from the base report; with no filter,
                    ' the caption is blanked rather than left with its placeholder.
                    If IsFilterApplied Then
                        .Text = .Text.Replace("<FilterText>", FilterText)
                    Else
                        .Text = String.Empty
                    End If
                End With

                If GroupByDateText IsNot Nothing Then
                    With Rpt.Report.Fields("fldGroupByText")
                        .Text = .Text.Replace("<GROUPBYTEXT>", GroupByDateText.ToUpper)
                    End With
                End If

                ' ====================================================================================================================================================================================================

                With Rpt.Report.Fields("fldChart")
                    ' Report field sizes are in twips, and dividing by 15 gives pixels at 96 dpi
                    ' (1440 / 96). Example: a field 9000 twips wide gives a 600-pixel chart.
                    Dim img As Image = GraphImage(.Width / 15, .Height / 15)
                    .Picture = img
                    ' The footer section holding the chart shows only when GraphImage produced an
                    ' image.
                    Rpt.Report.Sections("Footer").Visible = img IsNot Nothing
                End With
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    Private _ExportTypeID As Integer = 0
    Public Property ExportTypeID As Integer
        Get
            Return _ExportTypeID
        End Get
        Set(value As Integer)
            _ExportTypeID = value
        End Set
    End Property
    ''' <summary>
    ''' Sets how many Field_i slots ReportColumnize pads to; ResizeDataFields always works on ten
    ''' slots.
    ''' </summary>
    Private _MaximumItems As Integer = 10
    Public Property MaximumItems As Integer
        Get
            Return _MaximumItems
        End Get
        Set(value As Integer)
            _MaximumItems = value
        End Set
    End Property

    ''' <summary>
    ''' A new table of the three fixed grouping options is built on each call; AcceptChanges leaves
    ''' its rows marked unchanged.
    ''' </summary>
    Public Function GroupByDates() As DataTable

        Dim dt As New DataTable("GroupByDate")

        dt.Columns.Add("GroupByDateID", GetType(Integer))
        dt.Columns.Add("GroupByDate", GetType(String))

        dt.Rows.Add(1, "Day")
        dt.Rows.Add(2, "Week")
        dt.Rows.Add(3, "Month")

        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' ShowOnChart reads the QuestionID and Question columns of the returned table.
    ''' </summary>
    Public Function Questions(ByVal assessmentTypes As IEnumerable(Of Integer)) As DataTable
        Dim lookup As New clsDataLookup(UserID)
        Dim cmd As SqlCommand = lookup.GetCommand("QRY_QuestionPool_Numeric_Combo")
        cmd.Parameters("@AssessmentTypeID_LIST").Value = assessmentTypes.ToCSV(",")
        cmd.ExecuteNonQuery()
        Return DataFunctions.OpenDataTable(cmd)
    End Function

    ''' <summary>
    ''' ShowOnChart reads the AssessmentHeaderID and HeaderText columns of the returned table.
    ''' </summary>
    Public Function Headers(ByVal assessmentTypes As IEnumerable(Of Integer)) As DataTable
        Dim lookup As New clsDataLookup(UserID)
        Dim cmd As SqlCommand = lookup.GetCommand("QRY_AssessmentHeader_Numeric_Combo")
        cmd.Parameters("@AssessmentTypeID_LIST").Value = assessmentTypes.ToCSV(",")
        cmd.ExecuteNonQuery()
        Return DataFunctions.OpenDataTable(cmd)
    End Function

    ''' <summary>
    ''' Packs a header ID and a question ID into one integer. Example: header 7 becomes 70000, and
    ''' question 45 stays 45.
    ''' </summary>
    Private INTERNAL_MULTIPLIER As Integer = 10000
    ''' <summary>
    ''' Lists the selected questions and headers that are valid for the assessment types as chart
    ''' choices. Each row's UniqueID expression column, header ID times INTERNAL_MULTIPLIER plus
    ''' question ID, is the value that callers pass back through GraphingIDs.
    ''' </summary>
    Public Function ShowOnChart(ByVal assessmentTypes As IEnumerable(Of Integer), ByVal questions As IEnumerable(Of Integer), ByVal headers As IEnumerable(Of Integer)) As DataTable
        Dim dt As New DataTable
        Dim MaximumQuestionID As Integer = 0
        Try
            Dim _assessmentTypes As List(Of Integer) = assessmentTypes.ToList
            Dim _questions As List(Of Integer) = questions.ToList
            Dim _headers As List(Of Integer) = headers.ToList

            ' Only questions that the procedure returns for these assessment types and that also
            ' appear in the selection are kept, and the same holds for headers below.
            Dim DBQuestions = From x In Me.Questions(_assessmentTypes).Select() Where _questions.Contains(CInt(x("QuestionID")))

            Dim DBHeaders = From x In Me.Headers(_assessmentTypes).Select() Where _headers.Contains(CInt(x("AssessmentHeaderID")))

            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("QuestionID", GetType(Integer))
            dt.Columns.Add("AssessmentHeaderID", GetType(Integer))

            ' the UniqueID label is actually incorrect because QuestionID are 0 for the headers
            dt.Columns.Add("UniqueID", GetType(Integer), String.Concat("(AssessmentHeaderID * ", INTERNAL_MULTIPLIER.ToString, ") + QuestionID")).SetOrdinal(0)


            For Each drQ As DataRow In DBQuestions
                Dim dr As DataRow = dt.NewRow
                dr("Description") = String.Concat(CStr(drQ("Question")), " (question)")
                Dim QuestionID As Integer = CInt(drQ("QuestionID"))
                dr("QuestionID") = QuestionID
                ' The largest question ID is tracked for the overflow check after the loops.
                If QuestionID > MaximumQuestionID Then MaximumQuestionID = QuestionID
                ' A header ID of 0 makes UniqueID equal the question ID.
                dr("AssessmentHeaderID") = 0
                dt.Rows.Add(dr)
            Next

            For Each drH As DataRow In DBHeaders
                Dim dr As DataRow = dt.NewRow
                dr("Description") = String.Concat(CStr(drH("HeaderText")), " (header)")
                ' A question ID of 0 makes UniqueID equal the header ID times INTERNAL_MULTIPLIER.
                dr("QuestionID") = 0
                dr("AssessmentHeaderID") = drH("AssessmentHeaderID")
                dt.Rows.Add(dr)
            Next

            dt.AcceptChanges()

        Catch ex As Exception
            ' On error the failure is logged, and the rows added so far are still returned after
            ' the overflow check.
            SystemGlobals.ErrLog.WriteToErrLog(ex, System.Reflection.MethodBase.GetCurrentMethod.Name, eErrorLevel.Medium, "", False, 0)
        End Try

        ' A question ID of 10000 or more would carry into the header part of UniqueID. The
        ' check runs only after all rows are added, and the exception reaches the caller, so
        ' no table is returned.
        If MaximumQuestionID >= INTERNAL_MULTIPLIER Then Throw New Exception("Cannot uniquely define ShowOnChart rows. Please redesign.")
        Return dt
    End Function

    Private Function ExtractQuestionIDs(graphUniqueIDs As IEnumerable(Of Integer)) As IEnumerable(Of Integer)
        ' Mod keeps the low part: 45 gives 45, while 70000 gives 0 and is dropped as a header-only
        ' choice. The query is lazy, and the GraphingQuestionIDs setter materializes it.
        Return (From x In graphUniqueIDs Select id = x Mod INTERNAL_MULTIPLIER Where id > 0)
    End Function

    Private Function ExtractHeaderIDs(graphUniqueIDs As IEnumerable(Of Integer)) As IEnumerable(Of Integer)
        ' Integer division keeps the high part: 70000 gives 7, while 45 gives 0 and is dropped as
        ' a question-only choice.
        Return (From x In graphUniqueIDs Select id = x \ INTERNAL_MULTIPLIER Where id > 0)
    End Function

End Class
