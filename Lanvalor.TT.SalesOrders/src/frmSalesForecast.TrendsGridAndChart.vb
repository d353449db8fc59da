' Shows order history for the stock code and depot on the row selected in flexForecast, and lets
' the user copy a historical quantity back into the forecast. FillTrendsGrid builds one aggregate
' SQL query over VW_SalesOrders from the two trend combos and the trend date pickers, and loads
' the result into flexTrends. It then always calls FillTrendsChart from its Finally block, so the
' chart is redrawn from whatever the grid holds, even after an error. Double-clicking a trend row
' writes that row's quantity into the current forecast cell through UpdateData. Double-clicking an
' AdjustMix cell that shows an image opens a modal mix dialog.
Option Strict Off
Option Explicit On

Imports Lanvalor.TT.StockControl
Imports Lanvalor.TT.Common.ReportFunctions
Imports Lanvalor.TT.Common.SystemConstants
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.TTFunctions
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common

Partial Public Class frmSalesForecast
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Private Sub FillTrendsGrid()
        ' fills flexTrends with data from sales orders for the selected StockCode and 
        ' the selected range of orders


        If blnIsLoading Or flexForecast.RowSel < 2 Then Exit Sub

        ' The loading/selection guard above runs before the hourglass is shown, so leaving early
        ' there needs no matching Hourglass(False).
        Hourglass(True)
        Dim dbReader As SqlClient.SqlDataReader = Nothing

        Try

            ' A value of 0 in either ID means "no filter", because the WHERE clause adds "OR
            ' id=0". The depot filter takes its value from the row's CustomerID column.
            Dim intStockCodeID As Integer = flexForecast(flexForecast.RowSel, "StockCodeID")
            Dim intDepotID As Integer = flexForecast(flexForecast.RowSel, "CustomerID")

            With flexTrends
                .Redraw = False
                ' The grid is emptied before the combo checks, so an invalid selection leaves it
                ' with zero rows and the chart then draws nothing.
                .Clear()
                .Rows.Count = 0
                .Cols.Count = 0

                ' Exit Try still runs the Finally block, which restores Redraw and rebuilds the
                ' chart from the now empty grid.
                If cboTrendOrders.SelectedIndex < 0 Then Exit Try
                If cboTrendShow.SelectedIndex < 0 Then Exit Try

                Dim sSelColumn, sGrpColumn As String
                Dim sSelFunction, sSelAlias As String

                ' Find which date grouping has been selected (initial sSelColumn and sSelAlias)
                sSelColumn = "" : sSelAlias = "" : sSelFunction = ""
                sGrpColumn = ""
                ' Each grouping pairs a SQL group expression with an aggregate: per day the
                ' quantities are summed, while per ISO week and per weekday they are averaged over
                ' order rows. An index outside 0 to 2 leaves the strings empty, the SQL fails, and
                ' the exception is logged.
                Select Case cboTrendShow.SelectedIndex
                    Case 0
                        sGrpColumn = "OrderDate"
                        sSelAlias = "Date"
                        sSelFunction = "ROUND(SUM(QuantityOrdered),1)"
                        sSelColumn = "TotalQuantity"
                    Case 1
                        sGrpColumn = "dbo.FNC_ISOWeek(OrderDate)"
                        sSelAlias = "Week"
                        sSelFunction = "ROUND(AVG(QuantityOrdered),1)"
                        sSelColumn = "AveQuantity"
                    Case 2
                        sGrpColumn = "DATEPART(dw, OrderDate)"
                        sSelAlias = "DayOfWeek"
                        sSelFunction = "ROUND(AVG(QuantityOrdered),1)"
                        sSelColumn = "AveQuantity"
                End Select

                ' Determine which orders are to be presented (order parameters for Select command)
                Dim sOrderParameters As String = ""
                ' Cases 0 and 2 restrict to the selected depot and cases 1 and 3 cover all depots;
                ' cases 0 and 1 take orders with status above 1, cases 2 and 3 only status 1.
                Select Case cboTrendOrders.SelectedIndex
                    Case 0
                        sOrderParameters = "(OrderStatus>1) AND (DepotID=" & intDepotID & " OR " & intDepotID & "=0) "
                    Case 1
                        sOrderParameters = "(OrderStatus>1)"
                    Case 2
                        sOrderParameters = "(OrderStatus=1) AND (DepotID=" & intDepotID & " OR " & intDepotID & "=0) "
                    Case 3
                        sOrderParameters = "(OrderStatus=1)"
                End Select

                ' Set up SELECT command with the parameters found above
                Dim sSelect As String = "SELECT " & sGrpColumn & " AS [" & sSelAlias & "], " & sSelFunction & " AS [" & sSelColumn & "] FROM VW_SalesOrders"

                ' Example: with intStockCodeID = 0 the text becomes "(StockCodeID = 0 OR 0 =0)",
                ' which is true for every row, so all stock codes are included. The To date goes
                ' through EndOfDate before it reaches the BETWEEN bound.
                sSelect &= " WHERE (StockCodeID = " & intStockCodeID & " OR " & intStockCodeID & " =0) AND (QuantityOrdered>0) AND (OrderDate BETWEEN " & SQLDate(dtpTrendFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTrendTo.Value), True) & ") AND " & sOrderParameters
                ' The grouping expression is repeated rather than its alias, because SQL Server
                ' does not accept a select alias in GROUP BY.
                sSelect &= " GROUP BY " & sGrpColumn & " ORDER BY " & sGrpColumn


                ' Use the select command to determine the table and the column names
                dbReader = PMdb.OpenDataReader(sSelect)

                ' The first added row becomes the header once Rows.Fixed is set to 1. Column Name
                ' keeps the raw SQL alias, while Caption gets the localized text.
                .Cols.Count = dbReader.FieldCount
                Dim flxRow As C1.Win.C1FlexGrid.Row = .Rows.Add
                Dim intFld As Integer
                For intFld = 0 To dbReader.FieldCount - 1
                    flxRow.Item(intFld) = myCaptions.ReadDBCaption(dbReader.GetName(intFld))
                    .Cols(intFld).Caption = flxRow.Item(intFld)
                    .Cols(intFld).Name = dbReader.GetName(intFld)
                Next
                .Rows.Fixed = 1

                ' Option Strict Off lets the Object values below be compared late-bound with a
                ' Date or an Integer.
                If dbReader.HasRows Then
                    While dbReader.Read
                        flxRow = .Rows.Add
                        For intFld = 0 To dbReader.FieldCount - 1
                            flxRow.Item(intFld) = dbReader(intFld)
                            If intFld = 0 Then
                                Dim blnIsToday As Boolean = False
                                Select Case cboTrendShow.SelectedIndex
                                    Case 0
                                        ' The row whose group matches today is bolded: the same
                                        ' date, the ISO week from FNC_ISOWeek against GetWeekNo,
                                        ' or the DATEPART weekday against the VB weekday.
                                        If dbReader(intFld) = Date.Today Then blnIsToday = True
                                    Case 1
                                        If dbReader(intFld) = GetWeekNo(Date.Today) Then blnIsToday = True
                                    Case 2
                                        If dbReader(intFld) = DatePart(DateInterval.Weekday, Date.Today) Then blnIsToday = True
                                End Select
                                If blnIsToday Then flxRow.Style = .Styles("NormalBold")
                            End If
                        Next
                    End While
                    ' Scrolls the grid so the first data row, just under the header, is shown.
                    .TopRow = 1
                End If
                .AutoSizeCols()
            End With

        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmSalesForecast FillTrendsGrid SqlException", eErrorLevel.SQLErrors)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSalesForecast FillTrendsGrid", eErrorLevel.SQLErrors)
        Finally
            If Not dbReader Is Nothing Then
                If Not dbReader.IsClosed Then
                    dbReader.Close()
                End If
            End If
            flexTrends.Redraw = True
            ' Runs even after a failure, so the chart never keeps data from an earlier selection.
            FillTrendsChart()
        End Try

        Hourglass(False)
    End Sub

    ''' <summary>
    ''' The X axis uses row positions 1..n with column 0 text as labels, and Y plots column 1. The
    ''' chart therefore depends on the grid's column order.
    ''' </summary>
    Private Sub FillTrendsChart()
        ' chart must only be filled after FillTrendsGrid
        Try
            With chart
                .Repaint = False
                .Reset()
                .BackColor = Color.White
                .ChartGroups.Group0.ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
                .ChartGroups.Group0.Stacked = True
                .Font = flexTrends.Font
                ' At least a header plus one data row and two columns are needed; otherwise the
                ' chart is left reset and empty.
                If flexTrends.Rows.Count > 1 And flexTrends.Cols.Count > 1 Then
                    Dim intRow As Integer
                    With .ChartArea.AxisX

                        .ValueLabels.Clear()
                        .Font = chart.Font
                        .Text = flexTrends.Cols(0).Caption

                        For intRow = 1 To flexTrends.Rows.Count - 1
                            Dim sVal As String = flexTrends(intRow, 0).ToString
                            ' Long group values are cut to their first five characters, e.g.
                            ' "123456" is shown as "12345".
                            If sVal.Length > 5 Then sVal = sVal.Substring(0, 5)
                            .ValueLabels.Add(intRow, sVal)
                        Next

                        .AnnoMethod = C1.Win.C1Chart.AnnotationMethodEnum.ValueLabels
                        .AnnotationRotation = 90

                    End With

                    Dim ChartData As New C1.Win.C1Chart.ChartDataSeries
                    ChartData.Label = flexTrends.Cols(1).Caption

                    With .ChartArea.AxisY
                        .Text = flexTrends.Cols(1).Caption
                        .Font = chart.Font
                    End With

                    ' fill ChartData with points
                    Dim lngX(0 To intRow - 2) As Long
                    ' After the label loop intRow equals Rows.Count, so both arrays run from 0 to
                    ' Rows.Count-2, one slot per data row. Example: a header plus 3 rows gives
                    ' intRow = 4 and indexes 0..2.
                    Dim sngY(0 To intRow - 2) As Single
                    For intRow = 1 To flexTrends.Rows.Count - 1
                        lngX(intRow - 1) = intRow
                        ' The cell is converted late-bound to Single; a value that cannot convert
                        ' throws, and the Catch below logs it.
                        sngY(intRow - 1) = flexTrends(intRow, 1)
                    Next

                    ChartData.X.CopyDataIn(lngX)
                    ChartData.Y.CopyDataIn(sngY)

                    ' set ChartData line properties
                    Dim myLStyle As New C1.Win.C1Chart.ChartLineStyle
                    With myLStyle
                        .Color = Color.Red
                        .Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
                        .Thickness = 2
                    End With
                    ' One red solid line, with dot symbols in the same colour, is the only series
                    ' in Group0.
                    ChartData.LineStyle = myLStyle
                    Dim myPStyle As New C1.Win.C1Chart.ChartSymbolStyle
                    With myPStyle
                        .Color = myLStyle.Color
                        .Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
                        .Size = 4
                    End With
                    ChartData.SymbolStyle = myPStyle

                    ' add point series to chart
                    .ChartGroups.Group0.ChartData.SeriesList.Add(ChartData)
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSalesForecast FillTrendsChart")
        Finally
            ' Repaint is turned back on even if building the chart throws.
            chart.Repaint = True
        End Try

    End Sub

    Private Sub chart_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Resize
        ' Keeps the plot area covering the whole control whenever the chart is resized.
        chart.ChartArea.Location = New Point(0, 0)
        chart.ChartArea.Size = chart.Size
    End Sub

    Private Sub flexTrends_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexTrends.DoubleClick
        Try

            Dim sngQuantity As Single = 0

            ' Row 0 is the header, so only data rows supply a quantity.
            If flexTrends.Row > 0 Then
                ' determine the quantity represented by the row selected in flexTrends
                sngQuantity = NullToZero(flexTrends(flexTrends.Row, 1), 0.0F)
            End If

            ' Zero, null and negative quantities leave the forecast untouched.
            If sngQuantity > 0 Then
                With flexForecast
                    ' update the corresponding cell in the flexForecast
                    If .Row >= .Rows.Fixed And .Col >= .Cols.Frozen Then
                        ' When the cursor is on UnitCost, the quantity goes into the column just
                        ' to its left instead.
                        If .Cols(.Col).Name = "UnitCost" Then
                            .Item(.Row, .Col - 1) = sngQuantity
                            UpdateData(.Row, .Col - 1, True)
                        Else
                            .Item(.Row, .Col) = sngQuantity
                            UpdateData(.Row, .Col, True)
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSalesForecast flexTrends_DoubleClick", eErrorLevel.Warnings)
        End Try
    End Sub


    Private Sub flexForecast_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexForecast.DoubleClick
        With flexForecast
            ' The cell under the mouse is used, not the current cursor cell, so the dialog matches
            ' what was double-clicked.
            Dim intRow As Integer = .MouseRow
            Dim intCol As Integer = .MouseCol

            If intRow >= .Rows.Fixed And intCol = .Cols("AdjustMix").Index Then
                ' The dialog opens only for cells that currently show an image.
                If Not .GetCellImage(intRow, intCol) Is Nothing Then
                    Dim frmMix As New frmStockCodeMixAdmin

                    frmMix.FinalStockCodeID = .Item(intRow, "StockCodeID")
                    Dim intCustomerID As Integer
                    ' Unless exactly one customer is checked, 0 is passed instead of a single
                    ' customer ID.
                    If lstCustomers.CheckedItems.Count <> 1 Then
                        intCustomerID = 0
                    Else
                        Dim mySelectedCustomer As ListViewItemID = CType(lstCustomers.CheckedItems(0), ListViewItemID)
                        intCustomerID = mySelectedCustomer.ID
                    End If
                    frmMix.CustomerID = intCustomerID
                    ' The mix dialog receives the main forecast From date, not the trend date
                    ' range.
                    frmMix.CurrentDate = dtpFrom.Value
                    frmMix.ShowDialog()
                    ' A form shown with ShowDialog is not disposed when it closes, so it is
                    ' disposed here explicitly.
                    frmMix.Dispose()

                End If
            End If
        End With
    End Sub

End Class
