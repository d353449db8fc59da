Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace StockControl

    ''' <summary>
    ''' One test per Stock Control job, each screen opened as T&amp;T Office's menu opens it (Forms.Show from
    ''' Lanvalor.TT.StockControl.dll) and driven through its controls against the database.
    ''' </summary>
    Public Class StockJobTests

        ''' <summary>
        ''' Builds one intake batch at LocationA (120 units and 300 kg of produce, the default 10
        ''' boxes and 1 pallet), then checks the Current Stock grid for that location shows the
        ''' produce row with those totals.
        ''' </summary>
        <Fact>
        Public Sub CurrentStock_ListsTheBatchAtTheChosenLocationWithItsTotals()
            Dim d As New StockData()
            ' The prefix "INT" joins the tag and a per-object counter, so the barcode is unique to
            ' this test and cannot match rows left by other tests.
            Dim bc = d.Batch("INT", d.LocationA, 120, 300)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmCurrentStock")
                       ' SelectID picks the combo entry by its FlatComboBoxItem ID rather than by
                       ' text, and pumps messages so the grid refills before it is read.
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationA)
                       Dim flex = StockData.Grid(f, "flexStock")
                       Dim r = d.ItemRow(flex, bc, d.Produce)
                       ' ItemRow returns -1 when no row has this barcode and code, so any real row
                       ' index passes this check.
                       Assert.True(r > 0, "the batch's produce is listed")
                       Assert.Equal(120, CDec(flex(r, "TotalQuantity")))
                       Assert.Equal(300, CDec(flex(r, "TotalWeight")))
                       ' The expected 10 is the default box count that Batch writes when pBoxes is
                       ' not given.
                       Assert.Equal(10, CInt(flex(r, "UnitQuantity")))
                   End Sub)
        End Sub

        ''' <summary>
        ''' Checks the grid's grouping: for the box, produce and pallet codes of one batch, each
        ''' node row's TotalQuantity must equal the sum of the data rows under it.
        ''' </summary>
        <Fact>
        Public Sub CurrentStock_EachStockCodeNodeTotalsItsOwnRows()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 120, 300)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmCurrentStock")
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationA)
                       Dim flex = StockData.Grid(f, "flexStock")
                       ' The batch's box, produce and pallet rows follow one another under their own codes: each code's
                       ' node holds its caption and the sum of its own rows, the last code's too.
                       For Each code In {d.Box, d.Produce, d.Pallet}
                           ' The walk starts from the batch's own item row; total is reset for
                           ' each code so sums never carry over between nodes.
                           Dim node = d.ItemRow(flex, bc, code), total As Decimal = 0
                           ' Steps upwards until it reaches the group header (node) row that owns
                           ' this item row.
                           Do While Not flex.Rows(node).IsNode : node -= 1 : Loop
                           Dim r = node + 1
                           ' The Rows.Count bound stops the sum at the end of the grid, which is
                           ' where the last code's rows end because no node follows them.
                           Do While r < flex.Rows.Count AndAlso Not flex.Rows(r).IsNode
                               ' Every row summed must carry the node's StockCode, so a row from a
                               ' neighbouring group being counted fails here rather than only
                               ' skewing the total.
                               Assert.Equal(flex(node, "StockCode"), flex(r, "StockCode"))
                               total += CDec(flex(r, "TotalQuantity")) : r += 1
                           Loop
                           Assert.Equal(total, CDec(flex(node, "TotalQuantity")))
                       Next
                   End Sub)
        End Sub

        ''' <summary>
        ''' Makes two batches through CreateBatchProduction for a code with no DefaultUseBy, then
        ''' checks both appear in Current Stock for LocationA.
        ''' </summary>
        <Fact>
        Public Sub CurrentStock_ListsEveryBatchWhenItsProduceHasNoUseBy()
            Dim d As New StockData()
            ' A code with no default use-by: the batches production out books of it hold no use-by date.
            Dim code = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID) VALUES (1, @p0, 'Leeks', 1)", d.Tag & "N")
            ' Two barcodes are used so the test proves every such batch is listed, not just the
            ' first one.
            Dim bcs = {"PRO" & d.Tag & "1", "PRO" & d.Tag & "2"}
            For Each bc In bcs
                ' Each production output row supplies the barcode, location, code, 30 items and 30
                ' kg; its new ID is what CreateBatchProduction turns into a stock batch.
                Dim po = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobOutput (Barcode, LocationID, OutputType, StockCodeID, ItemCount, NetWeight, DateOut) VALUES (@p0, @p1, 1, @p2, 30, 30, NOW())", bc, d.LocationA, code)
                ' CreateBatchProduction must report success; otherwise the screen check below
                ' would fail for a reason unrelated to listing.
                Assert.True(New Lanvalor.TT.StockControl.clsStockBatch().CreateBatchProduction(po))
            Next
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmCurrentStock")
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationA)
                       Dim flex = StockData.Grid(f, "flexStock")
                       For Each bc In bcs
                           ' The failure message names the barcode, so a miss shows which of the
                           ' two batches was dropped.
                           Assert.True(d.ItemRow(flex, bc, code) > 0, bc & " is listed")
                       Next
                   End Sub)
        End Sub

        ''' <summary>
        ''' Checks the stock-type filter's fixed list of choices and that choosing Packaging keeps
        ''' the box and hides the produce of the same batch.
        ''' </summary>
        <Fact>
        Public Sub CurrentStock_StockTypePackagingListsOnlyPackaging()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 10, 20)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmCurrentStock")
                       Dim cbo = StockData.Ctl(Of ComboBox)(f, "cboStockType")
                       ' The exact order of the four captions is part of what is tested, so adding
                       ' or reordering a stock type breaks this line.
                       Assert.Equal({"(All)", "Other", "Produce", "Packaging"}, cbo.Items.Cast(Of Object).Select(Function(i) i.ToString).ToArray())
                       ' The type is set before the location, so the grid is filled with the
                       ' filter already applied once the location is chosen.
                       cbo.SelectedIndex = cbo.FindStringExact("Packaging")
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationA)
                       Dim flex = StockData.Grid(f, "flexStock")
                       Assert.True(d.ItemRow(flex, bc, d.Box) > 0, "the box is listed")
                       ' -1 from ItemRow means no row at all for the produce code under this
                       ' barcode.
                       Assert.Equal(-1, d.ItemRow(flex, bc, d.Produce))
                   End Sub)
        End Sub

        ''' <summary>
        ''' Follows the print dialog through its life: Preview hides it, Print shows the same hidden
        ''' instance again, and after Close a fresh instance opens.
        ''' </summary>
        <Fact>
        Public Sub CurrentStock_PrintOpensItsDialogAgainAfterAPreviewAndAfterItIsClosed()
            Dim d As New StockData()
            d.Batch("INT", d.LocationA, 10, 20)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmCurrentStock")
                       StockData.Click(f, "tbtnPrint")
                       ' GetLoadedForm returns the dialog instance that Print loaded, which is
                       ' kept to compare with the later one.
                       Dim dlg = SystemGlobals.Forms.GetLoadedForm("frmPrintCurrentStock")
                       ' TickMine ticks only the locations whose names start with this test's tag,
                       ' so the preview holds this test's stock alone.
                       d.TickMine(StockData.Ctl(Of CheckedListBox)(dlg, "lstLocations"))
                       StockData.Click(dlg, "btnPreview")
                       ' AssertReportShown accepts either an open frmReports or the no-printer
                       ' message, so the test also passes on machines without a printer.
                       StockData.AssertReportShown(ui)
                       Assert.False(dlg.Visible, "the preview hides its dialog")
                       StockData.Click(f, "tbtnPrint")
                       ' The same object as before must become visible again, proving Print reuses
                       ' a hidden dialog rather than loading another.
                       Assert.True(dlg.Visible, "Print shows the dialog again")
                       StockData.Click(dlg, "btnClose")
                       StockData.Click(f, "tbtnPrint")
                       Dim dlg2 = SystemGlobals.Forms.GetLoadedForm("frmPrintCurrentStock")
                       ' NotSame proves Close disposed of the first dialog, so Print had to load a
                       ' new one.
                       Assert.NotSame(dlg, dlg2)
                       Assert.True(dlg2.Visible, "Print opens a new dialog once the first is closed")
                   End Sub)
        End Sub

        ''' <summary>
        ''' Runs the print flow inside the T&amp;T Office main window and checks that, after a
        ''' preview is closed, pressing Print puts the dialog on top of its container in X's
        ''' stacking order.
        ''' </summary>
        <Fact>
        Public Sub CurrentStock_PrintAfterAPreviewIsClosedShowsItsDialogInFront()
            Dim d As New StockData()
            d.Batch("INT", d.LocationA, 10, 20)
            Ui.Run(Sub(ui)
                       ' Every message box raised during the run is answered Yes.
                       ui.MessageBoxResult = DialogResult.Yes
                       ' In T&T Office's main window, as /ACTION opens the screen.
                       Ui.InOffice(StockData.Asm & ";frmCurrentStock;True",
                                   Sub(main)
                                       ' InOffice has already opened frmCurrentStock through the
                                       ' action string, so the form is fetched from the loaded
                                       ' forms rather than opened again.
                                       Dim f = SystemGlobals.Forms.GetLoadedForm("frmCurrentStock")
                                       StockData.Click(f, "tbtnPrint")
                                       Dim dlg = SystemGlobals.Forms.GetLoadedForm("frmPrintCurrentStock")
                                       d.TickMine(StockData.Ctl(Of CheckedListBox)(dlg, "lstLocations"))
                                       StockData.Click(dlg, "btnPreview")
                                       ' Closing the preview through its own close button returns
                                       ' focus to the main window, the state in which Print must
                                       ' still bring the dialog forward.
                                       StockData.Click(SystemGlobals.Forms.GetLoadedForm("frmReports"), "btnReportClose")
                                       StockData.Click(f, "tbtnPrint")
                                       ' TopWindow asks X for the topmost child window of the
                                       ' dialog's container; the Controls order cannot show this,
                                       ' since a control may be first there and still be drawn
                                       ' underneath.
                                       Assert.Same(dlg, StockData.TopWindow(dlg.Parent))
                                   End Sub)
                   End Sub)
        End Sub

        ''' <summary>
        ''' Sets the produce of a 100-unit, 250 kg batch to totals of 80 and 200 and checks the
        ''' stored totals and the adjustment movement that holds the difference.
        ''' </summary>
        <Fact>
        Public Sub AdjustStock_NewTotalWritesTheDifferenceAsAnAdjustment()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 100, 250)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmAdjustStock")
                       StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                       StockData.Click(f, "btnGo")
                       Dim flex = StockData.Grid(f, "flexItems")
                       ' FindRow locates the produce row by its stock code ID in the hidden
                       ' AdjustStockCodeID column, independent of the order the grid lists items
                       ' in.
                       Dim r = GridInput.FindRow(flex, "AdjustStockCodeID", d.Produce)
                       ' The new total is typed rather than the change: 80 against 100 means the
                       ' screen must work out -20 itself.
                       GridInput.Type(flex, r, "TotalQuantity", "80")
                       GridInput.Type(flex, r, "TotalWeight", "200")
                       StockData.Ctl(Of TextBox)(f, "txtReason").Text = "damaged " & d.Tag
                       StockData.Click(f, "btnAdjust")
                   End Sub)
            ' These reads run after Ui.Run returns, so they see what the screen wrote, summed from
            ' the movements by VW_StockItems.
            Assert.Equal(80D, d.Quantity(bc, d.Produce))
            Assert.Equal(200D, d.Weight(bc, d.Produce))
            ' Only one movement should match the reason; its quantity is 80 - 100 = -20.
            ' MovementSource 10 is the value the screen writes for an adjustment, distinct from
            ' the 1 that AddItem writes for intake.
            Assert.Equal(-20D, CDec(ProcurementFixture.Scalar("SELECT m.Quantity FROM PM_StockBatchMovements m JOIN VW_StockItems i ON i.StockItemID = m.StockItemID WHERE i.Barcode = @p0 AND m.MovementSource = 10 AND m.Comments = @p1", bc, "damaged " & d.Tag)))
            ' A batch with stock left must stay open after an adjustment.
            Assert.Equal(False, CBool(d.Field(bc, "Closed")))
        End Sub

        ''' <summary>
        ''' With the global edit right turned off before the screen opens, looking up a barcode must
        ''' still leave both adjust buttons disabled.
        ''' </summary>
        <Fact>
        Public Sub AdjustStock_LookingUpABarcodeWithoutEditRightsLeavesTheAdjustButtonsOff()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 100, 250)
            ' The right is set on the shared UserGlobals flag, which the screen reads; it is
            ' changed before Open so it is already in force when the form loads.
            UserGlobals.blnScreenEdit = False
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmAdjustStock")
                       StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                       StockData.Click(f, "btnGo")
                       ' Both the total-adjust and the code-adjust buttons are checked, as either
                       ' would let the user change stock.
                       Assert.False(StockData.Ctl(Of Button)(f, "btnAdjust").Enabled)
                       Assert.False(StockData.Ctl(Of Button)(f, "btnAdjustCodes").Enabled)
                   End Sub)
        End Sub

        ''' <summary>
        ''' Moves a whole 60-unit batch from LocationA to LocationB and checks the batch's location
        ''' and the single transfer record.
        ''' </summary>
        <Fact>
        Public Sub TransferStock_WholePalletMovesTheBatchAndRecordsTheTransfer()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 60, 150)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmAdjustStock")
                       StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                       StockData.Click(f, "btnGo")
                       ' Picking the target location by ID keeps the test independent of how the
                       ' combo displays location names.
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboNewLocation"), d.LocationB)
                       StockData.Ctl(Of TextBox)(f, "txtTransferReason").Text = "cold store"
                       StockData.Click(f, "btnTransfer")
                   End Sub)
            Assert.Equal(d.LocationB, CInt(d.Field(bc, "LocationID")))
            ' Transfer rows are found through the batch's ID, which BatchID reads from
            ' PM_StockBatch by barcode.
            Dim t = ProcurementFixture.Table("SELECT * FROM PM_StockBatchTransfer WHERE StockBatchID = @p0", d.BatchID(bc))
            Assert.Equal(1, t.Rows.Count)
            ' The record keeps where the batch came from, LocationA, while the batch itself now
            ' points at LocationB.
            Assert.Equal(d.LocationA, CInt(t.Rows(0)("SourceLocationID")))
            Assert.Equal(60D, CDec(t.Rows(0)("QuantityTransferred")))
            ' UnitsTransferred is 10 because Batch gave the batch its default 10 boxes.
            Assert.Equal(10D, CDec(t.Rows(0)("UnitsTransferred")))
            ' The produce total is unchanged at 60: a whole-pallet move changes where the batch
            ' is, not what it holds.
            Assert.Equal(60D, d.Quantity(bc, d.Produce))
        End Sub

        ''' <summary>
        ''' Uses the existing sample intake pallet INT000001 rather than fresh data, chooses the
        ''' target by typing the start of its name, and checks the batch moved and the intake label
        ''' dialog offered a printable label.
        ''' </summary>
        <Fact>
        Public Sub TransferStock_ToATypedLocationThenPrintsTheIntakePalletsLabel()
            ' The sample's intake pallet (990_Sample), moved to the other sample store chosen by typing its start.
            Const bc As String = "INT000001"
            ' No StockData is created here, so signing in is done directly before the first query.
            ProcurementFixture.SignIn()
            ' The target is whichever of locations 1 and 2 the pallet is not at now, so the test
            ' can run again after a previous run moved it.
            Dim toID = If(CInt(ProcurementFixture.Scalar("SELECT LocationID FROM PM_StockBatch WHERE Barcode = @p0", bc)) = 1, 2, 1)
            Dim toName = CStr(ProcurementFixture.Scalar("SELECT LocationName FROM PM_Location WHERE LocationID = @p0", toID))
            Dim printable As Boolean = False
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       ' Answer is called for each modal window; returning True claims the window,
                       ' and any other window is left to the default handling.
                       ui.Answer = Function(dlg)
                                       If dlg.GetType.Name <> "frmGoodsIntakeAccept" Then Return False
                                       ' Printable is true only if the Print button is enabled and
                                       ' the label shows this pallet's barcode.
                                       printable = StockData.Ctl(Of Button)(dlg, "btnPrint").Enabled AndAlso StockData.Ctl(Of Label)(dlg, "lblBarcode").Text = bc
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = StockData.Open("frmAdjustStock")
                       StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                       StockData.Click(f, "btnGo")
                       Dim cbo = StockData.Ctl(Of ComboBox)(f, "cboNewLocation"), txt = StockData.Ctl(Of TextBox)(f, "txtTransferReason")
                       ' The transfer tab is selected by hand because the combo is typed into
                       ' directly rather than through Click, which would select the tab itself.
                       CType(cbo.Parent.Parent, TabControl).SelectedTab = CType(cbo.Parent, TabPage)
                       cbo.Focus()
                       ' Only the first four characters are typed, so the screen has to match the
                       ' partial text to a location on its own.
                       cbo.Text = toName.Substring(0, 4)
                       ' Moving focus to the reason box, as a user tabbing away would, lets the
                       ' combo act on the typed text; Pump then lets those events run.
                       txt.Focus()
                       Ui.Pump()
                       txt.Text = "moved"
                       StockData.Click(f, "btnTransfer")
                   End Sub)
            ' The pallet's location is re-read after the run to confirm the typed name resolved to
            ' the chosen ID.
            Assert.Equal(toID, CInt(ProcurementFixture.Scalar("SELECT LocationID FROM PM_StockBatch WHERE Barcode = @p0", bc)))
            Assert.True(printable, "the label dialog prints the pallet's label")
        End Sub

        ''' <summary>
        ''' Builds a production pallet with a pallet code but no pack unit code, then checks a
        ''' whole-pallet transfer still moves it and records 40 transferred.
        ''' </summary>
        <Fact>
        Public Sub TransferStock_WholePalletWithNoPackUnitRecordsTheTransfer()
            Dim d As New StockData()
            Dim bc = "PRO" & d.Tag
            ' Production out with "no unit" chosen writes no UnitStockCodeID: the pallet gets no pack item.
            Dim po = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobOutput (Barcode, LocationID, OutputType, StockCodeID, PalletStockCodeID, ItemCount, NetWeight, DateOut) VALUES (@p0, @p1, 1, @p2, @p3, 40, 96, NOW())",
                                               bc, d.LocationA, d.Produce, d.Pallet)
            ' The production output must become a batch before the screen can look up its barcode.
            Assert.True(New Lanvalor.TT.StockControl.clsStockBatch().CreateBatchProduction(po))
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmAdjustStock")
                       StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                       StockData.Click(f, "btnGo")
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboNewLocation"), d.LocationB)
                       StockData.Ctl(Of TextBox)(f, "txtTransferReason").Text = "cold store"
                       StockData.Click(f, "btnTransfer")
                   End Sub)
            Assert.Equal(d.LocationB, CInt(d.Field(bc, "LocationID")))
            Dim t = ProcurementFixture.Table("SELECT * FROM PM_StockBatchTransfer WHERE StockBatchID = @p0", d.BatchID(bc))
            Assert.Equal(1, t.Rows.Count)
            ' 40 is the ItemCount given to the production output, so the transfer counted the
            ' produce even without a pack item.
            Assert.Equal(40D, CDec(t.Rows(0)("QuantityTransferred")))
        End Sub

        ''' <summary>
        ''' With scales type 1, entering a gross weight and a box count on a split transfer must
        ''' recompute how much produce moves and how much stays.
        ''' </summary>
        <Fact>
        Public Sub TransferStock_EditingTheBoxesWithAGrossWeightRecountsWhatStaysOfTheProduce()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 100, 250)
            ' The setting is global, so its old value is kept and put back in Finally, whatever
            ' the test's outcome, so that later tests see the original setting.
            Dim strOldType As String = SystemGlobals.mySettings("ScalesType")
            SystemGlobals.mySettings("ScalesType") = "1"
            Try
                Ui.Run(Sub(ui)
                           Dim f = StockData.Open("frmAdjustStock")
                           StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                           StockData.Click(f, "btnGo")
                           ' Unticking the whole-pallet box switches the screen to a part
                           ' transfer, where the gross weight and per-code amounts apply.
                           StockData.Ctl(Of CheckBox)(f, "chkTransferWholePallet").Checked = False
                           ' The pallet type sets the tare of 20 kg from the Pallet code's
                           ' DefaultWeight, one part of the subtraction the screen makes.
                           StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboTfrSplitpalletType"), d.Pallet)
                           StockData.Ctl(Of TextBox)(f, "txtGrossWeight").Text = "120"
                           Dim flex = StockData.Grid(f, "flexTransfer")
                           ' Four boxes at the Box code's DefaultWeight of 0.5 kg add 2 kg to the
                           ' tare.
                           GridInput.Type(flex, GridInput.FindRow(flex, "AdjustStockCodeID", d.Box), "AdjustQuantity", "4")
                           ' 120 kg gross less 4 boxes of 0.5 kg and the 20 kg pallet moves 98 of the 100 kg, so 2 stay.
                           Dim r = GridInput.FindRow(flex, "AdjustStockCodeID", d.Produce)
                           ' The produce is the batch's 100 kg, so 120 - 2 - 20 = 98 is what
                           ' moves.
                           Assert.Equal(98D, CDec(flex(r, "AdjustQuantity")))
                           ' The remaining total is 100 - 98 = 2, worked out by the screen from
                           ' the computed transfer.
                           Assert.Equal(2D, CDec(flex(r, "TotalQuantity")))
                       End Sub)
            Finally
                SystemGlobals.mySettings("ScalesType") = strOldType
            End Try
        End Sub

        ''' <summary>
        ''' Splits 10 units and 2 boxes off a 40-unit, 200 kg batch with 8 boxes, and checks the new
        ''' batch, the weights carried across, the new pallet and the label offered for it.
        ''' </summary>
        <Fact>
        Public Sub SplitPallet_MovesTheSplitShareToANewBatchOnItsOwnPalletAndOffersItsLabel()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 40, 200, 8)
            Dim labels As New List(Of String)
            Ui.Run(Sub(ui)
                       ui.Answer = Function(dlg)
                                       If dlg.GetType.Name = "frmSplitPalletLabel" Then
                                           labels.Add(StockData.Ctl(Of Label)(dlg, "lblBarcode").Text)
                                           dlg.Close()
                                           Return True
                                       End If
                                       Return False
                                   End Function
                       Dim f = StockData.Open("frmAdjustStock")
                       StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                       StockData.Click(f, "btnGo")
                       Dim flex = StockData.Grid(f, "flexSplit")
                       GridInput.Type(flex, GridInput.FindRow(flex, "AdjustStockCodeID", d.Produce), "AdjustQuantity", "10")
                       GridInput.Type(flex, GridInput.FindRow(flex, "AdjustStockCodeID", d.Box), "AdjustQuantity", "2")
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboSplitPalletType"), d.Pallet)
                       StockData.Click(f, "btnSplit")
                   End Sub)
            ' The new batch is found through PM_StockBatchSource, which links it back to the batch
            ' it was split from.
            Dim split = CStr(ProcurementFixture.Scalar("SELECT b.Barcode FROM PM_StockBatchSource s JOIN PM_StockBatch b ON b.StockBatchID = s.StockBatchID WHERE s.SourceBatchID = @p0", d.BatchID(bc)))
            Assert.StartsWith("SPL", split)
            ' Exactly one label was offered, and it was for the split batch.
            Assert.Equal(New String() {split}, labels.ToArray())
            Assert.Equal(30D, d.Quantity(bc, d.Produce))
            ' The weight follows the quantity share: 200 kg over 40 units is 5 kg each, so 10
            ' units take 50 kg and 150 kg stay.
            Assert.Equal(150D, d.Weight(bc, d.Produce))
            Assert.Equal(10D, d.Quantity(split, d.Produce))
            Assert.Equal(50D, d.Weight(split, d.Produce))
            Assert.Equal(6D, d.Quantity(bc, d.Box))
            Assert.Equal(2D, d.Quantity(split, d.Box))
            ' The split gets its own pallet of the type chosen in the combo.
            Assert.Equal(1D, d.Quantity(split, d.Pallet))
            ' A split stays at the source batch's location; only a transfer changes it.
            Assert.Equal(d.LocationA, CInt(d.Field(split, "LocationID")))
        End Sub

        ''' <summary>
        ''' Closes a batch with a reason and checks the batch is flagged closed with a date, and
        ''' that each of its three items got a closing movement carrying the reason.
        ''' </summary>
        <Fact>
        Public Sub CloseStock_ClosesTheBatchWithTheReasonOnEveryItem()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 5, 10)
            Ui.Run(Sub(ui)
                       ' Any question asked during the close is answered No.
                       ui.MessageBoxResult = DialogResult.No
                       Dim f = StockData.Open("frmAdjustStock")
                       StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                       StockData.Click(f, "btnGo")
                       StockData.Ctl(Of TextBox)(f, "txtCloseReason").Text = "sold locally"
                       StockData.Click(f, "btnCloseStock")
                   End Sub)
            Assert.True(CBool(d.Field(bc, "Closed")))
            Assert.NotNull(d.Field(bc, "DateClosed"))
            ' Three matching movements, one each for the produce, box and pallet items that Batch
            ' created, show the reason was written on every item.
            Assert.Equal(3, CInt(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_StockBatchMovements m JOIN VW_StockItems i ON i.StockItemID = m.StockItemID WHERE i.Barcode = @p0 AND m.Comments = 'Stock closed. (Reason: sold locally)'", bc)))
        End Sub

        ''' <summary>
        ''' On the kiosk screen, taking all 12 units and 24 kg off the produce must close the batch,
        ''' while the boxes keep their 10.
        ''' </summary>
        <Fact>
        Public Sub KioskAdjust_EmptyingTheProduceClosesTheBatch()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 12, 24)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmAdjustStockKiosk")
                       ' Scan types the barcode and sends Enter through OnKeyUp, the way the
                       ' kiosk's scanner input arrives.
                       StockData.Scan(f, "txtBarcode", bc)
                       Dim flex = StockData.Grid(f, "flexAdjust")
                       ' The kiosk grid is keyed by StockItemID, so the produce item's ID is read
                       ' from VW_StockItems first.
                       Dim r = GridInput.FindRow(flex, "StockItemID", ProcurementFixture.Scalar("SELECT StockItemID FROM VW_StockItems WHERE Barcode = @p0 AND StockCodeID = @p1", bc, d.Produce))
                       ' The kiosk takes changes rather than totals: -12 against 12 leaves 0.
                       GridInput.Type(flex, r, "AdjustQuantity", "-12")
                       GridInput.Type(flex, r, "AdjustWeight", "-24")
                       StockData.Ctl(Of TextBox)(f, "txtReason").Text = "all rejected"
                       StockData.Click(f, "btnAdjust")
                   End Sub)
            Assert.Equal(0D, d.Quantity(bc, d.Produce))
            Assert.True(CBool(d.Field(bc, "Closed")))
            ' The boxes' 10 are untouched, so the batch closes because its produce is empty even
            ' though it still holds packaging.
            Assert.Equal(10D, d.Quantity(bc, d.Box))
        End Sub

        ''' <summary>
        ''' Lists two batches at LocationA on the multi-batch screen, ticks only the first and
        ''' transfers it, so the second must stay put.
        ''' </summary>
        <Fact>
        Public Sub AdjustStockMulti_TransfersTheTickedBatchesOnly()
            Dim d As New StockData()
            Dim bc1 = d.Batch("INT", d.LocationA, 10, 20)
            Dim bc2 = d.Batch("INT", d.LocationA, 11, 22)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmAdjustStockMulti")
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationA)
                       StockData.Click(f, "btnGo")
                       Dim flex = StockData.Grid(f, "flexStock")
                       ' The Select cell is set directly in the grid, the same cell a user ticks.
                       flex(GridInput.FindRow(flex, "Barcode", bc1), "Select") = True
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboNewLocation"), d.LocationB)
                       StockData.Ctl(Of TextBox)(f, "txtTransferReason").Text = "restack"
                       StockData.Click(f, "btnTransfer")
                   End Sub)
            Assert.Equal(d.LocationB, CInt(d.Field(bc1, "LocationID")))
            ' The unticked batch's location is still LocationA, which shows the transfer was
            ' limited to ticked rows.
            Assert.Equal(d.LocationA, CInt(d.Field(bc2, "LocationID")))
        End Sub


        ''' <summary>
        ''' Allocates 30 of a 120-unit, 300 kg batch to a 50-unit order line and checks what remains
        ''' outstanding and the weight given to the allocation.
        ''' </summary>
        <Fact>
        Public Sub AllocateStock_GivesTheOrderLineItsShareOfTheBatchWithTheWeightPerUnit()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 120, 300)
            Dim cust = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", d.Tag & " grocer")
            ' OrderStatus 2 is the status this order is given so the screen offers it for
            ' allocation.
            Dim order = ProcurementFixture.Insert("INSERT INTO PM_SalesOrder (CustomerID, OrderRef, OrderDate, OrderStatus) VALUES (@p0, @p1, NOW(), 2)", cust, d.Tag)
            Dim line = ProcurementFixture.Insert("INSERT INTO PM_SalesOrderItems (SalesOrderID, StockCodeID, Quantity) VALUES (@p0, @p1, 50)", order, d.Produce)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmAllocateStock")
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboCustomer"), cust)
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboOrder"), order)
                       Dim items = StockData.Grid(f, "flexItems")
                       ' ClickRow selects the row and raises OnClick by reflection, so the
                       ' screen's click handler fills the available-stock grid for that line.
                       StockData.ClickRow(items, GridInput.FindRow(items, "SalesItemID", line))
                       Dim avail = StockData.Grid(f, "flexAllocate")
                       StockData.ClickRow(avail, GridInput.FindRow(avail, "Barcode", bc))
                       ' Clicking the batch first proposes its whole 120 units, before the test
                       ' types a smaller amount.
                       Assert.Equal(120D, CDec(StockData.Ctl(Of TextBox)(f, "txtQuantity").Text))
                       StockData.Ctl(Of TextBox)(f, "txtQuantity").Text = "30"
                       StockData.Click(f, "btnAllocate")
                       ' The outstanding amount on the line drops from 50 to 50 - 30 = 20 without
                       ' reloading the screen.
                       Assert.Equal(20D, CDec(items(GridInput.FindRow(items, "SalesItemID", line), "QuantityOutstanding")))
                   End Sub)
            Dim a = ProcurementFixture.Table("SELECT * FROM PM_StockBatchAllocation WHERE SalesItemID = @p0", line)
            Assert.Equal(1, a.Rows.Count)
            Assert.Equal(30D, CDec(a.Rows(0)("Quantity")))
            ' The weight goes with the units: 300 kg over 120 units is 2.5 kg each, so 30 units
            ' carry 75 kg.
            Assert.Equal(75D, CDec(a.Rows(0)("NetWeight")))
        End Sub

        ''' <summary>
        ''' Scans two part pallets into Combine Pallets and checks that one combined batch is made
        ''' with a fresh pallet, the reference and freight, and links to both sources.
        ''' </summary>
        <Fact>
        Public Sub CombinePallets_MakesOneCombinedPalletFromTheScannedPartPallets()
            Dim d As New StockData()
            Dim bc1 = d.Batch("PRO", d.LocationA, 8, 16)
            Dim bc2 = d.Batch("PRO", d.LocationA, 9, 18)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmCombinePallets")
                       StockData.Scan(f, "txtBarcode", bc1)
                       StockData.Scan(f, "txtBarcode", bc2)
                       ' The count of three after two scans shows the second scan added its pallet
                       ' alongside the first rather than replacing it.
                       Assert.Equal(3, StockData.Grid(f, "flexPallets").Rows.Count)
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboPalletType"), d.Pallet)
                       ' The reference carries the tag, so the combined batch can be found
                       ' afterwards by BatchRef alone.
                       StockData.Ctl(Of TextBox)(f, "txtBarcodeRef").Text = "R-" & d.Tag
                       StockData.Ctl(Of TextBox)(f, "txtTotalFreight").Text = "12.5"
                       StockData.Click(f, "btnCreate")
                   End Sub)
            Dim com = ProcurementFixture.Table("SELECT * FROM PM_StockBatch WHERE BatchRef = @p0", "R-" & d.Tag)
            Assert.Equal(1, com.Rows.Count)
            Dim strCom = CStr(com.Rows(0)("Barcode"))
            Assert.StartsWith("COM", strCom)
            ' BatchType 3 is the value stored on the combined batch.
            Assert.Equal(3, CInt(com.Rows(0)("BatchType")))
            ' The typed freight of 12.5 ends up in the batch's E_Numeric1 column.
            Assert.Equal(12.5D, CDec(com.Rows(0)("E_Numeric1")))
            ' Two PM_StockBatchSource rows link the combined batch to the two scanned batches.
            Assert.Equal(2, CInt(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_StockBatchSource WHERE StockBatchID = @p0", com.Rows(0)("StockBatchID"))))
            Assert.Equal(1D, d.Quantity(strCom, d.Pallet))
            Assert.Equal(0D, d.Quantity(bc1, d.Pallet))
            ' Each source batch's pallet total drops to 0 when the combined batch gets its single
            ' new pallet.
            Assert.Equal(0D, d.Quantity(bc2, d.Pallet))
            ' The produce stays on the source batch at 8, so combining moves pallets, not the
            ' produce quantity.
            Assert.Equal(8D, d.Quantity(bc1, d.Produce))
        End Sub

        ''' <summary>
        ''' Writes an issue of 25 boxes to a customer, checks the Packaging Issued grid shows it
        ''' with the customer as destination, then deletes it with the Delete key.
        ''' </summary>
        <Fact>
        Public Sub PackagingIssued_ListsIssuesWithTheirDestinationAndDeleteRemovesOne()
            Dim d As New StockData()
            Dim cust = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", d.Tag & " market")
            Dim pkc = "PKC" & d.Tag
            ' BatchType 2 is set on this hand-made batch, which has a "PKC" barcode and a box item
            ' of 200 but no produce.
            Dim id = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (LocationID, Barcode, BatchType, UserID) VALUES (@p0, @p1, 2, 1)", d.LocationA, pkc)
            Dim item = d.AddItem(id, d.Box, 200, 0, Nothing)
            ' The issue is a movement of -25 whose MovementSourceID holds the customer ID, from
            ' which the grid's Destination is filled.
            Dim issue = ProcurementFixture.Insert("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, MovementSourceID, Quantity, MovementRef, MovementDate) VALUES (@p0, 113, @p1, -25, @p2, NOW())", item, cust, "REF" & d.Tag)
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = StockData.Open("frmPackagingIssued")
                       Dim flex = StockData.Grid(f, "flexItems")
                       Dim r = GridInput.FindRow(flex, "StockMovementID", issue)
                       Assert.True(r > 0, "the issue is listed")
                       Assert.Equal(pkc, CStr(flex(r, "Barcode")))
                       ' The grid shows the issue as 25 although it is stored as -25.
                       Assert.Equal(25, CInt(flex(r, "Quantity")))
                       Assert.Equal(d.Tag & " market", CStr(flex(r, "Destination")))
                       flex.Select(r, 1)
                       ' Key raises OnKeyUp by reflection with Delete, the event the grid's delete
                       ' handling listens to; the confirmation is answered Yes.
                       StockData.Key(flex, Keys.Delete)
                       Assert.Equal(-1, GridInput.FindRow(flex, "StockMovementID", issue))
                   End Sub)
            ' The movement row is kept but its RecordStatus becomes 201 rather than the row being
            ' removed.
            Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_StockBatchMovements WHERE StockMovementID = @p0", issue)))
            ' The box total returns to the full 200, so the view no longer counts the deleted -25.
            Assert.Equal(200D, d.Quantity(pkc, d.Box))
        End Sub

        ''' <summary>
        ''' With the delete right off, pressing Delete on an issue must show message MSG_0099 and
        ''' leave the movement's RecordStatus at 0.
        ''' </summary>
        <Fact>
        Public Sub PackagingIssued_DeleteNeedsTheDeleteRight()
            Dim d As New StockData()
            Dim pkc = "PKC" & d.Tag
            Dim id = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (LocationID, Barcode, BatchType, UserID) VALUES (@p0, @p1, 2, 1)", d.LocationA, pkc)
            ' The issue is written straight against the item that AddItem returns, 25 taken from
            ' its 200.
            Dim issue = ProcurementFixture.Insert("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, MovementDate) VALUES (@p0, 110, -25, NOW())", d.AddItem(id, d.Box, 200, 0, Nothing))
            ' A user who may edit this screen but not delete on it.
            UserGlobals.blnScreenDelete = False
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = StockData.Open("frmPackagingIssued")
                       Dim flex = StockData.Grid(f, "flexItems")
                       flex.Select(GridInput.FindRow(flex, "StockMovementID", issue), 1)
                       StockData.Key(flex, Keys.Delete)
                       ' The caption is looked up through myCaptions, so the check follows
                       ' whatever text that key holds.
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0099"), ui.Messages)
                   End Sub)
            Assert.Equal(0, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_StockBatchMovements WHERE StockMovementID = @p0", issue)))
        End Sub

        ''' <summary>
        ''' Fills Rolling Stock for LocationA and checks that the produce code's line shows the
        ''' batch's 70 units in two columns whose positions depend on the screen's day spinners.
        ''' </summary>
        <Fact>
        Public Sub RollingStock_ShowsTodaysArrivalAndTheQuarantinedStockOfTheCode()
            Dim d As New StockData()
            d.Batch("INT", d.LocationA, 70, 140)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmRollingStock")
                       StockData.SelectID(StockData.Ctl(Of ComboBox)(f, "cboLocation"), d.LocationA)
                       ' The column positions are built from the spinners' current values rather
                       ' than fixed numbers, so changing the screen's defaults does not break the
                       ' test.
                       Dim arrived = CInt(StockData.Ctl(Of NumericUpDown)(f, "numArrivedDays").Value)
                       Dim expected = CInt(StockData.Ctl(Of NumericUpDown)(f, "numExpectedDays").Value)
                       StockData.Click(f, "btnFill")
                       Dim flex = StockData.Grid(f, "flexStock")
                       Dim r = -1
                       ' Rows are read from index 2 and column 1 is compared with the produce
                       ' code, which is the tag followed by "L".
                       For i As Integer = 2 To flex.Rows.Count - 1
                           If CStr(flex(i, 1)) = d.Tag & "L" Then r = i
                       Next
                       Assert.True(r > 0, "the produce code has a line")
                       Assert.Equal(70D, CDec(flex(r, 2 + arrived)))
                       ' With, say, 3 arrived days and 5 expected days, the two columns checked
                       ' are 5 and 12.
                       Assert.Equal(70D, CDec(flex(r, 2 + arrived + expected + 2)))
                   End Sub)
        End Sub

        ''' <summary>
        ''' Ticks only the "Goods intake" entry of the movement list, previews the report and checks
        ''' the selection the screen saved for user 1.
        ''' </summary>
        <Fact>
        Public Sub StockMovementReport_PreviewsTheTickedMovementTypesMovements()
            Dim d As New StockData()
            d.Batch("INT", d.LocationA, 10, 20)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmStockMovementReport")
                       Dim lst = StockData.Ctl(Of CheckedListBox)(f, "lstStockCodes")
                       For i As Integer = 0 To lst.Items.Count - 1
                           ' Every entry is set explicitly, so entries ticked by default are
                           ' unticked.
                           lst.SetItemChecked(i, lst.Items(i).ToString = "Goods intake")
                       Next
                       StockData.Click(f, "btnPreview")
                       StockData.AssertReportShown(ui)
                   End Sub)
            ' The saved selection is 1, the same MovementSource that AddItem writes for the
            ' batch's intake movements.
            Assert.Equal(1, CInt(ProcurementFixture.Scalar("SELECT SelectedID FROM TEMP_Selected WHERE UserID = 1")))
        End Sub

        ''' <summary>
        ''' Ticks this test's locations on the print screen, previews, and checks the saved
        ''' selection starts at LocationA.
        ''' </summary>
        <Fact>
        Public Sub PrintCurrentStock_PreviewsTheTickedLocationsStock()
            Dim d As New StockData()
            d.Batch("INT", d.LocationA, 10, 20)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmPrintCurrentStock")
                       d.TickMine(StockData.Ctl(Of CheckedListBox)(f, "lstLocations"))
                       StockData.Click(f, "btnPreview")
                       StockData.AssertReportShown(ui)
                   End Sub)
            ' TickMine ticks both of this test's locations; the lowest saved ID is LocationA,
            ' inserted before LocationB in StockData.
            Assert.Equal(d.LocationA, CInt(ProcurementFixture.Scalar("SELECT MIN(SelectedID) FROM TEMP_Selected WHERE UserID = 1")))
        End Sub

        ''' <summary>The detail of a dozen batches takes two pages: Next in the preview (Lanvalor.TT.Common frmReports) shows page 2 in its page box.</summary>
        <Fact>
        Public Sub PrintCurrentStock_NextShowsThePageNumberInThePreviewsPageBox()
            ' Twelve batches of three items each give 36 detail rows at LocationA, enough for a
            ' second page.
            Dim d As New StockData()
            For i As Integer = 1 To 12 : d.Batch("INT", d.LocationA, 10, 20) : Next
            Dim shown As String = Nothing
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmPrintCurrentStock")
                       d.TickMine(StockData.Ctl(Of CheckedListBox)(f, "lstLocations"))
                       ' The detail layout is chosen because it lists every item row.
                       StockData.Ctl(Of RadioButton)(f, "radDetail").Checked = True
                       StockData.Click(f, "btnPreview")
                       Dim strip = StockData.Ctl(Of ToolStrip)(SystemGlobals.Forms.GetLoadedForm("frmReports"), "toolStripReports")
                       ' The toolstrip button is clicked directly because Next sits on the
                       ' preview's toolstrip and not in a named control.
                       strip.Items("btnReportNext").PerformClick()
                       Ui.Pump()
                       Dim box = CType(strip.Items("txtPage"), ToolStripTextBox).TextBox
                       ' The text is "2", the page count label is appended, and a note of the box
                       ' width is added only when the number does not fit, so a failure shows why.
                       shown = box.Text & " " & strip.Items("lblPageCount").Text & If(box.ClientSize.Width >= TextRenderer.MeasureText(box.Text, box.Font).Width, "", " in a box " & box.Width & " px wide")
                   End Sub)
            ' "2 of 2" means page 2 is shown, the count is 2, and the number fits in its box.
            Assert.Equal("2 of 2", shown)
        End Sub

        ''' <summary>
        ''' Builds a complete dispatch of 4 units from the batch to this test's customer and checks
        ''' the preview saves that dispatch's ID as the selection.
        ''' </summary>
        <Fact>
        Public Sub PrintDispatch_PreviewsTheCompleteDispatchesOfTheTickedCustomer()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 10, 20)
            Dim cust = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", d.Tag & " shop")
            Dim disp = ProcurementFixture.Insert("INSERT INTO PM_Dispatch (GDN, CustomerID, DispatchDate, Complete) VALUES (@p0, @p1, NOW(), 1)", d.Tag, cust)
            ' The dispatch item takes its StockItemID from the batch's produce item, found through
            ' VW_StockItems.
            ProcurementFixture.Exec("INSERT INTO PM_DispatchItems (DispatchID, StockItemID, Quantity, NetWeight) SELECT @p0, StockItemID, 4, 8 FROM VW_StockItems WHERE Barcode = @p1 AND StockCodeID = @p2", disp, bc, d.Produce)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmPrintDispatch")
                       d.TickMine(StockData.Ctl(Of CheckedListBox)(f, "lstCustomers"))
                       StockData.Click(f, "btnPreview")
                       StockData.AssertReportShown(ui)
                   End Sub)
            ' A single saved ID equal to the dispatch shows the ticked customer's dispatch was the
            ' one selected.
            Assert.Equal(disp, CInt(ProcurementFixture.Scalar("SELECT SelectedID FROM TEMP_Selected WHERE UserID = 1")))
        End Sub

        ''' <summary>
        ''' The ticked customer has a depot with one complete and one incomplete dispatch; only the
        ''' complete one must be selected for the report.
        ''' </summary>
        <Fact>
        Public Sub PrintDispatch_LeavesOutTheIncompleteDispatchOfATickedCustomersDepot()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 10, 20)
            Dim cust = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", d.Tag & " shop")
            ' The depot's name begins with "Depot", so TickMine does not tick it; it is reached
            ' only through its ParentCustomerID.
            Dim depot = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName, ParentCustomerID) VALUES (@p0, @p1)", "Depot " & d.Tag, cust)
            Dim done = ProcurementFixture.Insert("INSERT INTO PM_Dispatch (GDN, CustomerID, DispatchDate, Complete) VALUES (@p0, @p1, NOW(), 1)", d.Tag & "C", depot)
            ' The incomplete dispatch, Complete = 0, is the one that must not appear in the
            ' selection.
            ProcurementFixture.Insert("INSERT INTO PM_Dispatch (GDN, CustomerID, DispatchDate, Complete) VALUES (@p0, @p1, NOW(), 0)", d.Tag & "O", depot)
            ProcurementFixture.Exec("INSERT INTO PM_DispatchItems (DispatchID, StockItemID, Quantity, NetWeight) SELECT @p0, StockItemID, 4, 8 FROM VW_StockItems WHERE Barcode = @p1 AND StockCodeID = @p2", done, bc, d.Produce)
            Ui.Run(Sub(ui)
                       Dim f = StockData.Open("frmPrintDispatch")
                       d.TickMine(StockData.Ctl(Of CheckedListBox)(f, "lstCustomers"))
                       StockData.Click(f, "btnPreview")
                       StockData.AssertReportShown(ui)
                   End Sub)
            ' Comparing the whole list of saved IDs against one element proves both that the
            ' complete dispatch is in and that nothing else is.
            Assert.Equal({done}, ProcurementFixture.Table("SELECT SelectedID FROM TEMP_Selected WHERE UserID = 1").Rows.Cast(Of DataRow).Select(Function(r) CInt(r(0))).ToArray())
        End Sub

        ''' <summary>
        ''' Opens the dispatch print screen while a customer with no name exists, then runs a query
        ''' on the shared PMdb connection to check that connection is still usable.
        ''' </summary>
        <Fact>
        Public Sub PrintDispatch_ACustomerWithNoNameLeavesTheSharedConnectionFree()
            Dim d As New StockData()
            ' Only CustomerCode is set, so the row's name is left empty.
            Dim noName = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerCode) VALUES (@p0)", d.Tag)
            Try
                Ui.Run(Sub(ui)
                           StockData.Open("frmPrintDispatch")
                           ' The next query of any screen runs on the same connection.
                           Dim cmd As New SqlClient.SqlCommand("SELECT CustomerCode FROM PM_Customer WHERE CustomerID = @CustomerID", SystemGlobals.PMdb.cnn)
                           cmd.Parameters.AddWithValue("@CustomerID", noName)
                           ' A query run while the connection were still busy with an open reader
                           ' would throw here instead of returning the code.
                           Assert.Equal(d.Tag, CStr(cmd.ExecuteScalar()))
                       End Sub)
            Finally
                ' The nameless customer is deleted in Finally so it cannot reach other tests'
                ' customer lists, even if the test fails.
                ProcurementFixture.Exec("DELETE FROM PM_Customer WHERE CustomerID = @p0", noName)
            End Try
        End Sub

        ''' <summary>
        ''' Opens the label screen from Adjust Stock for a batch that has a goods intake record,
        ''' prints its label once and checks the dialog was shown only once, for this barcode.
        ''' </summary>
        <Fact>
        Public Sub PrintLabel_OpensTheIntakeLabelScreenWhichPrintsTheBatchLabel()
            Dim d As New StockData()
            Dim bc = d.Batch("INT", d.LocationA, 10, 20)
            ' The goods intake row gives the label screen the supplier, store and arrival for this
            ' barcode.
            ProcurementFixture.Exec("INSERT INTO PM_GoodsIntake (Barcode, SupplierID, StoreID, DateArrived) VALUES (@p0, @p1, @p2, NOW())", bc, d.SupplierID, d.LocationA)
            Dim labels As New List(Of String)
            Ui.Run(Sub(ui)
                       ui.Answer = Function(dlg)
                                       If dlg.GetType.Name <> "frmGoodsIntakeAccept" Then Return False
                                       labels.Add(StockData.Ctl(Of Label)(dlg, "lblBarcode").Text)
                                       ' The label is printed only on the first showing, so a
                                       ' second showing is recorded but not printed again.
                                       If labels.Count = 1 Then
                                           StockData.Click(dlg, "btnPrint")
                                           StockData.AssertReportShown(ui)
                                       End If
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = StockData.Open("frmAdjustStock")
                       StockData.Ctl(Of TextBox)(f, "txtBarcode").Text = bc
                       StockData.Click(f, "btnGo")
                       StockData.Click(f, "btnPrintLabel")
                   End Sub)
            ' A single entry equal to the batch's barcode shows the dialog opened once and for
            ' this batch.
            Assert.Equal(New String() {bc}, labels.ToArray())
        End Sub

    End Class

End Namespace
