' Builds a forecast-against-actual grid for the checked customers and draws up to three of its
' figures as a chart. The week and year combos set a date range whose start and end are saved as
' day offsets from today. FillGrid turns that range into one block of fourteen columns per week or
' month, plus a trailing totals block. It fills the blocks from three stored procedures, one row
' per stock and customer pair, then derives totals, costs, subtotals and uptake percentages.
' RefreshChart runs after every FillGrid and reads the first data row of each period block. The
' blnIsLoading flag is set during Load and by LimitWeeks, and while it is set the combo handlers
' and FillGrid ignore programmatic selections.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.StringFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports System.Data.SqlClient
Public Class frmForecastvActual

    ''' <summary>
    ''' Describes one chart series chosen in RefreshChart. Title is the text after the semicolon in
    ''' the checkbox tag, ColumnID is the offset added to each block's first column, and Visible
    ''' says whether that slot (first, second or third checked box) is in use.
    ''' </summary>
    Public Structure SeriesDetails
        Dim Title As String
        Dim ColumnID As Integer
        Dim Visible As Boolean
    End Structure

    '---Boolean flag used by Filter controls to avoid untimely activation
    '   of their event handlers during initial data load.
    Dim blnIsLoading As Boolean = False
    ''' <summary>
    ''' Start and end of the reported range. Load derives them from the saved day offsets, and the
    ''' combo handlers from the start of the selected week. FillGrid widens them to whole weeks or
    ''' months before passing them to the stored procedures and the chart header.
    ''' </summary>
    Dim dteFrom As Date
    Dim dteTo As Date
    ''' <summary>
    ''' Decimals used by NumberFormat for every quantity column except the two uptake percentages,
    ''' which always use none.
    ''' </summary>
    Dim StockQuantityDecimals As Integer

    ''' <summary>
    ''' Width of one period block. Columns 0 to 5 hold IDs and headings, each week or month then
    ''' takes this many columns, and one more block of the same width holds totals. Load also uses
    ''' this value as the default end offset in days.
    ''' </summary>
    Const iWeekMonthCols As Integer = 14

    ''' <summary>
    ''' Offsets of each figure inside a period block, added to the block's first column. Offsets
    ''' above iActualCol are the customer-stock figures and the two uptake percentages, shown only
    ''' when chkShowCustomerStocks is checked. Elsewhere iDemandCol is also used as the absolute
    ''' column 0, and iAvailUptakeCol as the month-count limit.
    ''' </summary>
    Const iDemandCol As Integer = 0
    Const iProgrammedCost As Integer = 1
    Const iAvailableCol As Integer = 2
    Const iPriceCol As Integer = 3
    Const iTotalCostCol As Integer = 4
    Const iTotalAcceptedCostCol As Integer = 5
    Const iProvisionalCol As Integer = 6
    Const iActualCol As Integer = 7
    Const iDispatchedCol As Integer = 8
    Const iAcceptedCol As Integer = 9
    Const iRejectedCol As Integer = 10
    Const iASTYAcceptedCol As Integer = 11
    Const iDemandUptakeCol As Integer = 12
    Const iAvailUptakeCol As Integer = 13

    ''' <summary>
    ''' Number of period blocks for the current range, set by FillGrid; the grid has one more block
    ''' than this, for totals.
    ''' </summary>
    Dim iWeekMonthCount As Integer

    ''' <summary>
    ''' Sets up the filters, grid styles and customer list; the grid itself stays empty until
    ''' btnFillGrid runs FillGrid. blnIsLoading is held True throughout, so selecting combo items
    ''' here neither saves settings nor rebuilds anything.
    ''' </summary>
    Private Sub frmForecastvActual_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objCmd As SqlClient.SqlCommand
        Dim objDR As SqlClient.SqlDataReader
        Dim iCol As Integer

        Dim sWeekNo As String
        Dim iWeekNo As Integer
        Dim sSQL As String
        Dim cbxDemand As CheckedListBox
        Dim oItem As SystemClasses.ListViewItemID
        Dim cboGroupBy As RentaRio.FlatComboBox
        Dim CellStyle As CellStyle

        Try
            Call AppGlobals.InitialiseModule()

            blnIsLoading = True

            ' First run: the saved window defaults to today through 14 days ahead. The values are
            ' day offsets from today, so the window moves forward with the calendar rather than
            ' staying on fixed dates.
            If (SystemGlobals.mySettings.OptionValue("SalesForecastToDays") Is Nothing) Then
                SystemGlobals.mySettings.OptionValue("SalesForecastToDays") = CStr(iWeekMonthCols)
                SystemGlobals.mySettings.OptionValue("SalesForecastFromDays") = CStr(0)
                SystemGlobals.mySettings.SaveNow()
            End If

            StockQuantityDecimals = AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.StockQuantityDecimals)

            flexForecast.AllowSorting = AllowSortingEnum.SingleColumn


            '*** Start of Population of Combo-Boxes. ***

            '---Chart type combobox...
            With cboChartType
                ' The last argument becomes the item's ID. RefreshChart casts the chosen item's ID
                ' directly to the chart type enum, so these numbers must stay matched to that
                ' enum.
                .Items.Add(New RentaRio.FlatComboBoxItem("XYPlot", "", "", "", 0))
                .Items.Add(New RentaRio.FlatComboBoxItem("Area", "", "", "", 3))
                .Items.Add(New RentaRio.FlatComboBoxItem("Bar", "", "", "", 2))
                .Items.Add(New RentaRio.FlatComboBoxItem("Pie", "", "", "", 1))
                .SelectedIndex = 0
            End With

            '---WeekFrom/WeekTo combobox items...
            cboWeekFrom.Items.Clear()
            cboWeekTo.Items.Clear()
            ' Week items carry IDs 1 to 52. FillGrid, LimitWeeks and the handlers pass the week ID
            ' and year ID together to GetDate to get the week's start date.
            For iWeekNo = 1 To 52
                sWeekNo = CStr(iWeekNo)
                cboWeekFrom.Items.Add(New RentaRio.FlatComboBoxItem(sWeekNo, "", "", "", iWeekNo)) ' For AS months may not begin at week 1 or even at start of month.
                cboWeekTo.Items.Add(New RentaRio.FlatComboBoxItem(sWeekNo, "", "", "", iWeekNo)) ' For AS months may not end at week 52 or even at end of month.
            Next

            '---Year From/Year To combobox items...
            For iWeekNo = (Year(Now()) - 10) To (Year(Now()) + 3)
                sWeekNo = CStr(iWeekNo)
                cboYearFrom.Items.Add(New RentaRio.FlatComboBoxItem(sWeekNo, "", "", "", iWeekNo)) ' Do NOT translate!
                cboYearTo.Items.Add(New RentaRio.FlatComboBoxItem(sWeekNo, "", "", "", iWeekNo)) ' Do NOT translate!
            Next

            '---WeekFrom/WeekTo...
            dteFrom = DateAdd(DateInterval.Day, CInt(SystemGlobals.mySettings.OptionValue("SalesForecastFromDays")), Today)
            dteTo = DateAdd(DateInterval.Day, CInt(SystemGlobals.mySettings.OptionValue("SalesForecastToDays")), Today)

            Call SelectComboItem(cboWeekFrom, GetWeekNo(dteFrom), True)
            Call SelectComboItem(cboYearFrom, Year(dteFrom), True)
            Call SelectComboItem(cboWeekTo, GetWeekNo(dteTo), True)
            Call SelectComboItem(cboYearTo, Year(dteTo), True)

            Call FormatGrid(flexForecast, True, False, True)

            flexForecast.AllowEditing = False

            ' Adds three styles named by QAScoreText for indexes 1 to 3, each using the matching
            ' QAScoreColour as its text colour.
            For iCol = 1 To 3

                '---Create a new Cell style incorporating calculated fields
                CellStyle = flexForecast.Styles.Add(QAScoreText(iCol), "Normal") ' Do NOT translate.

                '---Set the desired colour of text.
                CellStyle.ForeColor = QAScoreColour(iCol)

            Next

            ' Each customer becomes an unchecked list item holding its ID and display text.
            ' FillGrid copies the checked ones into TEMP_Selected, and RefreshChart joins their
            ' text into the chart header.
            sSQL = "SELECT CustomerID, DisplayText FROM VW_Customer ORDER BY CustomerName"
            objDR = Nothing

            objCmd = New SqlClient.SqlCommand(sSQL, SystemGlobals.PMdb.cnn)

            ' The reader is closed before any other command runs on the same connection object.
            objDR = objCmd.ExecuteReader()

            cbxDemand = Me.lstCustomers

            cbxDemand.Items.Clear()

            If Not objDR.HasRows Then
                '---Do not attempt to populate.
            Else
                '---The query returned a data set in objDR.
                '   Set the initial conditions in the listbox.
                cbxDemand.BeginUpdate()

                Do While objDR.Read
                    oItem = New SystemClasses.ListViewItemID()

                    oItem.Text = objDR("DisplayText")
                    oItem.ID = objDR("CustomerID")

                    cbxDemand.Items.Add(oItem, False)

                Loop

                cbxDemand.EndUpdate()
            End If

            cbxDemand = Nothing

            objDR.Close()

            '---Group By Option...
            cboGroupBy = Me.cboGroupBy

            With cboGroupBy
                ' Item IDs 0 to 3 drive the Select Case in FillGrid that places the stock, group,
                ' sub-group and customer columns.
                .Items.Add(New RentaRio.FlatComboBoxItem(SystemGlobals.myCaptions.ReadDBCaption("StockCode"), "", "", "", 0))
                .Items.Add(New RentaRio.FlatComboBoxItem(SystemGlobals.myCaptions.ReadDBCaption("StockCodeGroup"), "", "", "", 1))
                .Items.Add(New RentaRio.FlatComboBoxItem(SystemGlobals.myCaptions.ReadDBCaption("StockCodeSubGroup"), "", "", "", 2))
                .Items.Add(New RentaRio.FlatComboBoxItem(SystemGlobals.myCaptions.ReadDBCaption("CustomerName"), "", "", "", 3))
                .SelectedIndex = 0
            End With

            cboGroupBy = Nothing

            With Me.flexForecast
                ' Bold styles for the uptake percentages: red below 50, amber below 80 and green
                ' otherwise, using QAScoreColour 3, 2 and 1.
                CellStyle = .Styles.Add("PercRed", .Styles.Normal)
                CellStyle.ForeColor = QAScoreColour(3)
                CellStyle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
                CellStyle = .Styles.Add("PercAmber", .Styles.Normal)
                CellStyle.ForeColor = QAScoreColour(2)
                CellStyle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
                CellStyle = .Styles.Add("PercGreen", .Styles.Normal)
                CellStyle.ForeColor = QAScoreColour(1)
                CellStyle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
            End With

            ' Cleared only after every combo has been filled and selected, so the change handlers
            ' that fired meanwhile returned without saving.
            blnIsLoading = False

            Exit Sub


        Catch ex As System.Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmForecastvActual_Load", eErrorLevel.FATAL_ERROR, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns GetWeekStart for the given week and year IDs; both parameters are untyped and so
    ''' arrive as Object. A negative year leaves without setting a return value, so the result is
    ''' the default Date, midnight on 1 January of year 1.
    ''' </summary>
    Private Function GetDate(ByVal iWeek, ByVal iYear) As Date

        If iYear < 0 Then
            Exit Function
        Else
            Return GetWeekStart(iWeek, iYear)
        End If

    End Function

    ''' <summary>
    ''' Each of the four week and year handlers runs LimitWeeks first, so an end more than 52 weeks
    ''' after the start is pulled back before anything is saved. The saved offset is the day count
    ''' from today to the start of the chosen week. For example, a week starting 10 days ago is
    ''' saved as -10, and next time Load selects the week containing today minus 10 days.
    ''' </summary>
    Private Sub cboWeekFrom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboWeekFrom.SelectedIndexChanged

        '---Do nothing if Filter controls are being initialised.
        If blnIsLoading Then Exit Sub

        Call LimitWeeks()

        SystemGlobals.mySettings.OptionValue("SalesForecastFromDays") = DateDiff(DateInterval.Day, Today, GetDate(cboWeekFrom.ID, cboYearFrom.ID))
        SystemGlobals.mySettings.SaveNow()

        dteFrom = GetDate(cboWeekFrom.ID, cboYearFrom.ID)

    End Sub

    ''' <summary>
    ''' Handles the end of the range in the same way. LimitWeeks may have reset the To combos, so
    ''' the saved offset and dteTo reflect the adjusted week, not necessarily the one the user
    ''' picked.
    ''' </summary>
    Private Sub cboWeekTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboWeekTo.SelectedIndexChanged

        '---Do nothing if Filter controls are being initialised.
        If blnIsLoading Then Exit Sub

        Call LimitWeeks()

        SystemGlobals.mySettings.OptionValue("SalesForecastToDays") = DateDiff(DateInterval.Day, Today, GetDate(cboWeekTo.ID, cboYearTo.ID))
        SystemGlobals.mySettings.SaveNow()

        dteTo = GetDate(cboWeekTo.ID, cboYearTo.ID)

    End Sub

    ''' <summary>
    ''' Changing only the year keeps the same week number and moves the start to that week in the
    ''' new year; it is saved like a week change.
    ''' </summary>
    Private Sub cboYearFrom_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboYearFrom.SelectedIndexChanged

        '---Do nothing if Filter controls are being initialised.
        If blnIsLoading Then Exit Sub

        Call LimitWeeks()

        SystemGlobals.mySettings.OptionValue("SalesForecastFromDays") = DateDiff(DateInterval.Day, Today, GetDate(cboWeekFrom.ID, cboYearFrom.ID))
        SystemGlobals.mySettings.SaveNow()

        dteFrom = GetDate(cboWeekFrom.ID, cboYearFrom.ID)

    End Sub

    Private Sub cboYearTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboYearTo.SelectedIndexChanged

        '---Do nothing if Filter controls are being initialised.
        If blnIsLoading Then Exit Sub

        Call LimitWeeks()

        SystemGlobals.mySettings.OptionValue("SalesForecastToDays") = DateDiff(DateInterval.Day, Today, GetDate(cboWeekTo.ID, cboYearTo.ID))
        SystemGlobals.mySettings.SaveNow()

        dteTo = GetDate(cboWeekTo.ID, cboYearTo.ID)

    End Sub


    ''' <summary>
    ''' Rebuilds the whole grid from the current filters, then refreshes the chart from the Finally
    ''' block. Any exit inside the Try, including the range limits and the no-customer case, still
    ''' passes through Finally, leaving the grid emptied or with headings only before the chart is
    ''' redrawn. The early return while loading comes before the Try and so skips the chart.
    ''' </summary>
    Private Sub FillGrid()
        Dim objDR As SqlClient.SqlDataReader
        Dim iCommandTimeout As Integer = 180
        Dim iCol As Integer

        Dim objCmd As SqlClient.SqlCommand
        Dim sSQL As String
        Dim dteDateRequired As Date

        Dim CustomerHdgCol As Integer
        Dim StockHdgCol As Integer
        Dim StockGroupHdgCol As Integer
        Dim StockSubGroupHdgCol As Integer
        Dim iDataColumn As Integer
        Dim nDataRow As Integer
        Dim rowData As C1.Win.C1FlexGrid.Row
        Dim rowOrderCode As C1.Win.C1FlexGrid.Row
        Dim rowCaption As C1.Win.C1FlexGrid.Row
        Dim columnRange As C1.Win.C1FlexGrid.CellRange
        Dim columnUOMRange As C1.Win.C1FlexGrid.CellRange
        Dim iValue As Integer
        Dim iWeekMonth As Integer
        Dim dteDay As Date

        If blnIsLoading Then Exit Sub

        flexForecast.Rows.Count = 0

        objDR = Nothing

        Try

            dteFrom = GetDate(cboWeekFrom.ID, cboYearFrom.ID)
            dteTo = GetDate(cboWeekTo.ID, cboYearTo.ID)

            ' Week mode: one block per week from the start week to the end week inclusive, counted
            ' in Sunday-based weeks. A count above 53 ends the fill; LimitWeeks keeps the combos
            ' at most 52 weeks apart, which gives at most 53 blocks. The end date is then moved
            ' six days on, to the last day of its week.
            If cboShowByWeek.Checked = True Then
                iWeekMonthCount = 1 + DateDiff(DateInterval.WeekOfYear, GetDate(cboWeekFrom.ID, cboYearFrom.ID), GetDate(cboWeekTo.ID, cboYearTo.ID), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If iWeekMonthCount > 53 Then
                    Exit Sub
                End If
                dteTo = DateAdd(DateInterval.Day, 6, dteTo)
            Else
                ' Month mode: the start snaps to the first of its month and the count is inclusive
                ' months, so 20 January to 5 April gives 1 + 3 = 4 blocks. More than 13 months
                ' ends the fill. The end becomes the last day of its month: 5 April becomes 1
                ' April, then 1 May, then 30 April.
                dteFrom = DateSerial(dteFrom.Year, dteFrom.Month, 1)
                iWeekMonthCount = 1 + DateDiff(DateInterval.Month, dteFrom, GetDate(cboWeekTo.ID, cboYearTo.ID), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                If iWeekMonthCount > iAvailUptakeCol Then
                    Exit Sub
                End If
                dteTo = DateSerial(dteTo.Year, dteTo.Month, 1)
                dteTo = DateAdd(DateInterval.Month, 1, dteTo)
                dteTo = DateAdd(DateInterval.Day, -1, dteTo)
            End If
            Call Hourglass(True)

            With flexForecast
                .SelectionMode = SelectionModeEnum.CellRange
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The grid has six leading columns, one block per period and one totals block. For
                ' example, 4 weeks give 6 + 4 × 14 + 14 = 76 columns, with blocks starting at 6,
                ' 20, 34 and 48 and totals at 62.
                .Cols.Count = (iWeekMonthCount * iWeekMonthCols) + 6 + iWeekMonthCols
                .AllowMerging = AllowMergingEnum.FixedOnly

                '---Grid column Headings...
                rowCaption = .Rows.Add
                rowCaption.AllowMerging = True
                rowCaption.TextAlignFixed = TextAlignEnum.CenterCenter
                rowOrderCode = .Rows.Add
                rowOrderCode.AllowMerging = True
                rowOrderCode.TextAlignFixed = TextAlignEnum.CenterCenter

                ' In summary mode only the totals block is visible, and it has no commencing date,
                ' so the date row is hidden.
                rowOrderCode.Visible = Not chkShowSummaries.Checked
                .Cols(5).TextAlignFixed = TextAlignEnum.RightCenter
                rowData = .Rows.Add
                If cboShowByWeek.Checked = True Then
                    rowCaption(5) = SystemGlobals.myCaptions.ReadCaption(59) ' "Week Commencing"
                    rowOrderCode(5) = SystemGlobals.myCaptions.ReadCaption(62) ' "Week"
                Else
                    rowCaption(5) = "Month" ' Do NOT translate!
                    rowOrderCode(5) = "Month Commencing" ' Do NOT translate!
                End If

                ' Chooses where the six leading columns go. Each heading column sits directly
                ' after a hidden column holding its ID, and the readers below match rows on those
                ' ID columns. With Stock Code grouping, for example, stock ID is column 0, stock
                ' code 1, customer ID 2 and customer name 3, while group and sub-group are hidden
                ' in 4 and 5. With group or sub-group grouping that text goes to visible column 0,
                ' which later decides the tree and subtotal column.
                Select Case cboGroupBy.ID()


                    Case 0 '---Stock Code
                        CustomerHdgCol = 3
                        StockHdgCol = 1
                        StockGroupHdgCol = 4
                        .Cols(StockGroupHdgCol).Visible = False ' Note that the collection's items have a base index of 1.
                        StockSubGroupHdgCol = 5
                        .Cols(StockSubGroupHdgCol).Visible = False

                    Case 1 '---Stock Code Group
                        StockGroupHdgCol = 0
                        StockHdgCol = 2
                        CustomerHdgCol = 4
                        StockSubGroupHdgCol = 5
                        .Cols(StockSubGroupHdgCol).Visible = False ' Note that the collection's items have a base index of 1.

                    Case 2 '---Stock Code Sub-Group
                        StockSubGroupHdgCol = 0
                        StockHdgCol = 2
                        CustomerHdgCol = 4
                        StockGroupHdgCol = 5
                        .Cols(StockGroupHdgCol).Visible = False ' Note that the collection's items have a base index of 1.

                    Case 3 '---Customer
                        CustomerHdgCol = 1
                        StockHdgCol = 3
                        StockGroupHdgCol = 4
                        .Cols(StockGroupHdgCol).Visible = False ' Note that the collection's items have a base index of 1.
                        StockSubGroupHdgCol = 5
                        .Cols(StockSubGroupHdgCol).Visible = False

                End Select

                rowData(StockHdgCol) = SystemGlobals.myCaptions.ReadDBCaption("StockCode") ' "Stock Code"
                rowData(CustomerHdgCol) = SystemGlobals.myCaptions.ReadDBCaption("CustomerName")
                rowData(StockGroupHdgCol) = SystemGlobals.myCaptions.ReadDBCaption("StockCodeGroup")
                rowData(StockSubGroupHdgCol) = SystemGlobals.myCaptions.ReadDBCaption("StockCodeSubGroup")

                ' Hide the first stock column. This is the 'ID' column.
                .Cols(StockHdgCol - 1).Visible = False

                ' Hide the first customer column. This is the 'ID' column.
                .Cols(CustomerHdgCol - 1).Visible = False

                ' Runs one more time than the period count, and the final pass sets up the totals
                ' block. The period date is the start week plus whole weeks, or the snapped start
                ' month plus whole months.
                For iWeekMonth = 0 To iWeekMonthCount
                    If cboShowByWeek.Checked = True Then
                        dteDay = DateAdd(DateInterval.Day, iWeekMonth * 7, GetDate(cboWeekFrom.ID, cboYearFrom.ID))
                    Else
                        dteDay = DateAdd(DateInterval.Month, iWeekMonth, dteFrom)
                    End If

                    '---Week commencing/Month commencing headings.
                    iCol = 6 + ((iWeekMonth) * iWeekMonthCols)
                    columnRange = .GetCellRange(0, iCol, 0, iCol + iWeekMonthCols - 1)
                    columnUOMRange = .GetCellRange(1, iCol, 1, iCol + iWeekMonthCols - 1)
                    ' Row 0 shows the period number and keeps it in UserData for the chart's x
                    ' axis. Numbers above 52 are shown less 52 but stored unwrapped, so the axis
                    ' keeps rising across a year end: starting at week 50, the fifth block shows 2
                    ' and stores 54. In month mode the number is Month(dteFrom) plus the index
                    ' with the same 52 limit, so a range starting in November shows 11, 12, 13 and
                    ' so on.
                    If cboShowByWeek.Checked = True Then
                        iValue = cboWeekFrom.ID + iWeekMonth
                    Else
                        iValue = Month(dteFrom) + iWeekMonth
                    End If
                    ' The totals block gets the text Totals in row 0 and no date in row 1.
                    ' RefreshChart skips this block because that text is not numeric.
                    If Not iWeekMonth = iWeekMonthCount Then
                        If iValue > 52 Then
                            columnRange.Data = iValue - 52
                            columnRange.UserData = iValue
                        Else
                            columnRange.Data = iValue
                            columnRange.UserData = iValue
                        End If
                        ' Row 1 holds the commencing date as a Date, and the reader loops compare
                        ' each record's date against it to find its block.
                        columnUOMRange.Data = dteDay
                    Else
                        columnRange.Data = "Totals"
                    End If

                    rowData(iCol + iDemandCol) = SystemGlobals.myCaptions.ReadCaption(61) ' "Demand (Kg)"
                    rowData(iCol + iAvailableCol) = SystemGlobals.myCaptions.ReadCaption(89) ' "Available (Kg)"
                    rowData(iCol + iProgrammedCost) = "Programmed Cost"
                    rowData(iCol + iPriceCol) = "Price"
                    rowData(iCol + iTotalCostCol) = "Total Confirmed Cost"
                    rowData(iCol + iTotalAcceptedCostCol) = "Total Accepted Cost"
                    rowData(iCol + iProvisionalCol) = SystemGlobals.myCaptions.ReadCaption(138)
                    rowData(iCol + iActualCol) = SystemGlobals.myCaptions.ReadCaption(139)
                    rowData(iCol + iDispatchedCol) = SystemGlobals.myCaptions.ReadCaption(214)
                    rowData(iCol + iAcceptedCol) = SystemGlobals.myCaptions.ReadCaption(209)
                    rowData(iCol + iRejectedCol) = SystemGlobals.myCaptions.ReadCaption(210)
                    rowData(iCol + iASTYAcceptedCol) = SystemGlobals.myCaptions.ReadCaption(211)
                    rowData(iCol + iDemandUptakeCol) = SystemGlobals.myCaptions.ReadCaption(212) ' "Demand Uptake%"
                    rowData(iCol + iAvailUptakeCol) = SystemGlobals.myCaptions.ReadCaption(213) ' "Avail Uptake%"

                    ' All figure columns are Decimal. Offsets above iActualCol show only with
                    ' customer stocks. Summary mode then hides every period block, overriding the
                    ' stocks setting.
                    For iDataColumn = iCol To iCol + iWeekMonthCols - 1
                        .Cols(iDataColumn).DataType = GetType(System.Decimal)
                        If iDataColumn - iCol = iDemandUptakeCol Or iDataColumn - iCol = iAvailUptakeCol Then
                            .Cols(iDataColumn).Format = NumberFormat(0)
                        Else
                            .Cols(iDataColumn).Format = NumberFormat(StockQuantityDecimals)
                        End If
                        .Cols(iDataColumn).TextAlignFixed = TextAlignEnum.CenterCenter
                        If iDataColumn - iCol > iActualCol Then
                            .Cols(iDataColumn).Visible = chkShowCustomerStocks.Checked
                        End If
                        If chkShowSummaries.Checked = True Then
                            .Cols(iDataColumn).Visible = False
                        End If
                    Next

                Next


                '---Define Data values for the last columns.
                For iCol = .Cols.Count - 1 To .Cols.Count - iWeekMonthCols Step -1
                    If iCol > .Cols.Count - iWeekMonthCols + iActualCol Then
                        .Cols(iCol).Visible = (chkShowCustomerStocks.Checked And chkShowSummaries.Checked)
                    Else
                        .Cols(iCol).Visible = chkShowSummaries.Checked
                    End If
                    .Cols(iCol).AllowSorting = True
                Next

                ' Do not allow these columns to be moved - may hamper the population subroutine.
                .Cols.Frozen = 6

                ' Rows 0 to 2 become fixed, so data rows start at 3; the row scans, totals and
                ' chart all rely on this.
                .Rows.Fixed = 3

                ' With no customer checked, the grid keeps its headings and no query runs; the
                ' jump leaves through Finally, which still refreshes the chart.
                If lstCustomers.CheckedItems.Count < 1 Then
                    GoTo OnExit
                End If

                ' The checked customers reach the server through TEMP_Selected, after this user's
                ' earlier rows are cleared. The procedure calls below pass only @UserID and the
                ' dates, not the customer list.
                sSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"

                objCmd = New SqlClient.SqlCommand(sSQL, SystemGlobals.PMdb.cnn)
                objCmd.Parameters.AddWithValue("@UserID", gUserID)
                objCmd.ExecuteNonQuery()

                sSQL = "INSERT INTO TEMP_Selected (SelectedID,SelectedText, UserID)" &
                    " VALUES (@CustomerID, @CustomerName, @UserID)"


                ' Inserts one row per checked customer, each on a fresh command with its own
                ' parameters.
                For Each oItem As SystemClasses.ListViewItemID In lstCustomers.CheckedItems
                    objCmd = New SqlClient.SqlCommand(sSQL, SystemGlobals.PMdb.cnn)
                    objCmd.CommandText = sSQL
                    objCmd.Parameters.AddWithValue("@CustomerID", oItem.ID)
                    objCmd.Parameters.AddWithValue("@CustomerName", oItem.Text)
                    objCmd.Parameters.AddWithValue("@UserID", gUserID)
                    objCmd.ExecuteNonQuery()
                Next


                '---Demand Forecast...
                objCmd = New SqlClient.SqlCommand
                With objCmd
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandTimeout = iCommandTimeout
                    ' Week and month modes use different procedures; both receive the widened
                    ' dteFrom and dteTo.
                    If cboShowByWeek.Checked = True Then
                        .CommandText = "QRY_DemandForecastWeek" ' Do NOT translate!
                    Else
                        .CommandText = "QRY_DemandForecastMonth" ' Do NOT translate!
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateFrom", dteFrom))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateTo", dteTo))
                End With

                objDR = objCmd.ExecuteReader

                If objDR.HasRows Then

                    ' All three result sets share one row per stock and customer pair. The hidden
                    ' ID columns are scanned for a match, and a new row is added only if none is
                    ' found; each lookup scans every data row added so far.
                    Do While objDR.Read()

                        rowData = Nothing
                        If flexForecast.Rows.Count > flexForecast.Rows.Fixed Then
                            For nDataRow = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1
                                If ((flexForecast.GetData(nDataRow, StockHdgCol - 1) = objDR("StockCodeID")) And
                                (flexForecast.GetData(nDataRow, CustomerHdgCol - 1) = objDR("CustomerID"))) Then
                                    rowData = flexForecast.Rows(nDataRow)
                                    Exit For
                                End If
                            Next
                        End If
                        If rowData Is Nothing Then
                            rowData = flexForecast.Rows.Add()
                            rowData(StockHdgCol - 1) = objDR("StockCodeID")
                            rowData(StockHdgCol) = objDR("StockCode")
                            rowData(CustomerHdgCol - 1) = objDR("CustomerID")
                            rowData(CustomerHdgCol) = objDR("CustomerName")
                            rowData(StockGroupHdgCol) = objDR("StockCodeGroup")
                            rowData(StockSubGroupHdgCol) = objDR("StockCodeSubGroup")
                        End If


                        ' Blocks are tried in column order. A forecast lands in a block when
                        ' DateRequired lies within the seven days from the block's commencing
                        ' date, in either mode. Once DateRequired is before a block's start, every
                        ' later block starts later still, so the scan stops. Values are assigned,
                        ' not added, so a later reader row for the same pair and block replaces an
                        ' earlier one.
                        dteDateRequired = objDR("DateRequired")

                        For iCol = .Cols.Frozen To (.Cols.Count - 1) Step iWeekMonthCols
                            If (.GetData(1, iCol) <= dteDateRequired) And
                            (DateAdd(DateInterval.Day, 6, CDate(.GetData(1, iCol))) >= dteDateRequired) Then
                                rowData(iCol + iDemandCol) = objDR("TotalQuantity")
                                rowData(iCol + iAvailableCol) = objDR("TotalAvailable")
                            Else
                                If dteDateRequired < .GetData(1, iCol) Then
                                    Exit For
                                End If
                            End If

                        Next

                    Loop

                End If

                objDR.Close()

                objCmd = New SqlClient.SqlCommand

                '---Customer Orders...
                objCmd = New SqlClient.SqlCommand

                With objCmd

                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure

                    .CommandTimeout = iCommandTimeout

                    If cboShowByWeek.Checked = True Then
                        .CommandText = "QRY_SalesOrdersWeek" ' Do NOT translate!
                    Else
                        .CommandText = "QRY_SalesOrdersMonth" ' Do NOT translate!
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateFrom", dteFrom))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateTo", dteTo))
                    Debug.Print(dteFrom.ToLongDateString())
                    Debug.Print(dteTo.ToLongDateString())
                End With

                objDR = objCmd.ExecuteReader

                If objDR.HasRows Then

                    Do While objDR.Read()

                        rowData = Nothing
                        If flexForecast.Rows.Count > flexForecast.Rows.Fixed Then
                            For nDataRow = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1
                                If ((flexForecast.GetData(nDataRow, StockHdgCol - 1) = objDR("StockCodeID")) And
                                (flexForecast.GetData(nDataRow, CustomerHdgCol - 1) = objDR("CustomerID"))) Then
                                    rowData = flexForecast.Rows(nDataRow)
                                    Exit For
                                End If
                            Next
                        End If
                        If rowData Is Nothing Then
                            rowData = flexForecast.Rows.Add()
                            rowData(StockHdgCol - 1) = objDR("StockCodeID")
                            rowData(StockHdgCol) = objDR("StockCode")
                            rowData(CustomerHdgCol - 1) = objDR("CustomerID")
                            rowData(CustomerHdgCol) = objDR("CustomerName")
                            rowData(StockGroupHdgCol) = objDR("StockCodeGroup")
                            rowData(StockSubGroupHdgCol) = objDR("StockCodeSubGroup")
                        End If


                        ' Orders use each block's full period: seven days in week mode, or up to
                        ' the day before the same date next month in month mode. For example, a
                        ' block commencing 1 March takes orders dated 1 to 31 March.
                        dteDateRequired = objDR("OrderDate")

                        For iCol = .Cols.Frozen To (.Cols.Count - 1) Step iWeekMonthCols
                            If (flexForecast.GetData(1, iCol) <= dteDateRequired) And
                            ((DateAdd(DateInterval.Day, 6, CDate(flexForecast.GetData(1, iCol))) >= dteDateRequired And cboShowByWeek.Checked) Or
                            (DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, CDate(flexForecast.GetData(1, iCol)))) >= dteDateRequired And cboShowByMonth.Checked)) Then
                                ' Status 1 fills the provisional quantity. Any other status fills
                                ' the actual quantity with its total cost and unit price, and only
                                ' these feed the uptake percentages and the weighted total price.
                                If (objDR("OrderStatus") = 1) Then
                                    rowData(iCol + iProvisionalCol) = objDR("TotalOrdered")
                                Else
                                    rowData(iCol + iActualCol) = objDR("TotalOrdered")
                                    rowData(iCol + iTotalCostCol) = objDR("TotalCost")
                                    rowData(iCol + iPriceCol) = objDR("UnitPrice")

                                End If

                                ' Applies the Red style when the ordered quantity exceeds demand
                                ' (on the demand cell) or exceeds availability (on the
                                ' programmed-cost cell, offset 1). The style is applied as each
                                ' order row is read, so it reflects that row's quantity rather
                                ' than a total.
                                If rowData(iCol + iDemandCol) < NullToZero(objDR("TotalOrdered"), 0) Then .SetCellStyle(rowData.Index, iCol, "Red") ' Do NOT translate
                                If rowData(iCol + iAvailableCol) < NullToZero(objDR("TotalOrdered"), 0) Then .SetCellStyle(rowData.Index, iCol + iProgrammedCost, "Red") ' Do NOT translate
                            Else
                                If dteDateRequired < .GetData(1, iCol) Then
                                    Exit For
                                End If
                            End If

                        Next

                    Loop

                End If

                objDR.Close()


                '---Current stock holdings...
                If chkShowCustomerStocks.Checked Then

                    objCmd = New SqlClient.SqlCommand
                    With objCmd

                        .Connection = SystemGlobals.PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandTimeout = iCommandTimeout
                        If cboShowByWeek.Checked = True Then
                            .CommandText = "QRY_DemandForecast_Stocks" ' Do NOT translate!
                        Else
                            .CommandText = "QRY_DemandForecast_Stocks_ByMonth" ' Do NOT translate!
                        End If
                        .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
                        .Parameters.Add(New SqlClient.SqlParameter("@DateFrom", dteFrom))
                        .Parameters.Add(New SqlClient.SqlParameter("@DateTo", dteTo))
                    End With

                    objDR = objCmd.ExecuteReader

                    If objDR.HasRows Then

                        Do While objDR.Read()

                            rowData = Nothing
                            If flexForecast.Rows.Count > flexForecast.Rows.Fixed Then
                                For nDataRow = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1
                                    If ((flexForecast.GetData(nDataRow, StockHdgCol - 1) = objDR("StockCodeID")) And
                                    (flexForecast.GetData(nDataRow, CustomerHdgCol - 1) = objDR("CustomerID"))) Then
                                        rowData = flexForecast.Rows(nDataRow)
                                        Exit For
                                    End If
                                Next
                            End If
                            If rowData Is Nothing Then
                                rowData = flexForecast.Rows.Add()
                                rowData(StockHdgCol - 1) = objDR("StockCodeID")
                                rowData(StockHdgCol) = objDR("StockCode")
                                rowData(CustomerHdgCol - 1) = objDR("CustomerID")
                                rowData(CustomerHdgCol) = objDR("CustomerName")
                                rowData(StockGroupHdgCol) = objDR("StockCodeGroup")
                                rowData(StockSubGroupHdgCol) = objDR("StockCodeSubGroup")
                            End If


                            dteDateRequired = objDR("OrderDate")

                            For iCol = .Cols.Frozen To (.Cols.Count - 1) Step iWeekMonthCols
                                If (flexForecast.GetData(1, iCol) <= dteDateRequired) And
                                ((DateAdd(DateInterval.Day, 6, CDate(flexForecast.GetData(1, iCol))) >= dteDateRequired And cboShowByWeek.Checked) Or
                                (DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, CDate(flexForecast.GetData(1, iCol)))) >= dteDateRequired And cboShowByMonth.Checked)) Then
                                    rowData(iCol + iDispatchedCol) = objDR("QuantityDispatched")
                                    rowData(iCol + iAcceptedCol) = objDR("QuantityAccepted")
                                    rowData(iCol + iRejectedCol) = objDR("Rejected")
                                    rowData(iCol + iASTYAcceptedCol) = objDR("QuantityASTYAccepted")
                                    rowData(iCol + iTotalAcceptedCostCol) = objDR("TotalAcceptedCost")

                                Else
                                    If dteDateRequired < .GetData(1, iCol) Then
                                        Exit For
                                    End If
                                End If

                            Next

                        Loop

                    End If

                    objDR.Close()

                End If

                Dim colDemandTotal As Decimal
                ' The totals block sums each column offset across all period blocks, excluding
                ' the totals block itself. Only offsets 0 to 11 are written. The two uptake
                ' percentages are filled later from the summed quantities. The price is not
                ' summed: it is the periods' prices weighted by their demand, so that the
                ' totals' programmed cost (demand times price, below) is the sum of the periods'.
                For nDataRow = .Rows.Fixed To .Rows.Count - 1
                    rowData = flexForecast.Rows(nDataRow)
                    ' Offsets run in order from 0, so the demand total is already in the totals
                    ' block by the time the price offset, 3, divides by it. For example, demands
                    ' of 10 and 30 at prices 2 and 4 sum to 10 × 2 + 30 × 4 = 140; dividing by the
                    ' total demand of 40 gives a price of 3.5.
                    For iWeekMonth = 1 To iWeekMonthCols
                        colDemandTotal = 0
                        For iCol = .Cols.Frozen + iWeekMonth - 1 To .Cols.Count - 1 - iWeekMonthCols Step iWeekMonthCols
                            If iWeekMonth - 1 = iPriceCol Then
                                colDemandTotal += rowData(iCol - iPriceCol + iDemandCol) * rowData(iCol)
                            Else
                                colDemandTotal += rowData(iCol)
                            End If
                        Next
                        iValue = (.Cols.Count - iWeekMonthCols + iWeekMonth - 1)
                        ' Without a positive total demand the division is skipped.
                        If iWeekMonth - 1 = iPriceCol And rowData(iValue - iPriceCol + iDemandCol) > 0 Then colDemandTotal /= rowData(iValue - iPriceCol + iDemandCol)
                        If iWeekMonth < iAvailUptakeCol Then
                            rowData(iValue) = colDemandTotal
                        End If
                    Next
                Next


                ' The tree and sort key follow the grouping. Column 0 is visible only when
                ' grouping by stock group or sub-group, and rows are then sorted on columns 0 to
                ' 2. Otherwise column 0 is a hidden ID, and the sort runs on columns 1 to 3,
                ' starting from the visible stock code or customer name.
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Simple
                If .Cols(iDemandCol).Visible Then
                    .Tree.Column = 0
                    .Sort(SortFlags.Ascending, 0, 2)
                Else
                    .Tree.Column = 1
                    .Sort(SortFlags.Ascending, 1, 3)
                End If

                .AllowMerging = CType(12, AllowMergingEnum)

                ' Programmed cost is demand times price in every block, including totals, wherever
                ' demand is positive. It runs before the subtotals so that they include it. With
                ' the weighted price, the totals cell equals the sum of the periods, for example
                ' 40 × 3.5 = 140.
                For nDataRow = .Rows.Fixed To .Rows.Count - 1

                    rowData = flexForecast.Rows(nDataRow)
                    For iCol = .Cols.Frozen To .Cols.Count - 1 Step iWeekMonthCols

                        If (NullToZero(rowData(iCol + iDemandCol), 0) > 0) Then
                            rowData(iCol + iProgrammedCost) = NullToZero(rowData(iCol + iDemandCol), 0) * NullToZero(rowData(iCol + iPriceCol), 0)
                        End If

                    Next

                Next

                ' Adds a grand total row at level 0, captioned with caption 31, and level 1
                ' subtotal rows grouped on column 0 or 1 to match the tree column. Columns whose
                ' caption is the literal Price are never summed. The uptake columns are left out
                ' only when their captions from ReadCaption equal the strings tested here.
                For iCol = 6 To .Cols.Count - 1

                    If flexForecast.Rows(2)(iCol).ToString <> "Program Uptake %" And flexForecast.Rows(2)(iCol).ToString <> "Avail Uptake" And flexForecast.Rows(2)(iCol).ToString <> "Price" Then 'Do NOT TRANSLATE!
                        .Subtotal(AggregateEnum.Sum, 0, -1, iCol, SystemGlobals.myCaptions.ReadCaption(31))
                        If .Cols(iDemandCol).Visible Then
                            .Subtotal(AggregateEnum.Sum, 1, 0, iCol)
                        Else
                            .Subtotal(AggregateEnum.Sum, 1, 1, iCol)
                        End If
                    End If

                Next
                'Activate the demand and avail uptake percentages...
                For nDataRow = .Rows.Fixed To .Rows.Count - 1

                    rowData = flexForecast.Rows(nDataRow)
                    For iCol = .Cols.Frozen To .Cols.Count - 1 Step iWeekMonthCols
                        If (NullToZero(rowData(iCol + iDemandCol), 0) > 0) Then
                            rowData(iCol + iDemandUptakeCol) = (100 * NullToZero(rowData(iCol + iActualCol), 0)) / NullToZero(rowData(iCol + iDemandCol), 0)
                            If rowData(iCol + iDemandUptakeCol) < 50 Then
                                .SetCellStyle(rowData.Index, iCol + iDemandUptakeCol, "PercRed") ' Do NOT translate
                            Else
                                If rowData(iCol + iDemandUptakeCol) < 80 Then
                                    .SetCellStyle(rowData.Index, iCol + iDemandUptakeCol, "PercAmber") ' Do NOT translate
                                Else
                                    .SetCellStyle(rowData.Index, iCol + iDemandUptakeCol, "PercGreen") ' Do NOT translate
                                End If
                            End If

                        End If

                        If (NullToZero(rowData(iCol + iAvailableCol), 0) > 0) Then
                            rowData(iCol + iAvailUptakeCol) = (100 * NullToZero(rowData(iCol + iActualCol), 0)) / NullToZero(rowData(iCol + iAvailableCol), 0)
                            If rowData(iCol + iAvailUptakeCol) < 50 Then
                                .SetCellStyle(rowData.Index, iCol + iAvailUptakeCol, "PercRed") ' Do NOT translate
                            Else
                                If rowData(iCol + iAvailUptakeCol) < 80 Then
                                    .SetCellStyle(rowData.Index, iCol + iAvailUptakeCol, "PercAmber") ' Do NOT translate
                                Else
                                    .SetCellStyle(rowData.Index, iCol + iAvailUptakeCol, "PercGreen") ' Do NOT translate
                                End If
                            End If

                        End If


                    Next

                Next

                ' Every column becomes sortable, including the six leading ones; header clicks are
                ' handled in flexForecast_BeforeMouseDown.
                For iCol = 0 To .Cols.Count - 1
                    flexForecast.Cols(iCol).AllowSorting = True
                Next

                .AutoSizeCols()
                .Col = 0

            End With


            GoTo OnExit

        Catch SQLEx As SqlException

            SystemGlobals.ErrLog.WriteToErrLog(SQLEx, "frmForecastvActual FillGrid SqlException", eErrorLevel.SQL_ERROR, "", False)

            GoTo OnExit
        Catch Ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmForecastvActual FillGrid", eErrorLevel.FATAL_ERROR, "", False)

            GoTo OnExit
        Finally

            ' The chart is refreshed after every pass through the Try, whether it succeeded or
            ' not, so it reflects what the grid now holds.
            If Not objDR Is Nothing Then
                If Not objDR.IsClosed Then objDR.Close()
            End If
            flexForecast.Redraw = True
            Call Hourglass(False)

            Call RefreshChart()

        End Try

OnExit:

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Both buttons share this handler, which checks the sender's name, so any button other than
    ''' btnSelectAll clears every item.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearAll.Click, btnSelectAll.Click

        '---Select OR Clear all items in the Customer listbox...
        Dim iItem As Integer

        For iItem = 0 To Me.lstCustomers.Items.Count - 1
            If sender.name = "btnSelectAll" Then
                Me.lstCustomers.SetItemChecked(iItem, True)
            Else
                Me.lstCustomers.SetItemChecked(iItem, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The grid is built only from this button; the filter handlers only save the range.
    ''' </summary>
    Private Sub btnFillGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFillGrid.Click

        Call FillGrid()

    End Sub

    ''' <summary>
    ''' Fills the count, average and sum boxes from the selected cell range. A single selected cell
    ''' clears the boxes. A wider range adds up every cell that IsNumeric accepts, including heading
    ''' cells such as row 0's period numbers if they are selected. For example, cells holding 10, 20
    ''' and a blank give count 2, sum 30 and average 15. The boxes are written only when at least
    ''' one numeric cell is found.
    ''' </summary>
    Private Sub CalcSummaryData()

        Dim dSum As Double
        Dim dAvg As Double
        Dim iCount As Integer

        Dim iCol As Integer
        Dim iRow As Integer

        Try

            ' Enable summary data to be visible
            dSum = 0
            dAvg = 0
            iCount = 0

            If flexForecast.Row <> flexForecast.RowSel Or _
                    flexForecast.Col <> flexForecast.ColSel Then

                For iCol = Math.Min(flexForecast.Col, flexForecast.ColSel) To Math.Max(flexForecast.Col, flexForecast.ColSel)
                    For iRow = Math.Min(flexForecast.Row, flexForecast.RowSel) To Math.Max(flexForecast.Row, flexForecast.RowSel)

                        If IsNumeric(flexForecast.GetData(iRow, iCol)) Then
                            dSum = dSum + NullToZero(flexForecast.GetData(iRow, iCol), 0)
                            iCount = iCount + 1
                        End If

                    Next
                Next

            Else
                ' Clear count, average and sum boxes
                txtCount.Text = ""
                txtAvg.Text = ""
                txtSum.Text = ""
            End If

            If iCount > 0 Then
                dAvg = dSum / iCount
                Debug.Print("Average" & dAvg)

                txtCount.Text = iCount
                txtAvg.Text = dAvg
                txtSum.Text = dSum

            End If


        Catch ex As System.Exception

            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmForecastvActual CalcSummaryData", eErrorLevel.FATAL_ERROR, "", False)

        End Try
    End Sub


    ''' <summary>
    ''' Sorts the grid on a column when its caption in row 2 is clicked; clicks on any other row are
    ''' ignored here. The new direction is the opposite of the clicked column's current Sort flag,
    ''' or ascending when that flag is anything other than ascending. Every column's flag is cleared
    ''' before the sort.
    ''' </summary>
    Private Sub flexForecast_BeforeMouseDown(ByVal sender As Object,
                                             ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles flexForecast.BeforeMouseDown

        '---Handles the clicking of the header in order to sort the grid view
        ' by the clicked column when clicking on C1FlexGrid header...

        Dim MouseRow As Integer
        Dim MouseCol As Integer
        Dim col As C1.Win.C1FlexGrid.Column

        Dim iFlags As SortFlags

        MouseRow = flexForecast.MouseRow
        MouseCol = flexForecast.MouseCol

        ' Row 2 is the caption row; rows 0 and 1 above it hold the merged period headings.
        If MouseRow <> 2 Then Exit Sub

        iFlags = flexForecast.Cols(MouseCol).Sort
        If iFlags = SortFlags.Ascending Then
            iFlags = SortFlags.Descending
        Else
            iFlags = SortFlags.Ascending
        End If
        For Each col In flexForecast.Cols
            flexForecast.Cols(col.Name).Sort = SortFlags.None
        Next 'col

        flexForecast.Sort(iFlags, MouseCol)

    End Sub

    ''' <summary>
    ''' Recalculates the selection summary after key presses, since the keyboard can change the
    ''' selection as well as the mouse.
    ''' </summary>
    Private Sub flexForecast_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexForecast.KeyUp

        Call CalcSummaryData()

    End Sub

    Private Sub flexForecast_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flexForecast.MouseUp

        Call CalcSummaryData()

    End Sub

    ''' <summary>
    ''' Keeps the end no more than 52 Sunday-based weeks after the start, the widest range FillGrid
    ''' accepts (1 + 52 = 53 blocks). When exceeded, the end becomes exactly 52 weeks after the
    ''' start. The To combos are moved there with blnIsLoading set, so their change handlers return
    ''' at once instead of saving and calling back into this method. Only the end is moved; a start
    ''' later than the end is left as it is.
    ''' </summary>
    Private Sub LimitWeeks()

        '---Restrict the range of 'from' and 'to' weeks.
        Dim dateTo As Date
        Dim dateFrom As Date

        dateFrom = GetDate(cboWeekFrom.ID, cboYearFrom.ID)
        dateTo = GetDate(cboWeekTo.ID, cboYearTo.ID)


        If (DateDiff(DateInterval.WeekOfYear, dateFrom, dateTo, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) > 52) Then
            dateTo = DateAdd(DateInterval.WeekOfYear, 52, dateFrom)
            blnIsLoading = True
            Call SelectComboItem(cboWeekTo, GetWeekNo(dateTo), True)
            Call SelectComboItem(cboYearTo, Year(dateTo), True)
            blnIsLoading = False
        End If

    End Sub

    ''' <summary>
    ''' Draws up to three series, one point per period block, taken from the grid's first data row
    ''' and chosen by the checked boxes in grpChartSeries. More than three checked boxes shows a
    ''' message and hides the chart, and none hides it. Print stays disabled unless at least one
    ''' period block is plotted.
    ''' </summary>
    Private Sub RefreshChart()

        Dim objDR As SqlClient.SqlDataReader

        Dim sCustomerText As String

        Call Hourglass(True)
        btnPrint.Enabled = False
        objDR = Nothing

        Try

            Dim seriesA As ChartDataSeries = Nothing
            Dim seriesB As ChartDataSeries = Nothing
            Dim seriesC As ChartDataSeries = Nothing

            Dim currentWeek As Integer
            Dim currentCol As Integer

            Dim detailA As SeriesDetails
            Dim detailB As SeriesDetails
            Dim detailC As SeriesDetails

            With chartGC


                ' Turn off repaint for chart so wo do not wait for it to be
                ' refreshed whenever the structure is being available

                .Repaint = False

                Dim controlItem As Control
                Dim currControl As CheckBox

                Dim inc As Integer


                ' Checked boxes are taken in the order of the group's Controls collection. The
                ' first three fill detailA, detailB and detailC, and inc keeps counting past three
                ' so the limit check can reject the selection.
                For Each controlItem In grpChartSeries.Controls

                    ' Loop throught and setup to draw each of the selected
                    ' checkbox value

                    If TypeOf controlItem Is CheckBox Then

                        currControl = CType(controlItem, CheckBox)

                        If currControl.Checked = True Then
                            inc += 1
                            Select Case inc

                                Case 1

                                    ' Tags have the form "offset;title". The offset is added to
                                    ' a block's start column.
                                    ' "6;Provisional" gives offset 6 and title "Provisional".
                                    detailA.ColumnID = Strings.Split(currControl.Tag, ";")(0)
                                    detailA.Title = Strings.Split(currControl.Tag, ";")(1)

                                Case 2

                                    detailB.ColumnID = Strings.Split(currControl.Tag, ";")(0)
                                    detailB.Title = Strings.Split(currControl.Tag, ";")(1)

                                Case 3

                                    detailC.ColumnID = Strings.Split(currControl.Tag, ";")(0)
                                    detailC.Title = Strings.Split(currControl.Tag, ";")(1)

                            End Select
                        End If
                    End If

                Next

                If inc > 3 Then
                    MsgBox("Please select a maximum of three series for the chart", MsgBoxStyle.Critical, AppGlobals.MyApp)
                    chartGC.Hide()
                    Exit Sub
                Else
                    If inc = 0 Then
                        chartGC.Hide()
                        Exit Sub
                    Else
                        chartGC.Show()
                    End If
                End If

                ' Setup flags to decide which column is currently
                ' active.

                detailA.Visible = IIf(inc > 0, True, False)
                detailB.Visible = IIf(inc > 1, True, False)
                detailC.Visible = IIf(inc > 2, True, False)

                .Reset()

                chartGC.Legend.Visible = True

                .BackColor = System.Drawing.Color.White
                .ChartArea.PlotArea.Boxed = True

                ' The header is the checked customers' text joined with commas, followed on a new
                ' line by Date from, the long start date, to, and the long end date.
                sCustomerText = ""

                For Each oItem As SystemClasses.ListViewItemID In lstCustomers.CheckedItems
                    If Len(sCustomerText) = 0 Then
                        sCustomerText = oItem.Text
                    Else
                        sCustomerText = sCustomerText & ", " & oItem.Text
                    End If
                Next

                'Setup the header...

                Dim listOPTs(4) As String
                listOPTs(0) = sCustomerText
                listOPTs(1) = vbCrLf & "Date from "
                listOPTs(2) = dteFrom.ToLongDateString
                listOPTs(3) = " to "
                listOPTs(4) = dteTo.ToLongDateString

                sCustomerText = String.Concat(listOPTs)

                .Header.Text = sCustomerText
                .Header.Style.Font = New System.Drawing.Font("Verdana", 10, System.Drawing.FontStyle.Bold)
                .Footer.Visible = False

                ' Setup the x axis

                Dim axis As Axis = .ChartArea.AxisX

                ' Stops before plotting if the grid has not been built, meaning no columns are
                ' frozen or row 0 of the first block holds no period number. The axis runs from
                ' the first block's stored period number to that of the last period block, the
                ' column just before the totals block.
                If flexForecast.Cols.Frozen = 0 Then Exit Sub
                If Not IsNumeric(flexForecast.GetData(0, flexForecast.Cols.Frozen + 1)) Then Exit Sub

                axis.Min = CType((flexForecast.GetUserData(0, flexForecast.Cols.Frozen + 1)), Double)
                axis.Max = CType(flexForecast.GetUserData(0, flexForecast.Cols.Count - iWeekMonthCols - 1), Double)

                If cboShowByWeek.Checked Then
                    axis.Text = "Week No"
                Else
                    axis.Text = "Month No"
                End If

                Dim axisY As Axis = .ChartArea.AxisY

                ' These fixed y bounds are replaced once the points have been read.
                axisY.Max = 600
                axisY.Min = 0
                axisY.Text = "Kg"
                axisY.GridMajor.Visible = True

                'Changes ChartType
                .ChartGroups(0).ChartType = CType(cboChartType.ID, Chart2DTypeEnum)

                ' Setup the columns to plot to be added to the chart.

                If detailA.Visible Then
                    seriesA = .ChartGroups(0).ChartData.SeriesList.AddNewSeries
                    ' Points are indexed by period number, not by position. The arrays are
                    ' sized one past the axis maximum so that the highest period index fits.
                    seriesA.X.Length = axis.Max + 1
                    seriesA.Y.Length = axis.Max + 1
                    seriesA.Label = detailA.Title
                    seriesA.LineStyle.Color = System.Drawing.Color.Blue
                End If

                If detailB.Visible Then
                    seriesB = .ChartGroups(0).ChartData.SeriesList.AddNewSeries
                    seriesB.X.Length = axis.Max + 1
                    seriesB.Y.Length = axis.Max + 1
                    seriesB.LineStyle.Color = System.Drawing.Color.Yellow
                    seriesB.Label = detailB.Title
                End If

                If detailC.Visible Then
                    seriesC = .ChartGroups(0).ChartData.SeriesList.AddNewSeries
                    seriesC.X.Length = axis.Max + 1
                    seriesC.Y.Length = axis.Max + 1
                    seriesC.LineStyle.Color = System.Drawing.Color.Red
                    seriesC.Label = detailC.Title
                End If

                currentWeek = 0
                With flexForecast

                    ' Find the minimum/maximum values so that the graph can be
                    ' adjusted on these scales

                    Dim objMaxScale As Integer
                    Dim objMinScale As Integer


                    ' The running minimum and maximum start at 9999 and 0; they are Integers, so
                    ' each y value is rounded when stored.
                    objMinScale = 9999
                    objMaxScale = 0


                    ' Steps through the first column of each block, skipping Totals because its
                    ' row 0 is not numeric. Each point's index and x value are the block's stored
                    ' period number. Its y value is read from row 3, the first row under the three
                    ' fixed heading rows, at the series' offset within the block.
                    For currentCol = (.Cols.Frozen) To (.Cols.Count - 2) Step iWeekMonthCols

                        If IsNumeric(.GetData(0, currentCol)) Then
                            btnPrint.Enabled = True
                            currentWeek = flexForecast.GetUserData(0, currentCol)

                            If detailA.Visible Then
                                seriesA.X(currentWeek) = currentWeek
                                seriesA.Y(currentWeek) = .GetData(3, CInt(currentCol + detailA.ColumnID))
                                If seriesA.Y(currentWeek) > objMaxScale Then objMaxScale = seriesA.Y(currentWeek)
                                If seriesA.Y(currentWeek) < objMinScale Then objMinScale = seriesA.Y(currentWeek)
                            End If

                            If detailB.Visible Then
                                seriesB.X(currentWeek) = currentWeek
                                seriesB.Y(currentWeek) = .GetData(3, CInt(currentCol + detailB.ColumnID))
                                If seriesB.Y(currentWeek) > objMaxScale Then objMaxScale = seriesB.Y(currentWeek)
                                If seriesB.Y(currentWeek) < objMinScale Then objMinScale = seriesB.Y(currentWeek)
                            End If

                            If detailC.Visible Then
                                seriesC.X(currentWeek) = currentWeek
                                seriesC.Y(currentWeek) = .GetData(3, CInt(currentCol + detailC.ColumnID))
                                If seriesC.Y(currentWeek) > objMaxScale Then objMaxScale = seriesC.Y(currentWeek)
                                If seriesC.Y(currentWeek) < objMinScale Then objMinScale = seriesC.Y(currentWeek)
                            End If

                        End If

                    Next

                    ' The y axis gets a 10% margin, so values from 200 to 500 give an axis from
                    ' 180 to 550. A minimum of zero or less is used unchanged.
                    axisY.Max = objMaxScale * 1.1

                    If (objMinScale > 0) Then
                        axisY.Min = objMinScale - objMinScale * 0.1
                    Else
                        axisY.Min = CType(objMinScale, Double)
                    End If

                End With

                .Repaint = True

            End With

        Catch SQLEx As SqlException

            SystemGlobals.ErrLog.WriteToErrLog(SQLEx, "frmDemandGrowthCurve RefreshChart SqlException", eErrorLevel.SQL_ERROR, "", False)

            GoTo OnExit

        Catch Ex As Exception

            SystemGlobals.ErrLog.WriteToErrLog(Ex, "frmDemandGrowthCurve RefreshChart", eErrorLevel.FATAL_ERROR, "", False)

            GoTo OnExit

        Finally

            If Not objDR Is Nothing Then
                If Not objDR.IsClosed Then objDR.Close()
            End If

            Call Hourglass(False)


        End Try

OnExit:


    End Sub

    ''' <summary>
    ''' Prints the chart scaled to fit the page after a print dialog. The button is enabled only
    ''' once RefreshChart has plotted a period block.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        With chartGC
            .PrintDialogUsage = True
            .PrintChart(PrintScaleEnum.ScaleToFit)
        End With

    End Sub

    ''' <summary>
    ''' Changing the chart type rebuilds the chart from the grid as it stands, without querying the
    ''' database again.
    ''' </summary>
    Private Sub cboChartType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboChartType.SelectedIndexChanged

        Call RefreshChart()

    End Sub

    Private Sub flexForecast_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles flexForecast.AfterSort

    End Sub

End Class
