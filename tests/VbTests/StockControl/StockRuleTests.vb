Imports Lanvalor.TT.StockControl
Imports VbTests.Procurement
Imports Xunit

Namespace StockControl

    ''' <summary>
    ''' The rules the stock jobs rest on, through clsStockBatch, clsStockItem and clsBarcode against the database:
    ''' what a new batch books in from its source record, how allocations and QA actions take their share, how
    ''' barcodes map to batches.
    ''' </summary>
    Public Class StockRuleTests

        ' ---------------------------------------------------------------- booking a batch in
        <Fact>
        Public Sub IntakeBatch_BooksTheIntakesCountsWeightBoxesAndOnePallet()
            ' The intake row below gives 90 items, 18 units and a net weight of 225. The asserts
            ' then check how each figure is booked per stock code: the produce gets 90 and 225,
            ' the box gets 18, and the pallet gets a count of 1.
            StockData.Quietly(Sub()
                Dim d As New StockData()
                ' The consignment item is inserted first so the intake row can point at it through
                ' ConsignmentItemID. Its quantity of 90 matches the intake's ItemCount.
                Dim ci = ProcurementFixture.Insert("INSERT INTO PM_ConsignmentItems (ConsignmentID, StockCodeID, Quantity) VALUES (0, @p0, 90)", d.Produce)
                ' Building the barcode from "INT" and d.Tag lets the asserts find this batch's
                ' rows with d.Field, d.Quantity and d.Weight.
                Dim bc = "INT" & d.Tag
                ' The arguments fill @p0 to @p6 in order. The produce is the StockCodeID, the box
                ' is the UnitStockCodeID and the pallet is the PalletStockCodeID.
                Dim gi = ProcurementFixture.Insert("INSERT INTO PM_GoodsIntake (Barcode, StoreID, SupplierID, ConsignmentItemID, StockCodeID, UnitStockCodeID, PalletStockCodeID, ItemCount, UnitQuantity, NetWeight, DateArrived) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, 90, 18, 225, NOW())",
                                                   bc, d.LocationA, d.SupplierID, ci, d.Produce, d.Box, d.Pallet)
                Dim batch As New clsStockBatch
                ' CreateBatchIntake takes the GoodsIntakeID returned by the insert and returns
                ' True once the batch is booked.
                Assert.True(batch.CreateBatchIntake(gi))
                Assert.Equal(eStockBatchSource.Intake, batch.BatchSource)
                ' An intake batch starts in quarantine. The status is read straight from the batch
                ' row, so both sides are compared as integers.
                Assert.Equal(CInt(eQAStatus.Quarantine), CInt(d.Field(bc, "QAStatus")))
                Assert.Equal(90D, d.Quantity(bc, d.Produce))
                Assert.Equal(225D, d.Weight(bc, d.Produce))
                Assert.Equal(18D, d.Quantity(bc, d.Box))
                ' The intake row carries no pallet count, yet the pallet stock code is booked with
                ' exactly one.
                Assert.Equal(1D, d.Quantity(bc, d.Pallet))
                Assert.Equal(d.SupplierID, batch.PrimaryItem.SupplierID)
                ' The check needs only a use-by more than 47 hours after the moment of the assert.
                Assert.True(batch.PrimaryItem.UseBy > Now.AddHours(47))
            End Sub)
        End Sub

        <Fact>
        Public Sub IntakeBatch_FailsForAnIntakeWithNoRecordAfterAnotherBatchWasLoaded()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = d.Batch("INT", d.LocationA, 50, 100)
                Dim batch As New clsStockBatch
                ' Loading an existing batch first means the failing call below starts from a
                ' filled object rather than a new one.
                Assert.True(batch.BatchExists(bc))
                ' One more than the highest GoodsIntakeID, or 1 on an empty table through
                ' COALESCE, gives an id with no intake row.
                Dim gi = CInt(ProcurementFixture.Scalar("SELECT COALESCE(MAX(GoodsIntakeID), 0) + 1 FROM PM_GoodsIntake"))
                ' The call must report False rather than leave the earlier batch's data standing
                ' as a success.
                Assert.False(batch.CreateBatchIntake(gi))
            End Sub)
        End Sub

        <Fact>
        Public Sub ProductionBatch_ReturnOutputStartsCheckedWithTheOutputsQuantities()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = "RET" & d.Tag
                ' This output has type 2, the type the barcode test below names "RET". It has 40
                ' items, 8 units and a weight of 96 at location B.
                Dim po = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobOutput (Barcode, LocationID, OutputType, StockCodeID, UnitStockCodeID, ItemCount, UnitQuantity, NetWeight, DateOut) VALUES (@p0, @p1, 2, @p2, @p3, 40, 8, 96, NOW())",
                                                   bc, d.LocationB, d.Produce, d.Box)
                Dim batch As New clsStockBatch
                ' CreateBatchProduction takes the PM_ProductionJobOutput id, just as
                ' CreateBatchIntake takes the intake id.
                Assert.True(batch.CreateBatchProduction(po))
                Assert.Equal(eStockBatchSource.Production, batch.BatchSource)
                ' Unlike an intake batch, this output's batch starts Checked rather than
                ' quarantined.
                Assert.Equal(CInt(eQAStatus.Checked), CInt(d.Field(bc, "QAStatus")))
                ' The batch's location comes from the output row's LocationID, not from a default
                ' store.
                Assert.Equal(d.LocationB, batch.LocationID)
                Assert.Equal(40D, d.Quantity(bc, d.Produce))
                Assert.Equal(96D, d.Weight(bc, d.Produce))
                Assert.Equal(8D, d.Quantity(bc, d.Box))
            End Sub)
        End Sub

        ' ---------------------------------------------------------------- batch quantities
        <Fact>
        Public Sub Adjustments_AddToTheTotalsAndAZeroAdjustmentOnlyRecordsTheComment()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                ' As the asserts show, the primary item starts at 50 and 100, and the box item at
                ' 10.
                Dim bc = d.Batch("INT", d.LocationA, 50, 100)
                Dim batch As New clsStockBatch
                Assert.True(batch.BatchExists(bc))
                ' AddAdjustment adds signed amounts, so 50 - 15 = 35 and 100 - 30 = 70. The
                ' object's own totals change at once.
                batch.PrimaryItem.AddAdjustment(-15, -30, "trimmed")
                Assert.Equal(35.0F, batch.PrimaryItem.Quantity)
                Assert.Equal(70.0F, batch.PrimaryItem.NetWeight)
                ' A zero adjustment on the pack item leaves its quantity at 10. The database also
                ' holds the primary item's 35 from the adjustment above.
                batch.PackItem.AddAdjustment(0, 0, "note only")
                Assert.Equal(10D, d.Quantity(bc, d.Box))
                Assert.Equal(35D, d.Quantity(bc, d.Produce))
            End Sub)
        End Sub

        <Fact>
        Public Sub Adjustments_ThatUseUpTheItemLeaveItsTotalsAtZero()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = d.Batch("INT", d.LocationA, 50, 100)
                Dim batch As New clsStockBatch
                Assert.True(batch.BatchExists(bc))
                ' Taking off exactly the whole 50 and 100 leaves both totals at zero.
                batch.PrimaryItem.AddAdjustment(-50, -100, "all used")
                Assert.Equal(0.0F, batch.PrimaryItem.Quantity)
                Assert.Equal(0.0F, batch.PrimaryItem.NetWeight)
            End Sub)
        End Sub

        <Fact>
        Public Sub TransferBatch_MovesTheBatchAndLogsTheMoveOnEachItemWithoutChangingStock()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = d.Batch("INT", d.LocationA, 20, 40)
                Dim batch As New clsStockBatch
                ' The return value is ignored; the call only loads the batch so TransferBatch has
                ' something to move.
                batch.BatchExists(bc)
                ' The arguments are the new location, the reason that ends up in the movement
                ' comment, and "T1".
                batch.TransferBatch(d.LocationB, "chiller", "T1")
                Assert.Equal(d.LocationB, CInt(d.Field(bc, "LocationID")))
                ' One movement is expected per stock item, three in all (produce, box and pallet).
                ' Each has source 6, quantity 0, the old location as MovementSourceID, and a
                ' comment naming both stores and the reason.
                Assert.Equal(3, CInt(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_StockBatchMovements m JOIN VW_StockItems i ON i.StockItemID = m.StockItemID WHERE i.Barcode = @p0 AND m.MovementSource = 6 AND m.Quantity = 0 AND m.MovementSourceID = @p1 AND m.Comments = @p2",
                                                              bc, d.LocationA, "Location changed from " & d.Tag & " store A to " & d.Tag & " store B (Reason: chiller)")))
                ' The move is logged with zero quantities, so the produce stays at 20.
                Assert.Equal(20D, d.Quantity(bc, d.Produce))
            End Sub)
        End Sub

        <Fact>
        Public Sub SplitBatch_StartsEmptyWithTheOriginalsCodesAndItsOwnPallet()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = d.Batch("INT", d.LocationA, 20, 40)
                Dim batch As New clsStockBatch
                batch.BatchExists(bc)
                ' CreateBatchSplit takes the pallet code for the new batch and returns that batch
                ' as a separate clsStockBatch.
                Dim split = batch.CreateBatchSplit(d.Pallet)
                Assert.Equal(eStockBatchSource.SplitPallet, split.BatchSource)
                ' The split gets all three stock codes of the original, with nothing in them yet.
                Assert.Equal(3, split.StockItems.Count)
                Assert.True(split.ItemExists(d.Produce) And split.ItemExists(d.Box) And split.ItemExists(d.Pallet))
                Assert.Equal(0D, d.Quantity(split.Barcode, d.Produce))
                ' Nothing is taken from the original: it still holds 20.
                Assert.Equal(20D, d.Quantity(bc, d.Produce))
                Assert.Equal(batch.LocationID, split.LocationID)
            End Sub)
        End Sub

        <Fact>
        Public Sub CloseAndOpenBatch_SetAndClearClosed()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = d.Batch("INT", d.LocationA, 1, 1)
                Dim batch As New clsStockBatch
                batch.BatchExists(bc)
                ' CloseBatch both returns True and writes Closed to the batch row.
                Assert.True(batch.CloseBatch())
                Assert.True(CBool(d.Field(bc, "Closed")))
                Assert.True(batch.OpenBatch())
                Assert.False(CBool(d.Field(bc, "Closed")))
                ' Reopening clears DateClosed back to NULL as well as resetting the Closed flag.
                Assert.True(IsDBNull(d.Field(bc, "DateClosed")))
            End Sub)
        End Sub

        ' ---------------------------------------------------------------- allocation and QA shares
        <Fact>
        Public Sub AllocateToOrder_MinusOneTakesTheWholeQuantityAndOtherItemsScaleByTheirShare()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                ' The fifth argument gives the box item 50, while the primary item holds 120 and
                ' 300.
                Dim bc = d.Batch("INT", d.LocationA, 120, 300, 50)
                Dim batch As New clsStockBatch
                batch.BatchExists(bc)
                ' Allocating 30 of 120 is a quarter, so the allocation row carries a quarter of
                ' the 300 weight: 75.
                batch.PrimaryItem.AllocateToOrder(4242, 30)
                Assert.Equal(75D, CDec(ProcurementFixture.Scalar("SELECT NetWeight FROM PM_StockBatchAllocation WHERE StockItemID = @p0", batch.PrimaryItem.StockItemID)))
                Assert.Equal(30.0F, CSng(batch.PrimaryItem.QuantityAllocated(4242, 0)))
                ' 30 of 120 is a quarter: the 50 boxes carry 12.5, rounded up to 13.
                Assert.Equal(13.0F, CSng(batch.PackItem.QuantityAllocated(4242, 0)))
                ' A quantity of -1 takes the item's whole quantity, which for the single pallet is
                ' 1.
                batch.PalletItem.AllocateToOrder(4243, -1)
                Assert.Equal(1D, CDec(ProcurementFixture.Scalar("SELECT Quantity FROM PM_StockBatchAllocation WHERE StockItemID = @p0", batch.PalletItem.StockItemID)))
            End Sub)
        End Sub

        <Fact>
        Public Sub QAAction_RemovesItsPercentageOfTheItemsCurrentStock()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = d.Batch("INT", d.LocationA, 200, 400)
                Dim batch As New clsStockBatch
                batch.BatchExists(bc)
                ' The QA action row is tied to the batch and takes 25% of the stock.
                Dim qa = ProcurementFixture.Insert("INSERT INTO PM_StockBatchQAAction (StockBatchID, QAActionID, ActionDate, StockPercentage) VALUES (@p0, 2, NOW(), 25)", batch.StockBatchID)
                ' The movement's source id is the QA action row. The movement removes 25% of the
                ' current stock: 200 becomes 150 and 400 becomes 300.
                batch.PrimaryItem.AddMovement(eMovementSource.StockQAApplication, qa)
                Assert.Equal(150.0F, batch.PrimaryItem.Quantity)
                Assert.Equal(300.0F, batch.PrimaryItem.NetWeight)
            End Sub)
        End Sub

        <Fact>
        Public Sub CombinedPallet_IsOnHoldWhenAnyPartPalletIs()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc1 = d.Batch("PRO", d.LocationA, 5, 5)
                Dim bc2 = d.Batch("PRO", d.LocationA, 5, 5)
                ' The two parts are given different QA statuses so the combined batch has a
                ' conflict to resolve.
                ProcurementFixture.Exec("UPDATE PM_StockBatch SET QAStatus = 3 WHERE Barcode = @p0", bc1)
                ProcurementFixture.Exec("UPDATE PM_StockBatch SET QAStatus = 2 WHERE Barcode = @p0", bc2)
                ' TEMP_Selected for user 1 holds the batches to combine. It is cleared first so
                ' rows left by another test do not join in.
                ProcurementFixture.Exec("DELETE FROM TEMP_Selected WHERE UserID = 1")
                ProcurementFixture.Exec("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES (1, @p0), (1, @p1)", d.BatchID(bc1), d.BatchID(bc2))
                Dim com As New clsStockBatch
                ' CreateBatchCombine takes the pallet code and the new barcode, and combines every
                ' batch selected for user 1.
                Assert.True(com.CreateBatchCombine(d.Pallet, "C-" & d.Tag))
                Assert.Equal(eStockBatchSource.CombinedPallet, com.BatchSource)
                Assert.Equal(CInt(eQAStatus.QuarantineOnHold), com.QAStatus)
                ' Once bc2 has the same status as bc1, no part is on hold any more.
                ProcurementFixture.Exec("UPDATE PM_StockBatch SET QAStatus = 3 WHERE Barcode = @p0", bc2)
                ' QAStatus is only read again when the batch is reloaded through BatchExists.
                com.BatchExists(com.Barcode)
                Assert.Equal(CInt(eQAStatus.Checked), com.QAStatus)
            End Sub)
        End Sub

        ' ---------------------------------------------------------------- barcodes
        <Fact>
        Public Sub InterpretBarcode_FindsLiveBatchesOnlyAndIgnoresUnknownPrefixes()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = d.Batch("INT", d.LocationA, 1, 1)
                Dim dead = d.Batch("INT", d.LocationA, 1, 1)
                ' With RecordStatus set to 201, the lookup at the end no longer finds this batch.
                ProcurementFixture.Exec("UPDATE PM_StockBatch SET RecordStatus = 201 WHERE Barcode = @p0", dead)
                Dim engine As New clsBarcode(eBarcodeEngine.Standard)
                ' The padded, lower-case barcode still resolves, so the lookup trims spaces and
                ' ignores case.
                Assert.Equal(d.BatchID(bc), engine.InterpretBarcode(eBarcodeType.StockBatch, " " & bc.ToLower & " "))
                Assert.Equal(d.BatchID(bc), engine.InterpretBarcode(eBarcodeType.BatchFieldOrConsignment, bc))
                ' A Regular engine and the ArrivalQA type map the same barcode to the same batch.
                Assert.Equal(d.BatchID(bc), New clsBarcode(eBarcodeEngine.Regular).InterpretBarcode(eBarcodeType.ArrivalQA, bc))
                Assert.Equal(0, engine.InterpretBarcode(eBarcodeType.StockBatch, dead))
                ' An unknown prefix in front of a valid barcode gives 0, not the batch.
                Assert.Equal(0, engine.InterpretBarcode(eBarcodeType.BatchFieldOrConsignment, "XX" & bc))
            End Sub)
        End Sub

        <Fact>
        Public Sub GenerateBarcode_NamesProductionOutputsByTheirType()
            StockData.Quietly(Sub()
                ' Output types 2, 99 and 1 are expected to give the prefixes RET, WST and PRO.
                Dim ret = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobOutput (OutputType) VALUES (2)")
                Dim wst = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobOutput (OutputType) VALUES (99)")
                Dim pro = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobOutput (OutputType) VALUES (1)")
                Dim engine As New clsBarcode(eBarcodeEngine.Standard)
                ' The barcode is the prefix plus the id padded to nine digits; id 42 would give
                ' RET000000042. The prefix follows the row's OutputType, whatever barcode type is
                ' passed.
                Assert.Equal("RET" & Format(ret, "000000000"), engine.GenerateBarcode(eBarcodeType.ProcessOutputEntry, ret))
                Assert.Equal("WST" & Format(wst, "000000000"), engine.GenerateBarcode(eBarcodeType.TextOnly, wst))
                Assert.Equal("PRO" & Format(pro, "000000000"), engine.GenerateBarcode(eBarcodeType.LOGIZTIKO_JOB, pro))
                ' An id of -1, which has no output row, gives an empty string.
                Assert.Equal("", engine.GenerateBarcode(eBarcodeType.ProcessOutputEntry, -1))
            End Sub)
        End Sub


        ' ---------------------------------------------------------------- report layouts
        Private Shared Function Proc(ByVal pName As String, ParamArray pArgs() As Object) As SqlClient.SqlCommand
            ' The command runs the named stored procedure on the PM connection. The caller owns it
            ' and runs it through clsReports.
            Dim cmd As New SqlClient.SqlCommand(pName, Lanvalor.TT.Common.SystemGlobals.PMdb.cnn)
            cmd.CommandType = System.Data.CommandType.StoredProcedure
            ' pArgs alternates between name and value, as in "@UserID", 1, so each step of 2 adds
            ' one parameter.
            For i As Integer = 0 To pArgs.Length - 1 Step 2
                cmd.Parameters.AddWithValue(CStr(pArgs(i)), pArgs(i + 1))
            Next
            Return cmd
        End Function

        <Fact>
        Public Sub StockReports_EachLayoutRendersItsProceduresRows()
            StockData.Quietly(Sub()
                Dim d As New StockData()
                Dim bc = d.Batch("INT", d.LocationA, 30, 60)
                Dim bc2 = d.Batch("INT", d.LocationA, 10, 20)
                ' Both selection tables for user 1 are cleared, then filled with location A and
                ' nodes 1 and 10 for the current-stock reports.
                ProcurementFixture.Exec("DELETE FROM TEMP_Selected WHERE UserID = 1")
                ProcurementFixture.Exec("DELETE FROM TEMP_SelectedNodes WHERE UserID = 1")
                ProcurementFixture.Exec("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES (1, @p0)", d.LocationA)
                ProcurementFixture.Exec("INSERT INTO TEMP_SelectedNodes (UserID, SelectedID) VALUES (1, 1), (1, 10)")
                Dim rpt As New Lanvalor.TT.Common.clsReports
                ' Every layout rendered below must come from this one report file.
                rpt.LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")
                ' Render writes the PDF into the temp folder under a name built from the tag and
                ' the report, deletes it, and returns its length, or 0 if no file appeared. A
                ' result above 0 therefore means a file was written.
                Dim Render = Function(pReport As String, pCmd As SqlClient.SqlCommand, pSub As String, pSubCmd As SqlClient.SqlCommand) As Long
                                 Dim strFile = IO.Path.Combine(IO.Path.GetTempPath(), d.Tag & pReport & ".pdf")
                                 rpt.SaveReportToPDF(pCmd, pReport, strFile, pSub, pSubCmd)
                                 Dim n As Long = If(IO.File.Exists(strFile), New IO.FileInfo(strFile).Length, 0)
                                 If IO.File.Exists(strFile) Then IO.File.Delete(strFile)
                                 Return n
                             End Function
                Assert.True(Render("rptStockCurrentSummary", Proc("RPT_StockCurrentSummary", "@UserID", 1), Nothing, Nothing) > 0)
                Assert.True(Render("rptStockCurrentDetail", Proc("RPT_StockCurrentDetail", "@UserID", 1), Nothing, Nothing) > 0)
                ' The label procedure takes the barcode directly: dispatch item 0, in stock, and 2
                ' copies.
                Assert.True(Render("rptStockLabel", Proc("RPT_StockLabel", "@Barcode", bc, "@DispatchItemID", 0, "@InStock", True, "@Copies", 2), Nothing, Nothing) > 0)

                ' The movement report reads its own selection, so TEMP_Selected is replaced by the
                ' single id 1.
                ProcurementFixture.Exec("DELETE FROM TEMP_Selected WHERE UserID = 1")
                ProcurementFixture.Exec("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES (1, 1)")
                Assert.True(Render("rptStockMovementReport", Proc("RPT_StockMovementReport", "@ShowClosedStocks", False, "@UserID", 1, "@DateFrom", Today, "@DateTo", Today.AddDays(1), "@Location", d.LocationA, "@StockTransferReport", False), Nothing, Nothing) > 0)

                ProcurementFixture.Exec("DELETE FROM TEMP_Selected WHERE UserID = 1")
                ' The selection is switched to the two batches, because CreateBatchCombine reads
                ' TEMP_Selected just as the combine test does.
                ProcurementFixture.Exec("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES (1, @p0), (1, @p1)", d.BatchID(bc), d.BatchID(bc2))
                Dim com As New clsStockBatch
                Assert.True(com.CreateBatchCombine(d.Pallet, "L-" & d.Tag))
                Assert.True(Render("rptCombinedLabel", Proc("RPT_CombinedLabel", "@StockBatchID", com.StockBatchID), Nothing, Nothing) > 0)

                Dim cust = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", d.Tag & " depot")
                ' The dispatch is stored as complete, for the customer made just above.
                Dim disp = ProcurementFixture.Insert("INSERT INTO PM_Dispatch (GDN, CustomerID, DispatchDate, Complete) VALUES (@p0, @p1, NOW(), 1)", d.Tag, cust)
                ' Each stock item of the first batch is dispatched with its whole quantity and
                ' weight.
                ProcurementFixture.Exec("INSERT INTO PM_DispatchItems (DispatchID, StockItemID, Quantity, NetWeight) SELECT @p0, StockItemID, TotalQuantity, TotalWeight FROM VW_StockItems WHERE Barcode = @p1", disp, bc)
                ProcurementFixture.Exec("DELETE FROM TEMP_Selected WHERE UserID = 1")
                ProcurementFixture.Exec("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES (1, @p0)", disp)
                ' The dispatch row for the item of stock type 10 must carry 10.
                Assert.Equal(10D, CDec(ProcurementFixture.Scalar("SELECT Quantity FROM (SELECT 1) x JOIN PM_DispatchItems di ON di.DispatchID = @p0 JOIN VW_StockItems si ON si.StockItemID = di.StockItemID AND si.StockTypeID = 10", disp)))
                ' The dispatch note and its packaging subreport both read user 1's selection,
                ' which now holds this dispatch.
                Assert.True(Render("rptDispatchNote", Proc("RPT_Dispatch", "@UserID", 1), "rptDispatchNoteSub", Proc("RPT_Dispatch_Packaging", "@UserID", 1)) > 0)
            End Sub)
        End Sub

    End Class

End Namespace
