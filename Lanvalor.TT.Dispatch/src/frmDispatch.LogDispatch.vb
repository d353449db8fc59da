' Logs the units on the current pallet against the open dispatch, writing or topping up one
' PM_DispatchItems row per dispatch, sales item, stock item and position, then booking a dispatch
' movement on the stock item. Scanned-in buffer pallets are handled batch by batch from the
' barcodes in flexUnits, with the main batch's pallet item booked last. Other pallets are handled
' row by row, and their units can first be moved into a new split batch. PositionCriteria supplies
' the position part of every lookup, so that reads match the Position that was written. After a
' good log the form is cleared and the sales order's stock lists are reloaded.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.StockControl

Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' intDispatchItemID is a form field reused as each row's ID, and its final value decides
    ''' whether the success path at the end runs. If no row is written, for example because every
    ''' quantity is 0 or no barcode matches a batch, the form is left as it was and no message
    ''' appears.
    ''' </summary>
    Private Sub btnLogDispatch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogDispatch.Click
        Try

            If Not ValidatePallet() Then Exit Sub

            ' The cursor is restored after End Try, which is reached on success, after either
            ' handler, and through Exit Try.
            Hourglass(True)
            ' Cleared so that the success check after the branches only sees an ID written by this
            ' click.
            intDispatchItemID = 0

            'Is this dispatch a Buffer Pallets?
            If batch.BatchSource = eStockBatchSource.ScanIn Then

                ' A fresh batch object is loaded for each grid row from that row's barcode; rows
                ' whose barcode matches no batch are skipped.
                Dim tmpBatch As clsStockBatch

                ' Starts at row 1, leaving row 0 of the grid out.
                For R As Integer = 1 To flexUnits.Rows.Count - 1

                    tmpBatch = New clsStockBatch
                    If tmpBatch.BatchExists(flexUnits.Item(R, "Barcode")) Then
                        For Each itm As clsStockItem In tmpBatch.StockItems
                            'Try to allocate the dispatch to the order
                            Dim clmns As New clsColumnList("PM_DispatchItems")

                            ' Looks for an open row (RecordStatus below 201) for the same
                            ' dispatch, sales item, stock item and position. A match is topped up
                            ' instead of being duplicated, and NullToZero turns no match into 0.
                            intDispatchItemID = NullToZero(PMdb.DLookup("DispatchitemID", "PM_DispatchItems", "DispatchID=" & intDispatchID & " AND SalesItemID = " & flexUnits.Item(R, "SalesItemID") & " AND StockItemID = " & itm.StockItemID & " AND " & PositionCriteria() & " AND RecordStatus < 201"), 0)

                            clmns.AddFieldValue("DispatchID", intDispatchID, False)
                            clmns.AddFieldValue("SalesItemID", flexUnits.Item(R, "SalesItemID"), False)
                            clmns.AddFieldValue("StockItemID", itm.StockItemID, False)
                            If cboPosition.SelectedIndex <> -1 Then clmns.AddFieldValue("Position", cboPosition.ID, False)

                            Dim nw As Single
                            Dim qty As Single


                            'New row then add the row, otherwise add to existing row
                            If intDispatchItemID = 0 Then
                                nw = itm.NetWeight
                                qty = itm.Quantity
                            Else
                                ' The existing totals are read back and the item's amounts are
                                ' added to them. For example, a row holding 20 units and 50 kg
                                ' plus an item of 5 units and 12.5 kg is rewritten as 25 and 62.5.
                                nw = NullToZero(PMdb.DLookup("NetWeight", "PM_DispatchItems", "DispatchID=" & intDispatchID & " AND SalesItemID = " & flexUnits.Item(R, "SalesItemID") & " AND StockItemID = " & itm.StockItemID & " AND " & PositionCriteria() & " AND RecordStatus < 201"), 0)
                                qty = NullToZero(PMdb.DLookup("Quantity", "PM_DispatchItems", "DispatchID=" & intDispatchID & " AND SalesItemID = " & flexUnits.Item(R, "SalesItemID") & " AND StockItemID = " & itm.StockItemID & " AND " & PositionCriteria() & " AND RecordStatus < 201"), 0)

                                nw += itm.NetWeight
                                qty += itm.Quantity
                            End If

                            clmns.AddFieldValue("Quantity", qty, False)
                            ' Weight is only written when positive, so a zero leaves the column
                            ' unchanged on update and unset on append.
                            If nw > 0 Then clmns.AddFieldValue("NetWeight", nw, False)
                            ' Dispatch temperature is stored only for stock types below 10, and
                            ' only when the text box holds a number.
                            If itm.StockTypeID < 10 Then
                                If IsNumeric(txtDispatchTemp.Text) Then clmns.AddFieldValue("DispatchTemp", txtDispatchTemp.Text, False)
                            End If

                            ' In this branch the user and time are stamped on updates as well as
                            ' on appends.
                            clmns.AddFieldValue("UserID", gUserID, False)
                            clmns.AddFieldValue("Updated", Now, False)

                            If intDispatchItemID = 0 Then
                                ' ExecuteAppend returns the new key from the DispatchItemID
                                ' column; an update keeps the ID found by the lookup.
                                intDispatchItemID = clmns.ExecuteAppend(PMdb.cnn, "DispatchItemID")
                            Else
                                clmns.ExecuteUpdate(PMdb.cnn, "DispatchitemID = " & intDispatchItemID, True)
                            End If

                            ' The movement links the stock item to the dispatch row and is skipped
                            ' when no positive ID came back.
                            If intDispatchItemID > 0 Then itm.AddMovement(eMovementSource.DispatchItem, intDispatchItemID, Date.MinValue, "", "")

                        Next

                        ' Each scanned batch is closed once all its items are booked.
                        tmpBatch.CloseBatch()
                    End If

                Next

                ' The main batch's pallet item is booked after the scanned batches, only when it
                ' holds a positive quantity, and always against the sales item of grid row 1.
                If batch.PalletItem.Quantity > 0 Then

                    intDispatchItemID = NullToZero(PMdb.DLookup("DispatchitemID", "PM_DispatchItems", "DispatchID=" & intDispatchID & " AND SalesItemID = " & flexUnits.Item(1, "SalesItemID") & " AND StockItemID = " & batch.PalletItem.StockItemID & " AND " & PositionCriteria() & " AND RecordStatus < 201"), 0)

                    Dim clmns As New clsColumnList("PM_DispatchItems")
                    clmns.AddFieldValue("DispatchID", intDispatchID, False)
                    clmns.AddFieldValue("SalesItemID", flexUnits.Item(1, "SalesItemID"), False)
                    clmns.AddFieldValue("StockItemID", batch.PalletItem.StockItemID, False)
                    If cboPosition.SelectedIndex <> -1 Then clmns.AddFieldValue("Position", cboPosition.ID, False)

                    Dim qty As Single
                    'New row then add the row, otherwise add to existing row
                    If intDispatchItemID = 0 Then
                        qty = batch.PalletItem.Quantity
                    Else
                        ' Repeated logs of the same pallet item add onto one row rather than
                        ' creating new ones.
                        qty = NullToZero(PMdb.DLookup("Quantity", "PM_DispatchItems", "DispatchID=" & intDispatchID & " AND SalesItemID = " & flexUnits.Item(1, "SalesItemID") & " AND StockItemID = " & batch.PalletItem.StockItemID & " AND " & PositionCriteria() & " AND RecordStatus < 201"), 0)
                        qty += batch.PalletItem.Quantity
                    End If
                    clmns.AddFieldValue("Quantity", qty, False)
                    ' Unlike the scanned items, an existing pallet row keeps its original user and
                    ' time; only its quantity changes in value.
                    If intDispatchItemID = 0 Then
                        clmns.AddFieldValue("UserID", gUserID, False)
                        clmns.AddFieldValue("Updated", Now, False)
                        intDispatchItemID = clmns.ExecuteAppend(PMdb.cnn, "DispatchItemID")
                    Else
                        clmns.ExecuteUpdate(PMdb.cnn, "DispatchitemID = " & intDispatchItemID, True)
                    End If

                    If intDispatchItemID > 0 Then
                        batch.PalletItem.AddMovement(eMovementSource.DispatchItem, intDispatchItemID, Date.MinValue, "", "")
                    End If

                End If

                ' The buffer pallet itself is closed after every scanned batch and its pallet item
                ' are booked.
                batch.CloseBatch()


            Else
                'Is this dispatch a split pallet at boundary
                Dim splitPallet As Integer
                ' A setting value of 1 turns splitting on; a missing setting reads as 0.
                splitPallet = NullToZero(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.SplitPallet), 0)

                Dim myBatch As clsStockBatch
                myBatch = Nothing

                ' A split batch of the chosen pallet type is made only when splitting is on, the
                ' stock is not being closed, and a pallet type other than the first list entry is
                ' picked. Otherwise myBatch stays Nothing and every split step below is skipped.
                If splitPallet = 1 And chkCloseStock.Checked = False And cboPalletType.SelectedIndex > 0 Then
                    myBatch = batch.CreateBatchSplit(cboPalletType.ID)
                End If

                ' blnClosePallet asks for a pallet to be added after the loop. labelDispatchItemID
                ' keeps the row ID of the batch's primary item for the label, and stays 0 if that
                ' item is not dispatched.
                Dim blnClosePallet As Boolean = False
                Dim labelDispatchItemID As Integer
                'Loop through units and apply dispatches and split to the new pallet if required
                For r As Integer = 1 To flexUnits.Rows.Count - 1

                    ' Column 3 is read as the quantity to dispatch and column 0 as the stock item
                    ' ID. Empty quantities read as 0, and rows of 0 or less are skipped.
                    Dim qty As Single = NullToZero(flexUnits.GetData(r, 3), 0)
                    If qty > 0 Then
                        For Each si As clsStockItem In batch.StockItems
                            If si.StockItemID = flexUnits.GetData(r, 0) Then
                                ' Held before the movements below reload the item's totals.
                                Dim sngHeld As Single = si.Quantity

                                'If the items is selected for the SplitBatch we are creating
                                Dim myItem As clsStockItem = Nothing
                                If Not myBatch Is Nothing Then
                                    ' Pallets are added by qty, with no weight, to the first
                                    ' pallet item of the split batch; only that item is adjusted
                                    ' in this case.
                                    If si.StockTypeID = eStockType.Pallets Then    'Packaging if not in the current batch
                                        Dim pi As clsStockItem
                                        For Each pi In myBatch.StockItems
                                            If pi.StockTypeID = eStockType.Pallets Then
                                                pi.AddAdjustment(qty, 0, "From split pallet", eMovementSource.StockAdjustment, 0, "")
                                                myItem = pi
                                                Exit For

                                            End If
                                        Next
                                    Else
                                        ' Units go to the split item with the same stock code. If
                                        ' the split batch has none, myItem stays Nothing and the
                                        ' dispatch is booked on the source item.
                                        For Each bi As clsStockItem In myBatch.StockItems
                                            If bi.StockCodeID = si.StockCodeID Then  'Same unit then add the stock
                                                Dim splitNw As Single = 0
                                                ' Weight moves pro rata, so totals across both
                                                ' batches still agree. With 10 units weighing 25 kg
                                                ' and qty 4, splitNw is 4 / 10 * 25 = 10 kg, which
                                                ' is added to the split item and taken from the
                                                ' source. Items with no weight move none.
                                                If si.NetWeight > 0 Then splitNw = qty / si.Quantity * si.NetWeight
                                                bi.AddAdjustment(qty, splitNw, "From split pallet", eMovementSource.StockAdjustment, 0, "")
                                                si.AddAdjustment(-qty, -splitNw, "Split pallet", eMovementSource.StockAdjustment, 0, "")
                                                myItem = bi
                                                Exit For

                                            End If
                                        Next
                                    End If
                                End If


                                'Try to allocate the dispatch to the order
                                Dim clmns As New clsColumnList("PM_DispatchItems")

                                clmns.AddFieldValue("DispatchID", intDispatchID, False)
                                clmns.AddFieldValue("SalesItemID", intSalesItemID, False)
                                Dim nStockItemID As Integer
                                ' The dispatch row points at the split item when one was found, so
                                ' the units leave from the new pallet.
                                If Not myItem Is Nothing Then
                                    nStockItemID = myItem.StockItemID
                                Else
                                    nStockItemID = si.StockItemID
                                End If
                                clmns.AddFieldValue("StockItemID", nStockItemID, False)
                                If cboPosition.SelectedIndex <> -1 Then clmns.AddFieldValue("Position", cboPosition.ID, False)

                                ' The lookup uses the stock item the row will point at, so split
                                ' items and source items get separate rows.
                                Me.intDispatchItemID = NullToZero(PMdb.DLookup("DispatchitemID", "PM_DispatchItems", "DispatchID=" & intDispatchID & " AND SalesItemID = " & intSalesItemID & " AND StockItemID = " & nStockItemID & " AND " & PositionCriteria() & " AND RecordStatus < 201"), 0)


                                Dim nw As Single
                                Dim nq As Single
                                'New row then add the row, otherwise add to existing row
                                If intDispatchItemID = 0 Then
                                    ' A new row gets the pro rata share of the item's net weight
                                    ' for qty, worked from si's current quantity and weight.
                                    nw = qty / si.Quantity * si.NetWeight
                                    nq = qty
                                Else
                                    nw = NullToZero(PMdb.DLookup("NetWeight", "PM_DispatchItems", "DispatchID=" & intDispatchID & " AND SalesItemID = " & intSalesItemID & " AND StockItemID = " & nStockItemID & " AND " & PositionCriteria() & " AND RecordStatus < 201"), 0)
                                    nq = NullToZero(PMdb.DLookup("Quantity", "PM_DispatchItems", "DispatchID=" & intDispatchID & " AND SalesItemID = " & intSalesItemID & " AND StockItemID = " & nStockItemID & " AND " & PositionCriteria() & " AND RecordStatus < 201"), 0)

                                    nw += qty / si.Quantity * si.NetWeight
                                    nq += qty
                                End If

                                clmns.AddFieldValue("Quantity", nq, False)
                                If nw > 0 Then clmns.AddFieldValue("NetWeight", nw, False)
                                If si.StockTypeID < 10 Then
                                    If IsNumeric(txtDispatchTemp.Text) Then clmns.AddFieldValue("DispatchTemp", txtDispatchTemp.Text, False)
                                    ' Unless the stock is free, the order's allocation of the
                                    ' source item, not the split item, is flagged as picked.
                                    If Not chkFreeStock.Checked Then 'We are going to record that the stock has been picked
                                        Dim clmnp As New clsColumnList("PM_StockBatchAllocation")
                                        clmnp.AddFieldValue("Picked", True, False)
                                        clmnp.ExecuteUpdate(PMdb.cnn, "StockItemID=" & si.StockItemID & " AND SalesItemID = " & intSalesItemID & " AND RecordStatus < 201", True)
                                    End If
                                End If

                                ' On update the row keeps its original user and time.
                                If intDispatchItemID = 0 Then
                                    clmns.AddFieldValue("UserID", gUserID, False)
                                    clmns.AddFieldValue("Updated", Now, False)
                                    intDispatchItemID = clmns.ExecuteAppend(PMdb.cnn, "DispatchItemID")
                                Else
                                    clmns.ExecuteUpdate(PMdb.cnn, "DispatchitemID = " & intDispatchItemID, True)
                                End If

                                If intDispatchItemID > 0 Then
                                    If Not myItem Is Nothing Then
                                        myItem.AddMovement(eMovementSource.DispatchItem, intDispatchItemID, Date.MinValue, "", "")
                                    Else
                                        si.AddMovement(eMovementSource.DispatchItem, intDispatchItemID, Date.MinValue, "", "")
                                    End If
                                    ' Only the primary item's row ID is kept, for the label
                                    ' printed after the loop.
                                    If si Is batch.PrimaryItem Then
                                        labelDispatchItemID = intDispatchItemID
                                    End If

                                Else
                                    ' With no row ID the remaining rows, pallet handling and label
                                    ' printing are all skipped. Rows logged before it stay on the
                                    ' lorry, so the pallet and the order's stock are reloaded as
                                    ' after a good log.
                                    MessageBox.Show(myCaptions.ReadCaption("MSG_0001"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    ClearPallet()
                                    cboSalesOrder_SelectedIndexChanged(sender, e)
                                    ' Exit Try jumps past both handlers to the Hourglass(False)
                                    ' call, so the cursor is still restored.
                                    Exit Try
                                End If

                                If si.StockTypeID = eStockType.Pallets Then
                                    ' Set only when the whole held pallet quantity is dispatched
                                    ' (for example 1 held and 1 dispatched), under the same
                                    ' conditions that make a split batch. When a split batch
                                    ' exists, the flag is ignored after the loop.
                                    If sngHeld = qty And chkCloseStock.Checked = False And cboPalletType.SelectedIndex > 0 Then 'Close pallets that are just at scan at boundary
                                        blnClosePallet = True
                                    End If
                                End If
                                Exit For

                            End If
                        Next
                    End If
                Next

                'Add a pallet if we scanned at boundary
                If blnClosePallet And myBatch Is Nothing Then
                    ' A missing pallet-type item is created with zero quantity, then raised by one
                    ' adjustment so the batch carries the pallet.
                    If Not batch.ItemExists(cboPalletType.ID) Then
                        Dim newItem As New clsStockItem(batch.StockBatchID, cboPalletType.ID, 0)
                        batch.StockItems.Add(newItem)
                    End If
                    For Each si As clsStockItem In batch.StockItems
                        If si.StockCodeID = cboPalletType.ID Then
                            si.AddAdjustment(1, 0, "Added at Dispatch", eMovementSource.StockAdjustment, 0, "")
                            Exit For
                        End If
                    Next
                End If

                ' Closing the stock closes the original batch and prints nothing. Otherwise the
                ' label goes on whichever batch holds the units and carries the primary item's row
                ' ID, and a split batch is closed after printing.
                If chkCloseStock.Checked Then
                    batch.CloseBatch()
                ElseIf myBatch Is Nothing Then
                    batch.PrintLabel(labelDispatchItemID, True)
                Else
                    myBatch.PrintLabel(labelDispatchItemID, True)
                    myBatch.CloseBatch()
                End If
            End If

            ' intDispatchItemID holds the last row written. In the split branch a failed write has
            ' already left through Exit Try, so reaching here with 0 means nothing was logged.
            If intDispatchItemID > 0 Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0036"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
                intPrevSalesItemID = intSalesItemID

                ClearPallet()
                ' With single-order dispatch on, the sales order can no longer be changed once a
                ' pallet has been logged.
                If blnDispatchSingleOrder Then cboSalesOrder.Enabled = False
                'Now refresh the stock lists.
                cboSalesOrder_SelectedIndexChanged(sender, e)

                ' Focus goes to the first input still needed: the barcode box when scanning,
                ' otherwise stock item, stock code or sales order, depending on which combos are
                ' already set.
                If chkBarcoded.Checked Then
                    txtBarcode.Focus()
                ElseIf cboStockCode.ID > 0 Then
                    cboStockItem.Focus()
                ElseIf cboSalesOrder.ID > 0 Then
                    cboStockCode.Focus()
                Else
                    cboSalesOrder.Focus()
                End If
            End If

        Catch SQLex As SqlClient.SqlException
            ' At the critical level WriteToErrLog also shows the error; the cursor is restored below.
            SystemGlobals.ErrLog.WriteToErrLog(SQLex, "frmDispatch btnLogDispatch_Click SqlException", eErrorLevel.Critical, "", False)
        Catch ex As Exception
            ' Other errors are logged at the same level; the cursor is restored after End Try in
            ' both cases.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmDispatch btnLogDispatch_Click", eErrorLevel.Critical, "", False)
        End Try

        Hourglass(False)

    End Sub

    Private Function PositionCriteria() As String
        ' Position is written only when a position is picked, so lookups use IS NULL when none is,
        ' since = NULL never matches in SQL.
        If cboPosition.SelectedIndex <> -1 Then Return "Position = " & cboPosition.ID
        Return "Position IS NULL"
    End Function

    Private Sub tbcDispatch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcDispatch.SelectedIndexChanged

        ' Index 2 is the dispatch lorries tab, whose grid is refilled each time it is selected;
        ' other tabs do nothing here.
        Select Case tbcDispatch.SelectedIndex
            Case 2
                'Dispatch lorries tab
                FillLorryGrid()
        End Select

    End Sub


End Class
