Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace SalesOrders

    ''' <summary>The rules the Sales Orders jobs rest on, grouped by screen.</summary>
    Public Class SalesRuleTests

        ''' <summary>
        ''' Returns the head customer's forecast lines (OrderStatus 1), ordered by required date and
        ''' then line ID, so tests can index them by day. RecordStatus is not filtered, so removed
        ''' lines still come back.
        ''' </summary>
        Private Shared Function ForecastLines(ByVal d As SalesData) As DataTable
            Return ProcurementFixture.Table("SELECT o.SalesOrderID, o.DateRequired, i.StockCodeID, i.QuantityOrdered, i.UnitQuantity, i.RecordStatus FROM PM_SalesOrder o " &
                                            "JOIN PM_SalesOrderItems i ON i.SalesOrderID = o.SalesOrderID WHERE o.DepotID = @p0 AND o.OrderStatus = 1 ORDER BY o.DateRequired, i.SalesItemID", d.HeadID)
        End Function

        ' ---------------------------------------------------------------- sales forecast entry
        <Fact>
        Public Sub SalesForecast_TodayIsReadOnlyAndUnitsEditedLaterReplaceTheLineOnTheDaysOneOrder()
            Dim d As New SalesData()
            Dim day As Date = Date.Today.AddDays(1)
            Ui.Run(Sub(ui)
                       Dim flex = SalesJobTests.OpenForecast(d)
                       Dim r = SalesData.FindRow(flex, 1, d.HeadID, 3, d.Product)
                       ' Editing today's provisional cell is refused, and TypeAt then throws
                       ' InvalidOperationException.
                       Assert.Throws(Of InvalidOperationException)(Sub() SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", Date.Today), "5"))
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "40")
                       ' Units replace the quantity: 6 boxes of 10.
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "UnitQuantity", day), "6")
                       ' 6 boxes at 10 a box replace the 40 typed first, so the provisional cell
                       ' now shows 60.
                       Assert.Equal(60D, CDec(flex(r, SalesData.DayCol(flex, "Prov", day))))
                   End Sub)
            Dim lines = ForecastLines(d).Rows
            ' Exactly one line remains: the units edit updated the day's line instead of adding a
            ' second one.
            Assert.Equal(1, lines.Count)
            Assert.Equal({60D, 6D, 20D}, {CDec(lines(0)("QuantityOrdered")), CDec(lines(0)("UnitQuantity")), CDec(lines(0)("RecordStatus"))})
        End Sub

        ''' <summary>
        ''' The spread function moves one day's forecast onto the days before a target date, one
        ''' order per day.
        ''' </summary>
        <Fact>
        Public Sub SalesForecast_SpreadSharesTheQuantityOverTheDaysBeforeTheTargetDate()
            Dim d As New SalesData()
            Dim day As Date = Date.Today.AddDays(1)
            Ui.Run(Sub(ui)
                       Dim flex = SalesJobTests.OpenForecast(d)
                       Dim f = flex.FindForm()
                       Dim r = SalesData.FindRow(flex, 1, d.HeadID, 3, d.Product)
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "90")
                       ' The functions sit in the info panel, which opens collapsed.
                       SalesData.Ctl(Of Infragistics.Win.Misc.UltraExpandableGroupBox)(f, "grpeInfo").Expanded = True
                       ' Function index 1 is the spread. The copy test uses index 0.
                       SalesData.Ctl(Of ComboBox)(f, "cboFunctions").SelectedIndex = 1
                       ' The target is two days after the edited day, so the spread covers that
                       ' day and the next one.
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpFunction").Value = day.AddDays(2)
                       SalesData.Click(f, "btnFunction")
                       Assert.Empty(ui.Messages)
                   End Sub)
            ' 90 from tomorrow to the day before the target: 45 on each of two days, nothing lost.
            Dim lines = ForecastLines(d).Rows
            ' The lines fall on tomorrow and the day after, ordered by date through ForecastLines.
            Assert.Equal({day, day.AddDays(1)}, lines.Cast(Of DataRow).Select(Function(x) CDate(x("DateRequired"))).ToArray())
            Assert.Equal({45D, 45D}, lines.Cast(Of DataRow).Select(Function(x) CDec(x("QuantityOrdered"))).ToArray())
            ' Two distinct order IDs show that each day got its own order.
            Assert.Equal(2, lines.Cast(Of DataRow).Select(Function(x) CInt(x("SalesOrderID"))).Distinct().Count())
        End Sub

        <Fact>
        Public Sub SalesForecast_TheLastStockCodesRowTakesAForecastAndTheGrandTotalIsTheLastRow()
            Dim d As New SalesData()
            ' A second product for the head customer in the same sub-group (10 per box unit) means
            ' the customer has more than one row. The test can then use the last one.
            ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID, CustomerID, StockCodeGroup, StockCodeSubGroup, QuantityPerUnit, UnitStockCodeID) " &
                                      "VALUES (3, @p0, 'Leaf bag', 1, @p1, @p2, @p2, 10, @p3)", d.Tag & "Q", d.HeadID, d.Tag, d.Box)
            Dim day As Date = Date.Today.AddDays(1)
            Dim lastCode As Integer
            Ui.Run(Sub(ui)
                       ' The customer's own products, filled at the first Fill Grid.
                       Dim f = SalesData.Open("frmSalesForecast")
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpFrom").Value = Date.Today
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpTo").Value = Date.Today.AddDays(3)
                       SalesData.Ctl(Of CheckBox)(f, "chkShowFinal").Checked = True
                       ' With the customer-specific box ticked and no product chosen, the fill
                       ' lists all of the customer's own products.
                       SalesData.Ctl(Of CheckBox)(f, "chkCustomerSpecific").Checked = True
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.HeadID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       ' This finds the last non-fixed row whose column 1 holds the head customer.
                       ' It is the last of the customer's product rows.
                       Dim r = Enumerable.Range(flex.Rows.Fixed, flex.Rows.Count - flex.Rows.Fixed).Last(Function(i) CStr(flex(i, 1)) = CStr(d.HeadID))
                       ' The row's stock code is kept, so it can be matched to the saved line
                       ' after the screen closes.
                       lastCode = CInt(flex(r, 3))
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "30")
                       ' The grid's last row is the grand total, and the day's 30 shows there.
                       Assert.Equal(30D, CDec(flex(flex.Rows.Count - 1, SalesData.DayCol(flex, "Prov", day))))
                   End Sub)
            Dim lines = ForecastLines(d).Rows
            ' The forecast was saved against the code of the last row, not the first.
            Assert.Equal({lastCode, 30}, {CInt(lines(0)("StockCodeID")), CInt(lines(0)("QuantityOrdered"))})
        End Sub

        <Fact>
        Public Sub SalesForecast_DeleteKeyRemovesTheSelectedDaysForecastLine()
            Dim d As New SalesData()
            Dim day As Date = Date.Today.AddDays(2)
            Ui.Run(Sub(ui)
                       ' Answers Yes to the confirmation that the Delete key raises.
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim flex = SalesJobTests.OpenForecast(d)
                       Dim r = SalesData.FindRow(flex, 1, d.HeadID, 3, d.Product)
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "25")
                       ' The selected cell is the day's provisional cell. Delete acts on that
                       ' day's line.
                       flex.Select(r, SalesData.DayCol(flex, "Prov", day))
                       SalesData.Key(flex, Keys.Delete)
                       ' The grid is fetched again from the form, and the row found again, before
                       ' checking the cell.
                       flex = SalesData.Grid(flex.FindForm(), "flexForecast")
                       r = SalesData.FindRow(flex, 1, d.HeadID, 3, d.Product)
                       ' NullToZero treats an emptied cell as 0, so both an empty cell and a zero
                       ' pass.
                       Assert.Equal(0D, SystemFunctions.NullToZero(flex(r, SalesData.DayCol(flex, "Prov", day)), 0))
                   End Sub)
            ' The line is still in the table, now with RecordStatus 201. ForecastLines does not
            ' filter on RecordStatus, so the row is still found.
            Assert.Equal(201, CInt(ForecastLines(d).Rows(0)("RecordStatus")))
        End Sub

        <Fact>
        Public Sub SalesForecast_ACustomerWithNoNameLeavesTheSharedConnectionFree()
            Dim d As New SalesData()
            ' The customer is inserted with only a code. That gives the screen's customer loading
            ' a row with no name.
            Dim noName = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerCode) VALUES (@p0)", d.Tag)
            ' The Finally block removes the nameless customer even when an assertion fails, so
            ' later tests do not load it.
            Try
                Ui.Run(Sub(ui)
                           ' Only the open matters here: it loads the customer list, including the
                           ' nameless row.
                           SalesData.Open("frmSalesForecast")
                           ' The next query of any screen runs on the same connection.
                           Dim cmd As New SqlClient.SqlCommand("SELECT CustomerCode FROM PM_Customer WHERE CustomerID = @CustomerID", SystemGlobals.PMdb.cnn)
                           cmd.Parameters.AddWithValue("@CustomerID", noName)
                           ' A new command on the shared connection can only run if the screen's
                           ' loading left that connection free.
                           Assert.Equal(d.Tag, CStr(cmd.ExecuteScalar()))
                       End Sub)
            Finally
                ProcurementFixture.Exec("DELETE FROM PM_Customer WHERE CustomerID = @p0", noName)
            End Try
        End Sub

        <Fact>
        Public Sub SalesForecast_ADepotsSecondEditOfADayUpdatesItsForecastLine()
            Dim d As New SalesData()
            Dim day As Date = Date.Today.AddDays(1)
            Ui.Run(Sub(ui)
                       Dim f = SalesJobTests.OpenForecast(d).FindForm()
                       ' The depot is ticked on the form already filled for the head customer. The
                       ' refill then lists the depot's row too.
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.DepotID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       Dim r = SalesData.FindRow(flex, 1, d.DepotID, 3, d.Product)
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "40")
                       ' The second value for the same day must update the line written by the
                       ' first, not add another one.
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "60")
                   End Sub)
            ' The depot's order carries its head customer as CustomerID: the line is found through the depot.
            Dim lines = ProcurementFixture.Table("SELECT i.QuantityOrdered FROM PM_SalesOrder o JOIN PM_SalesOrderItems i ON i.SalesOrderID = o.SalesOrderID " &
                                                 "WHERE o.DepotID = @p0 AND o.OrderStatus = 1", d.DepotID).Rows
            ' A single 60 shows there was one line, updated in place.
            Assert.Equal({60D}, lines.Cast(Of DataRow).Select(Function(x) CDec(x("QuantityOrdered"))).ToArray())
        End Sub

        <Fact>
        Public Sub SalesForecast_TwoForecastLinesOfADayShowTheirUnitPriceNotItsSum()
            Dim d As New SalesData()
            Dim day As Date = Date.Today.AddDays(1)
            ' Two forecast lines on the same day, both at a price of 1.5.
            d.Order(1, day, 30, 1.5D)
            d.Order(1, day, 20, 1.5D)
            Ui.Run(Sub(ui)
                       Dim f = SalesJobTests.OpenForecast(d).FindForm()
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.DepotID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       Dim r = SalesData.FindRow(flex, 1, d.DepotID, 3, d.Product)
                       ' The provisional cell sums the quantities: 30 + 20 = 50.
                       Assert.Equal(50D, CDec(flex(r, SalesData.DayCol(flex, "Prov", day))))
                       ' The price cell shows the 1.5 unit price, not 1.5 + 1.5 = 3.
                       Assert.Equal(1.5D, CDec(flex(r, SalesData.DayCol(flex, "UnitCost", day))))
                   End Sub)
        End Sub

        <Fact>
        Public Sub SalesForecast_ADepotsRefIsSavedOnItsConfirmedAndItsForecastLineOfTheDay()
            Dim d As New SalesData()
            Dim day As Date = Date.Today.AddDays(1)
            ' A confirmed line (status 2) for the same depot and day. The reference typed on the
            ' forecast must reach it as well.
            Dim confirmed = d.Order(2, day, 70)
            Ui.Run(Sub(ui)
                       Dim f = SalesJobTests.OpenForecast(d).FindForm()
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.DepotID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       Dim r = SalesData.FindRow(flex, 1, d.DepotID, 3, d.Product)
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "40")
                       ' One reference typed in the day's Ref cell is expected on both the
                       ' forecast line and the confirmed line.
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Ref", day), "PO" & d.Tag)
                   End Sub)
            ' Both lines are the depot's, though their orders' head customer (the view's CustomerID) is not.
            Dim forecastRef = ProcurementFixture.Scalar("SELECT i.ItemRef FROM PM_SalesOrder o JOIN PM_SalesOrderItems i ON i.SalesOrderID = o.SalesOrderID " &
                                                        "WHERE o.DepotID = @p0 AND o.OrderStatus = 1", d.DepotID)
            ' The confirmed line is read by its own line ID, so it is checked apart from the
            ' forecast query.
            Dim confirmedRef = ProcurementFixture.Scalar("SELECT ItemRef FROM PM_SalesOrderItems WHERE SalesItemID = @p0", confirmed)
            Assert.Equal({"PO" & d.Tag, "PO" & d.Tag}, {Convert.ToString(forecastRef), Convert.ToString(confirmedRef)})
        End Sub

        <Fact>
        Public Sub SalesForecast_EditingADaysForecastKeepsTheCommentOfItsOrder()
            Dim d As New SalesData()
            Dim day As Date = Date.Today.AddDays(1)
            ' OrderOf maps the new line to its order, so the order header's comment can be set and
            ' read.
            Dim so = d.OrderOf(d.Order(1, day, 30))
            ProcurementFixture.Exec("UPDATE PM_SalesOrder SET Comments = @p0 WHERE SalesOrderID = @p1", "Call before delivery", so)
            Ui.Run(Sub(ui)
                       Dim f = SalesJobTests.OpenForecast(d).FindForm()
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.DepotID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       Dim r = SalesData.FindRow(flex, 1, d.DepotID, 3, d.Product)
                       ' Typing 40 over the existing 30 updates the line on that order. The
                       ' assertion checks the header comment survives the update.
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "40")
                   End Sub)
            Dim o = ProcurementFixture.Table("SELECT o.Comments, i.QuantityOrdered FROM PM_SalesOrder o JOIN PM_SalesOrderItems i ON i.SalesOrderID = o.SalesOrderID " &
                                             "WHERE o.SalesOrderID = @p0", so).Rows
            ' The quantity is formatted as text, so both values fit one string array: 40 with the
            ' comment unchanged.
            Assert.Equal({"Call before delivery", "40"}, {Convert.ToString(o(0)("Comments")), CDec(o(0)("QuantityOrdered")).ToString("0")})
        End Sub

        <Fact>
        Public Sub SalesForecast_CopyFromARefCellCopiesItsDaysForecast()
            Dim d As New SalesData()
            Dim day As Date = Date.Today.AddDays(1)
            Ui.Run(Sub(ui)
                       Dim flex = SalesJobTests.OpenForecast(d)
                       Dim f = flex.FindForm()
                       Dim r = SalesData.FindRow(flex, 1, d.HeadID, 3, d.Product)
                       ' The day first gets a forecast of 60, which the copy then carries forward.
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "60")
                       ' A reference that is a number copies its day's set, as from the day's other cells, up to the day after next.
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Ref", day), "123")
                       flex.Select(r, SalesData.DayCol(flex, "Ref", day))
                       SalesData.Ctl(Of Infragistics.Win.Misc.UltraExpandableGroupBox)(f, "grpeInfo").Expanded = True
                       ' Function index 0 is the copy, run from the selected Ref cell.
                       SalesData.Ctl(Of ComboBox)(f, "cboFunctions").SelectedIndex = 0
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpFunction").Value = day.AddDays(2)
                       SalesData.Click(f, "btnFunction")
                       ' With the target two days on, the copy lands on the next day only, which
                       ' now shows 60.
                       Assert.Equal(60D, CDec(flex(r, SalesData.DayCol(flex, "Prov", day.AddDays(1)))))
                   End Sub)
            ' Two lines of 60: the original and the copy.
            Assert.Equal({60D, 60D}, ForecastLines(d).Rows.Cast(Of DataRow).Select(Function(x) CDec(x("QuantityOrdered"))).ToArray())
        End Sub

        <Fact>
        Public Sub SalesForecast_DoubleClickOnAFinalProductsMixIconOpensItsMixForTheCustomer()
            Dim d As New SalesData()
            Dim mix As Lanvalor.TT.StockControl.frmStockCodeMixAdmin = Nothing
            Ui.Run(Sub(ui)
                       ' The callback catches the mix dialog, keeps it, and closes it so the call
                       ' that opened it can return. It returns True to mark the dialog handled and
                       ' False for any other dialog.
                       ui.Answer = Function(dlg)
                                       If TypeOf dlg IsNot Lanvalor.TT.StockControl.frmStockCodeMixAdmin Then Return False
                                       mix = CType(dlg, Lanvalor.TT.StockControl.frmStockCodeMixAdmin)
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim flex = SalesJobTests.OpenForecast(d)
                       Dim r = SalesData.FindRow(flex, 1, d.HeadID, 3, d.Product)
                       Dim c = flex.Cols("AdjustMix").Index
                       ' The mix column shows an icon for a final product. The double click is
                       ' aimed at that cell.
                       Assert.NotNull(flex.GetCellImage(r, c))
                       ' MouseRow and MouseCol are set by reflection so the grid believes the
                       ' pointer is over the icon cell.
                       GetType(C1.Win.C1FlexGrid.C1FlexGridBase).GetProperty("MouseRow").SetValue(flex, r)
                       GetType(C1.Win.C1FlexGrid.C1FlexGridBase).GetProperty("MouseCol").SetValue(flex, c)
                       ' OnDoubleClick is a protected Control method, so it is invoked by
                       ' reflection to raise the event as a real double click would.
                       GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(flex, New Object() {EventArgs.Empty})
                       ' Pumping runs the queued messages, so the dialog opens and is answered
                       ' before Ui.Run returns.
                       Ui.Pump()
                   End Sub)
            Assert.NotNull(mix)
            Assert.Equal({d.Product, d.HeadID}, {mix.FinalStockCodeID, mix.CustomerID})
            ' The mix opens on today's date, compared by date only.
            Assert.Equal(Date.Today, mix.CurrentDate.Date)
        End Sub

        ' ---------------------------------------------------------------- customer stock
        ''' <summary>QuantityAccepted is a Single column: text that is no number is refused there, so nothing is saved for the line.</summary>
        <Fact>
        Public Sub CustomerStock_AQuantityThatIsNoNumberIsRefused()
            Dim d As New SalesData()
            Dim item = d.Order(3, Date.Today, 100)
            ' The log length is taken first, so ErrorsSince reads only entries written during this
            ' test.
            Dim lngLog As Long = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = SalesJobTests.OpenCustomerStock(d, item)
                       Dim flex = SalesData.Grid(f, "flexItems")
                       Dim r = GridInput.FindRow(flex, "SalesItemID", item)
                       GridInput.Type(flex, r, "QuantityAccepted", "xyz")
                       ' The refused text leaves the cell empty.
                       Assert.Equal("", Convert.ToString(flex(r, "QuantityAccepted")))
                   End Sub)
            Assert.Equal(0L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_CustomerStock WHERE SalesItemID = @p0", item)))
            ' An AfterEdit entry in the log would mean the refusal went through the error handler
            ' instead of the cell's own check.
            Assert.DoesNotContain("AfterEdit", ProcurementFixture.ErrorsSince(lngLog))
        End Sub

        <Fact>
        Public Sub CustomerStock_AChangedStatusKeepsThePreviousOneInTheLinesHistory()
            Dim d As New SalesData()
            Dim item = d.Order(3, Date.Today, 100)
            Ui.Run(Sub(ui)
                       Dim f = SalesJobTests.OpenCustomerStock(d, item)
                       Dim flex = SalesData.Grid(f, "flexItems")
                       Dim r = GridInput.FindRow(flex, "SalesItemID", item)
                       GridInput.Type(flex, r, "CustomerStockStatusID", "Awaiting returns")
                       ' Two status changes in a row. The history should then hold the first as
                       ' the previous status.
                       GridInput.Type(flex, r, "CustomerStockStatusID", "Invoiced")
                       ' Selecting the line and raising OnClick by reflection makes the form load
                       ' that line's history.
                       flex.Select(r, flex.Cols("OrderRef").Index)
                       GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(flex, New Object() {EventArgs.Empty})
                       Ui.Pump()
                       Dim hist = SalesData.Grid(f, "flexHistory")
                       ' Two rows: the heading row and the one earlier status.
                       Assert.Equal(2, hist.Rows.Count)
                       Assert.Equal("Awaiting returns", CStr(hist(1, "CustomerStockStatus")))
                   End Sub)
            ' The saved status ID is the one for the last status chosen.
            Assert.Equal(3, CInt(ProcurementFixture.Scalar("SELECT CustomerStockStatusID FROM PM_CustomerStock WHERE SalesItemID = @p0", item)))
        End Sub

        <Fact>
        Public Sub CustomerStock_UninvoicedOnlyLeavesOutInvoicedLinesAndLorryQuantitiesCannotBeRetyped()
            Dim d As New SalesData()
            Dim invoiced = d.Order(3, Date.Today, 100)
            Dim open = d.Order(3, Date.Today, 50)
            d.Dispatch(open, 50, 5)
            ' A customer stock row with an invoice number marks the first line as invoiced.
            ProcurementFixture.Exec("INSERT INTO PM_CustomerStock (SalesItemID, InvoiceNumber) VALUES (@p0, @p1)", invoiced, "INV" & d.Tag)
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmCustomerStock")
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpFrom").Value = Date.Today.AddDays(-1)
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpTo").Value = Date.Today.AddDays(1)
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboCustomer"), d.DepotID)
                       SalesData.Ctl(Of RadioButton)(f, "rdoInvoicingView").Checked = True
                       ' In the invoicing view the invoice number combo lists the seeded invoice.
                       Assert.Contains("INV" & d.Tag, SalesData.Ctl(Of ComboBox)(f, "cboInvoiceNumber").Items.Cast(Of RentaRio.FlatComboBoxItem).Select(Function(x) x.Text))
                       SalesData.Ctl(Of CheckBox)(f, "chkShowUninvoiced").Checked = True
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexItems")
                       ' With uninvoiced-only ticked, the invoiced line is absent, so FindRow
                       ' gives -1.
                       Assert.Equal(-1, GridInput.FindRow(flex, "SalesItemID", invoiced))
                       Dim r = GridInput.FindRow(flex, "SalesItemID", open)
                       ' The lorry's 50 and 5 come from the dispatch, not from typing.
                       Assert.Equal({50D, 5D}, {CDec(flex(r, "QuantityDispatched")), CDec(flex(r, "ItemsDispatched"))})
                       ' Those quantities come from the dispatch, so retyping them is refused and
                       ' TypeAt throws.
                       Assert.Throws(Of InvalidOperationException)(Sub() GridInput.Type(flex, r, "QuantityDispatched", "45"))
                   End Sub)
        End Sub

        <Fact>
        Public Sub CustomerStock_AFillWithNoLinesStillNamesTheColumnsAndLogsNoError()
            Dim d As New SalesData()
            Dim lngLog As Long = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmCustomerStock")
                       ' No dates are set and no orders are seeded, so the fill returns no lines.
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboCustomer"), d.DepotID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexItems")
                       ' The grid's columns are still named, so code looking them up by name keeps
                       ' working.
                       Assert.Contains("QuantityOrdered", Enumerable.Range(0, flex.Cols.Count).Select(Function(c) flex.Cols(c).Name))
                   End Sub)
            ' The check is that the fill method logged no error, read from the position taken
            ' before the test.
            Assert.DoesNotContain("FillCustomerStocksGrid", ProcurementFixture.ErrorsSince(lngLog))
        End Sub

        ' ---------------------------------------------------------------- forecast v actual
        <Fact>
        Public Sub ForecastvActual_MonthWithCustomerStocksShowsWhatTheClosedOrdersHadAcceptedAndRejected()
            Dim d As New SalesData()
            ' A closed line (status 3) of 100 at a price of 2. With 80 accepted, the accepted
            ' value is 80 × 2 = 160.
            Dim item = d.Order(3, Date.Today, 100, 2D)
            ProcurementFixture.Exec("INSERT INTO PM_CustomerStock (SalesItemID, QuantityDispatched, QuantityAccepted, QuantityRejected) VALUES (@p0, 100, 80, 20)", item)
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmForecastvActual")
                       ' The month view is chosen before the year and week combos. The assertions
                       ' expect a month block.
                       SalesData.Ctl(Of RadioButton)(f, "cboShowByMonth").Checked = True
                       SalesData.Ctl(Of CheckBox)(f, "chkShowCustomerStocks").Checked = True
                       For Each c In {"cboYearFrom", "cboYearTo"}
                           SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, c), SystemFunctions.GetISOYear(Date.Today))
                       Next
                       For Each c In {"cboWeekFrom", "cboWeekTo"}
                           SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, c), SystemFunctions.GetWeekNo(Date.Today))
                       Next
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.DepotID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       Dim r = SalesData.FindRow(flex, 0, d.Product, 2, d.DepotID)
                       ' Row 1, column 6 heads the block with the first day of the current month.
                       Assert.Equal(New Date(Date.Today.Year, Date.Today.Month, 1), CDate(flex(1, 6)))
                       ' The month's block: accepted value, confirmed, dispatched, accepted, rejected.
                       Assert.Equal({160D, 100D, 100D, 80D, 20D}, {CDec(flex(r, 11)), CDec(flex(r, 13)), CDec(flex(r, 14)), CDec(flex(r, 15)), CDec(flex(r, 16))})
                       ' Accepted last year was not entered: the fill still ends with no error, and that cell stays empty.
                       Assert.Empty(ui.Messages)
                       ' The accepted-last-year cell stays empty because no value was stored for
                       ' it.
                       Assert.Null(flex(r, 17))
                   End Sub)
        End Sub

        <Fact>
        Public Sub ForecastvActual_EachChartSeriesPlotsItsOwnGridColumnOverEveryWeek()
            Dim d As New SalesData()
            Dim year = SystemFunctions.GetISOYear(Date.Today)
            ' wk gives the day after week n starts, so each dated row falls inside week n of the
            ' year.
            Dim wk = Function(n As Integer) SystemFunctions.GetWeekStart(n, year).AddDays(1)
            ProcurementFixture.Exec("INSERT INTO PM_DemandForecast (CustomerID, StockCodeID, Quantity, DateRequired) VALUES (@p0, @p1, 300, @p2)", d.DepotID, d.Product, wk(12))
            d.Order(1, wk(10), 30)
            d.Order(1, wk(11), 50)
            d.Order(2, wk(11), 100, 1.5D)
            ' The closed line's customer stock gives values for the dispatched, accepted, rejected
            ' and accepted-last-year series.
            ProcurementFixture.Exec("INSERT INTO PM_CustomerStock (SalesItemID, QuantityDispatched, QuantityAccepted, QuantityRejected, QuantityASTYAccepted) VALUES (@p0, 90, 70, 15, 5)", d.Order(3, wk(12), 90, 2D))
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmForecastvActual")
                       SalesData.Ctl(Of RadioButton)(f, "cboShowByWeek").Checked = True
                       SalesData.Ctl(Of CheckBox)(f, "chkShowCustomerStocks").Checked = True
                       For Each c In {"cboYearFrom", "cboYearTo"}
                           SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, c), year)
                       Next
                       ' The "to" week first: choosing the "from" week compares it with the "to" week.
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboWeekTo"), 12)
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboWeekFrom"), 10)
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.DepotID)
                       Dim chart = SalesData.Ctl(Of C1.Win.C1Chart.C1Chart)(f, "chartGC")
                       ' Each series box ticked alone, and the grid heading of the column it stands for.
                       For Each s In {("chkProgram", "Demand"), ("chkAvailable", "Available"), ("chkProvisional", "Provisional"), ("chkConfirmed", "Actual"),
                                      ("chkDispatched", "Dispatched"), ("chkAccepted", "Accepted"), ("chkRejected", "Rejected"), ("chkASTYAccepted", "Accepted last year")}
                           ' Only the box for the current series is ticked, so the chart has just
                           ' that one series.
                           For Each b In SalesData.Ctl(Of GroupBox)(f, "grpChartSeries").Controls.OfType(Of CheckBox)()
                               b.Checked = (b.Name = s.Item1)
                           Next
                           ' The grid and the chart are refilled for each series.
                           SalesData.Click(f, "btnFillGrid")
                           Dim flex = SalesData.Grid(f, "flexForecast")
                           Dim r = SalesData.FindRow(flex, 0, d.Product, 2, d.DepotID)
                           ' Single fails unless exactly one series is plotted.
                           Dim series = chart.ChartGroups(0).ChartData.SeriesList.Cast(Of C1.Win.C1Chart.ChartDataSeries)().Single()
                           ' The X axis spans the grid's weeks, and each week's point is the row's cell in that week's column.
                           Assert.Equal({10.0, 12.0}, {chart.ChartArea.AxisX.Min, chart.ChartArea.AxisX.Max})
                           Dim weeks = {10, 11, 12}
                           ' For each week, the column is the one with the week number in heading
                           ' row 0 and the series heading in row 2.
                           Dim cols = weeks.Select(Function(w) Enumerable.Range(0, flex.Cols.Count).First(Function(x) CStr(flex(0, x)) = CStr(w) AndAlso CStr(flex(2, x)) = s.Item2))
                           ' Both sides are joined into one string led by the series name, so a
                           ' failure shows which series and which weeks differ.
                           Assert.Equal(s.Item2 & ": " & String.Join(" ", cols.Select(Function(c) SystemFunctions.NullToZero(flex(r, c)))),
                                        s.Item2 & ": " & String.Join(" ", weeks.Select(Function(w) series.Y(w))))
                       Next
                   End Sub)
        End Sub

        <Fact>
        Public Sub ForecastvActual_TotalsPriceIsWeightedByDemandSoTheProgrammedCostIsThePeriodsSum()
            Dim d As New SalesData()
            Dim year = SystemFunctions.GetISOYear(Date.Today)
            Dim wk = Function(n As Integer) SystemFunctions.GetWeekStart(n, year).AddDays(1)
            ProcurementFixture.Exec("INSERT INTO PM_DemandForecast (CustomerID, StockCodeID, Quantity, DateRequired) VALUES (@p0, @p1, 200, @p2)", d.DepotID, d.Product, wk(10))
            ProcurementFixture.Exec("INSERT INTO PM_DemandForecast (CustomerID, StockCodeID, Quantity, DateRequired) VALUES (@p0, @p1, 100, @p2)", d.DepotID, d.Product, wk(11))
            ' The confirmed prices 1.5 and 3 set each week's price. Weighting by demand gives (200
            ' × 1.5 + 100 × 3) / 300 = 2.
            d.Order(2, wk(10), 50, 1.5D)
            d.Order(2, wk(11), 50, 3D)
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmForecastvActual")
                       SalesData.Ctl(Of RadioButton)(f, "cboShowByWeek").Checked = True
                       For Each c In {"cboYearFrom", "cboYearTo"}
                           SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, c), year)
                       Next
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboWeekTo"), 11)
                       ' As in the chart test, the "to" week is set before the "from" week.
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboWeekFrom"), 10)
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.DepotID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       Dim r = SalesData.FindRow(flex, 0, d.Product, 2, d.DepotID)
                       ' The totals block is the last 14 columns: demand, programmed cost, available, price ...
                       ' 200 at 1.5 and 100 at 3 cost 300 + 300, an average price of 2 over the 300 demanded.
                       Dim t = flex.Cols.Count - 14
                       ' Totals: demand 300, programmed cost 600, price 2. The price times the
                       ' period's demand gives back the summed cost.
                       Assert.Equal({300D, 600D, 2D}, {CDec(flex(r, t)), CDec(flex(r, t + 1)), CDec(flex(r, t + 3))})
                   End Sub)
        End Sub

        <Fact>
        Public Sub ForecastvActual_FillGridWithNoCustomerTickedKeepsTheHeadingsAndShowsNoError()
            ' No fixture data is needed, only a signed-in user for the screen.
            ProcurementFixture.SignIn()
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmForecastvActual")
                       ' Fill Grid is clicked with no customer ticked.
                       SalesData.Click(f, "btnFillGrid")
                       ' Three rows remain, the headings, and no message is raised.
                       Assert.Equal(3, SalesData.Grid(f, "flexForecast").Rows.Count)
                       Assert.Empty(ui.Messages)
                   End Sub)
        End Sub

        ' ---------------------------------------------------------------- view sales forecast
        <Fact>
        Public Sub ViewSalesForecast_ByWeekCountsTheWholeFirstWeekAndTheGrandTotalOnce()
            Dim d As New SalesData()
            ' A week start two weeks ahead keeps both orders in the future.
            Dim week = SystemFunctions.GetWeekStartDate(Date.Today.AddDays(14))
            d.Order(1, week, 60)
            d.Order(1, week.AddDays(3), 15)
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmViewSalesForecast")
                       ' From a Wednesday: the week's column still starts on its Monday.
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpTo").Value = week.AddDays(4)
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpFrom").Value = week.AddDays(2)
                       ' Group-by index 1 gives one column per week.
                       SalesData.Ctl(Of ComboBox)(f, "cboGroupBy").SelectedIndex = 1
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboFilterBy"), 2)
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboSelect"), d.DepotID)
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       Dim r = SalesData.FindRow(flex, 0, d.DepotID, 2, d.Product)
                       Assert.True(r > 0, "the depot's product has a row")
                       ' The week's column holds 60 + 15 = 75. The 60 on the week's first day
                       ' counts even though the range starts later.
                       Assert.Equal(75D, CDec(flex(r, 4)))
                       ' The grand total row (row 1) carries the total of every period once.
                       Assert.Equal(75D, CDec(flex(1, 3)))
                   End Sub)
        End Sub

        ' ---------------------------------------------------------------- dispatches and printing
        <Fact>
        Public Sub ViewDispatch_ListsAHeadCustomersConfirmedOrdersButNotItsForecasts()
            Dim d As New SalesData()
            ' A confirmed order and a forecast order on the same day for the same depot.
            Dim confirmed = d.OrderOf(d.Order(2, Date.Today, 10))
            Dim forecast = d.OrderOf(d.Order(1, Date.Today, 10))
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmViewDispatch")
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboCustomer"), d.HeadID)
                       ' The order combo's item IDs after picking the head customer.
                       Dim ids = SalesData.Ctl(Of ComboBox)(f, "cboOrder").Items.Cast(Of RentaRio.FlatComboBoxItem).Select(Function(x) x.ID).ToList()
                       ' Only the confirmed order is listed.
                       Assert.Equal({confirmed}, ids.ToArray())
                       Assert.DoesNotContain(forecast, ids)
                   End Sub)
        End Sub

        <Fact>
        Public Sub PrintSalesOrders_ProvisionalByLoadCodeByDepotPrintsOnlyTheForecastLinesUnderTheirLoad()
            Dim d As New SalesData()
            ' A confirmed line with reference L1, and two forecast lines with reference L2.
            d.Order(2, Date.Today, 50, 3D, Nothing, "L1")
            d.Order(1, Date.Today, 30, 0, Nothing, "L2")
            d.Order(1, Date.Today, 20, 0, Nothing, "L2")
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmPrintSalesOrders")
                       ' Pump lets the depot choice finish its work before the customer combo is
                       ' used.
                       SalesData.Ctl(Of RadioButton)(f, "radDepot").Checked = True
                       Ui.Pump()
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboCustomer"), d.DepotID)
                       SalesData.Ctl(Of RadioButton)(f, "rdoProvisional").Checked = True
                       SalesData.Ctl(Of CheckBox)(f, "chkGroupByLoadCode").Checked = True
                       SalesData.Click(f, "btnPreview")
                       Dim cmd As New SqlClient.SqlCommand("RPT_SalesOrders") With {.CommandType = CommandType.StoredProcedure}
                       cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                       ' GroupBy 2 and OrderStatus 1 match the depot grouping and the provisional
                       ' choice.
                       cmd.Parameters.AddWithValue("@GroupBy", 2)
                       cmd.Parameters.AddWithValue("@OrderStatus", 1)
                       cmd.Parameters.AddWithValue("@DateFrom", Date.Today.AddDays(-2))
                       cmd.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Date.Today))
                       ' Two rows, one for each forecast line. The confirmed L1 line is left out.
                       SalesData.AssertReport(ui, "rptSalesOrders_ItemRefGrp", cmd, 2)
                       Dim rows = SystemFunctions.OpenDataTable(cmd).Rows.Cast(Of DataRow)
                       ' Every row carries L2 and the depot's name.
                       Assert.All(rows, Sub(x) Assert.Equal({"L2", d.Tag & " depot"}, {CStr(x("ItemRef")), CStr(x("GroupName"))}))
                   End Sub)
        End Sub

    End Class

End Namespace
