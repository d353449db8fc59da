Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports VbTests.Procurement.GridInput
Imports VbTests.StockControl
Imports Xunit

Namespace Production

    ''' <summary>
    ''' One test per Production job, each screen opened as T&amp;T Office opens it (Forms.Show of the form in
    ''' Lanvalor.TT.Production.dll, or the button that opens it) and driven through its controls against the database.
    ''' </summary>
    Public Class ProductionJobTests

        ''' <summary>
        ''' Builds a new job from scratch on frmProductionJobs, separate from ProductionData's own
        ''' job. It saves the job, types a line into the grid and then checks both rows in the
        ''' database.
        ''' </summary>
        <Fact>
        Public Sub ProductionJobs_NewJobIsSavedAndItsLineEnteredInTheGrid()
            ' Each test gets fresh data under its own Tag. The constructor also sets gProductionID
            ' to 0, so the job screen does not start on a job left over from an earlier test.
            Dim d As New ProductionData()
            ' The log length is taken after the data is inserted. The closing ProductionErrors
            ' check therefore covers only log entries written while the screens run, and an empty
            ' string means none were.
            Dim logStart = ProcurementFixture.ErrorLogLength()
            ' The reference carries the per-test Tag, which is how the query after the run finds
            ' exactly this one job.
            Dim strRef As String = d.Tag & " new"
            Ui.Run(Sub(ui)
                       Dim f = ProductionData.Open("frmProductionJobs")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       ProductionData.Pick(f, "cboStockCode", d.Raw)
                       ProductionData.SetText(f, "txtJobRef", strRef)
                       ' A save counts as done when the MSG_0052 caption is among the message
                       ' boxes that ui captured.
                       ProductionData.Tool(f, "tbtnSave")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0052"), ui.Messages)

                       ' The saved job is listed and open: a line is typed into the grid's blank row.
                       Dim flex = StockData.Grid(f, "flexItems")
                       ' The last row is the grid's blank entry row, which stays available once
                       ' the job is saved and listed.
                       Dim r As Integer = flex.Rows.Count - 1
                       flex(r, "ProductionLine") = d.Line
                       flex(r, "StockCodeID") = d.Product
                       ' Quantity is entered with Type rather than assigned. The test then expects
                       ' UnitQuantity 10, which is 120 divided by the product's QuantityPerUnit of
                       ' 12 from ProductionData.
                       Type(flex, r, "Quantity", "120")
                       Assert.Equal(10, CInt(flex(r, "UnitQuantity")))
                   End Sub)

            ' There is no second tbtnSave click after the grid entry. The test still expects the
            ' line to be in the database once Ui.Run returns.
            Dim job = ProcurementFixture.Table("SELECT * FROM PM_ProductionJob WHERE JobRef = @p0", strRef)
            Assert.Equal(1, job.Rows.Count)
            Assert.Equal(d.Site, CInt(job.Rows(0)("LocationID")))
            Assert.Equal(d.Raw, CInt(job.Rows(0)("StockCodeID")))
            ' RecordStatus 2 and JobStatus 1 are the same values ProductionData writes for its own
            ' job.
            Assert.Equal(2, CInt(job.Rows(0)("RecordStatus")))
            Assert.Equal(1, CInt(job.Rows(0)("JobStatus")))
            Dim lines = ProcurementFixture.Table("SELECT * FROM PM_ProductionJobLine WHERE ProductionJobID = @p0", job.Rows(0)("ProductionJobID"))
            Assert.Equal(1, lines.Rows.Count)
            Assert.Equal(d.Line, CInt(lines.Rows(0)("LocationID")))
            Assert.Equal(d.Product, CInt(lines.Rows(0)("StockCodeID")))
            Assert.Equal(120D, CDec(lines.Rows(0)("Quantity")))
            Assert.Equal(10D, CDec(lines.Rows(0)("UnitQuantity")))
            ' A newly entered line is stored with Status 1, planned in the scale noted on
            ' ProductionData's constructor (1 planned, 2 started).
            Assert.Equal(1, CInt(lines.Rows(0)("Status")))
            ' Saving fills the trace date code of the day the job starts.
            Assert.Equal(1L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_TraceDateCodes WHERE TraceDate = @p0 AND RecordStatus < 201", Date.Today)))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Copies the job picked in flexPrevious. Every message box in this run is answered Yes,
        ''' which covers any confirmation the copy asks for.
        ''' </summary>
        <Fact>
        Public Sub ProductionJobs_CopyMakesANewJobWithItsLinesPlannedAgain()
            Dim d As New ProductionData()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = ProductionData.Open("frmProductionJobs")
                       Dim prev = StockData.Grid(f, "flexPrevious")
                       ' RowOf finds the grid row that holds the job's ID. Clicking that row makes
                       ' it the screen's current job, as the gProductionID check on the next line
                       ' shows.
                       StockData.ClickRow(prev, RowOf(prev, d.JobID))
                       Assert.Equal(d.JobID, SystemGlobals.gProductionID)
                       ProductionData.Tool(f, "tbtnCopy")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0041"), ui.Messages)
                   End Sub)

            ' The copy keeps the original JobRef, so it is told apart from the original only by
            ' its different ProductionJobID.
            Dim copy = ProcurementFixture.Table("SELECT * FROM PM_ProductionJob WHERE JobRef = @p0 AND ProductionJobID <> @p1", d.Tag & " job", d.JobID)
            Assert.Equal(1, copy.Rows.Count)
            ' After the copy, gProductionID points at the new job, not at the one that was
            ' clicked.
            Assert.Equal(SystemGlobals.gProductionID, CInt(copy.Rows(0)("ProductionJobID")))
            Assert.Equal(d.Site, CInt(copy.Rows(0)("LocationID")))
            Dim lines = ProcurementFixture.Table("SELECT * FROM PM_ProductionJobLine WHERE ProductionJobID = @p0", copy.Rows(0)("ProductionJobID"))
            Assert.Equal(1, lines.Rows.Count)
            Assert.Equal(d.Line, CInt(lines.Rows(0)("LocationID")))
            ' 500 is the quantity ProductionData gave the original line, carried over unchanged.
            Assert.Equal(500D, CDec(lines.Rows(0)("Quantity")))
            ' The original line was started; the copy's is planned.
            Assert.Equal(1, CInt(lines.Rows(0)("Status")))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Sets up a customer, an open sales order (OrderStatus 1) and one order item: 240 of the
        ''' product in 20 boxes, with ItemRef R1. That order is then turned into a job through
        ''' frmCopyJobFromSales.
        ''' </summary>
        <Fact>
        Public Sub ProductionJobs_CopyFromSalesOrderMakesAJobOfTheOrderLines()
            Dim d As New ProductionData()
            Dim customer = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", d.Tag & " shop")
            Dim order = ProcurementFixture.Insert("INSERT INTO PM_SalesOrder (CustomerID, OrderRef, OrderDate, OrderStatus) VALUES (@p0, @p1, @p2, 1)", customer, d.Tag & " SO", Date.Today)
            ProcurementFixture.Exec("INSERT INTO PM_SalesOrderItems (SalesOrderID, StockCodeID, Quantity, UnitStockCodeID, UnitQuantity, ItemRef) VALUES (@p0, @p1, 240, @p2, 20, 'R1')", order, d.Product, d.Box)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Dim listed As Boolean
            Ui.Run(Sub(ui)
                       ' The callback acts only on frmCopyJobFromSales and returns False for any
                       ' other form. It picks the order, clicks OK itself, and sets listed so the
                       ' test can show afterwards that the dialog appeared.
                       ui.Answer = Function(dlg)
                                       If dlg.Name <> "frmCopyJobFromSales" Then Return False
                                       Dim cbo = ProductionData.Combo(dlg, "cboSalesOrder")
                                       listed = True
                                       ProductionData.Pick(dlg, "cboSalesOrder", order)
                                       StockData.Ctl(Of Button)(dlg, "btnOK").PerformClick()
                                       Return True
                                   End Function
                       Dim f = ProductionData.Open("frmProductionJobs")
                       ProductionData.Tool(f, "btnCopyFromSales")
                       ' The copy is kept aside (RecordStatus 201) until it is saved.
                       Assert.True(SystemGlobals.gProductionID > 0)
                       ' RecordStatus is read straight from the database while the screen is still
                       ' open and before tbtnSave. This proves the copy is written at once but
                       ' kept aside.
                       Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_ProductionJob WHERE ProductionJobID = @p0", SystemGlobals.gProductionID)))
                       ' Its line is given the production line that makes it, then the job is saved.
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       Dim flex = StockData.Grid(f, "flexItems")
                       ' Row 1 is the first data row, and here it holds the only copied order
                       ' item.
                       flex(1, "ProductionLine") = d.Line
                       ' 240 is retyped through Type, matching the order item's quantity, so the
                       ' saved quantity is unchanged.
                       Type(flex, 1, "Quantity", "240")
                       ProductionData.Tool(f, "tbtnSave")
                       ' The save passes only if the MSG_0164 caption is not among the messages
                       ' shown.
                       Assert.DoesNotContain(SystemGlobals.myCaptions.ReadCaption("MSG_0164"), ui.Messages)
                   End Sub)

            Assert.True(listed)
            Dim job = ProcurementFixture.Table("SELECT * FROM PM_ProductionJob WHERE ProductionJobID = @p0", SystemGlobals.gProductionID)
            ' The job takes its reference and customer from the order. After the save its
            ' RecordStatus has moved from 201 to 2.
            Assert.Equal(d.Tag & " SO", CStr(job.Rows(0)("JobRef")))
            Assert.Equal(customer, CInt(job.Rows(0)("CustomerID")))
            Assert.Equal(2, CInt(job.Rows(0)("RecordStatus")))
            ' The filter RecordStatus < 201 leaves out set-aside rows, so the count sees only live
            ' lines.
            Dim lines = ProcurementFixture.Table("SELECT * FROM PM_ProductionJobLine WHERE ProductionJobID = @p0 AND RecordStatus < 201", SystemGlobals.gProductionID)
            Assert.Equal(1, lines.Rows.Count)
            Assert.Equal(d.Product, CInt(lines.Rows(0)("StockCodeID")))
            Assert.Equal(d.Line, CInt(lines.Rows(0)("LocationID")))
            Assert.Equal(240D, CDec(lines.Rows(0)("Quantity")))
            ' The 20 units agree both with the order item and with 240 divided by the product's
            ' QuantityPerUnit of 12. ItemRef R1 comes from the order item.
            Assert.Equal(20D, CDec(lines.Rows(0)("UnitQuantity")))
            Assert.Equal("R1", CStr(lines.Rows(0)("ItemRef")))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Two outputs are recorded on the job before the screen opens: a final output of 20 units
        ''' weighing 500, and a waste output (type 99) of 12.
        ''' </summary>
        <Fact>
        Public Sub ProductionJobs_PrintShowsTheOpenJobsOutput()
            Dim d As New ProductionData()
            d.Output(1, 20, 500, 500)
            d.Output(99, 0, 12, 12)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = ProductionData.Open("frmProductionJobs")
                       Dim prev = StockData.Grid(f, "flexPrevious")
                       StockData.ClickRow(prev, RowOf(prev, d.JobID))
                       ' tbtnPrint must load frmPrintProductionOutput with the selected job's
                       ' reference in lblJob.
                       ProductionData.Tool(f, "tbtnPrint")
                       Dim p = SystemGlobals.Forms.GetLoadedForm("frmPrintProductionOutput")
                       Assert.NotNull(p)
                       Assert.Contains(d.Tag & " job", StockData.Ctl(Of Label)(p, "lblJob").Text)
                       StockData.Click(p, "btnPreview")
                       StockData.AssertReportShown(ui)
                   End Sub)

            ' RenderReport is expected to give 2 for the job over today to tomorrow, one for each
            ' output recorded above.
            Assert.Equal(2, RenderReport("rptProductionOutput", "RPT_ProductionOutput", "@ProductionJobID", d.JobID, "@DateFrom", Date.Today, "@DateTo", Date.Today.AddDays(1)))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Opening the stock code mix set-up from a job line must hand the form the line's product,
        ''' the job's customer and today's date.
        ''' </summary>
        <Fact>
        Public Sub ProductionJobs_StockCodeMixOpensForTheLinesProductAndCustomer()
            Dim d As New ProductionData()
            Dim customer = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", d.Tag & " shop")
            ' The customer is set on ProductionData's job directly in the database, so the screen
            ' loads it along with the job.
            ProcurementFixture.Exec("UPDATE PM_ProductionJob SET CustomerID = @p0 WHERE ProductionJobID = @p1", customer, d.JobID)
            Dim mix As Lanvalor.TT.StockControl.frmStockCodeMixAdmin = Nothing
            Ui.Run(Sub(ui)
                       ui.Answer = Function(dlg)
                                       ' The mix form is captured and closed at once so Ui.Run can
                                       ' finish. Its properties are read only after the run.
                                       If TypeOf dlg IsNot Lanvalor.TT.StockControl.frmStockCodeMixAdmin Then Return False
                                       mix = CType(dlg, Lanvalor.TT.StockControl.frmStockCodeMixAdmin)
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = ProductionData.Open("frmProductionJobs")
                       Dim prev = StockData.Grid(f, "flexPrevious")
                       StockData.ClickRow(prev, RowOf(prev, d.JobID))
                       Dim flex = StockData.Grid(f, "flexItems")
                       ' A cell in the job line's row is selected so that the toolbar button acts
                       ' on that line.
                       flex.Select(RowOf(flex, d.JobLineID), 2)
                       ProductionData.Tool(f, "tbtnActualStockCodeSetup")
                   End Sub)
            Assert.NotNull(mix)
            Assert.Equal(d.Product, mix.FinalStockCodeID)
            Assert.Equal(customer, mix.CustomerID)
            Assert.Equal(Date.Today, mix.CurrentDate.Date)
        End Sub

        ''' <summary>
        ''' Books part of a batch into the job through frmProductionIn: 40 of the batch's 100, which
        ''' weigh 250 in total.
        ''' </summary>
        <Fact>
        Public Sub ProductionIn_BookingTakesThePartUsedFromTheBatch()
            Dim d As New ProductionData()
            ' Batch(100, 250) creates a raw produce batch at the site with QA status 3, which lets
            ' it pass into production.
            Dim strBarcode = d.Batch(100, 250)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = ProductionData.Open("frmProductionIn")
                       StockData.Ctl(Of CheckBox)(f, "chkBarcoded").Checked = False
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       ProductionData.Pick(f, "cboProductionJob", d.JobID)
                       ProductionData.Pick(f, "cboLine", d.Line)
                       Dim cboStock = ProductionData.Combo(f, "cboStockItem")
                       ' The batch is picked only when the combo has not already settled on it.
                       If cboStock.ID <> d.BatchID(strBarcode) Then ProductionData.Pick(f, "cboStockItem", d.BatchID(strBarcode))
                       Dim flex = StockData.Grid(f, "flexUnits")
                       ' The grid is expected to hold three rows, with the batch's raw produce on
                       ' row 2. Column 4 shows the 100 available, and the amount to book is typed
                       ' into column 3.
                       Assert.Equal(3, flex.Rows.Count)
                       Assert.Equal(100D, CDec(flex(2, 4)))
                       TypeAt(flex, 2, 3, "40")
                       StockData.Click(f, "btnLogProduction")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0052"), ui.Messages)
                       ' The booking is listed under the job.
                       Assert.True(StockData.Grid(f, "flexInfo").Rows.Count > 1)
                   End Sub)

            Dim input = ProcurementFixture.Table("SELECT * FROM PM_ProductionJobInput WHERE ProductionJobID = @p0", d.JobID)
            Assert.Equal(1, input.Rows.Count)
            ' The input is stored against the production line, with the site as the place the
            ' stock came from.
            Assert.Equal(d.Line, CInt(input.Rows(0)("LocationID")))
            Assert.Equal(d.Site, CInt(input.Rows(0)("SourceLocationID")))
            Assert.Equal(40D, CDec(input.Rows(0)("Quantity")))
            ' NetWeight is the weight share of what was booked: 250 × 40 / 100 = 100. That leaves
            ' 60 and 150 in the batch, as the next lines check.
            Assert.Equal(100D, CDec(input.Rows(0)("NetWeight")))
            Assert.Equal(60D, d.Quantity(strBarcode, d.Raw))
            Assert.Equal(150D, d.Weight(strBarcode, d.Raw))
            ' With 60 still in it, the batch must not be marked closed.
            Assert.False(CBool(ProcurementFixture.Scalar("SELECT Closed FROM PM_StockBatch WHERE Barcode = @p0", strBarcode)))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Deleting a booking must hand its stock back to the batch and reopen the batch.
        ''' </summary>
        <Fact>
        Public Sub ProductionIn_DeletedBookingGoesBackIntoTheBatch()
            Dim d As New ProductionData()
            Dim strBarcode = d.Batch(100, 250)
            ' The whole batch, 100 weighing 250, is booked into the job, and the batch is then
            ' marked closed as if emptied.
            d.BookIn(strBarcode, 100, 250)
            ProcurementFixture.Exec("UPDATE PM_StockBatch SET Closed = 1 WHERE Barcode = @p0", strBarcode)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = ProductionData.Open("frmProductionIn")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       ProductionData.Pick(f, "cboProductionJob", d.JobID)
                       Dim flex = StockData.Grid(f, "flexInfo")
                       ' Two rows are expected: the header row plus the single booking.
                       Assert.Equal(2, flex.Rows.Count)
                       StockData.ClickRow(flex, 1)
                       ' The row is clicked and a cell in it selected before btnDelete, so the
                       ' delete has a current booking to act on.
                       flex.Select(1, 1)
                       StockData.Click(f, "btnDelete")
                       ' After the delete only the header row is left.
                       Assert.Equal(1, flex.Rows.Count)
                   End Sub)

            ' The booking row stays in the table, with its RecordStatus changed to 201.
            Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_ProductionJobInput WHERE ProductionJobID = @p0", d.JobID)))
            ' All 100 and 250 are back in the batch, and the next lines check that it is open
            ' again.
            Assert.Equal(100D, d.Quantity(strBarcode, d.Raw))
            Assert.Equal(250D, d.Weight(strBarcode, d.Raw))
            Assert.False(CBool(ProcurementFixture.Scalar("SELECT Closed FROM PM_StockBatch WHERE Barcode = @p0", strBarcode)))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Returns part of a fully booked batch from production through frmReturnDialog, which
        ''' btnReturnProduct opens.
        ''' </summary>
        <Fact>
        Public Sub Returns_ProductReturnedFromProductionGoesBackIntoStock()
            Dim d As New ProductionData()
            Dim strBarcode = d.Batch(100, 250)
            d.BookIn(strBarcode, 100, 250)
            ProcurementFixture.Exec("UPDATE PM_StockBatch SET Closed = 1 WHERE Barcode = @p0", strBarcode)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Dim issued As Decimal
            Ui.Run(Sub(ui)
                       ui.Answer = Function(dlg)
                                       If dlg.Name = "frmReturnDialog" Then
                                           Dim g = StockData.Grid(dlg, "flexUnits")
                                           ' The dialog shows the 100 issued on row 2, column 4.
                                           ' The returned amount, 30, is typed into column 3
                                           ' before confirming.
                                           issued = CDec(g(2, 4))
                                           TypeAt(g, 2, 3, "30")
                                           StockData.Ctl(Of Button)(dlg, "btnConfirm").PerformClick()
                                           Return True
                                       End If
                                       ' Any other dialog that appears during the return is closed
                                       ' and counted as handled.
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = ProductionData.Open("frmProductionIn")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       ProductionData.Pick(f, "cboProductionJob", d.JobID)
                       Dim flex = StockData.Grid(f, "flexInfo")
                       StockData.ClickRow(flex, 1)
                       StockData.Click(f, "btnReturnProduct")
                   End Sub)

            Assert.Equal(100D, issued)
            ' 30 of the 100 taken in come back (as weight too, for weighed produce), and the batch opens again.
            Assert.Equal(30D, d.Quantity(strBarcode, d.Raw))
            ' After the book-in the batch held 0 weight. The test expects 30 back, the same figure
            ' as the quantity, rather than 30/100 of the 250 booked.
            Assert.Equal(30D, d.Weight(strBarcode, d.Raw))
            ' Exactly one movement with MovementSource 14 is expected on the batch. BookIn's own
            ' movement uses source 4, so it is not counted here.
            Assert.Equal(1L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_StockBatchMovements m JOIN PM_StockBatchItems i ON i.StockItemID = m.StockItemID JOIN PM_StockBatch b ON b.StockBatchID = i.StockBatchID WHERE b.Barcode = @p0 AND m.MovementSource = 14", strBarcode)))
            Assert.False(CBool(ProcurementFixture.Scalar("SELECT Closed FROM PM_StockBatch WHERE Barcode = @p0", strBarcode)))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Accepts a pallet of boxes on frmProductionOut and checks the output row written for it.
        ''' </summary>
        <Fact>
        Public Sub ProductionOut_AcceptedPalletIsBookedWithItsBarcodeAndNetWeight()
            Dim d As New ProductionData()
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Dim labelOf As Integer
            Ui.Run(Sub(ui)
                       ui.Answer = Function(dlg)
                                       ' The accept dialog is matched by its form name or its type
                                       ' name.
                                       If dlg.Name <> "frmProductionAccept" AndAlso dlg.GetType().Name <> "frmProductionAccept" Then Return False
                                       ' The dialog's OutputID is kept so the test can check that
                                       ' it refers to the same output row that was saved.
                                       labelOf = CType(dlg, Lanvalor.TT.StockControl.frmProductionAccept).OutputID
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = ProductionData.Open("frmProductionOut")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       ' The site's only line is chosen and its started job shown.
                       Assert.Equal(d.Line, ProductionData.Combo(f, "cboLine").ID)
                       Assert.StartsWith(d.Tag & " job", StockData.Ctl(Of TextBox)(f, "txtJobInfo").Text)
                       ProductionData.Pick(f, "cboUnitType", d.Box)
                       ProductionData.Pick(f, "cboPalletType", d.Pallet)
                       ' The unit quantity of 20 matches the box code's DefaultCount of 20.
                       Assert.Equal("20", StockData.Ctl(Of TextBox)(f, "txtQuantity").Text)
                       ProductionData.SetText(f, "txtGrossWeight", "530")
                       ' The net weight is the gross weight less the pallet and the boxes: 530 −
                       ' 20 (the pallet's DefaultWeight) − 20 × 0.5 (the box's DefaultWeight) =
                       ' 500.
                       Assert.Equal("500", StockData.Ctl(Of TextBox)(f, "txtNetWeight").Text)
                       StockData.Click(f, "btnAccept")
                   End Sub)

            Dim o = ProcurementFixture.Table("SELECT * FROM PM_ProductionJobOutput WHERE ProductionJobID = @p0", d.JobID)
            Assert.Equal(1, o.Rows.Count)
            Dim id As Integer = CInt(o.Rows(0)("ProductionOutputID"))
            Assert.Equal(id, labelOf)
            ' The barcode is PRO followed by the output ID padded to nine digits; ID 42, for
            ' example, gives PRO000000042.
            Assert.Equal("PRO" & id.ToString("000000000"), CStr(o.Rows(0)("Barcode")))
            Assert.Equal(1, CInt(o.Rows(0)("OutputType")))
            Assert.Equal(d.Product, CInt(o.Rows(0)("StockCodeID")))
            ' The output is stored at the site, with the production line as its source.
            Assert.Equal(d.Site, CInt(o.Rows(0)("LocationID")))
            Assert.Equal(d.Line, CInt(o.Rows(0)("SourceLocationID")))
            Assert.Equal(20D, CDec(o.Rows(0)("UnitQuantity")))
            Assert.Equal(d.Box, CInt(o.Rows(0)("UnitStockCodeID")))
            Assert.Equal(d.Pallet, CInt(o.Rows(0)("PalletStockCodeID")))
            Assert.Equal(530D, CDec(o.Rows(0)("GrossWeight")))
            Assert.Equal(500D, CDec(o.Rows(0)("NetWeight")))
            ' ItemCount equals the net weight, 500.
            Assert.Equal(500D, CDec(o.Rows(0)("ItemCount")))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' pLineStatus:=1 makes the job line planned rather than started. The test then expects it
        ''' to go to 2 on start, 3 on pause and 5 on stop.
        ''' </summary>
        <Fact>
        Public Sub JobSelect_StartedJobRunsThenPausesAndStopsClosingTheJob()
            Dim d As New ProductionData(pLineStatus:=1)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Dim offered As Boolean
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       ui.Answer = Function(dlg)
                                       If dlg.Name <> "frmProductionJobSelect" Then Return False
                                       Dim g = StockData.Grid(dlg, "flexJobs")
                                       Dim r = RowOf(g, d.JobLineID)
                                       offered = r > 0
                                       ' If the job line is not listed, the dialog is closed so
                                       ' the run cannot hang. offered stays False, which fails the
                                       ' test afterwards.
                                       If Not offered Then dlg.Close() : Return True
                                       g.Select(r, 3)
                                       ' The start click is posted with BeginInvoke, so it runs
                                       ' only after this callback has returned.
                                       dlg.BeginInvoke(Sub() StockData.Ctl(Of Button)(dlg, "btnStart").PerformClick())
                                       Return True
                                   End Function
                       Dim f = ProductionData.Open("frmProductionOut")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       StockData.Click(f, "btnStart")
                       ' Each status is read from the database right after its click.
                       Assert.Equal(2, d.LineStatus())
                       Assert.StartsWith(d.Tag & " job", StockData.Ctl(Of TextBox)(f, "txtJobInfo").Text)
                       StockData.Click(f, "btnPause")
                       Assert.Equal(3, d.LineStatus())
                       StockData.Click(f, "btnStop")
                   End Sub)

            Assert.True(offered)
            Assert.Equal(5, d.LineStatus())
            ' Stopping the line must write its FinishTime.
            Assert.False(IsDBNull(ProcurementFixture.Scalar("SELECT FinishTime FROM PM_ProductionJobLine WHERE ProductionLineID = @p0", d.JobLineID)))
            ' Its only line closed, the job is complete.
            Assert.Equal(3, CInt(ProcurementFixture.Scalar("SELECT JobStatus FROM PM_ProductionJob WHERE ProductionJobID = @p0", d.JobID)))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Deletes a final output from the previous-output list and checks that the stock batch
        ''' made for it goes with it.
        ''' </summary>
        <Fact>
        Public Sub PreviousOutput_DeletedOutputLeavesStockWithItsBatch()
            Dim d As New ProductionData()
            Dim output = d.Output(1, 20, 500, 500)
            ' Output sets the barcode to Tag & "O" & ID. The batch built here shares that barcode,
            ' and its movement (source 5) names the output.
            Dim strBarcode = d.Tag & "O" & output
            Dim batch = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (LocationID, Barcode, UserID) VALUES (@p0, @p1, 1)", d.Site, strBarcode)
            Dim item = ProcurementFixture.Insert("INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID) VALUES (@p0, @p1)", batch, d.Product)
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, MovementSourceID, Quantity, NetWeight) VALUES (@p0, 5, @p1, 500, 500)", item, output)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Dim listed As Boolean
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       ui.Answer = Function(dlg)
                                       ' Only the first frmPreviousOutput is handled. Once listed
                                       ' is True, the callback returns False for that form.
                                       If dlg.Name <> "frmPreviousOutput" OrElse listed Then Return False
                                       Dim g = StockData.Grid(dlg, "flexLabels")
                                       Dim r = RowOf(g, output)
                                       listed = r > 0
                                       If Not listed Then dlg.Close() : Return True
                                       g.Select(r, 1)
                                       ' Clicked outside the timer's tick, so the confirmation box it asks gets answered.
                                       dlg.BeginInvoke(Sub()
                                                           StockData.Ctl(Of Button)(dlg, "btnDelete").PerformClick()
                                                           ' The dialog is closed after the delete so that
                                                           ' Ui.Run can end.
                                                           dlg.Close()
                                                       End Sub)
                                       Return True
                                   End Function
                       Dim f = ProductionData.Open("frmProductionOut")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       StockData.Click(f, "btnReprint")
                   End Sub)

            Assert.True(listed)
            ' The delete must mark both the output and its batch RecordStatus 201, and bring the
            ' batch's stock to 0.
            Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_ProductionJobOutput WHERE ProductionOutputID = @p0", output)))
            Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_StockBatch WHERE StockBatchID = @p0", batch)))
            Assert.Equal(0D, CDec(ProcurementFixture.Scalar("SELECT IFNULL(SUM(TotalQuantity), 0) FROM VW_StockItems WHERE StockBatchID = @p0", batch)))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Records waste on frmProductionWaste, checks its barcode and then deletes it from the
        ''' same screen.
        ''' </summary>
        <Fact>
        Public Sub ProductionWaste_RecordedWasteGetsAWasteBarcodeAndCanBeDeleted()
            Dim d As New ProductionData()
            ' The waste code uses stock type 99 with NonStock 0.
            Dim waste = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, NonStock) VALUES (99, @p0, 'Peelings', 0)", d.Tag & "W")
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       ui.Answer = Function(dlg)
                                       ' The accept dialog that follows btnAccept is closed
                                       ' without being read.
                                       If dlg.GetType().Name <> "frmProductionAccept" Then Return False
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = ProductionData.Open("frmProductionWaste")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       ProductionData.Pick(f, "cboJob", d.JobID)
                       ProductionData.Pick(f, "cboLine", d.Line)
                       ProductionData.Pick(f, "cboStockCode", waste)
                       ProductionData.SetText(f, "txtGrossWeight", "12.5")
                       ProductionData.SetText(f, "txtNetWeight", "12.5")
                       StockData.Click(f, "btnAccept")
                       Dim g = StockData.Grid(f, "flexPrevious")
                       Dim id = CInt(ProcurementFixture.Scalar("SELECT ProductionOutputID FROM PM_ProductionJobOutput WHERE ProductionJobID = @p0", d.JobID))
                       ' The waste barcode is WST followed by the output ID in nine digits.
                       Assert.Equal("WST" & id.ToString("000000000"), CStr(ProcurementFixture.Scalar("SELECT Barcode FROM PM_ProductionJobOutput WHERE ProductionOutputID = @p0", id)))
                       Dim r = RowOf(g, id)
                       Assert.True(r > 0, "the waste is listed")
                       g.Select(r, 1)
                       StockData.Click(f, "btnDelete")
                       ' RowOf returns -1 once the row has gone from the grid.
                       Assert.Equal(-1, RowOf(g, id))
                   End Sub)

            Dim o = ProcurementFixture.Table("SELECT * FROM PM_ProductionJobOutput WHERE ProductionJobID = @p0", d.JobID)
            ' The deleted waste stays in the table, with RecordStatus 201. Its ItemCount equals
            ' the 12.5 net weight.
            Assert.Equal(1, o.Rows.Count)
            Assert.Equal(99, CInt(o.Rows(0)("OutputType")))
            Assert.Equal(waste, CInt(o.Rows(0)("StockCodeID")))
            Assert.Equal(12.5D, CDec(o.Rows(0)("NetWeight")))
            Assert.Equal(12.5D, CDec(o.Rows(0)("ItemCount")))
            Assert.Equal(d.Line, CInt(o.Rows(0)("SourceLocationID")))
            Assert.Equal(201, CInt(o.Rows(0)("RecordStatus")))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

        ''' <summary>
        ''' Ties a batch to a field through supplier, farm and cropping. It books the batch in,
        ''' records an output, then runs the field production and cropping packout reports.
        ''' </summary>
        <Fact>
        Public Sub PrintFieldProduction_FieldProductionAndPackoutOfTheSuppliersField()
            Dim d As New ProductionData()
            Dim farmer = ProcurementFixture.Insert("INSERT INTO CW_Farmer (FarmerName) VALUES (@p0)", d.Tag & " farmer")
            Dim farm = ProcurementFixture.Insert("INSERT INTO CW_Farm (PMFarmerID, FarmName) VALUES (@p0, @p1)", farmer, d.Tag & " farm")
            ' Linking the test supplier to the farm lets the supplier lead to the field.
            ProcurementFixture.Exec("UPDATE PM_Supplier SET PMFarmID = @p0 WHERE SupplierID = @p1", farm, d.SupplierID)
            Dim field = ProcurementFixture.Insert("INSERT INTO CW_Field (PMFarmerID, PMFarmID, FieldName) VALUES (@p0, @p1, @p2)", farmer, farm, d.Tag & " field")
            Dim guid As String = System.Guid.NewGuid().ToString()
            ProcurementFixture.Exec("INSERT INTO CW_FieldCropping (PMFieldCroppingGUID, PMFieldID, CropCode) VALUES (@p0, @p1, NULL)", guid, field)
            Dim strBarcode = d.Batch(100, 1000)
            ' The goods intake carries the batch barcode and the cropping GUID, which ties the raw
            ' batch to the field cropping.
            ProcurementFixture.Exec("INSERT INTO PM_GoodsIntake (Barcode, SupplierID, StockCodeID, PMFieldCroppingGUID, ItemCount, NetWeight, DateArrived) VALUES (@p0, @p1, @p2, @p3, 100, 1000, @p4)",
                                    strBarcode, d.SupplierID, d.Raw, guid, Date.Now)
            d.BookIn(strBarcode, 100, 1000)
            ' An output of 800 is recorded from the 1000 booked in.
            d.Output(1, 20, 800, 800)
            Dim logStart = ProcurementFixture.ErrorLogLength()
            Ui.Run(Sub(ui)
                       Dim f = ProductionData.Open("frmPrintFieldProduction")
                       ProductionData.Pick(f, "cboSupplier", d.SupplierID)
                       ProductionData.Pick(f, "cboField", field)
                       StockData.Ctl(Of RadioButton)(f, "radFieldProduction").Checked = True
                       StockData.Click(f, "btnPreview")
                       StockData.AssertReportShown(ui)
                       ' Each report is expected to give 1 for this user over the past seven days
                       ' up to tomorrow.
                       Assert.Equal(1, RenderReport("rptFieldProduction", "RPT_FieldProduction_Intake", "@UserID", UserGlobals.gUserID, "@DateFrom", Date.Today.AddDays(-7), "@DateTo", Date.Today.AddDays(1)))
                       Assert.Equal(1, RenderReport("rptFieldProductionSub", "RPT_FieldProduction_Output", "@UserID", UserGlobals.gUserID, "@DateFrom", Date.Today.AddDays(-7), "@DateTo", Date.Today.AddDays(1)))

                       ' Opened again from the menu (which first closes the open screens), for the packout.
                       SystemGlobals.Forms.CloseAll()
                       ' The captured messages are cleared so that messages from the first preview
                       ' cannot satisfy the second AssertReportShown.
                       ui.Messages.Clear()
                       f = ProductionData.Open("frmPrintFieldProduction")
                       ProductionData.Pick(f, "cboSupplier", d.SupplierID)
                       ProductionData.Pick(f, "cboField", field)
                       StockData.Ctl(Of RadioButton)(f, "radCroppingPackout").Checked = True
                       StockData.Click(f, "btnPreview")
                       StockData.AssertReportShown(ui)
                       ' TEMP_Selected must hold only the chosen field's ID for the user, so the
                       ' concatenation equals that single ID.
                       Assert.Equal(CStr(field), CStr(ProcurementFixture.Scalar("SELECT GROUP_CONCAT(SelectedID) FROM TEMP_Selected WHERE UserID = @p0", UserGlobals.gUserID)))
                       Assert.Equal(1, RenderReport("rptCroppingPackout", "RPT_CroppingPackout", "@UserID", UserGlobals.gUserID, "@DateFrom", Date.Today.AddDays(-7), "@DateTo", Date.Today.AddDays(1)))
                   End Sub)

            ' 800 kg produced from the field's 1000 kg: 80 % packout.
            Dim p = ProcurementFixture.Table("EXEC RPT_CroppingPackout @p0, @p1, @p2", UserGlobals.gUserID, Date.Today.AddDays(-7), Date.Today.AddDays(1))
            ' The procedure is called directly with the same user and dates, and the first row's
            ' Packout column is read.
            Assert.Equal(80D, CDec(p.Rows(0)("Packout")))
            Assert.Equal("", ProductionErrors(logStart))
        End Sub

    End Class

End Namespace
