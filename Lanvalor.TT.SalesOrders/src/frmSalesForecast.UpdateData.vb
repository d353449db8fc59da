' Writes one edited cell of the sales forecast grid back to the sales order tables, then rebuilds
' the grid's sums. UpdateData takes the day from the column's UserData and the stock code and
' customer from the row, then picks a path by column name. Confirmed changes an item's ordered
' quantity, and Ref stamps an item reference on matching orders. Every other column finds or
' creates an order for that day, then updates or appends its item. Field values are gathered in
' clsColumnList objects and written with ExecuteUpdate or ExecuteAppend; the target rows are
' located by DLookup filters built by joining the row ids into the SQL text.
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common

Partial Public Class frmSalesForecast
    Inherits Form

#Region " Class Variables "
#End Region

    ''' <summary>
    ''' Saves the cell at pRow, pCol. The column's UserData must convert to a Date with CDate, and
    ''' the row's StockCodeID and CustomerID cells must convert to Integer. blnAutoUpdate only
    ''' decides whether a cell in a past or today column is cleared before the method returns
    ''' without saving.
    ''' </summary>
    Private Sub UpdateData(ByVal pRow As Integer, ByVal pCol As Integer, ByVal blnAutoUpdate As Boolean)

        ' SalesItemID starts at 0 and stays 0 when no lookup finds an item; the append-or-update
        ' choice near the end depends on that.
        Dim NewRow, SalesOrderID, SalesItemID, StockCodeID, CustomerID, ItemStatus As Integer
        Dim QuantityPerUnit As Double
        Dim strSQL As String
        Dim OrdersColList, SalesItemsColList As clsColumnList
        Dim dt As DataTable
        Dim cmd As SqlClient.SqlCommand
        ' PrevSalesOrderID holds the matching order with OrderStatus 2 for the same day, found
        ' separately from the OrderStatus 1 order held in SalesOrderID.
        Dim PrevSalesOrderID, LeadTimeHrs As Integer
        Dim DeliveryDate As Date

        Try

            ' Columns dated today or earlier are never written to the database.
            If CDate(flexForecast.Cols.Item(pCol).UserData) <= Date.Today Then
                If blnAutoUpdate Then
                    flexForecast(pRow, pCol) = Nothing
                End If
                Exit Sub
            End If

            ' The order-level field list always carries the user and machine, so even a plain
            ' update of an existing order records who touched it.
            OrdersColList = New clsColumnList("PM_SalesOrder")
            OrdersColList.AddFieldValue("UserID", UserGlobals.gUserID, False)
            OrdersColList.AddFieldValue("MachineName", My.Computer.Name, False)

            StockCodeID = flexForecast.Item(pRow, "StockCodeID")
            CustomerID = flexForecast.Item(pRow, "CustomerID")
            ' A missing QuantityPerUnit becomes 0, which switches off the unit/quantity
            ' conversions further down.
            QuantityPerUnit = NullToZero(flexForecast.Item(pRow, "QuantityPerUnit"), 0)

            Select Case flexForecast.Cols.Item(pCol).Name

                Case "Confirmed" ' Save to Sales Order

                    ' Each "(X=id OR id=0)" pair makes a zero id a wildcard. For example, with
                    ' CustomerID 0 the filter reads "(CustomerID=0 OR 0=0)", which matches any
                    ' customer on that date. The Confirmed path filters on CustomerID, while the
                    ' other paths filter on DepotID.
                    PrevSalesOrderID = NullToZero(PMdb.DLookup("SalesOrderID", "VW_SalesOrders", "OrderStatus=2 AND (CustomerID=" & CustomerID & " OR " & CustomerID & "=0) AND (StockCodeID=" & StockCodeID & " OR " & StockCodeID & "=0) AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(CDate(flexForecast.Cols.Item(pCol).UserData), True)), 0)

                    SalesItemID = NullToZero(PMdb.DLookup("SalesItemID", "VW_SalesOrders", "SalesOrderID=" & PrevSalesOrderID & " AND (StockCodeID=" & StockCodeID & " OR " & StockCodeID & " =0) AND (CustomerID=" & CustomerID & " OR " & CustomerID & "=0) "), 0)

                    ' Always call the "Edit" Customer Grid
                    SalesItemsColList = New clsColumnList("PM_SalesOrderItems")

                    ' Inside this branch the column name is always Confirmed, so QuantityOrdered
                    ' is always set from the cell.
                    Select Case flexForecast.Cols.Item(pCol).Name
                        Case "Confirmed"
                            SalesItemsColList.AddFieldValue("QuantityOrdered", ConvString(flexForecast.Item(pRow, pCol)), False)
                    End Select

                    SalesItemsColList.AddFieldValue("RecordStatus", RSEnum.rsUpdated, False)
                    ' The item is addressed only by the SalesItemID found in the lookup above.
                    SalesItemsColList.ExecuteUpdate(PMdb.cnn, "SalesItemID=" & SalesItemID, True)

                Case "Ref" ' Add Ref to existing order or create new Firm (Sales) order and save reference.

                    ' The Ref path matches the row's customer against DepotID and writes the
                    ' reference to the item of an OrderStatus 2 order and to the item of an
                    ' OrderStatus 1 order, where each one exists.
                    PrevSalesOrderID = NullToZero(PMdb.DLookup("SalesOrderID", "VW_SalesOrders", "OrderStatus=2 AND (DepotID=" & CustomerID & " OR " & CustomerID & "=0) AND (StockCodeID=" & StockCodeID & " OR " & StockCodeID & "=0) AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(CDate(flexForecast.Cols.Item(pCol).UserData), True)), 0)

                    If PrevSalesOrderID > 0 Then
                        SalesItemID = NullToZero(PMdb.DLookup("SalesItemID", "VW_SalesOrders", "SalesOrderID=" & PrevSalesOrderID & " AND (StockCodeID=" & StockCodeID & " OR " & StockCodeID & " =0) AND (DepotID=" & CustomerID & " OR " & CustomerID & "=0) "), 0)
                        ' Always call the "Edit" Customer Grid
                        SalesItemsColList = New clsColumnList("PM_SalesOrderItems")
                        SalesItemsColList.AddFieldValue("ItemRef", ConvString(flexForecast.Item(pRow, pCol)), False)
                        SalesItemsColList.AddFieldValue("RecordStatus", RSEnum.rsUpdated, False)
                        SalesItemsColList.ExecuteUpdate(PMdb.cnn, "SalesItemID=" & SalesItemID, True)
                    End If

                    ' The OrderStatus 1 lookup is independent of the one above, so a day that has
                    ' both kinds of order gets the reference on both items.
                    SalesOrderID = NullToZero(PMdb.DLookup("SalesOrderID", "VW_SalesOrders", "OrderStatus=1 AND (DepotID=" & CustomerID & " OR " & CustomerID & "=0) AND (StockCodeID=" & StockCodeID & " OR " & StockCodeID & "=0) AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(CDate(flexForecast.Cols.Item(pCol).UserData), True)), 0)

                    If SalesOrderID > 0 Then

                        SalesItemID = NullToZero(PMdb.DLookup("SalesItemID", "VW_SalesOrders", "SalesOrderID=" & SalesOrderID & " AND (StockCodeID=" & StockCodeID & " OR " & StockCodeID & " =0) AND (DepotID=" & CustomerID & " OR " & CustomerID & "=0) "), 0)
                        ' Always call the "Edit" Customer Grid
                        SalesItemsColList = New clsColumnList("PM_SalesOrderItems")
                        SalesItemsColList.AddFieldValue("ItemRef", ConvString(flexForecast.Item(pRow, pCol)), False)
                        SalesItemsColList.AddFieldValue("RecordStatus", RSEnum.rsUpdated, False)
                        SalesItemsColList.ExecuteUpdate(PMdb.cnn, "SalesItemID=" & SalesItemID, True)

                    End If
                Case Else

                    ' Confirmed was already handled by an earlier Case, so this test is always
                    ' true here.
                    If flexForecast.Cols.Item(pCol).Name <> "Confirmed" Then

                        ' These two lookups ignore the stock code. They only ask whether the depot
                        ' already has an order for the day, in each status.
                        PrevSalesOrderID = NullToZero(PMdb.DLookup("SalesOrderID", "VW_SalesOrders", "OrderStatus=2 AND (DepotID=" & CustomerID & " OR " & CustomerID & "=0) AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(CDate(flexForecast.Cols.Item(pCol).UserData), True)), 0)

                        SalesOrderID = NullToZero(PMdb.DLookup("SalesOrderID", "VW_SalesOrders", "OrderStatus=1 AND (DepotID=" & CustomerID & " OR " & CustomerID & "=0) AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(CDate(flexForecast.Cols.Item(pCol).UserData), True)), 0)

                        If SalesOrderID > 0 Then

                            ' The lookup is repeated with the stock code added. If an OrderStatus
                            ' 1 order already carries this stock code, that order is preferred
                            ' over the first one found.
                            ItemStatus = NullToZero(PMdb.DLookup("SalesOrderID", "VW_SalesOrders", "OrderStatus=1 AND (DepotID=" & CustomerID & " OR " & CustomerID & "=0) AND (StockCodeID=" & StockCodeID & " OR " & StockCodeID & "=0) AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(CDate(flexForecast.Cols.Item(pCol).UserData), True)), 0)
                            If ItemStatus > 0 Then SalesOrderID = ItemStatus
                            ' RecordStatus is flagged on the order only when the day has no
                            ' OrderStatus 2 order.
                            If PrevSalesOrderID = 0 Then OrdersColList.AddFieldValue("RecordStatus", RSEnum.rsUpdated, False)
                            OrdersColList.ExecuteUpdate(PMdb.cnn, "SalesOrderID=" & SalesOrderID, True)

                            SalesItemID = NullToZero(PMdb.DLookup("SalesItemID", "VW_SalesOrders", "SalesOrderID=" & SalesOrderID & " AND (StockCodeID=" & StockCodeID & " OR " & StockCodeID & " =0) AND (DepotID=" & CustomerID & " OR " & CustomerID & "=0) "), 0)

                        Else

                            ' A new order is booked to the customer returned by
                            ' FNC_GetTopCustomerID for the row's customer, and the row's own
                            ' customer goes into DepotID.
                            OrdersColList.AddFieldValue("CustomerID", PMdb.DLookup("TopCustomerID", "dbo.FNC_GetTopCustomerID()", "CustomerID=" & CustomerID), False)
                            LeadTimeHrs = NullToZero(PMdb.DLookup("DispatchTime", "PM_Customer", "CustomerID=" & CustomerID), 0)
                            DeliveryDate = CDate(flexForecast.Cols.Item(pCol).UserData)
                            If LeadTimeHrs > 0 Then
                                ' DispatchTime is in hours and is turned into whole days with
                                ' CInt, which rounds halves to even: 48 h gives 2 days, 36 h gives
                                ' 2, 12 h gives 0 and 60 h gives 2.
                                LeadTimeHrs = CInt(LeadTimeHrs / 24)
                                DeliveryDate = DeliveryDate.AddDays(-LeadTimeHrs)
                            End If
                            ' OrderDate is the required date less the lead time. With 48 h it is
                            ' two days before the column's date; with no DispatchTime it equals
                            ' DateRequired.
                            OrdersColList.AddFieldValue("OrderDate", DeliveryDate, False)
                            OrdersColList.AddFieldValue("DateRequired", flexForecast.Cols.Item(pCol).UserData, False)
                            OrdersColList.AddFieldValue("DepotID", CustomerID, False)
                            OrdersColList.AddFieldValue("OrderStatus", OrderStatusEnum.osFirmOrder, False)
                            OrdersColList.AddFieldValue("Comments", "Added by Sales Forecast", False)
                            ' ExecuteAppend returns the key of the new order, which the item
                            ' append below then uses. SalesItemID is still 0 on this path, so a
                            ' new item is always appended.
                            SalesOrderID = OrdersColList.ExecuteAppend(PMdb.cnn, "SalesOrderID")

                        End If

                        ' Always call the "Edit" Customer Grid
                        SalesItemsColList = New clsColumnList("PM_SalesOrderItems")

                        ' Once an item is known, a wildcard zero customer or stock code is
                        ' replaced by the item's real value, so the currency, VAT, price and
                        ' new-item fields below refer to concrete records.
                        If CustomerID = 0 Then CustomerID = NullToZero(PMdb.DLookup("CustomerID", "VW_SalesOrders", "SalesItemID=" & SalesItemID), 0)
                        If StockCodeID = 0 Then StockCodeID = NullToZero(PMdb.DLookup("StockCodeID", "VW_SalesOrders", "SalesItemID=" & SalesItemID), 0)

                        strSQL = "SELECT * FROM PM_Customer WHERE (CustomerID = @CustomerID)"
                        cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                        ' Currency and VAT come from the top customer's PM_Customer row. When that
                        ' row is missing, neither field is set on the item.
                        cmd.Parameters.AddWithValue("@CustomerID", PMdb.DLookup("TopCustomerID", "dbo.FNC_GetTopCustomerID()", "CustomerID=" & CustomerID))
                        dt = OpenDataTable(cmd)
                        If dt.Rows.Count > 0 Then
                            SalesItemsColList.AddFieldValue("CurrencyID", dt.Rows(0).Item("CurrencyID"), False)
                            SalesItemsColList.AddFieldValue("VAT", dt.Rows(0).Item("DefaultVAT"), False)
                        End If
                        dt.Dispose()

                        SalesItemsColList.AddFieldValue("UserID", UserGlobals.gUserID, False)
                        SalesItemsColList.AddFieldValue("MachineName", My.Computer.Name, False)

                        ' Each day's columns run ordered quantity, unit quantity, then unit cost,
                        ' so the offsets reach the sibling cells of the edited one.
                        Select Case flexForecast.Cols.Item(pCol).Name
                            Case "UnitCost"
                                SalesItemsColList.AddFieldValue("QuantityOrdered", NullToZero(flexForecast.Item(pRow, pCol - 2), 0), False)
                                SalesItemsColList.AddFieldValue("UnitQuantity", NullToZero(flexForecast.Item(pRow, pCol - 1), 0), False)
                                SalesItemsColList.AddFieldValue("UnitPrice", NullToZero(flexForecast.Item(pRow, pCol), 0), False)
                            Case "Prov"
                                SalesItemsColList.AddFieldValue("QuantityOrdered", NullToZero(flexForecast.Item(pRow, pCol), 0), False)
                                ' The unit count is derived from the quantity and written back
                                ' into the grid. For example, 100 with QuantityPerUnit 24 gives
                                ' CInt(4.17) = 4 units.
                                If QuantityPerUnit > 0 Then flexForecast.Item(pRow, pCol + 1) = CInt(NullToZero(flexForecast.Item(pRow, pCol), 0) / QuantityPerUnit)
                                SalesItemsColList.AddFieldValue("UnitQuantity", NullToZero(flexForecast.Item(pRow, pCol + 1), 0), False)
                                ' A blank price cell is filled from GetLastPrice before it is
                                ' saved, so the grid shows the price that was written.
                                If IsNull(flexForecast.Item(pRow, pCol + 2)) Then flexForecast.Item(pRow, pCol + 2) = GetLastPrice(StockCodeID, CustomerID, 0)
                                SalesItemsColList.AddFieldValue("UnitPrice", NullToZero(flexForecast.Item(pRow, pCol + 2), 0), False)
                            Case "UnitQuantity"
                                SalesItemsColList.AddFieldValue("UnitQuantity", NullToZero(flexForecast.Item(pRow, pCol), 0), False)
                                ' This is the reverse conversion: 4 units with QuantityPerUnit 24
                                ' puts 96 into the quantity cell.
                                If QuantityPerUnit > 0 Then flexForecast.Item(pRow, pCol - 1) = NullToZero(flexForecast.Item(pRow, pCol), 0) * QuantityPerUnit
                                SalesItemsColList.AddFieldValue("QuantityOrdered", NullToZero(flexForecast.Item(pRow, pCol - 1), 0), False)
                                If IsNull(flexForecast.Item(pRow, pCol + 1)) Then flexForecast.Item(pRow, pCol + 1) = GetLastPrice(StockCodeID, CustomerID, 0)
                                SalesItemsColList.AddFieldValue("UnitPrice", NullToZero(flexForecast.Item(pRow, pCol + 1), 0), False)
                            ' Ref is caught by the earlier Case "Ref", so this Case is not
                            ' reached.
                            Case "Ref"
                                SalesItemsColList.AddFieldValue("ItemRef", ConvString(flexForecast.Item(pRow, pCol)), False)
                        End Select

                        ' A found item is updated in place; otherwise a new item is appended to
                        ' the order chosen or created above.
                        If SalesItemID > 0 Then
                            SalesItemsColList.AddFieldValue("RecordStatus", RSEnum.rsUpdated, False)
                            SalesItemsColList.ExecuteUpdate(PMdb.cnn, "SalesItemID=" & SalesItemID, True)
                        Else
                            SalesItemsColList.AddFieldValue("SalesOrderID", SalesOrderID, False)
                            SalesItemsColList.AddFieldValue("StockCodeID", StockCodeID, False)
                            ' UnitStockCodeID is copied from the stock code's PM_StockCode row.
                            SalesItemsColList.AddFieldValue("UnitStockCodeID", PMdb.DLookup("UnitStockCodeID", "PM_StockCode", "StockCodeID=" & StockCodeID), False)
                            SalesItemsColList.AddFieldValue("Comments", "Added by Sales Forecast", False)
                            SalesItemID = SalesItemsColList.ExecuteAppend(PMdb.cnn, "SalesItemID")
                        End If

                    End If

            End Select

            With flexForecast
                .AutoSizeCol(pCol)

                ' The loop variable holds a column index. For each day block starting after the
                ' frozen columns, grand totals (groupOn -1) are added on the block's first, second
                ' and fifth columns.
                For NewRow = .Cols.Frozen To .Cols.Count - 3 Step ColsPerDay
                    .Subtotal(AggregateEnum.Sum, 0, -1, NewRow, "Total")
                    .Subtotal(AggregateEnum.Sum, 0, -1, NewRow + 1, "Total")
                    .Subtotal(AggregateEnum.Sum, 0, -1, NewRow + 4, "Total")
                    .SubtotalPosition = SubtotalPositionEnum.BelowData
                Next

                ' The last two grid columns get grand totals as well.
                .Subtotal(AggregateEnum.Sum, 0, -1, .Cols.Count - 1, "Total")
                .Subtotal(AggregateEnum.Sum, 0, -1, .Cols.Count - 2, "Total")
            End With

            Call UpdateTotals()

        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller gets no signal, and any writes
            ' already made before the failure stay in the database.
            ErrLog.WriteToErrLog(ex, "frmSalesForecast flexForecast_AfterEdit", eErrorLevel.High, "", False)
        End Try

    End Sub


End Class
