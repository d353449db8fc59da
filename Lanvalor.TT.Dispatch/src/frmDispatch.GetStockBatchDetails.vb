' Loads the stock batch identified by intStockBatchID into the dispatch form and relates it to the
' sales order currently chosen in cboSalesOrder. The batch must exist, be open and be QA released;
' each failed check shows an error, sets intStockBatchID to 0 and sets batch to Nothing, and the
' exception handler does the same. An ordinary batch is matched to a sales order line through
' VW_SalesOrders, and its stock items are listed in flexUnits under a totals row of dispatched and
' stock weight. A converted batch is instead checked and listed through the
' QRY_CombinedPallet_SalesOrderList stored procedure. Along the way the method assigns form-level
' state such as QuantityType, intSalesItemID, chkCloseStock and cboPalletType.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports C1.Win.C1FlexGrid
Imports RentaRio
Imports Lanvalor.TT.StockControl
Imports Lanvalor.TT.Common.FileIntegrationFunctions

Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


    ''' <summary>
    ''' Rebuilds the label and grid from scratch on each call, so it can be run again whenever the
    ''' batch or the sales order changes.
    ''' </summary>
    Private Sub GetStockBatchDetails()

        ' Starts as Nothing so the Finally block can test it even when an exception occurs before
        ' any reader is opened.
        Dim dtr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim intUnitID As Integer
        Dim strSQL As String
        Dim itm As clsStockItem
        Dim row As Row
        Dim sngTotalDispatched As Single
        Dim sngQuantity As Single
        Dim sngTotalWeight As Single
        Dim pti As FlatComboBoxItem

        Try
            ' Paired with Hourglass(False) in the Finally block, so the cursor is restored on
            ' every path, including errors.
            Hourglass(True)

            ' A zero or negative ID means no batch is selected, and the Else branch at the end
            ' only clears batch.
            If intStockBatchID > 0 Then

                ' batch is a form-level field that is replaced on every call. Every rejection path
                ' sets it back to Nothing, so a batch that survives this method has passed all the
                ' checks below.
                batch = New clsStockBatch        'Instantiate clsStockBatch object

                'See if batch ID exists or if it exists
                If Not batch.BatchExists(PMdb.DLookup("Barcode", "PM_StockBatch", "StockBatchID = " & intStockBatchID)) Then
                    ' The barcode is looked up from the ID and then passed to BatchExists. The
                    ' later checks read Closed, QAStatus and the items from this same object, so
                    ' they rely on what BatchExists loaded into it.
                    MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    intStockBatchID = 0
                    batch = Nothing

                    'Check that batch is not closed
                ElseIf batch.Closed Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0072"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    intStockBatchID = 0
                    batch = Nothing
                    'Check that batch is QA'd
                ElseIf batch.QAStatus <> QA_Status.QA_Released Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0037"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    intStockBatchID = 0
                    batch = Nothing
                    'OK to get and display the details
                    'Exit if batch has been converted from raw input
                ElseIf batch.BatchSource <> eStockBatchSource.BATCH_CONVERTED Then

                    ' The unit comes from the primary item's stock code. NullToZero turns a
                    ' missing lookup into 0, so the QuantityType lookup then searches for
                    ' UnitID=0.
                    intUnitID = NullToZero(PMdb.DLookup("DefaultUnitID", "PM_StockCode", "StockCodeID=" & batch.PrimaryItem.StockCodeID), 0)

                    QuantityType = NullToZero(PMdb.DLookup("QuantityType", "APP_Unit", "UnitID=" & intUnitID), 0)

                    ' The parameters restrict the rows to the chosen order and the batch's primary
                    ' stock code. Only the first matching row is read.
                    strSQL = "SELECT * FROM VW_SalesOrders WHERE (SalesOrderID = @SalesOrderID AND StockCodeID = @StockCodeID)"

                    cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                    cmd.Parameters.AddWithValue("@SalesOrderID", cboSalesOrder.ID)
                    cmd.Parameters.AddWithValue("@StockCodeID", batch.PrimaryItem.StockCodeID)

                    ' If the primary stock code is not on the selected order, no row is returned
                    ' and the MSG_0038 branch rejects the batch.
                    dtr = cmd.ExecuteReader
                    'Get sales order information
                    If dtr.Read Then
                        'Extract SalesItemID
                        If chkBarcoded.Checked Then intSalesItemID = dtr.Item("SalesItemID")
                        ' The reader is closed before GetSalesStatus because an open SqlDataReader
                        ' occupies the shared PMdb.cnn connection. intSalesItemID changes only
                        ' when chkBarcoded is ticked; otherwise it keeps its earlier value, which
                        ' is later passed to QuantityAllocated.
                        dtr.Close()
                        '******************************
                        If chkBarcoded.Checked Then GetSalesStatus()
                        '******************************
                        'Display the batch item information
                        If intProductUnitType = 0 Then
                            ' A product unit type of 0 shows the primary item's quantity and unit;
                            ' any other value prefers the pack item when there is one.
                            lblStockQuantity.Text = batch.PrimaryItem.Quantity & " " & batch.PrimaryItem.UnitText
                        Else
                            If Not batch.PackItem Is Nothing Then
                                lblStockQuantity.Text = batch.PackItem.Quantity & " " & batch.PackItem.StockCodeText
                            Else
                                lblStockQuantity.Text = batch.PrimaryItem.Quantity & " " & batch.PrimaryItem.UnitText
                            End If
                        End If
                        If Not batch.PalletItem Is Nothing Then
                            ' The pallet count is appended to whichever quantity text was chosen
                            ' above.
                            lblStockQuantity.Text &= ", " & batch.PalletItem.Quantity & " " & myCaptions.ReadCaption(112)
                        End If
                        'Display stock created as text fields, setup grid and add rows as stock items
                        '****************************
                        FormatGrid(flexUnits, True, False, False)
                        With flexUnits
                            ' Row 0 becomes the header, row 1 the totals row added below, and the
                            ' stock items start at row 2.
                            .Rows.Count = 0 : .Cols.Count = 5
                            row = .Rows.Add()
                            .Rows.Fixed = 1
                            ' Caps every column at half the grid's width before AutoSizeCols runs.
                            .Cols.MaxSize = .Width / 2
                            'Add column headings
                            row(0) = "StockItemID"
                            row(1) = "StockTypeID"
                            row(2) = myCaptions.ReadDBCaption("UnitID")
                            .Cols(3).Caption = myCaptions.ReadDBCaption("QuantityDispatched")
                            row(4) = "StockQuantity"
                            'Initialise accumulators
                            sngTotalDispatched = 0 : sngTotalWeight = 0
                            'Now add column totals row
                            row = .Rows.Add()
                            ' The totals row gets its label now and its numbers after the loop,
                            ' once the accumulators are complete.
                            row(2) = myCaptions.ReadDBCaption("GrossWeight")

                            For Each itm In batch.StockItems
                                ' Items with zero or negative quantity are left out of both the
                                ' grid and the totals.
                                If itm.Quantity > 0 Then
                                    row = .Rows.Add()
                                    row(0) = itm.StockItemID
                                    row(1) = itm.StockTypeID
                                    'Get quantity allocated to the sales order
                                    sngQuantity = itm.QuantityAllocated(intSalesItemID, 0)
                                    ' When nothing is allocated to the sales item, the whole item
                                    ' quantity is used. For example, quantity 10 with allocation 0
                                    ' shows 10.
                                    If sngQuantity <= 0 Then sngQuantity = itm.Quantity
                                    'Note that for pallet only batches, StockCodeText is not set up, so just assume that a text string of some sort is in place
                                    Select Case itm.StockTypeID
                                        ' Packs and pallets are weighted by DefaultWeight per
                                        ' unit. For example, with weight 2.5, allocation 4 and
                                        ' quantity 6, dispatched weight grows by 10 and total
                                        ' weight by 15.
                                        Case eStockType.SecondaryPack, eStockType.Pallets
                                            'In this case display pack unit type
                                            row(2) = itm.StockCodeText
                                            sngTotalDispatched += itm.DefaultWeight * sngQuantity
                                            sngTotalWeight += itm.DefaultWeight * itm.Quantity
                                            'For other stock types, show the unit type after the stock code
                                        Case Else
                                            ' Other items prorate their NetWeight. For example,
                                            ' NetWeight 50, quantity 10 and allocation 4 add 20 to
                                            ' the dispatched weight. chkCloseStock is overwritten
                                            ' for each such item, so the last one decides its
                                            ' state.
                                            row(2) = itm.StockCodeText & " (" & itm.UnitText & ")"
                                            sngTotalWeight += itm.NetWeight
                                            If sngQuantity >= itm.Quantity Then
                                                sngTotalDispatched += itm.NetWeight
                                                chkCloseStock.Checked = True
                                            Else
                                                sngTotalDispatched += itm.NetWeight * (sngQuantity / itm.Quantity)
                                                chkCloseStock.Checked = False
                                            End If
                                    End Select
                                    row(3) = sngQuantity
                                    row(4) = itm.Quantity

                                    'If this is a pallet item then select the correct pallet type
                                    If itm.StockTypeID = eStockType.Pallets Then
                                        ' Resets to the first entry and then selects the entry
                                        ' whose ID equals the pallet's stock code. If none
                                        ' matches, the first entry stays selected.
                                        cboPalletType.SelectedIndex = 0
                                        For Each pti In cboPalletType.Items
                                            If pti.ID = itm.StockCodeID Then
                                                cboPalletType.SelectedItem = pti
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                            ' The totals go back into row 1 as text rounded to two decimals. The
                            ' total weight sits in column 4, which is hidden below.
                            row = .Rows(1)
                            row(3) = FormatNumber(sngTotalDispatched, 2)
                            row(4) = FormatNumber(sngTotalWeight, 2)

                            'Format columns
                            .Cols(0).Visible = False
                            .Cols(1).Visible = False
                            .Cols(2).TextAlign = TextAlignEnum.RightCenter
                            ' Columns 0 and 1 are hidden, so the description column stays fixed
                            ' while the quantity columns scroll.
                            .Cols.Fixed = 3
                            .Cols(3).DataType = GetType(Single)
                            .Cols(4).DataType = GetType(Single)
                            ' Column 4 stays in the grid holding stock quantities, but it is not
                            ' shown.
                            .Cols(4).Visible = False
                            .AutoSizeCols()

                        End With
                        '*************************
                    Else
                        '*************************
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0038"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        intStockBatchID = 0
                        batch = Nothing
                    End If
                    ' The reader is already closed when a row was found; this line closes it on
                    ' the no-row path.
                    If Not dtr.IsClosed Then dtr.Close()

                Else
                    '**************************************************************************************
                    'This is a combined pallet, so need to check that there is at least one sales item 
                    '**************************************************************************************
                    Dim sqlComm As New SqlClient.SqlCommand
                    ' A converted batch is checked per sales order line through this procedure.
                    ' The same command is executed twice: once to count the rows and once to fill
                    ' the grid.
                    With sqlComm
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_CombinedPallet_SalesOrderList"
                        .Parameters.AddWithValue("@StockBatchID", batch.StockBatchID)
                        .Parameters.AddWithValue("@SalesOrderID", cboSalesOrder.ID)
                    End With
                    'Get list of sales items
                    Dim R, T As Integer
                    ' R counts every returned row and T counts rows with a non-null SalesItemID.
                    ' For example, 3 rows with 2 linked gives T < R, and the batch is rejected
                    ' with MSG_0150.
                    R = 0
                    T = 0
                    dtr = sqlComm.ExecuteReader
                    'Count number of rows, T returns the number where SalesOrderItemID > 0
                    While dtr.Read
                        R += 1
                        If Not IsNull(dtr("SalesItemID")) Then T += 1
                    End While
                    dtr.Close()
                    'If we have any rows then display them
                    If R = 0 Then
                        'Rows = 0
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0149"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        intStockBatchID = 0
                        ' The no-rows path is the only rejection that also calls CloseBatch on the
                        ' batch before releasing it.
                        batch.CloseBatch()
                        batch = Nothing
                    ElseIf T < R Then
                        'Set error if either no items lined or some of the items are not linked
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0150"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        intStockBatchID = 0
                        batch = Nothing
                    Else
                        'Reset the stock quantity label
                        lblStockQuantity.Text = R & " " & myCaptions.ReadCaption(215)
                        'Execute SQL command to get the order list
                        dtr = sqlComm.ExecuteReader
                        ' The procedure is run again because the first reader was consumed while
                        ' counting. The grid columns are then built from the result's field names,
                        ' and R is reused as the column index.
                        With flexUnits
                            FormatGrid(flexUnits, False, False, True)
                            .Clear()
                            .Rows.Count = 0
                            .Cols.Count = dtr.FieldCount
                            row = .Rows.Add()
                            For R = 0 To dtr.FieldCount - 1
                                .Cols(R).Name = dtr.GetName(R)
                                row.Item(R) = myCaptions.ReadDBCaption(dtr.GetName(R))
                                Select Case dtr.GetName(R)
                                    ' Formatting is chosen by field name. SourceBatchID and
                                    ' SalesItemID stay in the grid as hidden columns, so their
                                    ' values remain available by column name.
                                    Case "TotalQuantity" : .Cols(R).DataType = GetType(Single) : .Cols(R).Format = NumberFormat(1)
                                    Case "DateAdded" : .Cols(R).DataType = GetType(DateTime) : .Cols(R).Format = DateTimeFormat()
                                    Case "SourceBatchID", "SalesItemID" : .Cols(R).Visible = False
                                End Select
                            Next
                            .Rows.Fixed = 1
                            ' Each field is copied into the new row by its index, which matches
                            ' the columns created above.
                            If dtr.HasRows Then
                                While dtr.Read()
                                    row = .Rows.Add
                                    For R = 0 To dtr.FieldCount - 1
                                        row.Item(R) = dtr.Item(R)
                                    Next
                                End While
                            End If
                            .AutoSizeCols()
                        End With
                        dtr.Close()
                    End If

                End If
            Else
                ' With no batch selected, only the batch object is cleared; the grid and label
                ' keep their previous contents.
                batch = Nothing
            End If

        Catch exc As Exception
            ' Any exception is logged, and the batch selection is then reset in the same way as a
            ' failed check.
            ErrLog.WriteToErrLog(exc, "frmDispatch GetStockBatchDetails", eErrorLevel.Error, "", False) : intStockBatchID = 0 : batch = Nothing
        Finally
            ' Closes a reader that an exception left open, so the shared connection is released
            ' for later commands.
            If Not dtr Is Nothing Then If Not dtr.IsClosed Then dtr.Close()
            Hourglass(False)
        End Try
    End Sub

End Class
