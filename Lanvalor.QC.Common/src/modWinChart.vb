' Sets up Infragistics UltraChart controls for report data and gives them a right-click menu to
' save or print. FormatWinChart applies fonts, the custom palette and a gradient effect, then
' attaches chart_MouseClick. FillChartFromTable binds a DataTable, keeps only the label column and
' the listed value columns, colours bars by QA flag or by column name, and sets axis ranges,
' labels and tooltips for the chart type. The click handler stores the clicked chart in
' module-level state, and the Save and Print menu handlers then act on that chart.
Imports Infragistics.UltraChart.Shared.Styles
Imports Infragistics.UltraChart.Resources.Appearance
Imports Infragistics.Win.UltraWinChart
Imports Lanvalor.QC.Common.SystemGlobals

Public Module modWinChart

    ''' <summary>
    ''' Shared by all charts and set on every click, so the Save and Print items always act on the
    ''' chart that was clicked last.
    ''' </summary>
    Private CurrentChart As UltraChart

    ''' <summary>
    ''' This holds the context menu that was last built, so it can be released when the next one is built.
    ''' </summary>
    Private CurrentMenu As ContextMenuStrip

    ''' <summary>
    ''' Each read builds a new deferred sequence, converting each hex code with a "#" prefix through
    ''' ColourCoding.ColorFromKey. The 56 entries keep their listed order.
    ''' </summary>
    Public ReadOnly Property GraphPalette As IEnumerable(Of Color)

        Get
            Dim vals() As String = {"FF0000", "00FF00", "0000FF", "FFFF00", "FF00FF", "00FFFF", "FF8000", "808080",
                                    "800000", "008000", "000080", "808000", "800080", "008080", "C0C0C0",
                                    "C00000", "00C000", "0000C0", "C0C000", "C000C0", "00C0C0",
                                    "404040", "400000", "004000", "000040", "404000", "400040", "004040",
                                    "202020", "200000", "002000", "000020", "202000", "200020", "002020",
                                    "606060", "600000", "006000", "000060", "606000", "600060", "006060",
                                    "A0A0A0", "A00000", "00A000", "0000A0", "A0A000", "A000A0", "00A0A0",
                                    "E0E0E0", "E00000", "00E000", "0000E0", "E0E000", "E000E0", "00E0E0"}
            Return vals.Select(Function(c) ColourCoding.ColorFromKey("#" & c))
        End Get

    End Property

    ''' <summary>
    ''' Applies the common look to a chart and attaches the right-click handler. Any exception is
    ''' logged at Low level, leaving the chart partly styled.
    ''' </summary>
    Public Sub FormatWinChart(chart As UltraChart)

        Try
            With chart
                .TitleTop.Font = New Font("Verdana", 10, FontStyle.Bold)
                .TitleTop.HorizontalAlign = StringAlignment.Center
                .TitleLeft.Font = New Font("Verdana", 8, FontStyle.Bold)
                .TitleLeft.HorizontalAlign = StringAlignment.Center

                ' One Font instance is shared by the axis labels, tooltips and legend.
                ' FillChartFromTable later reads the Y label font back for pie and doughnut
                ' labels.
                Dim fnt As New Font("Verdana", 8)
                .Axis.X.Labels.Font = fnt
                .Axis.X.Labels.SeriesLabels.Font = fnt
                .Axis.Y.Labels.Font = fnt
                .Tooltips.Font = fnt
                .Legend.Font = fnt

                .Tooltips.Format = TooltipStyle.DataValue
                .EmptyChartText = myResources.LookupResource("MSG_NoReportData")

                ' The palette is turned into an array here because CustomPalette takes an array,
                ' not a sequence.
                .ColorModel.CustomPalette = GraphPalette.ToArray
                .ColorModel.ModelStyle = ColorModels.CustomLinear
                .ColorModel.Scaling = ColorScaling.None

                Dim gradeff As GradientEffect = New GradientEffect
                gradeff.Coloring = GradientColoringStyle.Darken
                gradeff.Style = GradientStyle.GlossBottom
                .Effects.Add(gradeff)
            End With

            ' The handler is attached only after styling succeeds. If an earlier step throws, the
            ' chart gets no context menu. Each call adds another gradient effect and another
            ' handler.
            AddHandler chart.MouseClick, AddressOf chart_MouseClick

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modWinChart FormatWinChart", eErrorLevel.Low)
        End Try

    End Sub

    ''' <summary>
    ''' strXAxis names the label column. strYAxis is a ";"-separated list of value columns. A
    ''' positive xMax replaces the computed top of the value axis. Errors are logged at High level.
    ''' </summary>
    Public Sub FillChartFromTable(dtChart As DataTable, chart As UltraChart, chartType As ChartType,
                                strXAxis As String, strYAxis As String, Optional xMax As Integer = 0)

        Try
            ' The localised flag texts are read once, so columns and flag values can match either
            ' the English names or the localised text.
            Dim sGreenText As String = QAFlagText(eQAFlag.Green)
            Dim sAmberText As String = QAFlagText(eQAFlag.Amber)
            Dim sRedText As String = QAFlagText(eQAFlag.Red)

            With chart
                .ChartType = chartType
                .DataSource = dtChart
                .DataBind()
            End With

            Dim isQAFlag As Boolean = False
            Dim isColouredColumns As Boolean = False
            ' Every column except strXAxis is excluded here, and the value columns are included
            ' again below. Any other column takes no part in the chart. A column named exactly
            ' "QAFlag" turns on row colouring. Any column name, including excluded ones, that
            ' contains Green, Amber or Red (case-sensitive, English or localised) turns on column
            ' colouring.
            For Each dc As DataColumn In dtChart.Columns
                If dc.ColumnName = "QAFlag" Then isQAFlag = True
                If dc.ColumnName <> strXAxis Then chart.Data.IncludeColumn(dc, False)

                If dc.ColumnName.Contains("Green") Or dc.ColumnName.Contains("Amber") Or dc.ColumnName.Contains("Red") Then isColouredColumns = True

                If dc.ColumnName.Contains(sGreenText) Or dc.ColumnName.Contains(sAmberText) Or dc.ColumnName.Contains(sRedText) Then isColouredColumns = True
            Next

            ' Split always returns at least one element, so the Length check below always passes.
            ' An empty strYAxis gives a single empty column name.
            Dim sLeftAxis() As String = strYAxis.Split(";"c)
            ' iTotMin is the lowest value over all value columns, floored, and starts at 0, so it
            ' is never positive. iTotMax adds up each column's own ceiling maximum, so stacked
            ' totals fit. For example, column A {2.3, 5.1} and column B {-1.4, 3} give 6 + 3 = 9
            ' and a minimum of -2.
            Dim iTotMin As Integer = 0
            Dim iTotMax As Integer = 0
            If sLeftAxis.Length > 0 Then
                For i As Integer = 0 To sLeftAxis.Length - 1
                    chart.Data.IncludeColumn(sLeftAxis(i), True)

                    ' Each column's maximum starts at 0, so a column with only negative values
                    ' adds nothing to iTotMax.
                    Dim iMax As Integer = 0
                    For Each dr As DataRow In dtChart.Rows
                        ' Fractional values are rounded outward to whole numbers, so the axis
                        ' limits are whole numbers that still contain the data.
                        If NullToZero(dr.Item(sLeftAxis(i))) < iTotMin Then iTotMin = CInt(Math.Floor(CDbl(NullToZero(dr.Item(sLeftAxis(i))))))
                        If NullToZero(dr.Item(sLeftAxis(i))) > iMax Then iMax = CInt(Math.Ceiling(CDbl(NullToZero(dr.Item(sLeftAxis(i))))))
                    Next
                    iTotMax += iMax
                Next
            End If

            ' Zero or a negative xMax keeps the computed total.
            If xMax > 0 Then iTotMax = xMax

            ' Row colouring takes priority over column colouring. Every row gets an override keyed
            ' by its row index, with Column set to -2. A flag that matches none of the three
            ' names, English or localised, gets the Unknown colour.
            If isQAFlag = True Then
                For iRow As Integer = 0 To dtChart.Rows.Count - 1
                    Dim thisOverride As New Override
                    thisOverride.Column = -2
                    thisOverride.Row = iRow
                    Dim val As Object = Convert.ToString(dtChart.Rows(iRow).Item("QAFlag"))

                    If val = "Green" OrElse val = sGreenText Then
                        thisOverride.PE = New PaintElement(QAFlagColour(eQAFlag.Green))
                        chart.Override.Add(thisOverride)
                    ElseIf val = "Amber" OrElse val = sAmberText Then
                        thisOverride.PE = New PaintElement(QAFlagColour(eQAFlag.Amber))
                        chart.Override.Add(thisOverride)
                    ElseIf val = "Red" OrElse val = sRedText Then
                        thisOverride.PE = New PaintElement(QAFlagColour(eQAFlag.Red))
                        chart.Override.Add(thisOverride)
                    Else
                        thisOverride.PE = New PaintElement(QAFlagColour(eQAFlag.Unknown))
                        chart.Override.Add(thisOverride)
                    End If
                Next
                ' Redraws the chart so the overrides just added take effect.
                chart.InvalidateLayers()

            ElseIf isColouredColumns = True Then  'work out what column colour means and paint the same for all rows 
                Dim iColour As Integer = -1
                For iCol As Integer = 0 To dtChart.Columns.Count - 1
                    If chart.Data.IsColumnExcluded(iCol) = False Then
                        iColour = iColour + 1
                        Dim thisOverride As New Override
                        thisOverride.Column = iColour - 1
                        thisOverride.Row = -2
                        Dim colName As String = dtChart.Columns(iCol).ColumnName
                        If colName.Contains("Green") Or colName.Contains(sGreenText) Then
                            thisOverride.PE = New PaintElement(QAFlagColour(eQAFlag.Green))
                            chart.Override.Add(thisOverride)
                        ElseIf colName.Contains("Amber") Or colName.Contains(sAmberText) Then
                            thisOverride.PE = New PaintElement(QAFlagColour(eQAFlag.Amber))
                            chart.Override.Add(thisOverride)
                        ElseIf colName.Contains("Red") Or colName.Contains(sRedText) Then
                            thisOverride.PE = New PaintElement(QAFlagColour(eQAFlag.Red))
                            chart.Override.Add(thisOverride)
                        End If
                    End If
                Next
                chart.InvalidateLayers()
            End If

            ' Bar charts carry values on the X axis, and column charts carry them on the Y axis;
            ' both use the same range rules. A positive iTotMax gives a fixed range from
            ' min(iTotMin, 0) to iTotMax with whole-number labels. The tick step is 1 below 20, 5
            ' below 50 and 10 below 100; at 100 or more the tick settings are left unchanged. For
            ' example, 35 gives a step of 5. If iTotMax is 0 or less, as for an empty table, the
            ' range is automatic with one decimal place.
            With chart
                Select Case .ChartType
                    Case ChartType.BarChart, ChartType.StackBarChart
                        If iTotMax > 0 Then
                            .Axis.X.RangeType = AxisRangeType.Custom
                            If iTotMin < 0 Then
                                .Axis.X.RangeMin = iTotMin
                            Else
                                .Axis.X.RangeMin = 0
                            End If
                            .Axis.X.RangeMax = iTotMax
                            Select Case iTotMax
                                Case Is < 20
                                    .Axis.X.TickmarkStyle = AxisTickStyle.Smart
                                    .Axis.X.TickmarkInterval = 1
                                Case Is < 50
                                    .Axis.X.TickmarkStyle = AxisTickStyle.Smart
                                    .Axis.X.TickmarkInterval = 5
                                Case Is < 100
                                    .Axis.X.TickmarkStyle = AxisTickStyle.Smart
                                    .Axis.X.TickmarkInterval = 10
                            End Select
                            .Axis.X.Labels.ItemFormat = AxisItemLabelFormat.Custom
                            .Axis.X.Labels.ItemFormatString = "<DATA_VALUE:0>"
                        Else
                            .Axis.X.RangeType = AxisRangeType.Automatic
                            .Axis.X.Labels.ItemFormat = AxisItemLabelFormat.Custom
                            .Axis.X.Labels.ItemFormatString = "<DATA_VALUE:0.0>"
                        End If

                        ' The left title joins the display captions of the value columns, in
                        ' strYAxis order, separated by ", ".
                        Dim strLeftAxis As String = ""
                        For i As Integer = 0 To sLeftAxis.Length - 1
                            If i > 0 Then strLeftAxis &= ", "
                            strLeftAxis &= GetDBCaption(sLeftAxis(i))
                        Next
                        .Axis.X.Extent = 50
                        .Axis.Y.Extent = 150

                        .TitleLeft.Text = strLeftAxis
                        .TitleLeft.Visible = True

                        ' With one series, each category label shows the series label and the
                        ' tooltip leaves out the item. With several series, series labels are
                        ' shown and the tooltip names both series and item.
                        If sLeftAxis.Length = 1 Then
                            .Axis.Y.Labels.SeriesLabels.Format = AxisSeriesLabelFormat.None
                            .Axis.Y.Labels.ItemFormat = AxisItemLabelFormat.Custom
                            .Axis.Y.Labels.ItemFormatString = "<SERIES_LABEL>"
                            .Axis.Y.Labels.Orientation = TextOrientation.Custom
                            .Axis.Y.Labels.OrientationAngle = 15
                            .Tooltips.Format = TooltipStyle.Custom
                            .Tooltips.FormatString = "<SERIES_LABEL>: <DATA_VALUE>"
                        Else
                            .Axis.Y.Labels.SeriesLabels.Orientation = TextOrientation.Horizontal
                            .Axis.Y.Labels.ItemFormat = AxisItemLabelFormat.None
                            .Tooltips.Format = TooltipStyle.Custom
                            .Tooltips.FormatString = "<SERIES_LABEL>/<ITEM_LABEL>: <DATA_VALUE>"
                        End If
                    Case ChartType.ColumnChart, ChartType.StackColumnChart
                        If iTotMax > 0 Then
                            .Axis.Y.RangeType = AxisRangeType.Custom
                            If iTotMin < 0 Then
                                .Axis.Y.RangeMin = iTotMin
                            Else
                                .Axis.Y.RangeMin = 0
                            End If
                            .Axis.Y.RangeMax = iTotMax
                            Select Case iTotMax
                                Case Is < 20
                                    .Axis.Y.TickmarkStyle = AxisTickStyle.Smart
                                    .Axis.Y.TickmarkInterval = 1
                                Case Is < 50
                                    .Axis.Y.TickmarkStyle = AxisTickStyle.Smart
                                    .Axis.Y.TickmarkInterval = 5
                                Case Is < 100
                                    .Axis.Y.TickmarkStyle = AxisTickStyle.Smart
                                    .Axis.Y.TickmarkInterval = 10
                            End Select
                            .Axis.Y.Labels.ItemFormat = AxisItemLabelFormat.Custom
                            .Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:0>"
                        Else
                            .Axis.Y.RangeType = AxisRangeType.Automatic
                            .Axis.Y.Labels.ItemFormat = AxisItemLabelFormat.Custom
                            .Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:0.0>"
                        End If

                        Dim strLeftAxis As String = ""
                        For i As Integer = 0 To sLeftAxis.Length - 1
                            If i > 0 Then strLeftAxis &= ", "
                            strLeftAxis &= GetDBCaption(sLeftAxis(i))
                        Next

                        .TitleLeft.Text = strLeftAxis
                        .TitleLeft.Visible = True

                        .Axis.X.Extent = 100
                        ' Uses the family of the current X label font (Verdana if FormatWinChart
                        ' ran) at 7 points for the vertical category labels.
                        Dim xfont As New Font(.Axis.X.Labels.Font.FontFamily, 7)

                        If sLeftAxis.Length = 1 Then
                            .Axis.X.Labels.Orientation = TextOrientation.VerticalRightFacing
                            .Axis.X.Labels.Font = xfont
                            .Axis.X.Labels.SeriesLabels.Format = AxisSeriesLabelFormat.None
                            .Axis.X.Labels.ItemFormat = AxisItemLabelFormat.Custom
                            .Axis.X.Labels.ItemFormatString = "<SERIES_LABEL>"
                            .Tooltips.Format = TooltipStyle.Custom
                            .Tooltips.FormatString = "<SERIES_LABEL>: <DATA_VALUE>"
                        Else
                            .Axis.X.Labels.SeriesLabels.Orientation = TextOrientation.VerticalRightFacing
                            .Axis.X.Labels.SeriesLabels.Font = xfont
                            .Axis.X.Labels.ItemFormat = AxisItemLabelFormat.None
                            .Tooltips.Format = TooltipStyle.Custom
                            .Tooltips.FormatString = "<SERIES_LABEL>/<ITEM_LABEL>: <DATA_VALUE>"
                        End If

                    ' Pie and doughnut labels reuse the Y axis label font. Labels show the
                    ' percentage to one decimal place, and tooltips show whole-number values and
                    ' percentages.
                    Case ChartType.PieChart
                        .PieChart.Labels.Font = .Axis.Y.Labels.Font
                        .PieChart.Labels.Format = PieLabelFormat.Custom
                        .PieChart.Labels.FormatString = "<ITEM_LABEL> (<PERCENT_VALUE:0.0>%)"
                        .Tooltips.Format = TooltipStyle.Custom
                        .Tooltips.FormatString = "<ITEM_LABEL>: <DATA_VALUE:0> (<PERCENT_VALUE:0>%)"

                    Case ChartType.PieChart3D
                        .PieChart3D.Labels.Font = .Axis.Y.Labels.Font
                        .PieChart3D.Labels.Format = PieLabelFormat.Custom
                        .PieChart3D.Labels.FormatString = "<ITEM_LABEL> (<PERCENT_VALUE:0.0>%)"
                        .Tooltips.Format = TooltipStyle.Custom
                        .Tooltips.FormatString = "<ITEM_LABEL>: <DATA_VALUE:0> (<PERCENT_VALUE:0>%)"
                        ' The 3D pie and doughnut share the same tilt and scale.
                        .Transform3D.XRotation = 50
                        .Transform3D.Scale = 90

                    Case ChartType.DoughnutChart
                        .DoughnutChart.Labels.Font = .Axis.Y.Labels.Font
                        .DoughnutChart.Labels.Format = PieLabelFormat.Custom
                        .DoughnutChart.Labels.FormatString = "<ITEM_LABEL> (<PERCENT_VALUE:0.0>%)"
                        .Tooltips.Format = TooltipStyle.Custom
                        .Tooltips.FormatString = "<ITEM_LABEL>: <DATA_VALUE:0> (<PERCENT_VALUE:0>%)"

                    Case ChartType.DoughnutChart3D
                        .DoughnutChart3D.Labels.Font = .Axis.Y.Labels.Font
                        .DoughnutChart3D.Labels.Format = PieLabelFormat.Custom
                        .DoughnutChart3D.Labels.FormatString = "<ITEM_LABEL> (<PERCENT_VALUE:0.0>%)"
                        .Tooltips.Format = TooltipStyle.Custom
                        .Tooltips.FormatString = "<ITEM_LABEL>: <DATA_VALUE:0> (<PERCENT_VALUE:0>%)"
                        .Transform3D.XRotation = 50
                        .Transform3D.Scale = 90

                    ' Null values leave a gap in the line. The line appearances are cleared before
                    ' the single default is added, so repeated fills do not stack up appearances.
                    Case ChartType.LineChart
                        .Legend.Visible = True
                        .Tooltips.Format = TooltipStyle.Custom
                        .Tooltips.FormatString = "<SERIES_LABEL> (<ITEM_LABEL>): <DATA_VALUE>"
                        .LineChart.HighLightLines = True

                        .LineChart.NullHandling = NullHandling.DontPlot
                        .LineChart.LineAppearances.Clear()
                        Dim lineapp As New LineAppearance
                        lineapp.IconAppearance.Icon = SymbolIcon.Circle
                        lineapp.IconAppearance.IconSize = SymbolIconSize.Large
                        lineapp.Thickness = 3
                        lineapp.Key = "DefaultLine"
                        .LineChart.LineAppearances.Add(lineapp)
                End Select
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modWinChart FillChartFromTable", eErrorLevel.High)
        End Try

    End Sub

    ''' <summary>
    ''' Attached by FormatWinChart. Acts only on right clicks over a chart that has a DataSource. It
    ''' records the chart for the menu handlers and builds a fresh Save/Print menu each time.
    ''' </summary>
    Public Sub chart_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        Try
            CurrentChart = CType(sender, UltraChart)

            If CurrentChart.DataSource IsNot Nothing Then
                If e.Button = Windows.Forms.MouseButtons.Right Then
                    ' Only one menu is alive at a time: the previous one is disposed before the
                    ' new one replaces it in CurrentMenu.
                    If CurrentMenu IsNot Nothing Then CurrentMenu.Dispose()
                    Dim myMenu As New ContextMenuStrip
                    CurrentMenu = myMenu

                    ' The same variable is reused for both items, but each item gets its own Click
                    ' handler before the variable is reassigned.
                    Dim myChartSaveItem = New ToolStripMenuItem(myResources.LookupResource("CAP_Save"), myImages.LoadImage("save_16"))
                    myMenu.Items.Add(myChartSaveItem)
                    AddHandler myChartSaveItem.Click, AddressOf SaveChartToFile

                    myChartSaveItem = New ToolStripMenuItem(myResources.LookupResource("CAP_Print"), myImages.LoadImage("printer_16"))
                    myMenu.Items.Add(myChartSaveItem)
                    AddHandler myChartSaveItem.Click, AddressOf PrintChart

                    ' X and Y are relative to the clicked chart, so the menu opens at the pointer.
                    myMenu.Show(CurrentChart, e.X, e.Y)
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modWinChart chart_MouseClick", eErrorLevel.Low)
        End Try

    End Sub

    ''' <summary>
    ''' Saves the last-clicked chart as a JPEG. The file name defaults to the top title; if that is
    ''' empty, it uses the control name with "chart" removed. Replace is case-sensitive here, so
    ''' "chartSales" gives "Sales", while "Chart" would not be removed. Cancelling the dialog writes
    ''' nothing.
    ''' </summary>
    Private Sub SaveChartToFile(sender As Object, e As EventArgs)

        Try
            Dim myDlg As New SaveFileDialog
            myDlg.DefaultExt = ".jpg"
            Dim sChartName As String = CurrentChart.TitleTop.Text
            If sChartName = "" Then sChartName = Replace(CurrentChart.Name, "chart", "")
            myDlg.FileName = sChartName
            myDlg.Filter = "JPG Image|*.jpg"
            myDlg.FilterIndex = 1
            If myDlg.ShowDialog = DialogResult.OK Then
                CurrentChart.SaveTo(myDlg.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            End If
            myDlg = Nothing

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modWinChart SaveChartToFile", eErrorLevel.Medium)
        End Try

    End Sub

    ''' <summary>
    ''' Passes printing to the control's own PrintChart for the last-clicked chart. Failures are
    ''' logged at Medium level, like saving.
    ''' </summary>
    Private Sub PrintChart(sender As Object, e As EventArgs)

        Try
            CurrentChart.PrintChart()

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "modWinChart PrintChart", eErrorLevel.Medium)
        End Try

    End Sub

End Module
