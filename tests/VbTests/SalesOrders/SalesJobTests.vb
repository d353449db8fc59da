Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace SalesOrders

    ''' <summary>
    ''' One test per Sales Orders job, each screen opened as T&amp;T Office's menu opens it (Forms.Show from
    ''' Lanvalor.TT.SalesOrders.dll) and driven through its controls against the database.
    ''' </summary>
    Public Class SalesJobTests

        ''' <summary>
        ''' Each of the three edited cells is derived from the one typed value and the seeded price.
        ''' The test then reads the database after the screen closes to check that the edit wrote a
        ''' single order.
        ''' </summary>
        <Fact>
        Public Sub SalesForecast_ProvisionalQuantityMakesTheCustomersForecastOrderForThatDay()
            Dim d As New SalesData()
            ' This customer price row is where the UnitCost cell's 1.25 comes from. Without it the
            ' price assertions on the grid and on the saved line have nothing to match.
            ProcurementFixture.Exec("INSERT INTO PM_CustomerPrice (CustomerID, StockCodeID, UnitCost) VALUES (@p0, @p1, 1.25)", d.HeadID, d.Product)
            ' The day is two days ahead rather than today, because today's provisional cell
            ' refuses edits (the rule tests show TypeAt throwing for today).
            Dim day As Date = Date.Today.AddDays(2)
            ' All screen work happens inside Ui.Run. The database checks come after it returns, so
            ' they see only what the screen actually saved.
            Ui.Run(Sub(ui)
                       Dim flex = OpenForecast(d)
                       ' The row is matched on the head customer in column 1 and the product in
                       ' column 3. The assertion requires the match to be past row 0.
                       Dim r = SalesData.FindRow(flex, 1, d.HeadID, 3, d.Product)
                       Assert.True(r > 0, "the customer's product has a row")
                       ' DayCol resolves a field's column for a given day, so the test does not
                       ' depend on where the day blocks fall in the grid.
                       SalesData.TypeAt(flex, r, SalesData.DayCol(flex, "Prov", day), "100")
                       ' 100 at 10 a box is 10 boxes, priced from the customer's price list.
                       Assert.Equal(10D, CDec(flex(r, SalesData.DayCol(flex, "UnitQuantity", day))))
                       Assert.Equal(1.25D, CDec(flex(r, SalesData.DayCol(flex, "UnitCost", day))))
                       ' Only one day was given a value, so the row total equals that day's 100.
                       Assert.Equal(100D, CDec(flex(r, "Forecast Totals")))
                       ' ui.Messages collects any message boxes raised, so an empty list means the
                       ' edit went through with no warning.
                       Assert.Empty(ui.Messages)
                   End Sub)
            ' The query filters on DepotID = HeadID, because the forecast was typed on the head
            ' customer's own row.
            Dim o = ProcurementFixture.Table("SELECT o.OrderStatus, o.DepotID, o.CustomerID, o.OrderDate, o.DateRequired, i.QuantityOrdered, i.Quantity, i.UnitQuantity, " &
                                             "i.UnitPrice, i.CurrencyID, i.VAT, i.UnitStockCodeID FROM PM_SalesOrder o JOIN PM_SalesOrderItems i ON i.SalesOrderID = o.SalesOrderID " &
                                             "WHERE o.DepotID = @p0", d.HeadID).Rows
            ' A single edit must produce exactly one order header with one line, not one per
            ' edited cell.
            Assert.Equal(1, o.Count)
            ' OrderStatus 1 is the status that ForecastLines in the rule tests filters on for
            ' forecast orders. Depot and customer are both the head customer here, and the line is
            ' kept in the box unit.
            Assert.Equal({1, d.HeadID, d.HeadID, d.Box}, {CInt(o(0)("OrderStatus")), CInt(o(0)("DepotID")), CInt(o(0)("CustomerID")), CInt(o(0)("UnitStockCodeID"))})
            ' Required on the day; ordered 36 hours (2 whole days) before for the customer's dispatch time.
            Assert.Equal({day, day.AddDays(-2)}, {CDate(o(0)("DateRequired")), CDate(o(0)("OrderDate"))})
            ' Quantity ordered and quantity both hold the typed 100, the units hold the 10 boxes,
            ' and the price holds 1.25. VAT is checked exactly as stored.
            Assert.Equal({100D, 100D, 10D, 1.25D, 20D}, {CDec(o(0)("QuantityOrdered")), CDec(o(0)("Quantity")), CDec(o(0)("UnitQuantity")), CDec(o(0)("UnitPrice")), CDec(o(0)("VAT"))})
            Assert.Equal(2, CInt(o(0)("CurrencyID")))
        End Sub

        ''' <summary>Opens frmSalesForecast on today to three days ahead for the depot's product and fills it.</summary>
        Friend Shared Function OpenForecast(ByVal d As SalesData) As C1.Win.C1FlexGrid.C1FlexGrid
            ' The date range, the customer tick and the group and product filters are all set
            ' before Fill Grid is clicked, so the fill reads them.
            Dim f = SalesData.Open("frmSalesForecast")
            SalesData.Ctl(Of DateTimePicker)(f, "dtpFrom").Value = Date.Today
            SalesData.Ctl(Of DateTimePicker)(f, "dtpTo").Value = Date.Today.AddDays(3)
            SalesData.Ctl(Of CheckBox)(f, "chkShowFinal").Checked = True
            ' Tick checks the list item carrying the head customer's ID. Other tests tick further
            ' customers on the same form afterwards.
            SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.HeadID)
            Dim cboGroup = SalesData.Ctl(Of ComboBox)(f, "cboStockSubGroup")
            ' The sub-group is picked by its exact text. FindStringExact returns -1 when there is
            ' no match, and that leaves nothing selected.
            cboGroup.SelectedIndex = cboGroup.FindStringExact(d.Tag)
            SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboStockCode"), d.Product)
            SalesData.Click(f, "btnFillGrid")
            ' The method returns the grid rather than the form. Callers reach the form again
            ' through FindForm.
            Return SalesData.Grid(f, "flexForecast")
        End Function

        ''' <summary>
        ''' Two forecast orders (status 1) and one confirmed order (status 2) are seeded for the
        ''' same depot and product. Only the forecasts should reach the grid.
        ''' </summary>
        <Fact>
        Public Sub ViewSalesForecast_ByCustomerShowsTheDepotsForecastPerDayWithItsTotal()
            Dim d As New SalesData()
            d.Order(1, Date.Today.AddDays(1), 60)
            d.Order(1, Date.Today.AddDays(3), 15)
            ' This confirmed 500 falls on the same day as the forecast 60. If it were counted, it
            ' would show up in tomorrow's cell and in the total.
            d.Order(2, Date.Today.AddDays(1), 500)
            ' No fill button is clicked. The assertions expect the grid to be filled once the
            ' filter and selection combos are set.
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmViewSalesForecast")
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpFrom").Value = Date.Today
                       SalesData.Ctl(Of DateTimePicker)(f, "dtpTo").Value = Date.Today.AddDays(6)
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboFilterBy"), 2)
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboSelect"), d.DepotID)
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       ' On this screen the depot is in column 0 and the product in column 2.
                       Dim r = SalesData.FindRow(flex, 0, d.DepotID, 2, d.Product)
                       Assert.True(r > 0, "the depot's product has a row")
                       ' Days from column 4 on: today is the first; the confirmed order is not forecast.
                       Assert.Equal(60D, CDec(flex(r, 5)))
                       ' Three days ahead is column 4 + 3 = 7. Tomorrow is column 5, which holds
                       ' the 60.
                       Assert.Equal(15D, CDec(flex(r, 7)))
                       ' The last column is the row total, 60 + 15 = 75, with the confirmed 500
                       ' left out.
                       Assert.Equal(75D, CDec(flex(r, flex.Cols.Count - 1)))
                   End Sub)
        End Sub

        ''' <summary>
        ''' The expected values trace as follows. Demand 200 at the confirmed price 1.5 gives a
        ''' programmed cost of 300. Confirmed 100 × 1.5 gives 150. Uptake is the 100 confirmed over
        ''' the 200 demanded, which is 50%.
        ''' </summary>
        <Fact>
        Public Sub ForecastvActual_WeekShowsDemandAgainstProvisionalAndConfirmedOrdersWithUptake()
            Dim d As New SalesData()
            ' The week start comes from today's ISO week number and ISO year. The seeded dates
            ' then fall in the same week the combos select, even close to a year end.
            Dim week = SystemFunctions.GetWeekStart(SystemFunctions.GetWeekNo(Date.Today), SystemFunctions.GetISOYear(Date.Today))
            ProcurementFixture.Exec("INSERT INTO PM_DemandForecast (CustomerID, StockCodeID, Quantity, DateRequired) VALUES (@p0, @p1, 200, @p2)", d.DepotID, d.Product, week.AddDays(2))
            d.Order(1, week.AddDays(1), 120)
            d.Order(2, week.AddDays(1), 100, 1.5D)
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmForecastvActual")
                       ' The from and to combos get the same year and the same week, so the grid
                       ' has just one week block before any totals.
                       For Each c In {"cboYearFrom", "cboYearTo"}
                           SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, c), SystemFunctions.GetISOYear(week))
                       Next
                       For Each c In {"cboWeekFrom", "cboWeekTo"}
                           SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, c), SystemFunctions.GetWeekNo(week))
                       Next
                       SalesData.Tick(SalesData.Ctl(Of CheckedListBox)(f, "lstCustomers"), d.DepotID)
                       SalesData.Click(f, "btnFillGrid")
                       Dim flex = SalesData.Grid(f, "flexForecast")
                       ' Here the product is matched in column 0 and the depot in column 2, the
                       ' reverse of the view forecast screen.
                       Dim r = SalesData.FindRow(flex, 0, d.Product, 2, d.DepotID)
                       Assert.True(r > 0, "the product and depot have a row")
                       ' The week's block starts at column 6: demand, programmed cost, available, price, confirmed cost,
                       ' accepted cost, provisional, confirmed ... demand uptake %.
                       Assert.Equal({200D, 300D, 1.5D, 150D, 120D, 100D, 50D},
                                    {CDec(flex(r, 6)), CDec(flex(r, 7)), CDec(flex(r, 9)), CDec(flex(r, 10)), CDec(flex(r, 12)), CDec(flex(r, 13)), CDec(flex(r, 18))})
                   End Sub)
        End Sub

        <Fact>
        Public Sub ProvisionalvActual_HeadCustomerShowsItsDepotsProvisionalAndActualOrdersPerDay()
            Dim d As New SalesData()
            ' A forecast of 80 and a confirmed 70 on the same day must land in that day's two
            ' separate columns.
            d.Order(1, Date.Today, 80)
            d.Order(2, Date.Today, 70)
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmProvisionalvActual")
                       ' Only the head customer is chosen, yet the row is then found by the depot.
                       ' The grid lists the head customer's depots.
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboCustomer"), d.HeadID)
                       Dim flex = SalesData.Grid(f, "flexOrders")
                       Dim r = SalesData.FindRow(flex, 0, d.Product, 2, d.DepotID)
                       Assert.True(r > 0, "the product and depot have a row")
                       ' Days from yesterday, two columns each: today's pair is columns 6 (provisional) and 7 (actual).
                       Assert.Equal(80D, CDec(flex(r, 6)))
                       Assert.Equal(70D, CDec(flex(r, 7)))
                   End Sub)
        End Sub

        ''' <summary>
        ''' Quantities typed into a closed order's line (status 3) are saved when the line is
        ''' edited. They come back from the database after a refill, together with the figures
        ''' derived from them.
        ''' </summary>
        <Fact>
        Public Sub CustomerStock_WeightReturnsEnteredOnAClosedOrderAreSavedAndGiveTheVariance()
            Dim d As New SalesData()
            ' The price of 2 is what turns the 90 accepted into an invoice value of 180.
            Dim item = d.Order(3, Date.Today, 100, 2D)
            Ui.Run(Sub(ui)
                       Dim f = OpenCustomerStock(d, item)
                       Dim flex = SalesData.Grid(f, "flexItems")
                       Dim r = GridInput.FindRow(flex, "SalesItemID", item)
                       GridInput.Type(flex, r, "QuantityDispatched", "100")
                       GridInput.Type(flex, r, "QuantityAccepted", "90")
                       GridInput.Type(flex, r, "QuantityRejected", "5")
                       ' The reference is made unique with the fixture's tag, so it can be matched
                       ' in the database later.
                       GridInput.Type(flex, r, "OrderRef", "PO" & d.Tag)
                       ' Fill Grid reloads from the database, which shows the typed values were
                       ' saved and not just held in the cells.
                       SalesData.Click(f, "btnFillGrid")
                       flex = SalesData.Grid(f, "flexItems")
                       ' The grid and the row are looked up again after the refill.
                       ' VariantQuantity -5 is 95 minus the 100 sent. OverallVariantQuantity -10
                       ' is the 90 accepted minus 100, and InvoiceValue 180 is 90 at 2.
                       r = GridInput.FindRow(flex, "SalesItemID", item)
                       ' 90 accepted and 5 rejected account for 95 of the 100 sent.
                       Assert.Equal({-5D, -5D, -10D, 180D}, {CDec(flex(r, "VariantQuantity")), CDec(flex(r, "VariantQuantity_PC")), CDec(flex(r, "OverallVariantQuantity")), CDec(flex(r, "InvoiceValue"))})
                       Assert.Empty(ui.Messages)
                   End Sub)
            ' There is exactly one customer stock row for the line, so the four edits updated one
            ' record rather than adding one each.
            Dim cs = ProcurementFixture.Table("SELECT QuantityDispatched, QuantityAccepted, QuantityRejected FROM PM_CustomerStock WHERE SalesItemID = @p0", item).Rows
            Assert.Equal(1, cs.Count)
            Assert.Equal({100D, 90D, 5D}, {CDec(cs(0)(0)), CDec(cs(0)(1)), CDec(cs(0)(2))})
            ' The OrderRef typed on the line is stored on the order header, so it is read from
            ' PM_SalesOrder through OrderOf.
            Assert.Equal("PO" & d.Tag, CStr(ProcurementFixture.Scalar("SELECT OrderRef FROM PM_SalesOrder WHERE SalesOrderID = @p0", d.OrderOf(item))))
        End Sub

        ''' <summary>Opens frmCustomerStock on yesterday to tomorrow, picks the depot and the order and fills the grid.</summary>
        Friend Shared Function OpenCustomerStock(ByVal d As SalesData, ByVal pItem As Integer) As Form
            Dim f = SalesData.Open("frmCustomerStock")
            ' A range from yesterday to tomorrow brackets orders required today, which are the
            ' ones every caller seeds.
            SalesData.Ctl(Of DateTimePicker)(f, "dtpFrom").Value = Date.Today.AddDays(-1)
            SalesData.Ctl(Of DateTimePicker)(f, "dtpTo").Value = Date.Today.AddDays(1)
            SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboCustomer"), d.DepotID)
            ' The order combo is set after the depot, by the ID of the order that holds the line.
            SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboOrder"), d.OrderOf(pItem))
            SalesData.Click(f, "btnFillGrid")
            Return f
        End Function

        <Fact>
        Public Sub ViewDispatch_OrderShowsEachLorrysQuantityUnitsAndPalletsAgainstWhatWasOrdered()
            Dim d As New SalesData()
            Dim item = d.Order(2, Date.Today, 100)
            ' One dispatch of 40 in 4 units is recorded against the line. The grid is expected to
            ' show it as a single lorry block.
            d.Dispatch(item, 40, 4)
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmViewDispatch")
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboCustomer"), d.DepotID)
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboOrder"), d.OrderOf(item))
                       Dim flex = SalesData.Grid(f, "flexDispatch")
                       ' Both key columns passed are column 0, so the row is matched on the
                       ' product alone.
                       Dim r = SalesData.FindRow(flex, 0, d.Product, 0, d.Product)
                       Assert.True(r > 0, "the order line has a row")
                       ' Row 0, column 5 heads the first lorry block with the fixture's name, G
                       ' plus the tag. Columns 5 to 10 then hold 40, 4 units, 1 pallet, the totals
                       ' 40 and 4, and 40 − 100 = −60.
                       Assert.Equal("G" & d.Tag, CStr(flex(0, 5)))
                       ' The lorry's quantity, units and pallets, then the totals and the change from the 100 ordered.
                       Assert.Equal({40D, 4D, 1D, 40D, 4D, -60D}, Enumerable.Range(5, 6).Select(Function(c) CDec(flex(r, c))).ToArray())
                   End Sub)
        End Sub

        ''' <summary>
        ''' A confirmed line (status 2) and a forecast line (status 1) are seeded. The report built
        ''' for the head customer must hold only the confirmed one.
        ''' </summary>
        <Fact>
        Public Sub PrintSalesOrders_PreviewsTheCustomersConfirmedOrders()
            Dim d As New SalesData()
            d.Order(2, Date.Today, 50, 3D)
            d.Order(1, Date.Today, 30)
            Ui.Run(Sub(ui)
                       Dim f = SalesData.Open("frmPrintSalesOrders")
                       SalesData.SelectID(SalesData.Ctl(Of ComboBox)(f, "cboCustomer"), d.HeadID)
                       SalesData.Click(f, "btnPreview")
                       ' The same stored procedure call is rebuilt here with the parameters the
                       ' preview should have used. AssertReport compares it against the report the
                       ' screen raised and expects one row.
                       Dim cmd As New SqlClient.SqlCommand("RPT_SalesOrders") With {.CommandType = CommandType.StoredProcedure}
                       cmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                       cmd.Parameters.AddWithValue("@GroupBy", 1)
                       cmd.Parameters.AddWithValue("@OrderStatus", 2)
                       ' The range runs from two days back to the end of today, so it covers the
                       ' orders required today.
                       cmd.Parameters.AddWithValue("@DateFrom", Date.Today.AddDays(-2))
                       cmd.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(Date.Today))
                       SalesData.AssertReport(ui, "rptSalesOrders", cmd, 1)
                       Dim row = SystemFunctions.OpenDataTable(cmd).Rows(0)
                       Assert.Equal({d.Tag & " foods", d.Tag & " depot"}, {CStr(row("GroupName")), CStr(row("DepotName"))})
                       ' 50 at a price of 3 gives a line value of 150. The forecast 30 is absent.
                       Assert.Equal(150D, CDec(row("LineValue")))
                   End Sub)
        End Sub

    End Class

End Namespace
