Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit
Imports VbTests.Procurement
Imports VbTests.Dispatch.DispatchScreens

Namespace Dispatch

    ''' <summary>
    ''' One test per Dispatch job, each opened as T&amp;T Office opens it (Forms.Show of the form in
    ''' Lanvalor.TT.Dispatch.dll) and driven through its controls against the database.
    ''' </summary>
    Public Class DispatchJobTests
        ''' <summary>
        ''' xUnit creates a new instance of the class for each Fact, so this sign-in runs before
        ''' every test, not once for the class.
        ''' </summary>
        Public Sub New()
            ProcurementFixture.SignIn()
        End Sub

        <Fact>
        Public Sub DispatchEntry_SavesANewLorryForTheDepotWithTheNextGDN()
            ' Each test builds its own scenario of rows. The scenario's Tag goes into the names it
            ' creates (lorry reg, driver, haulier, depot), and the assertions find this test's
            ' rows by that text.
            Dim s As New DispatchScenario()
            ' A completed lorry with a GDN is added first. It gives the haulier list an entry to
            ' offer, and it sets a GDN for the new lorry to follow. Because it is complete, the
            ' Complete = 0 query below finds only the lorry this test saves.
            s.AddDispatch(complete:=True)
            ' Reads the GDN of the latest dispatch that has one, or 0 when none does. The new
            ' lorry is expected to get the next number: if the latest is 41, the combo text and
            ' the saved row must both show 42.
            Dim lastGDN = CInt(ProcurementFixture.Scalar("SELECT IFNULL((SELECT GDN FROM VW_Dispatch WHERE GDN IS NOT NULL ORDER BY DispatchID DESC LIMIT 1), 0)"))
            ' The error log's length is taken before the screen opens. ErrorsSince then reads only
            ' what this test's steps wrote.
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = OpenDispatch(s)
                       ' Index 0 of the dispatch combo is the entry for adding a new lorry, as the
                       ' no-add-rights test shows. A user with add rights starts on it.
                       Assert.Equal(0, ProcurementScreens.Combo(f, "cboDispatch").SelectedIndex)
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDepot"), s.DepotID)
                       Ctl(Of TextBox)(f, "txtLorryReg").Text = "LR" & s.Tag
                       Ctl(Of TextBox)(f, "txtDriver").Text = "Driver " & s.Tag
                       ' Hauliers already used are offered.
                       Dim hauliers = ProcurementScreens.Combo(f, "cboHaulier")
                       ' FindStringExact returns -1 when the text is absent, which leaves no
                       ' haulier selected. The Haulier assertion on the saved row would then fail.
                       hauliers.SelectedIndex = hauliers.FindStringExact("Haulier " & s.Tag)
                       ProcurementScreens.Click(f, "btnSaveLorry")
                       ' The expected message comes from the caption table by key, not from a
                       ' literal text.
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0036"), ui.Messages)
                       ' The saved lorry is listed for the site and stays selected.
                       Assert.StartsWith("Customer " & s.Tag & " - Depot " & s.Tag & ": GDN " & (lastGDN + 1), ProcurementScreens.Combo(f, "cboDispatch").Text)
                   End Sub)

            ' Only one incomplete lorry is expected at the scenario's location. The completed
            ' lorry added above is excluded by the Complete = 0 filter.
            Dim d = ProcurementFixture.Table("SELECT * FROM PM_Dispatch WHERE LocationID = @p0 AND Complete = 0", s.LocationID)
            Assert.Equal(1, d.Rows.Count)
            Assert.Equal(CStr(lastGDN + 1), CStr(d.Rows(0)("GDN")))
            ' The depot is stored in the dispatch row's CustomerID column.
            Assert.Equal(s.DepotID, CInt(d.Rows(0)("CustomerID")))
            Assert.Equal("LR" & s.Tag, CStr(d.Rows(0)("LorryReg")))
            Assert.Equal("Driver " & s.Tag, CStr(d.Rows(0)("Driver")))
            Assert.Equal("Haulier " & s.Tag, CStr(d.Rows(0)("Haulier")))
            Assert.False(CBool(d.Rows(0)("Complete")))
            ' An empty string means the screen logged no error while the test ran.
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub DispatchEntry_ShowsAndSavesTheDispatchDate()
            Dim s As New DispatchScenario()
            Ui.Run(Sub(ui)
                       Dim f = OpenDispatch(s)
                       Dim dtp = Ctl(Of DateTimePicker)(f, "dtpDispatch")
                       ' Tomorrow is used so that the saved value differs from a default of today.
                       dtp.Value = DateTime.Today.AddDays(1)
                       ' The picker shows the date in day/month/year form.
                       Assert.Equal(DateTime.Today.AddDays(1).ToString("dd/MM/yyyy"), dtp.Text)
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDepot"), s.DepotID)
                       ProcurementScreens.Click(f, "btnSaveLorry")
                   End Sub)
            ' The stored DispatchDate must equal tomorrow at midnight. A stored time of day would
            ' make the dates unequal.
            Assert.Equal(DateTime.Today.AddDays(1), CDate(ProcurementFixture.Scalar("SELECT DispatchDate FROM PM_Dispatch WHERE LocationID = @p0", s.LocationID)))
        End Sub

        <Fact>
        Public Sub PalletTab_UnbarcodedShowsTheSalesLineAndStockPickers()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            ' The option is set before Ui.Run, so it is already in place when the screen opens.
            SystemGlobals.mySettings.OptionValue("DispatchBarcoded") = False
            Ui.Run(Sub(ui)
                       Dim f = OpenDispatch(s, dispatchID)
                       ' Tab index 1 is the pallet tab: its sales-order, stock-code and position
                       ' combos are read after this. Index 2 is the lorry tab that holds
                       ' flexLorry.
                       Ctl(Of TabControl)(f, "tbcDispatch").SelectedIndex = 1
                       ' The barcode box and the stock pickers share one place: only the pickers show.
                       Assert.False(Ctl(Of GroupBox)(f, "grpBarcode").Visible)
                       Assert.True(ProcurementScreens.Combo(f, "cboStockCode").Visible)
                       ' The stock-code picker already holds the scenario's sales line without any
                       ' choice being made.
                       Assert.Equal(s.SalesItemID, ProcurementScreens.Combo(f, "cboStockCode").ID)
                   End Sub)
        End Sub

        <Fact>
        Public Sub DispatchEntry_WithoutAddRightsOpensTheSitesFirstLorry()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            ' A user who may not add lorries gets no "add" entry, so the site's lorry is first in the list.
            UserGlobals.blnScreenAdd = False
            Ui.Run(Sub(ui)
                       Dim f = OpenDispatch(s)
                       ' The site's only lorry is both selected and loaded into the text boxes, as
                       ' its reg shows.
                       Assert.Equal(dispatchID, ProcurementScreens.Combo(f, "cboDispatch").ID)
                       Assert.Equal("LR" & s.Tag, Ctl(Of TextBox)(f, "txtLorryReg").Text)
                   End Sub)
        End Sub

        <Fact>
        Public Sub PalletTab_OffersTheNextPositionOfTheOpenedLorry()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            ' Loads 30 units of the produce and 3 boxes onto the lorry at position 2. Only the
            ' position matters to this test.
            s.AddLoad(dispatchID, 30, 3, position:=2)
            Ui.Run(Sub(ui)
                       Dim f = OpenDispatch(s, dispatchID)
                       ' Position 2 of this lorry is loaded, so 3 is next.
                       Assert.Equal(3, ProcurementScreens.Combo(f, "cboPosition").ID)
                   End Sub)
        End Sub

        <Fact>
        Public Sub LoadPallet_PartOfTheBatchGoesOnTheLorryAgainstTheOrderLine()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            Dim labels As New List(Of String)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' Label dialogs shown while the pallet is logged are handed to CloseLabels.
                       ' It records each one in labels, and that list is checked after the run.
                       ui.Answer = CloseLabels(labels)
                       Dim f = OpenDispatch(s, dispatchID)
                       ' Barcoded entry is turned off and free stock is turned on before the
                       ' pallet tab opens, so the tab shows the pickers filled from the order.
                       Ctl(Of CheckBox)(f, "chkBarcoded").Checked = False
                       Ctl(Of CheckBox)(f, "chkFreeStock").Checked = True
                       Ctl(Of TabControl)(f, "tbcDispatch").SelectedIndex = 1
                       ' The depot's only order, its only line and the only free batch are chosen for the user.
                       Assert.Equal(s.SalesOrderID, ProcurementScreens.Combo(f, "cboSalesOrder").ID)
                       Assert.Equal(s.SalesItemID, ProcurementScreens.Combo(f, "cboStockCode").ID)
                       Assert.Equal(s.StockBatchID, ProcurementScreens.Combo(f, "cboStockItem").ID)
                       ' Only the start of the label is compared, so whatever follows the quantity
                       ' does not matter.
                       Assert.StartsWith("100.0", Ctl(Of Label)(f, "lblOrderQuantity").Text)
                       Dim units = ProcurementScreens.Grid(f, "flexUnits")
                       ' FindRow looks in column 0 for the produce's stock-item ID. Column 3 of
                       ' that row holds the quantity still in the batch.
                       Dim r = FindRow(units, 0, s.ProductItemID)
                       Assert.Equal(60.0F, CSng(units(r, 3)))
                       ' 40 of the 60 kg: the boxes follow in proportion (4 of 6) and the stock stays open.
                       TypeCell(units, r, 3, "40")
                       Assert.Equal(4.0F, CSng(units(FindRow(units, 0, s.BoxItemID), 3)))
                       Assert.False(Ctl(Of CheckBox)(f, "chkCloseStock").Checked)
                       ' Position 3 is chosen explicitly before logging. All three written lines
                       ' are then checked for it.
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboPosition"), 3)
                       ProcurementScreens.Click(f, "btnLogDispatch")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0036"), ui.Messages)
                       ' What is left of the order line is shown again.
                       Assert.StartsWith("60.0", Ctl(Of Label)(f, "lblOrderQuantity").Text)
                   End Sub)

            ' Only lines with RecordStatus below 201 are read, which leaves out removed lines. The
            ' rows are sorted by StockItemID, so the expected order below depends on the product,
            ' box and pallet items having ascending IDs.
            Dim items = ProcurementFixture.Table("SELECT StockItemID, SalesItemID, Position, Quantity, NetWeight FROM PM_DispatchItems WHERE DispatchID = @p0 AND RecordStatus < 201 ORDER BY StockItemID", dispatchID)
            Assert.Equal({s.ProductItemID, s.BoxItemID, s.PalletItemID}, items.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("StockItemID"))).ToArray())
            Assert.All(items.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(s.SalesItemID, CInt(x("SalesItemID"))))
            Assert.All(items.Rows.Cast(Of DataRow), Sub(x) Assert.Equal(3, CInt(x("Position"))))
            ' The three quantities are 40 kg of produce, the 4 boxes scaled above and 1 pallet.
            Assert.Equal({40D, 4D, 1D}, items.Rows.Cast(Of DataRow).Select(Function(x) CDec(x("Quantity"))).ToArray())
            Assert.Equal(200D, Math.Round(CDec(items.Rows(0)("NetWeight")), 2))
            ' What the batch keeps after loading: 60 − 40 = 20 kg and 6 − 4 = 2 boxes. It stays
            ' open, as chkCloseStock was left unchecked.
            Assert.Equal(20D, s.StockOf(s.ProductItemID))
            Assert.Equal(2D, s.StockOf(s.BoxItemID))
            Assert.False(CBool(ProcurementFixture.Scalar("SELECT Closed FROM PM_StockBatch WHERE StockBatchID = @p0", s.StockBatchID)))
            ' Exactly one label dialog was shown, and CloseLabels recorded it in this form.
            Assert.Equal({"frmGoodsIntakeAccept:"}, labels.ToArray())
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub LoadPallet_ADatabaseErrorOnTheBoxesShowsWhatIsLeftAfterTheProduceWentOn()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            ' The database refuses the boxes' line, after the produce's line has been written.
            ProcurementFixture.Exec("CREATE TRIGGER TR_TestRefuseBoxes BEFORE INSERT ON PM_DispatchItems FOR EACH ROW BEGIN " &
                                    "IF (SELECT c.StockTypeID FROM PM_StockBatchItems i JOIN PM_StockCode c ON c.StockCodeID = i.StockCodeID WHERE i.StockItemID = NEW.StockItemID) = 10 THEN " &
                                    "SIGNAL SQLSTATE '45000' SET MESSAGE_TEXT = 'Lost connection'; END IF; END")
            ' The trigger is dropped in Finally, so a failed assertion inside the run cannot leave
            ' it in place for later tests.
            Try
                Ui.Run(Sub(ui)
                           Dim f = OpenDispatch(s, dispatchID)
                           Ctl(Of CheckBox)(f, "chkBarcoded").Checked = False
                           Ctl(Of CheckBox)(f, "chkFreeStock").Checked = True
                           Ctl(Of TabControl)(f, "tbcDispatch").SelectedIndex = 1
                           Dim units = ProcurementScreens.Grid(f, "flexUnits")
                           TypeCell(units, FindRow(units, 0, s.ProductItemID), 3, "40")
                           ProcurementScreens.Click(f, "btnLogDispatch")
                           ' A database error shows the MSG_0001 caption instead of the success
                           ' caption MSG_0036.
                           Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0001"), ui.Messages)
                           ' The 40 kg are on the lorry, so the order and the batch show what is left of them.
                           Assert.StartsWith("60.0", Ctl(Of Label)(f, "lblOrderQuantity").Text)
                           ' The grid is refreshed from the database, so the batch shows 60 − 40 =
                           ' 20 kg even though the save failed part way through.
                           Assert.Equal(20.0F, CSng(units(FindRow(units, 0, s.ProductItemID), 3)))
                       End Sub)
            Finally
                ProcurementFixture.Exec("DROP TRIGGER TR_TestRefuseBoxes")
            End Try
            ' The lorry holds exactly the 40 kg line. The refused box line never reached the
            ' table.
            Assert.Equal(40D, CDec(ProcurementFixture.Scalar("SELECT SUM(Quantity) FROM PM_DispatchItems WHERE DispatchID = @p0 AND RecordStatus < 201", dispatchID)))
        End Sub

        <Fact>
        Public Sub LoadedItems_MoveToAnotherPositionThenComeOffTheLorry()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            ' The ID returned here is the loaded line's DispatchItemID. It is used both to find
            ' the grid row and to query the line.
            Dim loadID = s.AddLoad(dispatchID, 30, 3)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' Any confirmation message box met during removal is answered Yes.
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = OpenDispatch(s, dispatchID)
                       Ctl(Of TabControl)(f, "tbcDispatch").SelectedIndex = 2
                       Dim lorry = ProcurementScreens.Grid(f, "flexLorry")
                       Dim r = FindRow(lorry, 0, loadID)
                       Assert.Equal("30", Format(CDec(lorry(r, "Quantity")), "0"))
                       ' Selecting column 2 of the loaded row shows the position editor group, as
                       ' the next assertion checks.
                       lorry.Select(r, 2)
                       Assert.True(Ctl(Of GroupBox)(f, "grpUpdatePosition").Visible)
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboUpdatePosition"), 7)
                       ProcurementScreens.Click(f, "btnUpdatePosition")
                       ' The row is looked up again after the update, since the grid may have been
                       ' reloaded and reordered.
                       r = FindRow(lorry, 0, loadID)
                       Assert.Equal(7, CInt(lorry(r, "Position")))
                       lorry.Select(r, 2)
                       ProcurementScreens.Click(f, "btnRemoveItem")
                       ' FindRow returns -1 when no row holds the ID, so the removed line is gone
                       ' from the lorry grid.
                       Assert.Equal(-1, FindRow(lorry, 0, loadID))
                   End Sub)

            Assert.Equal(7, CInt(ProcurementFixture.Scalar("SELECT Position FROM PM_DispatchItems WHERE DispatchItemID = @p0", loadID)))
            ' Removal keeps the row and sets RecordStatus to 201. That is the value the queries in
            ' this class exclude with RecordStatus < 201.
            Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_DispatchItems WHERE DispatchItemID = @p0", loadID)))
            ' The kg come back into stock; the boxes loaded with them are a line of their own, still on the lorry.
            Assert.Equal(60D, s.StockOf(s.ProductItemID))
            Assert.Equal(3D, s.StockOf(s.BoxItemID))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub DispatchLabel_PrintsTheLabelOfTheSelectedLoadedItem()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            Dim loadID = s.AddLoad(dispatchID, 30, 3)
            Dim labels As New List(Of String)
            Dim dispatchItem As Integer
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' Only the stock label dialog is handled. Its DispatchID property is read
                       ' before CloseLabels records and closes it. Any other dialog returns False,
                       ' so this handler leaves it alone.
                       ui.Answer = Function(dlg)
                                       If Not TypeOf dlg Is Lanvalor.TT.StockControl.frmStockLabel Then Return False
                                       dispatchItem = CType(dlg, Lanvalor.TT.StockControl.frmStockLabel).DispatchID
                                       Return CloseLabels(labels)(dlg)
                                   End Function
                       Dim f = OpenDispatch(s, dispatchID)
                       Ctl(Of TabControl)(f, "tbcDispatch").SelectedIndex = 2
                       Dim lorry = ProcurementScreens.Grid(f, "flexLorry")
                       lorry.Select(FindRow(lorry, 0, loadID), 2)
                       ProcurementScreens.Click(f, "btnDispatchLabel")
                   End Sub)

            Assert.Equal({"frmGoodsIntakeAccept:"}, labels.ToArray())
            ' The label dialog receives the loaded line's ID, not the lorry's ID.
            Assert.Equal(loadID, dispatchItem)
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub OrderStatus_ShowsTheLinesAndClosesTheOrder()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            s.AddLoad(dispatchID, 30, 3)
            Dim shown As New List(Of String)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       ui.Answer = Function(dlg)
                                       ' The first frmDispatchPopup is read and acted on. Later
                                       ' ones return True without being recorded, so shown ends
                                       ' with exactly one entry. Other dialogs return False.
                                       If dlg.Name <> "frmDispatchPopup" OrElse shown.Count > 0 Then Return dlg.Name = "frmDispatchPopup"
                                       Dim grid = ProcurementScreens.Grid(dlg, "flexData")
                                       ' Rows are matched on the SalesItemID column by its index,
                                       ' not on column 0.
                                       Dim r = FindRow(grid, grid.Cols("SalesItemID").Index, s.SalesItemID)
                                       shown.Add(Format(CDec(grid(r, "QuantityOrdered")), "0") & "/" & Format(CDec(grid(r, "QuantityPicked")), "0"))
                                       ' Clicked after this tick, so the question it asks is answered by the next one.
                                       Dim btn = CType(dlg.Controls.Find("btnCloseOrder", True)(0), Button)
                                       ' BeginInvoke queues the click, so it runs after this
                                       ' callback returns True.
                                       dlg.BeginInvoke(New Action(Sub() btn.PerformClick()))
                                       Return True
                                   End Function
                       Dim f = OpenDispatch(s, dispatchID)
                       Ctl(Of TabControl)(f, "tbcDispatch").SelectedIndex = 1
                       Assert.Equal(s.SalesOrderID, ProcurementScreens.Combo(f, "cboSalesOrder").ID)
                       ProcurementScreens.Click(f, "btnViewStatus")
                       ' The closed order is no longer offered.
                       Assert.Equal(0, ProcurementScreens.Combo(f, "cboSalesOrder").Items.Count)
                   End Sub)

            ' 100 is the order line's quantity, as lblOrderQuantity showed earlier. 30 is what the
            ' AddLoad call picked onto the lorry.
            Assert.Equal({"100/30"}, shown.ToArray())
            ' OrderStatus must hold the value 3 after the order is closed from the popup.
            Assert.Equal(3, CInt(ProcurementFixture.Scalar("SELECT OrderStatus FROM PM_SalesOrder WHERE SalesOrderID = @p0", s.SalesOrderID)))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub StockView_ListsTheFreeStockForTheOrderAtTheSite()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch()
            Dim listed As New List(Of String)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ui.Answer = Function(dlg)
                                       If dlg.Name <> "frmDispatchPopup" Then Return False
                                       Dim grid = ProcurementScreens.Grid(dlg, "flexData")
                                       ' Row 0 is the header, so data rows start at 1.
                                       For r As Integer = 1 To grid.Rows.Count - 1
                                           listed.Add(CStr(grid(r, "Barcode")) & "=" & Format(CDec(grid(r, "TotalQuantity")), "0"))
                                       Next
                                       ' The close-order button shares this popup but is hidden
                                       ' when the popup lists stock.
                                       Assert.False(dlg.Controls.Find("btnCloseOrder", True)(0).Visible)
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = OpenDispatch(s, dispatchID)
                       Ctl(Of TabControl)(f, "tbcDispatch").SelectedIndex = 1
                       ProcurementScreens.Click(f, "btnViewStocks")
                   End Sub)

            ' Only the scenario's batch is listed, with its full 60, because nothing has been
            ' loaded in this test.
            Assert.Equal({s.Barcode & "=60"}, listed.ToArray())
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub PrintDispatch_LoadPlanOfACompletedLorry()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch(complete:=True)
            s.AddLoad(dispatchID, 30, 3, position:=2)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ' Open shows a screen by form name, without the scenario's lorry
                       ' preselected.
                       Dim f = Open("frmPrintDispatch")
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboCustomer"), s.CustomerID)
                       ' The customer and its depot are offered; the depot's completed lorries are listed.
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDepot"), s.DepotID)
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDispatch"), dispatchID)
                       Ctl(Of RadioButton)(f, "radLoadPlan").Checked = True
                       ProcurementScreens.Click(f, "btnPrint")
                       ' The kg and the boxes in position 2.
                       AssertReportShown(ui, "rptDispatchLoadPlan", 2, "RPT_Dispatch_LoadPlan", "@DispatchID", dispatchID)
                   End Sub)

            ' GROUP_CONCAT joins every row the current user has in TEMP_Selected. A second
            ' selected ID would give "a,b" and fail the comparison.
            Assert.Equal(CStr(dispatchID), CStr(ProcurementFixture.Scalar("SELECT GROUP_CONCAT(SelectedID) FROM TEMP_Selected WHERE UserID = @p0", UserGlobals.gUserID)))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        ''' <summary>
        ''' Print GDN shows the print screen as a dialog (ShowDialog); its Print hides it and previews the note in the main
        ''' window (Lanvalor.TT.Common frmReports): the preview and the Dispatch screen behind it stay usable.
        ''' </summary>
        <Fact>
        Public Sub PrintGDN_ThePreviewAndTheScreenBehindStayUsable()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch(complete:=True)
            s.AddLoad(dispatchID, 30, 3)
            ' The current MDI parent is saved and a new container stands in for it. Finally
            ' restores the old one, so later tests keep their parent.
            Dim oldMdi = SystemGlobals.Forms.AppMDIForm, host As New Form With {.IsMdiContainer = True}, usable As String = Nothing
            Try
                host.Show()
                SystemGlobals.Forms.SetMDIForm(host)
                Ui.Run(Sub(ui)
                           ' The print screen is shown as a dialog. This callback chooses
                           ' customer, depot and lorry in it, then clicks Print. Every other
                           ' dialog returns False.
                           ui.Answer = Function(d)
                                           If d.GetType().Name <> "frmPrintDispatch" Then Return False
                                           ProcurementScreens.SelectByID(ProcurementScreens.Combo(d, "cboCustomer"), s.CustomerID)
                                           ProcurementScreens.SelectByID(ProcurementScreens.Combo(d, "cboDepot"), s.DepotID)
                                           ProcurementScreens.SelectByID(ProcurementScreens.Combo(d, "cboDispatch"), dispatchID)
                                           ProcurementScreens.Click(d, "btnPrint")
                                           Return True
                                       End Function
                           Dim f = OpenDispatch(s)
                           ProcurementScreens.Click(f, "btnPrintGDN")
                           ' The preview is looked up by form name in the loaded-form registry
                           ' after Print GDN returns.
                           Dim preview = SystemGlobals.Forms.GetLoadedForm("frmReports")
                           usable = preview.Name & " " & preview.Enabled & ", " & f.Name & " " & f.Enabled
                       End Sub)
            Finally
                host.Dispose()
                SystemGlobals.Forms.AppMDIForm = oldMdi
            End Try
            ' Both forms must report Enabled True once the modal print screen has gone.
            Assert.Equal("frmReports True, frmDispatch True", usable)
        End Sub

        ''' <summary>
        ''' The note's preview prints: Print, OK in the printer dialog sends the note to the PDF printer (CUPS-PDF's PDF holds
        ''' its text), and the preview still shows the page as before.
        ''' </summary>
        <Fact>
        Public Sub PrintDispatch_ThePreviewPrintsTheNoteAndStaysAsItWas()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch(complete:=True)
            s.AddLoad(dispatchID, 30, 3)
            ' The start time limits the PDF search to files printed during this test. Each entry
            ' in shots is a dark-pixel count of the preview.
            Dim since = Date.Now, shots As New List(Of Integer)
            Ui.Run(Sub(ui)
                       ' Every dialog shown during the run is accepted through its AcceptButton,
                       ' not only the printer dialog.
                       ui.Answer = Function(d)                                   ' the printer dialog: OK
                                       d.AcceptButton.PerformClick()
                                       Return True
                                   End Function
                       Dim f = Open("frmPrintDispatch")
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboCustomer"), s.CustomerID)
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDepot"), s.DepotID)
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDispatch"), dispatchID)
                       ProcurementScreens.Click(f, "btnPrint")
                       Dim preview = SystemGlobals.Forms.GetLoadedForm("frmReports")
                       shots.Add(QCCommon.DialogDriver.Ink(Ctl(Of PrintPreviewControl)(preview, "PrintPreview")))
                       ' The print button is reached through the preview's tool strip, as a user's
                       ' click reaches it.
                       Ctl(Of ToolStrip)(preview, "toolStripReports").Items("btnReportPrint").PerformClick()
                       shots.Add(QCCommon.DialogDriver.Ink(Ctl(Of PrintPreviewControl)(preview, "PrintPreview")))
                   End Sub)
            Assert.Contains("GDN: " & s.Tag, QCCommon.DialogDriver.PrintedPdfText(since, "GDN: " & s.Tag))
            ' The first count must be above zero, which shows the page was drawn. The second must
            ' equal it, so printing left the preview unchanged.
            Assert.True(shots(0) > 0 AndAlso shots(1) = shots(0), "dark pixels of the preview before and after: " & String.Join(", ", shots))
        End Sub

        <Fact>
        Public Sub ViewDispatch_ReopensALorryAndPrintsTheNoteOfAnother()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch(complete:=True)
            Dim loadID = s.AddLoad(dispatchID, 30, 3)
            ' A second completed lorry is added for reopening, while the first keeps its load for
            ' printing.
            Dim reopenID = s.AddDispatch(complete:=True)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmViewDispatch")
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboCustomer"), s.CustomerID)
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDispatch"), reopenID)
                       ProcurementScreens.Click(f, "btnReOpen")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0019"), ui.Messages)
                       ' A reopened lorry is no longer among the completed ones.
                       Assert.Equal({dispatchID}, ProcurementScreens.Combo(f, "cboDispatch").Items.Cast(Of RentaRio.FlatComboBoxItem).Select(Function(x) x.ID).ToArray())
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDispatch"), dispatchID)
                       Dim grid = ProcurementScreens.Grid(f, "flexDispatch")
                       ' Rows.Count − 1 leaves out the header. The two lines are the kg line and
                       ' the box line written by the AddLoad call.
                       Assert.Equal(2, grid.Rows.Count - 1)
                       Assert.True(FindRow(grid, 0, loadID) > 0)
                       ProcurementScreens.Click(f, "btnPrint")
                       ' The dispatch note (StockControl's layout) of the kg line.
                       AssertReportShown(ui, "rptDispatchNote", 1, "RPT_Dispatch", "@UserID", UserGlobals.gUserID, "Lanvalor.TT.StockControl", "StockReports.xml")
                   End Sub)

            ' Reopening cleared Complete on the chosen lorry only. The other lorry stays complete.
            Assert.False(CBool(ProcurementFixture.Scalar("SELECT Complete FROM PM_Dispatch WHERE DispatchID = @p0", reopenID)))
            Assert.True(CBool(ProcurementFixture.Scalar("SELECT Complete FROM PM_Dispatch WHERE DispatchID = @p0", dispatchID)))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub CustomerReturns_RecordsAReturnOfADispatchedLineWithItsOwnBarcode()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch(complete:=True)
            s.AddLoad(dispatchID, 30, 3)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = Open("frmCustomerReturns")
                       ' With barcoded entry off, the return is entered through the location,
                       ' customer and stock pickers.
                       Ctl(Of CheckBox)(f, "chkBarcoded").Checked = False
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboLocation"), s.LocationID)
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboCustomer"), s.DepotID)
                       ' The depot's order and its dispatched line are chosen for the user.
                       Assert.Equal(s.SalesOrderID, ProcurementScreens.Combo(f, "cboOrder").ID)
                       Assert.Equal(s.SalesItemID, ProcurementScreens.Combo(f, "cboStockCode").ID)
                       ' The returned units are the scenario's box stock code, so 2 here means two
                       ' boxes.
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboUnitType"), s.BoxID)
                       Ctl(Of TextBox)(f, "txtQuantity").Text = "2"
                       Ctl(Of TextBox)(f, "txtGrossWeight").Text = "11"
                       ProcurementScreens.Click(f, "btnAccept")
                       Dim grid = ProcurementScreens.Grid(f, "flexPrevious")
                       ' The saved return appears in the previous-returns grid under the depot's
                       ' name.
                       Assert.True(FindRow(grid, grid.Cols("CustomerName").Index, "Depot " & s.Tag) > 0)
                   End Sub)

            Dim r = ProcurementFixture.Table("SELECT * FROM PM_SalesOrderReturns WHERE SalesItemID = @p0", s.SalesItemID)
            Assert.Equal(1, r.Rows.Count)
            Assert.Equal(s.DepotID, CInt(r.Rows(0)("CustomerID")))
            Assert.Equal(s.LocationID, CInt(r.Rows(0)("LocationID")))
            Assert.Equal(s.BoxID, CInt(r.Rows(0)("UnitStockCodeID")))
            Assert.Equal(2D, CDec(r.Rows(0)("UnitQuantity")))
            ' Net is the gross less the two boxes at 0.5 kg each, and by weight the kg returned are the net.
            Assert.Equal(10D, CDec(r.Rows(0)("NetWeight")))
            Assert.Equal(10D, CDec(r.Rows(0)("ItemCount")))
            ' The return row gets a barcode of its own, distinct from the dispatched batch.
            Assert.False(String.IsNullOrEmpty(CStr(r.Rows(0)("Barcode"))))
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

        <Fact>
        Public Sub FindSalesDispatch_PicksTheCustomersDispatchedLineForTheReturn()
            Dim s As New DispatchScenario()
            Dim dispatchID = s.AddDispatch(complete:=True)
            s.AddLoad(dispatchID, 30, 3)
            Dim found As New List(Of String)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ui.Answer = Function(dlg)
                                       If dlg.Name <> "frmFindSalesDispatch" Then Return False
                                       Dim grid = ProcurementScreens.Grid(dlg, "flexOrders")
                                       ' The dispatched line is found by the scenario's barcode in
                                       ' the grid's Barcode column.
                                       Dim r = FindRow(grid, grid.Cols("Barcode").Index, s.Barcode)
                                       found.Add(CStr(grid(r, "StockCode")) & "=" & Format(CDec(grid(r, "Quantity")), "0"))
                                       grid.Select(r, 1)
                                       ' Control.OnDoubleClick is protected, so it is called
                                       ' through reflection. This raises the grid's DoubleClick
                                       ' event as a user's double-click would.
                                       GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {EventArgs.Empty})
                                       Return True
                                   End Function
                       Dim f = Open("frmCustomerReturns")
                       ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboCustomer"), s.DepotID)
                       ' The link opens frmFindSalesDispatch, which the callback above answers.
                       ' The picked row then fills the order and stock-code combos.
                       ClickLink(Ctl(Of LinkLabel)(f, "lnkOrder"))
                       Assert.Equal(s.SalesOrderID, ProcurementScreens.Combo(f, "cboOrder").ID)
                       Assert.Equal(s.SalesItemID, ProcurementScreens.Combo(f, "cboStockCode").ID)
                   End Sub)

            ' The grid shows the stock code "P" plus the scenario's Tag, with the 30 loaded onto
            ' the lorry.
            Assert.Equal({"P" & s.Tag & "=30"}, found.ToArray())
            Assert.Equal("", ProcurementFixture.ErrorsSince(logStart))
        End Sub

    End Class

End Namespace
