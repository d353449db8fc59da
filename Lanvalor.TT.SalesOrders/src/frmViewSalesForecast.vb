' Shows sales order quantities from the VW_SalesForecast view as a grid with one row per key and
' one column per day or week, filtered by stock code, stock code group or customer over a date
' range. Load fills the combos and restores the date range from day offsets stored relative to
' today, then calls FillGrid. Every later change to the group-by, selection, quantity radio
' buttons or date pickers also ends in FillGrid, which rebuilds the grid from scratch. The
' blnIsLoading flag holds FillGrid back until Load has set every control.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports System.Data.SqlClient
Imports RentaRio

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions

Public Class frmViewSalesForecast

    ''' <summary>
    ''' Stays True for the whole of Load, so the SelectedIndexChanged and ValueChanged events raised
    ''' while controls are being set do not each rebuild the grid; FillGrid exits at once while it
    ''' is True.
    ''' </summary>
    Private blnIsLoading As Boolean = False
    Private iProductType As Integer

    Private Sub frmViewSalesForecast_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            blnIsLoading = True

            ' Formatting
            InitialiseModule()
            FormatGrid(flexForecast, False, False, True)

            ' Only the To key is checked, and both keys are written and saved together. On a first
            ' run this gives a range from today to 14 days ahead.
            If mySettings.OptionValue("SalesForecastToDays") Is Nothing Then
                mySettings.OptionValue("SalesForecastToDays") = 14
                mySettings.OptionValue("SalesForecastFromDays") = 0
                mySettings.SaveNow()
            End If
            ' The stored values are day offsets re-applied to today, so the range moves forward
            ' with the calendar rather than keeping fixed dates.
            dtpFrom.Value = DateAdd(DateInterval.Day, CInt(mySettings.OptionValue("SalesForecastFromDays")), Date.Today)
            dtpTo.Value = DateAdd(DateInterval.Day, CInt(mySettings.OptionValue("SalesForecastToDays")), Date.Today)

            With cboGroupBy
                ' Index 0 groups by day and index 1 by week; FillGrid switches on SelectedIndex,
                ' not on the item ID.
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(185), "", "", "", 0))
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(186), "", "", "", 0))
                .SelectedIndex = 0
            End With

            'Set Filter combo
            With Me.cboFilterBy
                ' The last argument is the item ID that both cboFilter_SelectedIndexChanged and
                ' FillGrid switch on: 0 stock code, 1 stock code group, 2 customer. Setting
                ' SelectedIndex below raises that handler, which fills cboSelect.
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadDBCaption("StockCode"), "", "", "", 0))
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadDBCaption("StockCodeGroup"), "", "", "", 1))
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadDBCaption("CustomerName"), "", "", "", 2))
                .SelectedIndex = 0
            End With

            iProductType = CInt(NullToZero(myConfig.GetSetting(clsConfig.eOptionID.ProductType), 0))

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewSalesForecast_Load", eErrorLevel.High, "", False)
        Finally
            ' The flag is cleared in Finally, so the single FillGrid call runs even if setup threw
            ' partway through.
            blnIsLoading = False
            FillGrid()

        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The combo with focus turns yellow, and LostFocus restores the window colour.
    ''' </summary>
    Private Sub cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelect.GotFocus, cboGroupBy.GotFocus, cboFilterBy.GotFocus

        Dim cbo As Control = CType(sender, Control)
        cbo.BackColor = System.Drawing.Color.Yellow

    End Sub

    Private Sub cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelect.LostFocus, cboGroupBy.LostFocus, cboFilterBy.LostFocus

        Dim cbo As Control = CType(sender, Control)
        cbo.BackColor = System.Drawing.SystemColors.Window

    End Sub

    Private Sub cboFilter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFilterBy.SelectedIndexChanged

        ' Re-enabled on every change because Case Else disables it for any ID other than the three
        ' listed.
        Me.cboSelect.Enabled = True

        Select Case cboFilterBy.ID
            Case 0
                FillStockCodeCombo(Me.cboSelect, True, 0)

            Case 1
                ' Group names come from distinct non-null values, so cboSelect.Text holds the
                ' group name that FillGrid later passes as @StockCodeGroup.
                Dim strSQL As String = "SELECT DISTINCT StockCodeGroup FROM VW_StockCode WHERE (StockCodeGroup IS NOT NULL) ORDER BY StockCodeGroup"
                FillComboSQL(cboSelect, strSQL, True, 0)

            Case 2
                FillCustomerCombo(cboSelect, False, True)

            Case Else
                Me.cboSelect.Enabled = False

        End Select

        Me.lblFilter.Text = cboFilterBy.Text

    End Sub

    Private Sub FillGrid()

        Dim intDateInc As Integer
        Dim datFromDate As Date
        Dim datToDate As Date

        If blnIsLoading = True Then Exit Sub

        Hourglass(True)

        Dim sdrForecast As SqlDataReader = Nothing

        Try
            With flexForecast
                .Redraw = False
                .Clear()
                .Rows.Count = 0

                ' With no selection in any combo, or with To before From, the grid stays empty.
                ' Exit Try still runs Finally, so Redraw is restored and the hourglass is cleared.
                If Me.cboGroupBy.SelectedIndex = -1 Then
                    Exit Try
                ElseIf Me.cboFilterBy.SelectedIndex = -1 Then
                    Exit Try
                ElseIf Me.cboSelect.SelectedIndex = -1 Then
                    Exit Try
                ElseIf Me.dtpTo.Value < Me.dtpFrom.Value Then
                    Exit Try
                End If

                ' Columns 0 to 3 are frozen key columns. Each column from index 4 to the
                ' second-last is a period column, and the last one holds totals. The loops below
                ' rely on this layout through Frozen To Count - 2.
                .Cols.Count = 4
                .Cols.Frozen = 4

                Dim strFrom As String = ""

                Select Case cboFilterBy.ID
                    Case 0
                        ' Column names double as reader field names. Rows are matched on columns 0
                        ' and 2, new rows copy all four frozen fields, and the ORDER BY uses
                        ' columns 1 and 3.
                        .Cols(0).Name = "StockCodeID"
                        .Cols(1).Name = "StockCode"
                        .Cols(2).Name = "DepotID"
                        .Cols(3).Name = "CustomerName"
                        strFrom = "WHERE (OrderDate BETWEEN @DateFrom AND @DateTo) AND (StockCodeID = " & cboSelect.ID & ")"

                    Case 1
                        .Cols(0).Name = "StockCodeGroup"
                        .Cols(1).Name = "StockCodeGroup"
                        .Cols(2).Name = "StockCodeID"
                        .Cols(3).Name = "StockCode"
                        strFrom = "WHERE (OrderDate BETWEEN @DateFrom AND @DateTo) AND (StockCodeGroup = @StockCodeGroup)"

                    Case 2
                        .Cols(0).Name = "DepotID"
                        .Cols(1).Name = "CustomerName"
                        .Cols(2).Name = "StockCodeID"
                        .Cols(3).Name = "StockCode"
                        strFrom = "WHERE (OrderDate BETWEEN @DateFrom AND @DateTo) AND (CustomerID = " & cboSelect.ID & ") OR (OrderDate BETWEEN @DateFrom AND @DateTo) AND (DepotID = " & cboSelect.ID & ")"

                End Select

                ' Columns 0 and 2 hold values used only for matching rows, so they are hidden.
                .Cols(0).Visible = False
                .Cols(1).TextAlign = TextAlignEnum.LeftCenter
                .Cols(2).Visible = False

                ' The header row takes its captions from the column names; making it fixed keeps
                ' it out of the data and subtotal loops that start at row 1.
                Dim rowT As Row = .Rows.Add
                For icol As Integer = 0 To .Cols.Count - 1
                    rowT.Item(icol) = myCaptions.ReadDBCaption(flexForecast.Cols(icol).Name)
                Next
                .Rows.Fixed = 1

                Select Case cboGroupBy.SelectedIndex
                    Case 0
                        datFromDate = dtpFrom.Value
                        datToDate = dtpTo.Value
                        intDateInc = 1
                    Case 1
                        ' Week mode widens the range to whole weeks, from the week start of From
                        ' to six days after the week start of To. For example, if weeks start on
                        ' Monday, a Wednesday-to-next-Tuesday range becomes a Monday to the Sunday
                        ' after that Tuesday: 13 days apart, giving two columns.
                        datFromDate = GetWeekStartDate(dtpFrom.Value)
                        Dim d As Date = GetWeekStartDate(dtpTo.Value)
                        datToDate = d.AddDays(6)
                        intDateInc = 7
                End Select

                ' The loop runs from offset 0 to intNoDays, so both ends are included. In day mode
                ' the 1st to the 15th gives intNoDays 14 and 15 columns. In week mode, a span of
                ' 13 gives offsets 0 and 7.
                Dim intNoDays As Integer = CInt(DateDiff(DateInterval.Day, datFromDate, datToDate))

                For intCount As Integer = 0 To intNoDays Step intDateInc

                    Dim fc As Column = .Cols.Add
                    ' UserData keeps each column's start date, which the accumulation loop reads
                    ' back to place each order.
                    fc.UserData = datFromDate.AddDays(intCount)
                    Select Case cboGroupBy.SelectedIndex
                        Case 0
                            fc(0) = Format(fc.UserData, "dd-MMM")
                        Case 1
                            fc.Item(0) = GetWeekNo(CDate(fc.UserData)) & "/" & GetISOYear(CDate(fc.UserData))
                    End Select
                    fc.DataType = GetType(Single)
                    fc.Format = NumberFormat(0)
                    fc.TextAlignFixed = TextAlignEnum.CenterCenter
                Next

                Dim fcT As Column = .Cols.Add
                fcT.DataType = GetType(Single)
                fcT.Format = NumberFormat(0)
                fcT.TextAlignFixed = TextAlignEnum.CenterCenter
                fcT.Caption = "Totals"

                ' When the first cboSelect item is selected, the key clause is dropped and only
                ' the date range applies. Of the three filter clauses, only filter 1's refers to
                ' @StockCodeGroup.
                Dim strSQL As String = "SELECT * FROM VW_SalesForecast "
                If Me.cboSelect.SelectedIndex > 0 Then
                    strSQL = strSQL & strFrom
                Else
                    strSQL = strSQL & "WHERE (OrderDate BETWEEN @DateFrom AND @DateTo)"
                End If
                ' Sorting on the visible key columns puts equal keys together, which the Subtotal
                ' grouping on column 1 depends on.
                strSQL = strSQL & " ORDER BY " & .Cols(1).Name & ", " & .Cols(3).Name & ", OrderDate"

                Dim cmdForecast As New SqlCommand(strSQL, PMdb.cnn)
                cmdForecast.Parameters.AddWithValue("@DateFrom", datFromDate)
                cmdForecast.Parameters.AddWithValue("@DateTo", EndOfDate(datToDate))
                cmdForecast.Parameters.AddWithValue("@StockCodeGroup", Me.cboSelect.Text)
                sdrForecast = cmdForecast.ExecuteReader

                If sdrForecast.HasRows Then
                    Dim PeriodValue As String = "QuantityOrdered"
                    ' The radio buttons choose which reader field is added into the period cells.
                    If Me.rdoUnitQuantity.Checked Then PeriodValue = "UnitQuantity"

                    While sdrForecast.Read

                        Dim r As Row = Nothing
                        Dim d1 As Date, d2 As Date
                        ' Find the Nominal Code row
                        For f As Integer = .Rows.Fixed To .Rows.Count - 1
                            r = CType(.Rows(f), Row)
                            ' Each reader row scans all existing rows for a match on columns 0 and
                            ' 2, so the cost grows with the number of rows already built.
                            If ConvString(r(0)) = ConvString(sdrForecast.Item(.Cols(0).Name)) And r(2) = sdrForecast.Item(.Cols(2).Name) Then Exit For
                            r = Nothing
                        Next
                        ' IF NC row is not present, Create one
                        If r Is Nothing Then
                            r = .Rows.Add
                            For icol As Integer = 0 To .Cols.Frozen - 1
                                r.Item(icol) = sdrForecast.Item(flexForecast.Cols(icol).Name)
                            Next
                        End If
                        ' Each period column covers the half-open span from its start date up to,
                        ' but not including, the start plus intDateInc. A week column starting
                        ' Monday takes orders from Monday until before the next Monday. An order
                        ' matching no column adds nothing.
                        For f As Integer = .Cols.Frozen To .Cols.Count - 2
                            d1 = CDate(.Cols(f).UserData)
                            d2 = d1.AddDays(intDateInc)
                            If sdrForecast.Item("OrderDate") >= d1 And sdrForecast.Item("OrderDate") < d2 Then

                                r(f) += sdrForecast.Item(PeriodValue)
                                Exit For
                            End If
                        Next

                    End While

                End If
                sdrForecast.Close()

                ' Totals Column
                For f0 As Integer = 1 To .Rows.Count - 1
                    ' The row total adds only the period columns and skips the totals column
                    ' itself; it covers every row below the header.
                    Dim cSum As Single = 0
                    For ff As Integer = .Cols.Frozen To .Cols.Count - 2
                        cSum += .GetData(f0, ff)
                    Next
                    .SetData(f0, .Cols.Count - 1, cSum)
                Next

                ' Set the outline tree
                If .Rows.Count > 1 Then
                    ' The tree is drawn in column 1, the first visible key column, which is also
                    ' the level-1 grouping column.
                    .Tree.Style = TreeStyleFlags.Complete
                    .Tree.Column = 1

                    'Add subtotals
                    Dim ftSum As Single = 0
                    For ff As Integer = .Cols.Frozen To .Cols.Count - 1
                        ' Level 0 with group column -1 adds an overall total row captioned by
                        ' caption 31. Level 1 adds a subtotal for each change in column 1. Both
                        ' are repeated for every period column and the totals column.
                        .Subtotal(AggregateEnum.Sum, 0, -1, ff, myCaptions.ReadCaption(31))
                        ' ftSum adds row 1's values across the period columns only, and the result
                        ' is written to column 3 of that row.
                        If ff < .Cols.Count - 1 Then ftSum += .GetData(1, ff)
                        .Subtotal(AggregateEnum.Sum, 1, 1, ff)
                    Next
                    .SetData(1, 3, ftSum)

                    ' Scrolls back to the first data row and the first visible column after the
                    ' rebuild.
                    .LeftCol = 1
                    .TopRow = 1
                End If
                .AutoSizeCols()

            End With

        Catch ex As SqlException
            ' Errors are logged without being rethrown, so the grid keeps whatever was built
            ' before the failure; Finally still closes the reader.
            ErrLog.WriteToErrLog(ex, "frmViewSalesForecast FillForecastGrid SqlException", eErrorLevel.Severe, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewSalesForecast FillForecastGrid", eErrorLevel.Severe, "", False)
        Finally
            If Not sdrForecast Is Nothing Then
                If sdrForecast.IsClosed = False Then
                    sdrForecast.Close()
                End If
            End If
            flexForecast.Redraw = True
        End Try

        Hourglass(False)

    End Sub

    Private Sub UpdateGrid(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboGroupBy.SelectedIndexChanged, cboSelect.SelectedIndexChanged, rdoQuantity.CheckedChanged, rdoUnitQuantity.CheckedChanged
        FillGrid()
    End Sub

    Private Sub dtpFrom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged
        ' Stores the new date as an offset from today and saves it at once, so the next Load
        ' reopens the same relative range.
        mySettings.OptionValue("SalesForecastFromDays") = DateDiff(DateInterval.Day, Date.Today, dtpFrom.Value)
        mySettings.SaveNow()
        FillGrid()
    End Sub

    Private Sub dtpTo_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpTo.ValueChanged
        mySettings.OptionValue("SalesForecastToDays") = DateDiff(DateInterval.Day, Date.Today, dtpTo.Value)
        mySettings.SaveNow()
        FillGrid()
    End Sub

End Class
