' Loads the stock items of the batch whose barcode is in txtBarcode into two editable grids, one
' for splitting a pallet and one for transferring stock, and posts a pallet split. Both fill
' routines run the same stored procedure, name each grid column after a reader field, put caption
' lookups in a fixed header row, hide bookkeeping columns, skip the pallet item itself and tag
' each loaded row with UserData 1. Editing the split grid keeps TotalQuantity plus AdjustQuantity
' equal to OriginalQuantity and sets UserData to 2, which is how btnSplit_Click picks the rows to
' post. After posting, the split reloads the barcode details and prints a label for the new batch.
Option Explicit On

Imports System.Data.SqlClient
Imports System.IO.Ports
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common

Partial Public Class frmAdjustStock
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------------
    ' General
    '----------------------------------------------------------------------------
    Private Sub FillSplitPalletGrid()

        ' Emptying the grid before the query means a failure in building or running the command
        ' leaves no stale rows on screen.
        flexSplit.Rows.Count = 0

        Dim cmd As SqlCommand
        ' Starts as Nothing so the Finally block can tell whether ExecuteReader ever returned a
        ' reader.
        Dim dr As SqlDataReader = Nothing
        Dim iCol As Integer
        Dim row As Row

        Try
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_StockBatch_Adjust"
                .Parameters.AddWithValue("@Barcode", txtBarcode.Text)
            End With 'cmd

            ' The hourglass is switched off in Finally, so it is restored on every path out of the
            ' Try.
            SystemFunctions.Hourglass(True)

            dr = cmd.ExecuteReader
            With flexSplit
                ' Drawing stays off while rows and columns are rebuilt; Finally turns it back on
                ' even after an error.
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' One grid column per reader field, so grid column indices match reader ordinals
                ' and the data loop can copy values by index.
                .Cols.Count = dr.FieldCount
                ' The first field's column is hidden whatever its name.
                flexSplit.Cols(0).Visible = False

                ' This first row becomes the header row of captions; it is made fixed after the
                ' loop.
                row = .Rows.Add

                For iCol = 0 To dr.FieldCount - 1
                    .Cols(iCol).Name = dr.GetName(iCol)
                    row(iCol) = SystemGlobals.myCaptions.ReadDBCaption(dr.GetName(iCol))

                    Select Case dr.GetName(iCol)
                        Case "Description"
                            ' Freezes every column up to and including Description, so those stay
                            ' in view while the quantity columns scroll.
                            .Cols.Fixed = iCol + 1
                        Case "OriginalQuantity", "OriginalWeight", "StockTypeID", "AdjustStockCodeID", "TotalWeight", "AdjustWeight", "UseByDate"
                            .Cols(iCol).Visible = False
                        Case "TotalQuantity", "AdjustQuantity"
                            ' Typing the quantity columns as Single makes edits parse as numbers
                            ' and shows them with LocalizationFunctions.NumberFormat(1).
                            .Cols(iCol).DataType = GetType(System.Single)
                            .Cols(iCol).Format = LocalizationFunctions.NumberFormat(1)
                    End Select
                Next iCol
                .Rows.Fixed = 1

                ' These two headers replace the caption lookups set in the loop, so the quantity
                ' columns read as the two halves of the split.
                row("TotalQuantity") = "Original pallet"
                .Cols("DefaultUnitID").Visible = False
                row("AdjustQuantity") = "Split pallet"

                If dr.HasRows Then
                    Do Until Not dr.Read
                        ' Rows of the pallet stock type are left out, so the grid lists only the
                        ' items on the pallet.
                        If dr("StockTypeID") = eStockType.Pallets Then Continue Do
                        row = .Rows.Add

                        ' UserData 1 marks a loaded, unedited row; flexSplit_AfterEdit raises it
                        ' to 2 and btnSplit_Click posts only rows above 1.
                        row.UserData = 1
                        For iCol = 0 To dr.FieldCount - 1
                            row(iCol) = dr(iCol)
                            Select Case dr.GetName(iCol)
                                Case "AdjustQuantity"
                                    ' Only AdjustQuantity cells get the named "Adjust" style,
                                    ' which sets the editable split column apart from the rest.
                                    .SetCellStyle(row.Index, iCol, "Adjust")
                                Case Else
                            End Select
                        Next iCol
                    Loop
                End If
                .AutoSizeCols()

            End With 'flexSplit

            ' Closed here on success; Finally closes it only if an exception left it open.
            dr.Close()
        Catch SQLex As SqlException
            ' SQL errors are logged as Critical and others as Error; neither is rethrown, so the
            ' grid keeps whatever was loaded before the failure.
            SystemGlobals.ErrLog.WriteToErrLog(SQLex, "frmAdjustStock FillSplitPalletGrid SqlException", eErrorLevel.Critical, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock FillSplitPalletGrid", eErrorLevel.Error, "", False)
        Finally
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then
                    dr.Close()
                End If
            End If

            flexSplit.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

    Private Sub FillTransferStockGrid()

        ' Same loading steps as FillSplitPalletGrid, with DefaultWeight also hidden, a different
        ' header and a default transfer row recorded.
        flexTransfer.Rows.Count = 0

        Dim cmd As SqlCommand
        Dim dr As SqlDataReader = Nothing
        Dim iCol As Integer
        Dim row As Row

        Try
            cmd = New SqlCommand
            With cmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_StockBatch_Adjust"
                .Parameters.AddWithValue("@Barcode", txtBarcode.Text)
            End With 'cmd

            SystemFunctions.Hourglass(True)

            dr = cmd.ExecuteReader
            With flexTransfer
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = dr.FieldCount
                flexTransfer.Cols(0).Visible = False

                row = .Rows.Add

                For iCol = 0 To dr.FieldCount - 1
                    .Cols(iCol).Name = dr.GetName(iCol)
                    row(iCol) = SystemGlobals.myCaptions.ReadDBCaption(dr.GetName(iCol))

                    Select Case dr.GetName(iCol)
                        Case "Description"
                            .Cols.Fixed = iCol + 1
                        ' Unlike the split grid, DefaultWeight is hidden here too.
                        Case "OriginalQuantity", "OriginalWeight", "StockTypeID", "AdjustStockCodeID", "TotalWeight", "AdjustWeight", "UseByDate", "DefaultWeight"
                            .Cols(iCol).Visible = False
                        Case "TotalQuantity", "AdjustQuantity"
                            .Cols(iCol).DataType = GetType(System.Single)
                            .Cols(iCol).Format = LocalizationFunctions.NumberFormat(1)
                    End Select
                Next iCol
                .Rows.Fixed = 1

                row("TotalQuantity") = "Original pallet"
                .Cols("DefaultUnitID").Visible = False
                ' Header for the quantity being moved, shown in place of the caption lookup.
                row("AdjustQuantity") = "Transferred pallet"

                If dr.HasRows Then
                    Do Until Not dr.Read
                        If dr("StockTypeID") = eStockType.Pallets Then Continue Do
                        row = .Rows.Add

                        row.UserData = 1
                        ' Each loaded row with StockTypeID below 4 overwrites
                        ' iTransferStockPosition, so it ends on the last such row; if none
                        ' qualifies, the field keeps its earlier value.
                        If dr("StockTypeID") < 4 Then iTransferStockPosition = row.Index    ' default position for transfers
                        For iCol = 0 To dr.FieldCount - 1
                            row(iCol) = dr(iCol)
                            Select Case dr.GetName(iCol)
                                Case "AdjustQuantity"
                                    .SetCellStyle(row.Index, iCol, "Adjust")
                                Case Else
                            End Select
                        Next iCol
                    Loop
                End If
                .AutoSizeCols()

            End With 'flexTransfer

            dr.Close()
        Catch SQLex As SqlException
            ' Logged the same way as in FillSplitPalletGrid: SQL errors as Critical, others as
            ' Error, and nothing is rethrown.
            SystemGlobals.ErrLog.WriteToErrLog(SQLex, "frmAdjustStock FillSplitPalletGrid SqlException", eErrorLevel.Critical, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock FillSplitPalletGrid", eErrorLevel.Error, "", False)
        Finally
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then
                    dr.Close()
                End If
            End If

            flexTransfer.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try

    End Sub


    '-------------------------------------------------------------------------------------------------
    ' flexSplit
    '-------------------------------------------------------------------------------------------------
    Private Sub flexSplit_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexSplit.ValidateEdit
        Try
            With flexSplit
                ' Only the two quantity columns are checked; non-numeric text, including an empty
                ' editor, cancels the edit so a bad value never reaches AfterEdit's arithmetic.
                Select Case .Cols(e.Col).Name
                    Case "AdjustQuantity", "TotalQuantity"
                        If Not IsNumeric(.Editor.Text) Then
                            e.Cancel = True
                        End If
                    Case Else
                End Select
            End With 'flexSplit
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock flexSplit_ValidateEdit", eErrorLevel.Error, "", False)
        End Try
    End Sub

    Private Sub flexSplit_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSplit.AfterEdit
        Dim row As Row
        Dim decRatio As Decimal

        Try
            With flexSplit
                row = .Rows(e.Row)
                ' Any edit, in any column, marks the row as changed for btnSplit_Click.
                row.UserData = 2

                Select Case .Cols(e.Col).Name
                    Case "AdjustQuantity"
                        ' The edited side fixes the other so both sum to the original, e.g.
                        ' OriginalQuantity 10 with AdjustQuantity 3 gives TotalQuantity 7.
                        row("TotalQuantity") = row("OriginalQuantity") - row("AdjustQuantity")

                    Case "TotalQuantity"
                        row("AdjustQuantity") = row("OriginalQuantity") - row("TotalQuantity")

                    Case Else
                End Select

                ' For an on-hold row (StocktypeID 10) the same split ratio is copied to the first
                ' row with StocktypeID 1. With on-hold OriginalQuantity 20 and AdjustQuantity 5
                ' the ratio is 0.25, so a type 1 row of 40 becomes AdjustQuantity 10 and
                ' TotalQuantity 30.
                If row("StocktypeID") = 10 Then ' if on hold then proportionalise amounts because otherwise they'll be missing from all totals
                    decRatio = CDec(row("AdjustQuantity") / row("OriginalQuantity"))
                    ' The loop reuses the row variable, so from here on it no longer refers to the
                    ' edited row.
                    For Each row In flexSplit.Rows
                        If row.Index > 0 Then
                            If row("StocktypeID") = 1 Then
                                row.UserData = 2
                                row("AdjustQuantity") = row("OriginalQuantity") * decRatio
                                row("TotalQuantity") = row("OriginalQuantity") * (1 - decRatio)
                                ' Leaving after the first type 1 row means only one row is scaled
                                ' and the column autosize below is skipped.
                                Exit Sub
                            End If
                        End If
                    Next row

                    ' Reached only when no row has StocktypeID 1; row then holds the last row the
                    ' loop visited.
                    row("AdjustQuantity") = row("OriginalQuantity") - row("TotalQuantity")

                End If

                ' Widens the edited column to fit the new value.
                .AutoSizeCol(e.Col)

            End With 'flexSplit
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock flexSplit_AfterEdit", eErrorLevel.Error, "", False)
        End Try

    End Sub


    '----------------------------------------------------------------------------------------------------
    ' Process
    '----------------------------------------------------------------------------------------------------
    Private Sub btnSplit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSplit.Click
        Dim row As Row
        Dim oStockBatchOld As clsStockBatch
        Dim oStockBatchNew As clsStockBatch
        Dim stock As clsStockItem
        Dim singleQtyAdj As Single
        Dim singleWeightAdj As Single
        Dim stockNew As clsStockItem

        If Not UserGlobals.HasPermission(ePermissionType.Move, True) Then Exit Sub
        ' A negative ID blocks the split with a warning; zero passes here, and only IDs above zero
        ' add a pallet item to the new batch.
        If cboSplitPalletType.ID < 0 Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboSplitPalletType.Focus()
            Exit Sub
        End If

        ' Every data row, edited or not, must keep a positive amount on both sides, with nulls
        ' counted as zero. OriginalQuantity 10 split 10 and 0 is rejected, as is an unedited row
        ' whose AdjustQuantity is still 0.
        For Each row In flexSplit.Rows                                            ' check for error in screen input
            If row.Index < flexSplit.Rows.Fixed Then Continue For
            If SystemFunctions.NullToZero(row("AdjustQuantity"), 0) <= 0 Or SystemFunctions.NullToZero(row("TotalQuantity"), 0) <= 0 Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                flexSplit.Focus()
                ' Moves the cursor to the first offending row so it can be corrected.
                flexSplit.Row = row.Index
                Exit Sub
            End If
        Next row

        Try
            oStockBatchOld = New clsStockBatch

            ' The old batch is looked up from the barcode text; if none is found the method
            ' returns with no message.
            If Not oStockBatchOld.BatchExists(txtBarcode.Text) Then
                Exit Sub
            End If

            ' The new batch is made from the old one with the chosen pallet type; Nothing stops
            ' the split before any stock is adjusted.
            oStockBatchNew = oStockBatchOld.CreateBatchSplit(cboSplitPalletType.ID)
            If oStockBatchNew Is Nothing Then
                Exit Sub
            End If

            For Each row In flexSplit.Rows
                ' Only rows edited in the grid (UserData 2) are posted; the header and unedited
                ' rows are skipped.
                If row.UserData > 1 Then
                    For Each stock In oStockBatchOld.StockItems
                        If stock.StockItemID = row("StockItemID") Then
                            ' The old item loses the split amount. OriginalQuantity 10 and
                            ' TotalQuantity 7 give -3; with OriginalWeight 50, the weight change
                            ' is 50 * (-3 / 10) = -15.
                            singleQtyAdj = -(row("OriginalQuantity") - row("TotalQuantity"))
                            singleWeightAdj = 0
                            If SystemFunctions.NullToZero(row("OriginalWeight"), 0) > 0 Then 'stock weight based
                                singleWeightAdj = row("OriginalWeight") * (singleQtyAdj / row("OriginalQuantity"))
                            End If
                            stock.AddAdjustment(singleQtyAdj, singleWeightAdj, "Split pallet", eMovementSource.StockAdjustment, 0, "")
                            ' Only the first new-batch item with the same stock code receives the
                            ' matching positive amount, +3 and +15 in the example above.
                            For Each stockNew In oStockBatchNew.StockItems
                                If stockNew.StockCodeID = stock.StockCodeID Then
                                    singleQtyAdj = row("OriginalQuantity") - row("TotalQuantity")
                                    If SystemFunctions.NullToZero(row("OriginalWeight"), 0) > 0 Then 'stock weight based
                                        singleWeightAdj = row("OriginalWeight") * (singleQtyAdj / row("OriginalQuantity"))
                                    End If
                                    stockNew.AddAdjustment(singleQtyAdj, singleWeightAdj, "From split pallet", eMovementSource.StockAdjustment, 0, "")
                                    Exit For
                                End If
                            Next stockNew
                            Exit For
                        End If
                    Next stock

                End If

            Next row

            ' When a positive pallet type was chosen, the first pallet-type item in the new batch
            ' gets a quantity of 1 and no weight.
            If cboSplitPalletType.ID > 0 Then
                For Each stock In oStockBatchNew.StockItems
                    If stock.StockTypeID = eStockType.Pallets Then
                        stock.AddAdjustment(1, 0, "From split pallet", eMovementSource.StockAdjustment, 0, "")
                        Exit For
                    End If
                Next stock
            End If

            ' Reloads the barcode details so the screen reflects the posted adjustments; the label
            ' for the new batch is printed after that.
            GetBarcodeDetails()

            oStockBatchNew.PrintLabel(0, True)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStock btnAdjust_Click", eErrorLevel.Error, "", False)
        End Try
    End Sub


    '----------------------------------------------------------------------------------------------------
    ' Options
    '----------------------------------------------------------------------------------------------------
    Private Sub chkTransferWholePallet_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTransferWholePallet.CheckedChanged

        ' A whole-pallet transfer needs no per-item grid or split-pallet type, so these are
        ' hidden. Unchecking shows them again, but the gross-weight link and box reappear only
        ' when bUseScales is set.
        If chkTransferWholePallet.Checked Then
            flexTransfer.Visible = False
            cboTfrSplitpalletType.Visible = False
            lblSplitPalletType.Visible = False
            lnkGrossWeight.Visible = False
            txtGrossWeight.Visible = False
        Else
            flexTransfer.Visible = True
            cboTfrSplitpalletType.Visible = True
            lblSplitPalletType.Visible = True
            lnkGrossWeight.Visible = bUseScales
            txtGrossWeight.Visible = bUseScales
        End If

    End Sub

End Class
