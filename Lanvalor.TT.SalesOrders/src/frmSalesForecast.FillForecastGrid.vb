' Builds the sales forecast grid on this form: one block of six columns for each day in the chosen
' date range, with one data row per customer and stock item. It first lays out the fixed header
' rows and frozen columns. It then records the checked customers in TEMP_Selected under the
' current user ID, because the inline queries further down join to that table. Next it loads the
' data rows and fills the day cells, the confirmed cells, the dispatched cells and the two total
' columns from a series of stored procedures and queries. Finally it bolds some rows, adds a grand
' total row and applies cell styles.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports C1.Win.C1FlexGrid

Partial Public Class frmSalesForecast
    Inherits System.Windows.Forms.Form

#Region "Grid Procedures"

    ''' <summary>
    ''' Clears and rebuilds the whole grid from the form's filter controls each time it is called.
    ''' It returns at once while blnIsLoading is set. Errors are logged rather than rethrown, so a
    ''' failed refill leaves whatever rows were added before the failure.
    ''' </summary>
    Private Sub FillForecastGrid()

        If blnIsLoading Then Exit Sub

        ' Every later offset depends on this value: the day loops step by it, and cells are
        ' written at iCol + 0 through iCol + 5 within each day block.
        ColsPerDay = 6

        SystemFunctions.Hourglass(True)

        Dim r As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Try

            With flexForecast

                .SelectionMode = SelectionModeEnum.CellRange

                ' Redraw stays off while the grid is built; the Finally block turns it back on
                ' even when the method leaves early or fails.
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Columns 0 to 8 hold the row identity and descriptive fields. Column 8 also
                ' carries captions in the first two header rows.
                .Cols.Count = 9

                .Cols(0).Name = "ID"
                .Cols(0).Visible = False

                .Cols(1).Name = "CustomerID"
                .Cols(1).Visible = False

                .Cols(2).Name = "Customer"

                .Cols(3).Name = "StockCodeID"
                .Cols(3).Visible = False

                .Cols(4).Name = "StockCode"

                .Cols(5).Name = "NOTUSED"
                .Cols(5).Visible = False

                .LeftCol = 1

                .Cols(6).Name = "UnitName"

                .Cols(7).Name = "QuantityPerUnit"
                .Cols(2).AllowMerging = True

                .Cols(7).Visible = chkShowUnits.Checked

                .Cols(8).Name = "AdjustMix"
                .Cols(8).ImageAlign = ImageAlignEnum.CenterCenter
                .Cols(8).Visible = chkShowFinal.Checked

                ' Only fixed cells merge. Rows 0 and 1 allow merging, so adjacent header cells
                ' with equal text join into one cell, such as the six columns of a single day that
                ' share the same date.
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly

                Dim r1 As Row
                ' Header row 0 holds week numbers above the day columns; row 1 holds the dates.
                r1 = .Rows.Add
                r1.TextAlignFixed = TextAlignEnum.RightCenter
                    r1(8) = SystemGlobals.myCaptions.ReadCaption(59)
                    r1.AllowMerging = True

                    r1 = .Rows.Add
                    r1.TextAlignFixed = TextAlignEnum.RightCenter
                    r1(8) = SystemGlobals.myCaptions.ReadCaption(160)
                    r1.AllowMerging = True

                ' Header row 2 holds the column captions.
                r1 = .Rows.Add
                r1(1) = SystemGlobals.myCaptions.ReadDBCaption("CustomerID")
                r1(2) = SystemGlobals.myCaptions.ReadDBCaption("Customer")
                r1(3) = SystemGlobals.myCaptions.ReadDBCaption("StockCodeID")
                r1(4) = SystemGlobals.myCaptions.ReadDBCaption("StockCode")
                r1(5) = SystemGlobals.myCaptions.ReadDBCaption("Text")
                r1(6) = SystemGlobals.myCaptions.ReadDBCaption("UnitName")
                r1(7) = SystemGlobals.myCaptions.ReadDBCaption("QuantityPerUnit")

                ' At this point Cols.Count is 9 and Rows.Count is 3. Columns 0 to 8 therefore stay
                ' frozen, and rows 0 to 2 become fixed rows. Later loops use Cols.Frozen as the
                ' first day column and Rows.Fixed as the first data row.
                .Cols.Frozen = .Cols.Count
                .Rows.Fixed = .Rows.Count

                If (bShowStockCodes) Then

                Else

                End If

                ' An inverted range leaves only the header layout in the grid. Exit Try still runs
                ' the Finally block, so redraw is turned back on.
                If dtpTo.Value < dtpFrom.Value Then
                    Exit Try
                End If
                dtpFunction.Value = dtpTo.Value

                .AllowSorting = AllowSortingEnum.SingleColumn

                Dim c As Column
                ' The count is in days, and the loop runs from 0 to that count inclusive. For
                ' example, Monday to Wednesday gives 2, so there are 3 day blocks of 6 columns:
                ' columns 9 to 26. The two total columns then become 27 and 28.
                Dim iWeeks As Integer = DateDiff(DateInterval.Day, dtpFrom.Value, dtpTo.Value)
                Dim iCol As Integer
                Dim iWeek As Integer
                For iWeek = 0 To iWeeks
                    For iCol = 1 To ColsPerDay
                        c = .Cols.Add
                        ' The day's date is kept in UserData on each of the six columns. The fill
                        ' loops read it back from the first column of each block to find the
                        ' matching day.
                        c.UserData = dtpFrom.Value.AddDays(iWeek)
                        ' c(0), c(1) and c(2) write into header rows 0, 1 and 2 of this column.
                        c(0) = SystemFunctions.GetWeekNo(CDate(c.UserData))
                        c(1) = Format(c.UserData, "ddd dd-MMM")
                        ' A numeric type makes the += in the fill loops add values up. The Ref
                        ' column is switched to String just below.
                        c.DataType = GetType(Single) 'MOD:2007-10-18 - Required
                        c.AllowSorting = False

                        Select Case iCol

                            Case 1
                                c.Name = "Prov"

                            Case 2
                                c.Name = "UnitQuantity"
                                c.Visible = chkShowUnits.Checked

                            Case 3
                                c.Name = "UnitCost"
                                c.Visible = chkShowPrices.Checked
                                c.Format = LocalizationFunctions.NumberFormat(4)

                            Case 4
                                c.Name = "Ref"
                                c.Visible = chkShowRef.Checked
                                c.DataType = GetType(System.String)
                                c.AllowSorting = True

                            Case 5
                                c.Name = "Confirmed"
                                c.Visible = chkShowConfirmed.Checked

                            Case 6
                                c.Name = "DispatchWeight"
                                c.AllowEditing = False
                                c.Visible = chkShowDispatchWeights.Checked

                        End Select

                        ' The caption comes from the column name set in the Select above, so the
                        ' names also act as caption keys.
                        c(2) = SystemGlobals.myCaptions.ReadDBCaption(c.Name)
                        c.TextAlignFixed = TextAlignEnum.CenterCenter

                    Next
                Next

                ' Second-to-last column, filled from QRY_SalesForecastGrid_ConfirmedTotal further
                ' down.
                c = .Cols.Add
                c(0) = SystemGlobals.myCaptions.ReadDBCaption("Totals")
                c.DataType = GetType(Single) 'MOD:2007-10-18 - Required
                c.AllowSorting = False
                c.Name = "Forecast Totals"

                ' Last column, filled from the inline sum of orders with OrderStatus 2.
                c = .Cols.Add
                c(0) = SystemGlobals.myCaptions.ReadDBCaption("Confirmed Totals")
                c.DataType = GetType(Single) 'MOD:2007-10-18 - Required
                c.AllowSorting = False
                c.Name = "Confirmed Totals"
                c.Visible = chkShowConfirmed.Checked

                ' With no customers checked, the grid keeps only its headers and none of the
                ' queries run.
                If lstCustomers.CheckedItems.Count < 1 Then Exit Try

                ' With a single customer, every row belongs to that customer, so the Customer
                ' column is hidden.
                If lstCustomers.CheckedItems.Count = 1 Then
                    .Cols("Customer").Visible = False
                Else
                    .Cols("Customer").Visible = True
                End If

                cmd = New SqlCommand
                Dim strSQL As String

                ' Clearing this user's rows first keeps TEMP_Selected equal to the current set of
                ' checked customers. Stale IDs from an earlier fill would otherwise still match in
                ' the joins below.
                strSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
                cmd = New SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                cmd.ExecuteNonQuery()

                Dim v As SystemClasses.ListViewItemID

                strSQL = "INSERT INTO TEMP_Selected (SelectedID, UserID) VALUES (@CustomerID, @UserID)"

                ' Each checked item adds one TEMP_Selected row holding its ID and the user ID.
                For Each v In lstCustomers.CheckedItems

                    cmd = New SqlCommand(strSQL, SystemGlobals.PMdb.cnn)

                    cmd.CommandText = strSQL
                    cmd.Parameters.AddWithValue("@CustomerID", v.ID)
                    cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                    cmd.ExecuteNonQuery()

                Next v

                Dim lngCustomerID As Integer
                If lstCustomers.CheckedItems.Count > 1 Then
                    lngCustomerID = 0
                Else
                    v = CType(lstCustomers.CheckedItems(0), SystemClasses.ListViewItemID)
                    lngCustomerID = v.ID
                End If

                ' Returns one result row per grid row. The checkboxes, the stock code and the
                ' optional sub-group are passed as filters.
                cmd = New SqlCommand
                With cmd
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_SalesForecastGrid"

                    .Parameters.AddWithValue("@ShowRaw", chkShowRaw.Checked)
                    .Parameters.AddWithValue("@ShowInspected", chkShowInspected.Checked)
                    .Parameters.AddWithValue("@ShowFinal", chkShowFinal.Checked)
                    .Parameters.AddWithValue("@ShowOnlyCustomerSpecific", chkCustomerSpecific.Checked)
                    .Parameters.AddWithValue("@StockCodeID", cboStockCode.ID())
                    .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

                    'If the user has choosen a sub-group.
                    If cboStockSubGroup.SelectedIndex > 0 Then
                        .Parameters.AddWithValue("@StockCodeSubGroup", cboStockSubGroup.Text)
                    End If

                    r = .ExecuteReader
                End With

                Dim rowData As Row
                ' Data rows are appended after the three fixed rows, in the order the procedure
                ' returns them.
                If r.HasRows Then
                    Dim images As New clsImages
                    Do While r.Read
                        rowData = .Rows.Add
                        rowData.Item("StockCodeID") = r.Item("StockCodeID")
                        rowData.Item("CustomerID") = r.Item("CustomerID")
                        rowData.Item("StockCode") = r.Item("StockCode")
                        rowData.Item("Customer") = r.Item("CustomerName")
                        rowData.Item("UnitName") = r.Item("UnitName")
                        rowData.Item("QuantityPerUnit") = r.Item("QuantityPerUnit")
                        ' Items with StockTypeID 3 get an icon in the AdjustMix column, where a
                        ' double-click opens their mix (flexForecast_DoubleClick).
                        If SystemFunctions.NullToZero(r.Item("StockTypeID"), 0) = 3 Then
                            .SetCellImage(rowData.Index, .Cols("AdjustMix").Index, images.LoadResource("Textdoc_16x16"))
                        End If
                    Loop
                    ' Scrolls back to the top after the rows are loaded.
                    .TopRow = 1
                End If
            r.Close()
            End With

            ' Without data rows there is nothing to match, so the remaining queries are skipped.
            If flexForecast.Rows.Count = flexForecast.Rows.Fixed Then
                Exit Try
            End If

            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesForecastGrid_Data"

                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                ' EndOfDate stretches the upper bound to the end of the last day, so orders later
                ' on that day fall inside the range.
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))
                .Parameters.AddWithValue("@StockCodeID", cboStockCode.ID())
                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

                r = .ExecuteReader()
            End With

            If r.HasRows Then
                Do While r.Read

                    For iRow As Integer = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1

                        Dim row As Row

                        row = flexForecast.Rows(iRow)
                        ' Result rows are matched on stock code and on DepotID against the row's
                        ' CustomerID. Only the first matching grid row is updated, because the
                        ' Exit For below stops the search. A result row with no match is dropped.
                        If row("StockCodeID") = r.Item("StockCodeID") And row("CustomerID") = r.Item("DepotID") Then
                            ' Stepping by ColsPerDay visits only the first column of each day
                            ' block. With Frozen at 9 that is 9, 15, 21 and so on. Comparing short
                            ' date strings ignores any time of day.
                            For iCol As Integer = flexForecast.Cols.Frozen To flexForecast.Cols.Count - 1 Step ColsPerDay
                                If (CDate(flexForecast.Cols(iCol).UserData).ToShortDateString = CDate(r.Item("DateRequired")).ToShortDateString) Then
                                    ' Values are added to what the cell already holds. Several
                                    ' result rows for the same customer, item and day add up,
                                    ' except UnitPrice, which keeps the last row's value.
                                    row(iCol) += SystemFunctions.NullToZero(r.Item("QuantityOrdered"), 0)
                                    row(iCol + 1) += SystemFunctions.NullToZero(r.Item("UnitQuantity"), 0)
                                    row(iCol + 2) = SystemFunctions.NullToZero(r.Item("UnitPrice"), 0)
                                    ' The Ref column is String-typed, so += appends the text
                                    ' rather than adding numbers.
                                    row(iCol + 3) += SystemFunctions.ConvString(r.Item("ItemRef"))
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next

                Loop
            End If
            r.Close()

            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesForecastGrid_Confirmed"

                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))
                .Parameters.AddWithValue("@StockCodeID", cboStockCode.ID())
                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

                r = .ExecuteReader()
            End With

            If r.HasRows Then
                Do While r.Read

                    For iRow As Integer = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1

                        Dim row As Row

                        row = flexForecast.Rows(iRow)
                        If row("StockCodeID") = r.Item("StockCodeID") And row("CustomerID") = r.Item("DepotID") Then
                            For iCol As Integer = flexForecast.Cols.Frozen To flexForecast.Cols.Count - 1 Step ColsPerDay
                                ' The column's date must equal DateRequired exactly, time
                                ' included, unlike the string comparison used for the data step
                                ' above.
                                If CDate(flexForecast.Cols(iCol).UserData) = r.Item("DateRequired") Then
                                    ' Offset 4 is the Confirmed column of the matched day.
                                    row(iCol + 4) += SystemFunctions.NullToZero(r.Item("QuantityOrdered"), 0)
                                    System.Diagnostics.Debug.Print(row(iCol + 4))

                                    ' The SalesItemID is kept as the cell's user data unless
                                    ' OrderStatus is 3. Cells for status 3 orders carry no such
                                    ' ID.
                                    If SystemFunctions.NullToZero(r.Item("OrderStatus"), 0) <> 3 Then
                                        flexForecast.SetUserData(iRow, iCol + 4, SystemFunctions.NullToZero(r.Item("SalesItemID"), 0))
                                    End If
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next

                Loop
            End If
            r.Close()

            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesForecastGrid_Dispatched"

                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))
                .Parameters.AddWithValue("@StockCodeID", cboStockCode.ID())
                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

                r = .ExecuteReader()
            End With

            If r.HasRows Then
                Do While r.Read

                    For iRow As Integer = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1

                        Dim row As Row

                        row = flexForecast.Rows(iRow)
                        If row("StockCodeID") = r.Item("StockCodeID") And row("CustomerID") = r.Item("DepotID") Then
                            For iCol As Integer = flexForecast.Cols.Frozen To flexForecast.Cols.Count - 1 Step ColsPerDay
                                If CDate(flexForecast.Cols(iCol).UserData) = r.Item("DateRequired") Then
                                    ' Offset 5 is the DispatchWeight column. Each cell that
                                    ' receives a dispatched amount is given the RedForeColour
                                    ' style.
                                    row(iCol + 5) += SystemFunctions.NullToZero(r.Item("QuantityDispatched"), 0)
                                    flexForecast.SetCellStyle(row.Index, flexForecast.Cols(iCol + 5).Index, "RedForeColour")
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next

                Loop
            End If
            r.Close()

            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesForecastGrid_ConfirmedTotal"

                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))
                .Parameters.AddWithValue("@StockCodeID", cboStockCode.ID())
                .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

                r = .ExecuteReader()
            End With

            If r.HasRows Then
                Do While r.Read

                    For iRow As Integer = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1

                        Dim row As Row

                        row = flexForecast.Rows(iRow)
                        If row("StockCodeID") = r.Item("StockCodeID") And row("CustomerID") = r.Item("DepotID") Then
                            ' The second-to-last column has no date. Each result row is added
                            ' straight into the matched row's cell.
                            Dim iCol As Integer = flexForecast.Cols.Count - 2
                            row(iCol) += SystemFunctions.NullToZero(r.Item("QuantityOrdered"), 0)
                            System.Diagnostics.Debug.Print(row(iCol))
                            Exit For
                        End If
                    Next

                Loop
            End If
            r.Close()


            Dim strSelect As String

            ' Sums ordered quantity per customer and item for the user's selected customers. Only
            ' orders with OrderStatus 2 required within the range count. A StockCodeID of 0 means
            ' all items.
            strSelect = "SELECT SUM(QuantityOrdered) as QuantityOrdered, CustomerID ,StockCodeID " & _
                        "FROM dbo.VW_SalesOrders INNER JOIN TEMP_Selected ON TEMP_Selected.SelectedID=VW_SalesOrders.DepotID and TEMP_Selected.UserID=@UserID  " & _
                        "WHERE (StockCodeID=@StockCodeID OR @StockCodeID=0) " & _
                        "AND (DateRequired BETWEEN @DateFrom AND @DateTo) " & _
                        "AND (OrderStatus = 2) GROUP BY CustomerID,StockCodeID"

            cmd = New SqlCommand(strSelect, SystemGlobals.PMdb.cnn)

            cmd.Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
            cmd.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))
            cmd.Parameters.AddWithValue("@StockCodeID", cboStockCode.ID())
            cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

            r = cmd.ExecuteReader()

            If r.HasRows Then
                Do While r.Read

                    For iRow As Integer = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1

                        Dim row As Row

                        row = flexForecast.Rows(iRow)
                        If row("StockCodeID") = r.Item("StockCodeID") And row("CustomerID") = r.Item("CustomerID") Then
                            ' The last column takes the sum from the inline query.
                            Dim iCol As Integer = flexForecast.Cols.Count - 1
                            row(iCol) += SystemFunctions.NullToZero(r.Item("QuantityOrdered"), 0)
                            System.Diagnostics.Debug.Print(row(iCol))
                            Exit For
                        End If
                    Next

                Loop
            End If
            r.Close()

            ' Finds customer and item pairs with any positive ordered quantity, with no date
            ' filter. The matching grid rows get bold Customer, StockCode and UnitName cells.
            strSelect = "SELECT DISTINCT CustomerID ,StockCodeID " & _
                        "FROM VW_SalesOrders INNER JOIN TEMP_Selected ON TEMP_Selected.SelectedID=VW_SalesOrders.DepotID and TEMP_Selected.UserID=@UserID  " & _
                        "WHERE (StockCodeID=@StockCodeID OR @StockCodeID=0) " & _
                        "AND (QuantityOrdered > 0)"

            cmd = New SqlCommand(strSelect, SystemGlobals.PMdb.cnn)

            cmd.Parameters.AddWithValue("@StockCodeID", cboStockCode.ID())
            cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)

            r = cmd.ExecuteReader()

            If r.HasRows Then
                Do While r.Read

                    For iRow As Integer = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1

                        Dim row As Row

                        row = flexForecast.Rows(iRow)
                        If row("StockCodeID") = r.Item("StockCodeID") And row("CustomerID") = r.Item("CustomerID") Then
                            flexForecast.SetCellStyle(row.Index, flexForecast.Cols("Customer").Index, "NormalBold")
                            flexForecast.SetCellStyle(row.Index, flexForecast.Cols("StockCode").Index, "NormalBold")
                            flexForecast.SetCellStyle(row.Index, flexForecast.Cols("UnitName").Index, "NormalBold")
                            Exit For
                        End If
                    Next

                Loop
            End If
            r.Close()

            ' Sized before the total row exists, so the widths fit the headers and data cells.
            flexForecast.AutoSizeCols()

            'Totals
            For iCol As Integer = flexForecast.Cols.Frozen To flexForecast.Cols.Count - 3 Step ColsPerDay
                flexForecast.Subtotal(AggregateEnum.Sum, 0, -1, iCol, "Total")
                flexForecast.Subtotal(AggregateEnum.Sum, 0, -1, iCol + 1, "Total")
                flexForecast.Subtotal(AggregateEnum.Sum, 0, -1, iCol + 4, "Total")
                flexForecast.Subtotal(AggregateEnum.Sum, 0, -1, iCol + 5, "Total")

                flexForecast.SubtotalPosition = SubtotalPositionEnum.BelowData
            Next iCol
            ' The two total columns are summed separately because the loop above does not reach
            ' them.
            flexForecast.Subtotal(AggregateEnum.Sum, 0, -1, flexForecast.Cols.Count - 1, "Total")
            flexForecast.Subtotal(AggregateEnum.Sum, 0, -1, flexForecast.Cols.Count - 2, "Total")


            ' Applies the Subtotal0 style to both total columns on every data row and on the grand
            ' total row.
            For iCol As Integer = flexForecast.Cols.Count - 2 To flexForecast.Cols.Count - 1
                For iRow As Integer = flexForecast.Rows.Fixed To flexForecast.Rows.Count - 1
                    flexForecast.SetCellStyle(iRow, iCol, flexForecast.Styles("Subtotal0"))
                Next
            Next

            ' The last row is the grand total row added by Subtotal. Its cells from column 5
            ' onward get the ZeroDeciamls style.
            For iCol As Integer = 5 To flexForecast.Cols.Count - 1
                flexForecast.SetCellStyle(flexForecast.Rows.Count - 1, iCol, flexForecast.Styles("ZeroDeciamls"))
            Next

        Catch ex As SqlException
            ' Logged without rethrowing, so the caller receives no error and the grid keeps
            ' whatever had been filled so far.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmSalesForecast FillForecastGrid SqlException", eErrorLevel.Error, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmSalesForecast FillForecastGrid", eErrorLevel.Error, "", False)
        Finally
            ' Closes a reader that an exception left open, so the shared connection is not left
            ' with an open reader.
            If Not (r Is Nothing) Then
                If Not (r.IsClosed) Then r.Close()
            End If
            flexForecast.Redraw = True
        End Try
        ' Runs after the Try block on every path that reaches it, including the early Exit Try
        ' exits.
        SystemFunctions.Hourglass(False)

    End Sub

#End Region


End Class
