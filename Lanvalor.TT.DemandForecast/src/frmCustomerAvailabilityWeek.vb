' Shows one customer's weekly demand forecast in an editable grid and writes each edited cell back
' to PM_DemandForecast. Load fills two week pickers covering this year and next, then fills the
' grid once. FillDemandGrid builds one Quantity/UnitQuantity column pair per chosen week, adds a
' row per stock code from QRY_CustomerStockCodes, and sums the demand lines from
' QRY_DemandForecastIndCustomer into those rows. Column names of the form week/year_Quantity link
' the columns to the demand query and to the edit handler. The blnIsLoading flag keeps the change
' handlers from filling the grid until Load has set up every control.
#Region " Imports "

Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports C1.Win.C1FlexGrid
Imports RentaRio

#End Region

Public Class frmCustomerAvailabilityWeek

#Region " Declarations "

    ''' <summary>
    ''' Customer whose demand the grid currently shows. FillDemandGrid sets it when it reads the
    ''' demand lines, and flexDemand_AfterEdit uses it to look up and insert forecast records.
    ''' </summary>
    Private intCustomerID As Long = 0
    ''' <summary>
    ''' True while Load sets up the controls. FillDemandGrid and ValidateData return at once while
    ''' it is set, so the SelectedIndexChanged and CheckedChanged events raised during setup don't
    ''' query the database. The Finally in Load clears it even when setup fails.
    ''' </summary>
    Private blnIsLoading As Boolean = True

#End Region

#Region " Form Events : Load, Close "

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmCustomerAvailabilityWeek_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            blnIsLoading = True
            InitialiseModule()

            'populate week comboboxes
            cboWeekFrom.Items.Clear()
            cboWeekTo.Items.Clear()
            Dim intWeekNo As Integer
            Dim strText As String
            Dim objItem As FlatComboBoxItem
            ' Items 1 to 53 are weeks of this year and items 54 to 106 are weeks 1 to 53 of next
            ' year. For example, index 55 shows 3 over next year. The same item object goes into
            ' both lists, so their indexes line up.
            For intWeekNo = 1 To 106
                If intWeekNo <= 53 Then
                    strText = intWeekNo & "/" & Year(Date.Today)
                Else
                    strText = intWeekNo - 53 & "/" & Year(Date.Today) + 1
                End If
                objItem = New FlatComboBoxItem(strText, "", "", "", intWeekNo)
                cboWeekFrom.Items.Add(objItem)
                cboWeekTo.Items.Add(objItem)
            Next
            ' The range starts at the current week and ends 50 items later, a 51-week window. It
            ' reaches into next year's items when the current week is 4 or later.
            cboWeekFrom.SelectedIndex = SystemFunctions.GetWeekNo(Date.Today) - 1
            cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex + 50

            'set defaults for grid
            GridFunctions.FormatGrid(flexDemand, UserGlobals.blnScreenEdit, False, True)

            'load comboboxes
            SystemFunctions.FillCustomerCombo(cboCustomer, False, False)


            ' Cleared before the first fill so that FillDemandGrid is not skipped. A customer
            ' already selected by FillCustomerCombo then loads the grid once.
            blnIsLoading = False

            'fill grid
            If cboCustomer.SelectedIndex <> -1 Then FillDemandGrid()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAvailabilityWeek_Load", eErrorLevel.Normal, "", False)
        Finally
            blnIsLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns False without a message while loading. It also returns False when either week is
    ''' unselected or when the chosen customer's ID is not positive; each of these checks warns and
    ''' focuses the failing control. A From week after the To week is not an error: the To week is
    ''' moved up to match.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim blnOK As Boolean = False
        If blnIsLoading Then Exit Function

        If cboWeekFrom.SelectedIndex = -1 Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboWeekFrom.Focus()
        ElseIf cboWeekTo.SelectedIndex = -1 Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboWeekTo.Focus()
        Else
            If cboWeekFrom.SelectedIndex > cboWeekTo.SelectedIndex Then
                cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex
            End If
            If cboCustomer.ID <= 0 Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                cboCustomer.Focus()
            Else
                blnOK = True
            End If
        End If

        Return blnOK
    End Function

    Private Sub btnFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFill.Click
        FillDemandGrid()
    End Sub

#End Region

#Region " Grid : Fill, Before Edit, Validate, After Edit"

    ''' <summary>
    ''' Rebuilds the whole grid in two stages. The first turns the week selections into week
    ''' numbers, years and a date range; the second lays out the columns and fixed heading rows and
    ''' fills them from two stored procedures. An error in the first stage is logged and leaves the
    ''' grid with no rows.
    ''' </summary>
    Private Sub FillDemandGrid()

        If blnIsLoading Then Exit Sub
        If Not ValidateData() Then Exit Sub
        flexDemand.Rows.Count = 0
        Dim objFlatComboItem As FlatComboBoxItem = Nothing

        'pass display criteria
        Dim dteFrom As Date
        Dim dteTo As Date
        Dim intWeekCount As Integer
        Dim intWeekFrom As Integer
        Dim intYearFrom As Integer
        Dim intCurrentWeekNo As Integer
        Dim intWeekTo As Integer
        Dim intYearTo As Integer
        Try
            ' One column pair per selected item, so items 10 to 14 give five weeks. The count is
            ' reduced below when an end week does not exist in its year.
            intWeekCount = cboWeekTo.SelectedIndex - cboWeekFrom.SelectedIndex + 1
            ' Indexes 0 to 52 are this year's weeks 1 to 53, and indexes from 53 up are next
            ' year's, so index 53 gives week 1 of next year.
            If cboWeekFrom.SelectedIndex < 53 Then
                intWeekFrom = cboWeekFrom.SelectedIndex + 1
                dteFrom = SystemFunctions.GetWeekStart(intWeekFrom, Year(Date.Today))
                ' A zero date means the week does not exist this year. The range then starts at
                ' week 1 of next year and loses one column pair.
                If dteFrom = #12:00:00 AM# Then
                    intWeekFrom = 1
                    intWeekCount -= 1
                    dteFrom = SystemFunctions.GetWeekStart(intWeekFrom, Year(Date.Today) + 1)
                End If
            Else
                intWeekFrom = cboWeekFrom.SelectedIndex - 52
                dteFrom = SystemFunctions.GetWeekStart(intWeekFrom, Year(Date.Today) + 1)
            End If
            ' Week 1 can start in late December of the previous calendar year, and its year is
            ' then the following one. For example, a week 1 starting on 30 December gets the next
            ' year. Columns are named with this year, and demand lines are found by their
            ' YearRequired.
            If intWeekFrom = 1 And dteFrom.Month = 12 Then
                intYearFrom = dteFrom.Year + 1
            Else
                intYearFrom = dteFrom.Year
            End If
            If cboWeekTo.SelectedIndex < 53 Then
                intWeekTo = cboWeekTo.SelectedIndex + 1
                dteTo = SystemFunctions.GetWeekStart(intWeekTo, Year(Date.Today))
                ' When week 53 does not exist this year, the range ends at week 52 instead and
                ' loses its last column pair.
                If dteTo = #12:00:00 AM# Then
                    intWeekTo -= 1
                    intWeekCount -= 1
                    dteTo = SystemFunctions.GetWeekStart(intWeekTo, Year(Date.Today))
                End If
            Else
                intWeekTo = cboWeekTo.SelectedIndex - 52
                dteTo = SystemFunctions.GetWeekStart(intWeekTo, Year(Date.Today) + 1)
            End If
            ' The end of the range is the last day of the To week at 23:59:59, so demand dated at
            ' any time on that day falls inside the range.
            dteTo = DateAdd(DateInterval.Day, 6, dteTo) & " 23:59:59"
            If intWeekTo = 1 And dteTo.Month = 12 Then
                intYearTo = dteTo.Year + 1
            Else
                intYearTo = dteTo.Year
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAvailabilityWeek FillDemandGrid step 1", eErrorLevel.Normal, "", False)
            Exit Sub
        End Try

        Dim dataReader As SqlDataReader = Nothing
        Try
            Hourglass(True)

            With flexDemand

                'set grid format
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Columns 0 to 3 hold the hidden StockCodeID, the stock code, the unit name and
                ' the quantity per unit, and they stay frozen. Each week then takes two columns,
                ' so five weeks give 14 columns.
                .Cols.Count = 2 + 2 + (intWeekCount * 2)   'product description + blank column + weekno,dateto * 2
                .Cols(0).Visible = False
                .Cols.Frozen = 4
                .AllowMerging = AllowMergingEnum.FixedOnly       'set this to stop setting the width, it will be set to true for certain rows after width has been set

                'FIRST ROW : heading "Available weeks starting, hidden column Stockcodes ID, Date, Units (fixed)
                Dim heading As Row = .Rows.Add
                ' Row 0 has the caption in column 2 and the week number over each pair. Merging
                ' lets the two equal week numbers of a pair show as one heading.
                heading.Item(2) = SystemGlobals.myCaptions.ReadCaption(59)
                heading.AllowMerging = True

                'SECOND ROW : hidden - menu option to show/hide units
                Dim row1 As Row = .Rows.Add
                ' Row 1 holds the Quantity and UnitQuantity sub-headings. It is shown only with
                ' the units option, like column 3 and every UnitQuantity column.
                row1.Visible = chkShowUnits.Checked

                'THIRD ROW : heading for fixed col and heading for each week
                Dim row2 As Row = .Rows.Add
                ' Row 2 heads the fixed columns and holds each week's start date.
                ' flexDemand_AfterEdit reads that date back to know which week an edited cell
                ' belongs to.
                row2.Item(1) = SystemGlobals.myCaptions.ReadDBCaption("StockCode")
                row2.Item(2) = SystemGlobals.myCaptions.ReadDBCaption("UnitName")
                row2.Item(3) = SystemGlobals.myCaptions.ReadDBCaption("QuantityPerUnit") 'include Quantityperunit as hidden col for update purposes
                'For Merging to take place in these cells..
                row2.AllowMerging = True
                'row2.Item(3) must be not be merged horizontally
                .Cols(3).Visible = chkShowUnits.Checked

                'Format quantity and stocktake columns
                Dim intIndex As Integer
                For intIndex = 0 To intWeekCount - 1
                    ' Week numbers past 53 roll into the To year. For example, starting from week
                    ' 50, the sixth pair is 55 - 53 = week 2 of intYearTo.
                    intCurrentWeekNo = intWeekFrom + intIndex
                    If intCurrentWeekNo <= 53 Then
                        intYearFrom = intYearFrom
                    Else
                        intCurrentWeekNo -= 53
                        intYearFrom = intYearTo
                    End If
                    Dim dteWeekStart As Date = SystemFunctions.GetWeekStart(intCurrentWeekNo, intYearFrom)

                    Dim intWeek As Integer
                    For intWeek = 0 To 1     'qty,quantiy by unit columns
                        ' The column is the pair index times two, plus the four fixed columns,
                        ' plus 0 for Quantity or 1 for UnitQuantity. For example, the third week's
                        ' UnitQuantity is 2*2+4+1 = column 9.
                        Dim intCol As Integer = intIndex * 2 + 4 + intWeek

                        'SET columns formatting
                        .Cols(intCol).TextAlignFixed = TextAlignEnum.CenterCenter

                        'FILL FIRST HEADING ROW - Week start
                        heading.Item(intCol) = intCurrentWeekNo

                        Select Case intWeek
                            Case 0      'qty
                                ' The name week/year_Quantity is how demand lines are matched to
                                ' columns. AfterEdit also splits it at the underscore to tell
                                ' which value was edited.
                                .Cols(intCol).Name = intCurrentWeekNo & "/" & intYearFrom & "_Quantity"
                                .Cols(intCol).UserData = "Quantity"
                                'ROW 2 HEADING
                                row1.Item(intCol) = SystemGlobals.myCaptions.ReadDBCaption("Quantity")
                            Case 1      'unit quantity
                                .Cols(intCol).Name = intCurrentWeekNo & "/" & intYearFrom & "_UnitQuantity"
                                .Cols(intCol).UserData = "UnitQuantity"
                                'ROW 2 HEADING
                                row1.Item(intCol) = SystemGlobals.myCaptions.ReadDBCaption("UnitQuantity")
                                .Cols(intCol).Visible = chkShowUnits.Checked
                        End Select

                        'THIRD ROW = DATE
                        row2.Item(intCol) = dteWeekStart
                        ' A zero start date means the week does not exist in that year. Its
                        ' columns are hidden rather than removed, which keeps every later column
                        ' at its computed position.
                        If dteWeekStart = #12:00:00 AM# Then
                            .Cols(intCol).Visible = False
                        End If

                    Next
                Next

                'Make all top rows fixed. The Col 2 headings should never by sortable but the MSFlexgrid does keep the rows
                'at the top when sorting but the Features does utilize the normal grid sort on the fixed
                .Rows.Fixed = 3

                'Get data to fill grid
                Dim cmdSelect As New SqlClient.SqlCommand
                ' Fetches the stock codes for the customer, narrowed by the raw, inspected, final
                ' and customer-specific options. Each one becomes a data row with its ID in hidden
                ' column 0.
                With cmdSelect
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_CustomerStockCodes"
                    .Parameters.AddWithValue("@CustomerID", cboCustomer.ID)
                    .Parameters.AddWithValue("@ShowRaw", chkShowRaw.Checked)
                    .Parameters.AddWithValue("@ShowInspected", chkShowInspected.Checked)
                    .Parameters.AddWithValue("@ShowFinal", chkShowFinal.Checked)
                    .Parameters.AddWithValue("@ShowOnlyCustomerSpecific", chkCustomerSpecific.Checked)
                End With
                dataReader = cmdSelect.ExecuteReader
                cmdSelect = Nothing

                'fill grid with "Stockcodes for customer"
                If dataReader.HasRows Then
                    While dataReader.Read
                        'Fill headings for each product
                        row1 = .Rows.Add
                        row1.Item(0) = dataReader("StockCodeID")
                        row1.Item(1) = dataReader("StockCode")
                        row1.Item(2) = dataReader("UnitName")
                        row1.Item(3) = dataReader("QuantityPerUnit")
                    End While
                End If
                ' Closed before the next command runs on the same connection, which cannot carry a
                ' second open reader unless multiple active result sets are enabled.
                dataReader.Close()


                'SECOND STAGE OF FILLING DATA: GET DEMAND LINES FOR GIVEN CUSTOMER (for all stockcodes)

                intCustomerID = cboCustomer.ID
                cmdSelect = New SqlCommand
                With cmdSelect
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    ' Fetches the demand lines for the customer between the range dates, using
                    ' intCustomerID as set just above from the combo.
                    .CommandText = "QRY_DemandForecastIndCustomer"
                    .Parameters.Add(New SqlClient.SqlParameter("@CustomerID", intCustomerID))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateFrom", dteFrom))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateTo", dteTo))
                End With
                dataReader = cmdSelect.ExecuteReader
                cmdSelect = Nothing

                'Resort by control data
                If dataReader.HasRows Then
                    While dataReader.Read
                        'find row with product
                        row1 = Nothing
                        ' Searches for the row whose column 0 holds the line's StockCodeID,
                        ' starting at row 2, which is a heading row with column 0 empty. Demand
                        ' for a stock code that has no row is skipped.
                        If .Rows.Count > 2 Then
                            For intIndex = 2 To .Rows.Count - 1
                                If .GetData(intIndex, 0) = dataReader("StockCodeID") Then
                                    row1 = .Rows.Item(intIndex)
                                    Exit For        'Once one is found there is no need to look for more.
                                End If
                            Next
                        End If
                        If Not row1 Is Nothing Then
                            'Assign to column
                            intIndex = .Cols.Item(dataReader("WeekRequired") & "/" & dataReader("YearRequired") & "_Quantity").Index
                            row1.Item(intIndex) = FormatNumber(NullToZero(row1.Item(intIndex), 0) + dataReader("TotalQuantity"), 0)
                            row1.Item(intIndex + 1) = FormatNumber(NullToZero(row1.Item(intIndex + 1), 0) + NullToZero(dataReader("UnitQuantity"), 0), 0)
                        End If
                    End While
                End If

                .AutoSizeCols()
            End With

            dataReader.Close()

        Catch SQLex As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(SQLex, "frmDemandForecast FillDemandGrid step 2 SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmDemandForecast FillDemandGrid step 2", eErrorLevel.Normal, "", False)
        Finally
            ' Closes a reader left open by an exception, and restores drawing and the cursor
            ' whatever happened.
            If Not dataReader Is Nothing AndAlso Not dataReader.IsClosed Then dataReader.Close()
            flexDemand.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Saves one edited cell. It first keeps the quantity and units cells in step using the
    ''' quantity per unit. It then updates the existing forecast record for that customer, stock
    ''' code and week, or inserts a new one, and finally passes the change to
    ''' UP_DemandForecastChange.
    ''' </summary>
    Private Sub flexDemand_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexDemand.AfterEdit
        Dim sqlCmd As SqlClient.SqlCommand
        Dim dteWeekStart As Date
        Dim dteWeekEnd As Date
        Dim intStockCodeID As Integer
        Dim intDemandID As Integer
        Dim strSQL As String
        Dim singQtyPerUnit As Single   'Quantity per unit
        Dim singUnitQty As Single      'Quantity
        Dim singQty As Single          'Unit Quantity

        Try
            Hourglass(True)
            With flexDemand
                Dim strColumnDetails() As String = .Cols(e.Col).Name.Split("_")
                'Must have 2 values, else exit
                If strColumnDetails.Length < 2 Then Exit Sub

                singQtyPerUnit = NullToZero(.GetData(e.Row, 3), 0)

                Select Case strColumnDetails(1)
                    Case "Quantity"
                        singUnitQty = NullToZero(.GetData(e.Row, e.Col), 0)
                        ' A quantity of 120 at 24 per unit sets the units cell to 5.0, with one
                        ' decimal. If the quantity per unit or the quantity is not positive, the
                        ' units cell keeps its old value, and that old value is saved.
                        If singQtyPerUnit > 0 And singUnitQty > 0 Then
                            .Item(e.Row, e.Col + 1) = FormatNumber(singUnitQty / singQtyPerUnit, 1) 'unit Quantity
                        End If
                        singQty = NullToZero(.GetData(e.Row, e.Col + 1), 0)      'get unit qty
                    Case "UnitQuantity"
                        singQty = NullToZero(.GetData(e.Row, e.Col), 0)
                        ' The reverse case: 5 units at 24 per unit sets the quantity cell to 120.
                        If singQtyPerUnit > 0 And singQty > 0 Then
                            .Item(e.Row, e.Col - 1) = singQty * singQtyPerUnit        'total qty
                        End If
                        singUnitQty = NullToZero(.GetData(e.Row, e.Col - 1), 0)
                End Select

                intStockCodeID = .GetData(e.Row, 0)
                ' Row 2 of the column holds the week's start date. The week runs from that date to
                ' the end of the sixth day after it.
                dteWeekStart = .GetData(2, e.Col)
                dteWeekEnd = EndOfDate(DateAdd(DateInterval.Day, 6, dteWeekStart))
                Dim sql1 As String = "DemandForecastID"
                Dim sql2 As String = "PM_DemandForecast"
                Dim sql3 As String = "(CustomerID = " & intCustomerID & ") AND " &
                        "(StockCodeID = " & intStockCodeID & ") AND " &
                        "(DateRequired BETWEEN " & SQLDate(dteWeekStart, True) & " AND " & SQLDate(dteWeekEnd, True) & ")"
                ' Looks up an existing forecast for this customer, stock code and week. No match
                ' gives 0, which leads to an insert below.
                intDemandID = CInt(NullToZero(SystemGlobals.PMdb.DLookup(sql1, sql2, sql3), 0))

                'Add record
                Dim colList As New clsColumnList("PM_DemandForecast")
                With colList
                    .AddFieldValue("Quantity", singUnitQty, False)
                    .AddFieldValue("UnitQuantity", singQty, False)
                    .AddFieldValue("DateRequired", dteWeekStart, False)
                    .AddFieldValue("CustomerDateRequired", dteWeekStart.AddDays(2), False)
                    'else new record
                    If intDemandID > 0 Then
                        .AddFieldValue("RecordStatus", 20, False)
                        strSQL = .BuildUpdateCommand("DemandForecastID = " & intDemandID, True)
                    Else
                        .AddFieldValue("CustomerID", intCustomerID, False)
                        .AddFieldValue("StockCodeID", intStockCodeID, False)
                        strSQL = .BuildInsertCommand
                    End If
                End With

                sqlCmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                sqlCmd.ExecuteNonQuery()

                'Pass to stored procedure so it works out whether to rerun MRP for next 6 months
                sqlCmd = New SqlClient.SqlCommand("UP_DemandForecastChange", SystemGlobals.PMdb.cnn)
                With sqlCmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@UserID", gUserID)
                    .Parameters.AddWithValue("@DateRequired", dteWeekStart)
                    .Parameters.AddWithValue("@StockCodeID", intStockCodeID)
                    .ExecuteNonQuery()
                End With

            End With

        Catch SQLex As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(SQLex, "frmCustomerAvailabilityWeek flexDemand_AfterEdit SqlException", eErrorLevel.High, "", False)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCustomerAvailabilityWeek flexDemand_AfterEdit", eErrorLevel.Medium, "", False)

        Finally
            Hourglass(False)

        End Try

    End Sub

    ''' <summary>
    ''' Cancels any edit in the four frozen columns and on node rows, so only the week cells of
    ''' stock code rows can change.
    ''' </summary>
    Private Sub flexDemand_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexDemand.BeforeEdit
        With flexDemand
            If e.Col > .Cols.Frozen - 1 Then
                'only allow edit to customer available weeks
                If .Rows(e.Row).IsNode Then
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
        End With

    End Sub

    ''' <summary>
    ''' Text that is not numeric cancels the edit. Text for which IsNull is true is let through
    ''' unchecked.
    ''' </summary>
    Private Sub flexDemand_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexDemand.ValidateEdit
        'Check it is a number
        With flexDemand
            If Not IsNull(.Editor.Text) Then
                If IsNumeric(.Editor.Text) Then
                    'okay
                Else
                    e.Cancel = True
                End If
            End If
        End With

    End Sub
#End Region

#Region " Combo / Checkbox : SelectedIndexChange"

    ''' <summary>
    ''' A change of customer or of either week refills the grid. During Load, blnIsLoading makes
    ''' these calls return at once.
    ''' </summary>
    Private Sub cbo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged, cboWeekFrom.SelectedIndexChanged, cboWeekTo.SelectedIndexChanged
        FillDemandGrid()
    End Sub

    ''' <summary>
    ''' The customer-specific option is shown only while final stock is shown, but its checked state
    ''' is still sent to the query when it is hidden. Every option change, including showing or
    ''' hiding units, rebuilds the grid.
    ''' </summary>
    Private Sub chk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowUnits.CheckedChanged, chkShowInspected.CheckedChanged, chkShowFinal.CheckedChanged, chkShowRaw.CheckedChanged, chkCustomerSpecific.CheckedChanged
        chkCustomerSpecific.Visible = chkShowFinal.Checked
        FillDemandGrid()
    End Sub
#End Region

End Class
