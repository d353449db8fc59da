' Handles three stock-adjustment actions on the barcode loaded in the form: moving a batch (whole
' or split) to another location, changing the stock codes of individual items, and closing the
' batch. Each action reloads the batch from the barcode text, writes its changes through the stock
' batch and item objects or stored procedures, then calls GetBarcodeDetails to refresh the screen.
' Grid rows loaded unedited carry UserData 1, and edits raise it to 2; the action buttons act only
' on rows above 1. Stock-code edits pass through BeforeEdit, ValidateEdit and AfterEdit in that
' order, and the chosen code ID is stored in the cell's UserData.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.eErrorLevel
Imports C1.Win.C1FlexGrid
Imports RentaRio

Partial Public Class frmAdjustStock
	Inherits System.Windows.Forms.Form

#Region " Transfer Items "

    ''' <summary>
    ''' Moves stock to the location in cboNewLocation. When chkTransferWholePallet is unchecked, the
    ''' quantities taken out in flexTransfer go to a new split batch and only that batch moves.
    ''' Otherwise the whole batch moves. Both paths write a PM_StockBatchTransfer row so the
    ''' movement can be reversed later.
    ''' </summary>
    Private Sub btnTransfer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTransfer.Click

        ' Each failed check shows a message, focuses the control at fault and stops before any
        ' database work.
        If cboNewLocation.ID <= 0 Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cboNewLocation.Focus()
            Exit Sub

        ElseIf txtTransferReason.Text.Trim = Nothing Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0047"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtTransferReason.Focus()
            Exit Sub

        ElseIf Not chkTransferWholePallet.Checked Then
            ' Only negative IDs are rejected, so a split pallet type of 0 is accepted. It means no
            ' pallet item is counted on the split batch further down.
            If cboTfrSplitpalletType.ID < 0 Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                cboTfrSplitpalletType.Focus()
                Exit Sub
            End If
        End If

        Try
            Dim myStockBatch As New clsStockBatch
            Dim mySplitBatch As clsStockBatch = Nothing

            ' The rest of the routine reads the items and location from this same object after the
            ' check passes. An unknown barcode ends the routine silently.
            If myStockBatch.BatchExists(txtBarcode.Text) = False Then
                Exit Sub
            End If

            'Split the pallet
            '================
            If Not chkTransferWholePallet.Checked Then
                ' A Nothing result stops the routine before any transfer, adjustment or audit row
                ' is written.
                mySplitBatch = myStockBatch.CreateBatchSplit(cboTfrSplitpalletType.ID)
                If mySplitBatch Is Nothing Then Exit Sub

                'Transfer the newly created pallet
                mySplitBatch.TransferBatch(cboNewLocation.ID, txtTransferReason.Text, txtRef.Text)

                'Make stock adjustments
                For Each myrow As C1.Win.C1FlexGrid.Row In flexTransfer.Rows
                    ' Only rows whose UserData is above 1 are processed, meaning the user edited
                    ' them. Untouched rows keep their quantities.
                    If myrow.UserData > 1 Then
                        For Each myStockItem As clsStockItem In myStockBatch.StockItems
                            If myStockItem.StockItemID = myrow.Item("StockItemID") Then
                                'Adjust old item down
                                Dim nQty As Single = -(myrow.Item("OriginalQuantity") - myrow.Item("TotalQuantity"))
                                Dim nWeight As Single = 0
                                ' If no positive original weight is recorded, nWeight stays 0, so
                                ' only the quantity is adjusted on both sides.
                                If NullToZero(myrow.Item("OriginalWeight"), 0) > 0 Then
                                    nWeight = myrow.Item("OriginalWeight") * (nQty / myrow.Item("OriginalQuantity"))
                                End If
                                myStockItem.AddAdjustment(nQty, nWeight, "Split pallet", eMovementSource.StockAdjustment, 0, "")

                                'Adjust pallet item up
                                For Each myitem As clsStockItem In mySplitBatch.StockItems
                                    ' The split item is matched by stock code, not item ID,
                                    ' because the split batch has its own item rows. Only the
                                    ' first item with that code is credited.
                                    If myitem.StockCodeID = myStockItem.StockCodeID Then
                                        nQty = myrow.Item("OriginalQuantity") - myrow.Item("TotalQuantity")
                                        If NullToZero(myrow.Item("OriginalWeight"), 0) > 0 Then
                                            nWeight = myrow.Item("OriginalWeight") * (nQty / myrow.Item("OriginalQuantity"))
                                        End If
                                        myitem.AddAdjustment(nQty, nWeight, "From split pallet", eMovementSource.StockAdjustment, 0, "")
                                        Exit For
                                    End If
                                Next myitem
                                Exit For

                            End If
                        Next myStockItem
                    End If
                Next myrow

                'SQL audit so that the movement may be reversed when authorising the stock receipt
                '=================================================================================
                Dim slList As New clsColumnList("PM_StockBatchTransfer")
                ' The original batch has not moved in this branch, so its current LocationID is
                ' still the source. The quantity and units come from the split batch, which is
                ' what actually moved.
                slList.AddFieldValue("StockBatchID", myStockBatch.PrimaryItem.StockBatchID, False)
                slList.AddFieldValue("TransferDate", Now, False)
                slList.AddFieldValue("SourceLocationID", myStockBatch.LocationID, False)
                slList.AddFieldValue("DestinationLocationID", cboNewLocation.ID, False)
                slList.AddFieldValue("QuantityTransferred", mySplitBatch.PrimaryItem.Quantity, False)
                slList.AddFieldValue("UnitsTransferred", mySplitBatch.PackItem.Quantity, False)
                slList.AddFieldValue("Comments", txtTransferReason.Text, False)
                slList.AddFieldValue("SplitStockBatchID", mySplitBatch.StockBatchID, False)
                ' ExecuteAppend inserts the row on the shared connection and is given
                ' StockBatchTransferID as its key column.
                slList.ExecuteAppend(SystemGlobals.PMdb.cnn, "StockBatchTransferID")

                'Make pallet adjustment
                '======================
                If cboTfrSplitpalletType.ID > 0 Then
                    For Each myStockItem As clsStockItem In mySplitBatch.StockItems
                        If myStockItem.StockTypeID = eStockType.Pallets Then
                            myStockItem.AddAdjustment(1, 0, "From split pallet", eMovementSource.StockAdjustment, 0, "")
                            Exit For
                        End If
                    Next myStockItem
                End If

                'Transfer whole pallet
                '=====================
            Else
                ' The source location is saved before TransferBatch, because the audit row needs
                ' the location the batch came from rather than where it now sits.
                Dim nSourceLocationID As Integer = myStockBatch.LocationID
                myStockBatch.TransferBatch(cboNewLocation.ID, txtTransferReason.Text, txtRef.Text)

                'SQL audit so that the movement may be reversed when authorising the stock receipt
                '=================================================================================
                Dim slList As New clsColumnList("PM_StockBatchTransfer")
                slList.AddFieldValue("StockBatchID", myStockBatch.PrimaryItem.StockBatchID, False)
                slList.AddFieldValue("TransferDate", Now, False)
                slList.AddFieldValue("SourceLocationID", nSourceLocationID, False)
                slList.AddFieldValue("DestinationLocationID", cboNewLocation.ID, False)
                slList.AddFieldValue("QuantityTransferred", myStockBatch.PrimaryItem.Quantity, False)
                ' A pallet made without a pack unit (production out's "no unit", a non-stock unit) has no PackItem.
                If myStockBatch.PackItem IsNot Nothing Then slList.AddFieldValue("UnitsTransferred", myStockBatch.PackItem.Quantity, False)
                slList.AddFieldValue("Comments", txtTransferReason.Text, False)
                ' With no split, the split batch ID is the batch's own ID, so this column is
                ' filled on both paths.
                slList.AddFieldValue("SplitStockBatchID", myStockBatch.PrimaryItem.StockBatchID, False)
                slList.ExecuteAppend(SystemGlobals.PMdb.cnn, "StockBatchTransferID")
            End If

            'Print label if required
            '=======================
            If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0144"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                ' The label goes to the batch that moved: the new split batch, or the original
                ' when the whole pallet was transferred.
                If Not chkTransferWholePallet.Checked Then
                    'Print split pallet.
                    mySplitBatch.PrintLabel(0, True)
                Else
                    'Print original
                    myStockBatch.PrintLabel(0, True)
                End If
            End If

            ' Reloads the barcode so the grids show the quantities and location after the
            ' transfer.
            GetBarcodeDetails()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock btnTransfer_Click", eErrorLevel.Normal, "", False)
        End Try

    End Sub

#End Region

#Region " Change Stock Codes "

    ''' <summary>
    ''' Fills flexCodes from QRY_StockBatch_AdjustItems for the barcode. Row 0 holds captions and
    ''' each later row holds one stock item. Columns are named after the result fields so the event
    ''' handlers can reach them by name.
    ''' </summary>
    Private Sub FillCodesGrid()

        'This routine extracts all stock items on the selected barcode and fills grid flexCodes with results of stored procedure QRY_StockBatch_AdjustItems.
        'The grid columns are titled, some columns are invisible however all rows and columns are filled regardless of their visibilty.

        flexCodes.Rows.Count = 0
        Dim da As SqlDataReader = Nothing

        Try
            Dim sqlCmd As New SqlCommand
            With sqlCmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_StockBatch_AdjustItems"
                .Parameters.AddWithValue("@Barcode", txtBarcode.Text)
            End With

            Hourglass(True)

            da = sqlCmd.ExecuteReader

            With flexCodes

                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The grid takes exactly as many columns as the procedure returns, so any added
                ' result field becomes a column here.
                .Cols.Count = da.FieldCount

                'Name column headings
                Dim myDataRow As Row = .Rows.Add
                For i As Integer = 0 To da.FieldCount - 1
                    .Cols(i).Name = da.GetName(i)
                    ' Column names keep the raw field names for lookups such as
                    ' Cols("AdjustStockCodeID"). The visible header text in row 0 is the
                    ' translated caption.
                    myDataRow(i) = SystemGlobals.myCaptions.ReadDBCaption(da.GetName(i))
                    Select Case da.GetName(i)
                        ' Every column up to and including Description is frozen, so the item
                        ' description stays in view while scrolling.
                        Case "Description" : .Cols.Fixed = i + 1
                        Case "StockItemID", "StockTypeID" : .Cols(i).Visible = False
                        ' The DataMap shows the code text for the stored code ID. btnAdjustCodes
                        ' later reads that text back through GetDataDisplay for its movement
                        ' message.
                        Case "AdjustStockCodeID" : .Cols(i).DataMap = cboStockCode
                    End Select
                Next
                ' HasAllocation is hidden yet still filled, because ValidateEdit reads it to block
                ' code changes on allocated items.
                .Cols("HasAllocation").Visible = False

                'Add rows
                .Rows.Fixed = 1
                If da.HasRows Then
                    Do While da.Read
                        myDataRow = .Rows.Add
                        ' UserData 1 marks a row as loaded and unchanged. flexCodes_AfterEdit
                        ' raises it to 2 when a code is picked.
                        myDataRow.UserData = 1
                        For i As Integer = 0 To da.FieldCount - 1
                            myDataRow(i) = da(i)
                        Next
                    Loop
                End If

                .AutoSizeCols()

            End With

            da.Close()

        Catch sqlex As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlex, "frmAdjustStock FillCodesGrid SqlException", eErrorLevel.Critical, "", False)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock FillCodesGrid", eErrorLevel.Normal, "", False)

        Finally
            ' Closes the reader on the error path too. Then redraw and the hourglass are restored
            ' whether or not loading succeeded.
            If Not (da Is Nothing) Then If Not da.IsClosed Then da.Close()
            flexCodes.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the row as changed only when ValidateEdit stored a numeric code ID in the edited cell.
    ''' If the combo had no selection, that UserData is Nothing and the row stays at 1.
    ''' </summary>
    Private Sub flexCodes_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexCodes.AfterEdit
        Try
            With flexCodes
                Dim myDataRow As Row = .Rows(e.Row)
                ' Only the cell's UserData is tested, not its displayed value, so typed text that
                ' matches no list entry leaves the row unchanged.
                If IsNumeric(flexCodes.GetUserData(e.Row, e.Col)) Then myDataRow.UserData = 2
                .AutoSizeCol(e.Col)
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock flexCodes_AfterEdit", eErrorLevel.Normal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Before a stock code cell is edited, builds a fresh combo of the codes that share the row's
    ''' stock type. It then installs that combo as the column editor, so each row offers only codes
    ''' of its own type.
    ''' </summary>
    Private Sub flexCodes_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexCodes.BeforeEdit
        Try
            With flexCodes
                ' Row 0 is the caption row, so it never gets an editor.
                If e.Row > 0 Then
                    Select Case e.Col
                        Case .Cols("AdjustStockCodeID").Index
                            Dim nCurID As Integer = NullToZero(.Item(e.Row, "AdjustStockCodeID"), 0)
                            Dim nTypeID As Integer = .Item(e.Row, "StockTypeID")
                            ' The query is filtered by the row's hidden StockTypeID. Example: a
                            ' row of type 2 lists only codes whose StockTypeID is 2, sorted by
                            ' display text.
                            Dim myQuery As String = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = @StockTypeID)ORDER BY DisplayText"
                            Dim mySql As New SqlCommand(myQuery, SystemGlobals.PMdb.cnn)
                            mySql.Parameters.AddWithValue("@StockTypeID", nTypeID)
                            Dim myRdr As SqlDataReader = mySql.ExecuteReader

                            Dim cboCodes As New ComboBox
                            With cboCodes
                                .BeginUpdate()
                                .DropDownStyle = ComboBoxStyle.DropDown
                                .Items.Clear()
                                Do While myRdr.Read
                                    Dim myItem As New SystemClasses.ComboBoxItem(CStr(myRdr(1)), CInt(myRdr(0)))
                                    .Items.Add(myItem)
                                    ' Preselects the item's current code so the combo opens on it.
                                    ' A current code of 0 matches nothing, and the combo opens
                                    ' empty.
                                    If myItem.ID = nCurID Then .SelectedItem = myItem
                                Loop
                                .EndUpdate()
                            End With
                            ' The reader is closed before the grid uses the editor. A
                            ' SqlConnection allows only one open reader at a time, and the same
                            ' connection is used elsewhere.
                            myRdr.Close()
                            .Cols(e.Col).Editor = cboCodes
                    End Select
                End If
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock flexCodes_BeforeEdit", eErrorLevel.Normal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the code changes from flexCodes to the batch. Each changed item gets a zero-quantity
    ''' adjustment recording the old and new code and the reason.
    ''' </summary>
    Private Sub btnAdjustCodes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdjustCodes.Click

        ' Needs the ChangeStockCodes permission before any input is checked or data is touched.
        If Not UserGlobals.HasPermission(ePermissionType.ChangeStockCodes, True) Then Exit Sub

        If txtCodeReason.Text.Trim = Nothing Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0047"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCodeReason.Focus()
            Exit Sub
        End If

        Try
            Dim myStockBatch As New clsStockBatch
            If Not myStockBatch.BatchExists(txtBarcode.Text) Then Exit Sub

            Dim bChanged As Boolean = False
            For Each myrow As C1.Win.C1FlexGrid.Row In flexCodes.Rows
                ' Rows still at UserData 1 are skipped, so only items whose code was picked in the
                ' grid are updated.
                If myrow.UserData > 1 Then
                    For Each myStockItem As clsStockItem In myStockBatch.StockItems
                        If myStockItem.StockItemID = myrow.Item("StockItemID") Then
                            Dim mySql As New SqlClient.SqlCommand
                            With mySql
                                .Connection = SystemGlobals.PMdb.cnn
                                .CommandType = CommandType.StoredProcedure
                                .CommandText = "UP_StockBatch_ItemCode"
                                .Parameters.AddWithValue("@StockItemID", myrow.Item("StockItemID"))
                                ' The new code ID comes from the cell's UserData, which
                                ' ValidateEdit set from the combo. The cell value is not used.
                                .Parameters.AddWithValue("@AdjustStockCodeID", flexCodes.GetUserData(myrow.Index, "AdjustStockCodeID"))
                                ' The movement record is written only when the procedure reports
                                ' at least one affected row.
                                If .ExecuteNonQuery > 0 Then
                                    ' Description still holds the code text loaded by
                                    ' FillCodesGrid, and GetDataDisplay gives the newly chosen
                                    ' code's text. Together they show the before and after codes.
                                    Dim msg As String = "Stock code changed from " & myrow.Item("Description") & " to " & flexCodes.GetDataDisplay(myrow.Index, "AdjustStockCodeID")
                                    msg &= " (Reason: " & txtCodeReason.Text & ")"
                                    myStockItem.AddAdjustment(0, 0, msg, eMovementSource.StockAdjustment, 0, "")
                                End If
                            End With
                        End If
                    Next myStockItem
                End If
            Next myrow

            GetBarcodeDetails()

            'Print label if required
            If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0144"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                myStockBatch.PrintLabel(0, True)
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock btnAdjustCodes_Click", eErrorLevel.Normal, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Runs before each edit is committed. It saves the selected combo ID in the cell's UserData
    ''' and refuses edits on items that carry an allocation.
    ''' </summary>
    Private Sub flexCodes_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexCodes.ValidateEdit
        With flexCodes
            ' UserData is cleared first, so an edit that ends without a combo selection leaves
            ' nothing numeric for AfterEdit to act on.
            .SetUserData(e.Row, e.Col, Nothing)
            If TypeOf .Editor Is ComboBox Then
                Dim cbo As ComboBox = CType(.Editor, ComboBox)
                If cbo.SelectedIndex <> -1 Then
                    .SetUserData(e.Row, e.Col, CType(cbo.SelectedItem, SystemClasses.ComboBoxItem).ID)
                End If
            End If
            Dim nCurID As Integer = NullToZero(.Item(e.Row, "AdjustStockCodeID"), 0)
            Dim nTypeID As Integer = .Item(e.Row, "StockTypeID")
            ' The edit is cancelled only when HasAllocation is true and StockTypeID is 3 or lower.
            ' Example: an allocated item of type 2 is blocked with MSG_0158, while an allocated
            ' item of type 4 or an unallocated one is allowed.
            If Not .Item(e.Row, "HasAllocation") Or nTypeID > 3 Then
            Else
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0158"), MsgBoxStyle.Critical, MyApp)
                e.Cancel = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Closes the batch on the barcode. A reason must be entered first.
    ''' </summary>
    Private Sub btnCloseStock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCloseStock.Click
        If txtCloseReason.Text.Trim = Nothing Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0047"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtCloseReason.Focus()
            Exit Sub
        End If

        Try
            Dim myStockBatch As New clsStockBatch
            If Not myStockBatch.BatchExists(txtBarcode.Text) Then Exit Sub

            ' Each item gets a zero-quantity movement carrying the close reason, written before
            ' CloseBatch runs.
            For Each myStockItem As clsStockItem In myStockBatch.StockItems
                myStockItem.AddAdjustment(0, 0, "Stock closed. (Reason: " & txtCloseReason.Text & ")", eMovementSource.StockAdjustment, 0, "")
            Next
            ' After closing, the barcode is reloaded and MSG_0054 confirms the close.
            myStockBatch.CloseBatch()

            GetBarcodeDetails()
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0054"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock btnCloseStock_Click", eErrorLevel.Normal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The date range pickers are usable only while chkClosed is ticked.
    ''' </summary>
    Private Sub chkClosed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClosed.CheckedChanged
        dtpFrom.Enabled = chkClosed.Checked
        dtpTo.Enabled = chkClosed.Checked
    End Sub

#End Region

    ''' <summary>
    ''' Limits editing in flexItems. On pallet and secondary-pack rows, only the TotalQuantity and
    ''' AdjustQuantity columns can be edited. Rows of any other stock type can be edited in every
    ''' column.
    ''' </summary>
    Private Sub flexItems_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexItems.BeforeEdit
        'Must be a pallet or pallet wrap
        If flexItems.Rows(e.Row).Item("StockTypeID") = eStockType.SecondaryPack Or flexItems.Rows(e.Row).Item("StockTypeID") = eStockType.Pallets Then
            'Only allow user to update the quanties columns
            If flexItems.Cols(e.Col).Name = "TotalQuantity" Or flexItems.Cols(e.Col).Name = "AdjustQuantity" Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = False
        End If
    End Sub

End Class
