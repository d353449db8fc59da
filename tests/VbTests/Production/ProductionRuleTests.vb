Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports VbTests.StockControl
Imports Xunit

Namespace Production

    ''' <summary>
    ''' The rules the production jobs rest on, through the screens: stock going into production against its batch,
    ''' output against what went in (batch production sites) and the yield, and the planner's job rules.
    ''' </summary>
    Public Class ProductionRuleTests

        ' ---------------------------------------------------------------- production in against stock batches

        ''' <summary>Opens production in on the job and its line, in list mode.</summary>
        Private Shared Function OpenIn(ByVal d As ProductionData) As Form
            ' The barcode box is unticked so the tests choose the batch through cboStockItem
            ' instead of scanning it. The site, job and line are then picked in turn, so the stock
            ' item list belongs to that job line.
            Dim f = ProductionData.Open("frmProductionIn")
            StockData.Ctl(Of CheckBox)(f, "chkBarcoded").Checked = False
            ProductionData.Pick(f, "cboLocation", d.Site)
            ProductionData.Pick(f, "cboProductionJob", d.JobID)
            ProductionData.Pick(f, "cboLine", d.Line)
            Return f
        End Function

        ''' <summary>
        ''' A batch of 100 units weighing 250 is made, and all 100 units are typed in and logged.
        ''' Both the quantity and the weight of the raw item on that barcode must reach zero, and
        ''' the batch row must be marked Closed.
        ''' </summary>
        <Fact>
        Public Sub ProductionIn_TakingAllOfAnItemClosesItsBatch()
            Dim d As New ProductionData()
            Dim strBarcode = d.Batch(100, 250)
            Ui.Run(Sub(ui)
                       Dim f = OpenIn(d)
                       ProductionData.Pick(f, "cboStockItem", d.BatchID(strBarcode))
                       ' Row 2, column 3 of flexUnits is the cell these tests type the booked
                       ' quantity into; TypeAt throws if that cell cannot be edited.
                       TypeAt(StockData.Grid(f, "flexUnits"), 2, 3, "100")
                       StockData.Click(f, "btnLogProduction")
                   End Sub)
            ' Taking the whole count must clear the weight as well, not only the units.
            Assert.Equal(0D, d.Quantity(strBarcode, d.Raw))
            Assert.Equal(0D, d.Weight(strBarcode, d.Raw))
            Assert.True(CBool(ProcurementFixture.Scalar("SELECT Closed FROM PM_StockBatch WHERE Barcode = @p0", strBarcode)))
        End Sub

        ''' <summary>
        ''' The batch is made with QA status 1. Picking it must show MSG_0037 and leave the units
        ''' grid with no rows.
        ''' </summary>
        <Fact>
        Public Sub ProductionIn_BatchNotPassedByQAIsRefused()
            Dim d As New ProductionData()
            Dim strBarcode = d.Batch(100, 250, pQAStatus:=1)
            Ui.Run(Sub(ui)
                       Dim f = OpenIn(d)
                       ProductionData.Pick(f, "cboStockItem", d.BatchID(strBarcode))
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0037"), ui.Messages)
                       Assert.Equal(0, StockData.Grid(f, "flexUnits").Rows.Count)
                       ' Logging is clicked anyway, so the checks below show that an empty grid
                       ' writes no job input row and leaves all 100 units in stock.
                       StockData.Click(f, "btnLogProduction")
                   End Sub)
            Assert.Equal(0L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_ProductionJobInput WHERE ProductionJobID = @p0", d.JobID)))
            Assert.Equal(100D, d.Quantity(strBarcode, d.Raw))
        End Sub

        <Fact>
        Public Sub ProductionIn_ScannedBatchOfAnotherStockCodeThanTheJobsIsRefused()
            Dim d As New ProductionData()
            Dim strBarcode = d.Batch(100, 250)
            ' A second stock code is built from the test's tag, and the batch's items are moved
            ' onto it. The scanned barcode then no longer matches the job's stock code.
            Dim other = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description) VALUES (1, @p0, 'Raw onions')", d.Tag & "X")
            ProcurementFixture.Exec("UPDATE PM_StockBatchItems i JOIN PM_StockBatch b ON b.StockBatchID = i.StockBatchID SET i.StockCodeID = @p0 WHERE b.Barcode = @p1", other, strBarcode)
            Ui.Run(Sub(ui)
                       Dim f = OpenIn(d)
                       Try
                           StockData.Ctl(Of CheckBox)(f, "chkBarcoded").Checked = True
                           StockData.Scan(f, "txtBarcode", strBarcode)
                           ' The refusal is MSG_0069, and nothing is loaded into the units grid.
                           Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0069"), ui.Messages)
                           Assert.Equal(0, StockData.Grid(f, "flexUnits").Rows.Count)
                       Finally
                           ' The mode is kept in the workstation settings.
                           StockData.Ctl(Of CheckBox)(f, "chkBarcoded").Checked = False
                       End Try
                   End Sub)
        End Sub

        ''' <summary>
        ''' The first batch is booked in whole and closed. The second batch is loaded with 40 units
        ''' typed in, and 30 units of the earlier booking are then returned through the return
        ''' dialog. The final log must still book the 40 units of the loaded batch.
        ''' </summary>
        <Fact>
        Public Sub ProductionIn_ReturnFromAnotherBatchKeepsTheLoadedBatchToBook()
            Dim d As New ProductionData()
            Dim strReturned = d.Batch(100, 250)
            d.BookIn(strReturned, 100, 250)
            ' Closed is set by hand so the returned batch is in the state that taking all of it
            ' through the screen leaves it in, as the first test shows.
            ProcurementFixture.Exec("UPDATE PM_StockBatch SET Closed = 1 WHERE Barcode = @p0", strReturned)
            Dim strBarcode = d.Batch(100, 250)
            Ui.Run(Sub(ui)
                       ' In the return dialog, 30 is typed into row 2, column 3 and confirmed; any
                       ' other dialog that opens is simply closed.
                       ui.Answer = Function(dlg)
                                       If dlg.Name = "frmReturnDialog" Then
                                           TypeAt(StockData.Grid(dlg, "flexUnits"), 2, 3, "30")
                                           StockData.Ctl(Of Button)(dlg, "btnConfirm").PerformClick()
                                           Return True
                                       End If
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = OpenIn(d)
                       ProductionData.Pick(f, "cboStockItem", d.BatchID(strBarcode))
                       TypeAt(StockData.Grid(f, "flexUnits"), 2, 3, "40")
                       ' The earlier booking of the other batch is partly returned, then the loaded batch is booked.
                       StockData.ClickRow(StockData.Grid(f, "flexInfo"), 1)
                       StockData.Click(f, "btnReturnProduct")
                       StockData.Click(f, "btnLogProduction")
                       ' MSG_0052 confirms the booking after the return.
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0052"), ui.Messages)
                   End Sub)
            ' The returned batch goes from 0 back to 30, and the loaded batch goes from 100 to 100
            ' − 40 = 60. This shows the return did not replace the batch waiting to be booked.
            Assert.Equal(30D, d.Quantity(strReturned, d.Raw))
            Assert.Equal(60D, d.Quantity(strBarcode, d.Raw))
        End Sub

        ' ---------------------------------------------------------------- output against input, and the yield

        ''' <summary>Opens production out on the site, its line and started job, and enters a pallet of this net weight.</summary>
        Private Shared Function OpenOut(ByVal d As ProductionData, ByVal pNet As Integer) As Form
            ' The gross weight is typed as net + 30, so OpenOut(d, 500) enters 530. The booked
            ' NetWeight check below shows that the screen books 500 net from that with these unit
            ' and pallet types.
            Dim f = ProductionData.Open("frmProductionOut")
            ProductionData.Pick(f, "cboLocation", d.Site)
            ProductionData.Pick(f, "cboUnitType", d.Box)
            ProductionData.Pick(f, "cboPalletType", d.Pallet)
            ProductionData.SetText(f, "txtGrossWeight", CStr(pNet + 30))
            Return f
        End Function

        ''' <summary>
        ''' Picking the site once and then closing every form makes the reopened screen come back on
        ''' that site. It must also select the unit type of the started job line and show a quantity
        ''' of 20.
        ''' </summary>
        <Fact>
        Public Sub ProductionOut_ReopenedOnTheLastSiteSelectsTheStartedJobsUnit()
            Dim d As New ProductionData()
            Ui.Run(Sub(ui)
                       ProductionData.Pick(ProductionData.Open("frmProductionOut"), "cboLocation", d.Site)
                       ' Opened again from the menu, the screen comes back on the site used last.
                       SystemGlobals.Forms.CloseAll()
                       Dim f = ProductionData.Open("frmProductionOut")
                       Assert.Equal(d.Site, ProductionData.Combo(f, "cboLocation").ID)
                       Assert.Equal(d.Box, ProductionData.Combo(f, "cboUnitType").ID)
                       Assert.Equal("20", StockData.Ctl(Of TextBox)(f, "txtQuantity").Text)
                   End Sub)
        End Sub

        <Fact>
        Public Sub ProductionOut_ReopenedOnTheLastSiteWithoutAStartedJobCannotAccept()
            ' These tests use line status 1 for a planned line and 2 for a started one. With only
            ' a planned line, the screen reopens on the site but keeps Accept disabled.
            Dim d As New ProductionData(pLineStatus:=1)
            Ui.Run(Sub(ui)
                       ProductionData.Pick(ProductionData.Open("frmProductionOut"), "cboLocation", d.Site)
                       SystemGlobals.Forms.CloseAll()
                       Dim f = ProductionData.Open("frmProductionOut")
                       Assert.Equal(d.Site, ProductionData.Combo(f, "cboLocation").ID)
                       Assert.False(StockData.Ctl(Of Button)(f, "btnAccept").Enabled)
                   End Sub)
        End Sub

        <Fact>
        Public Sub ProductionOut_OutputBeyondTheWeightBookedInIsAskedAndNoStopsIt()
            ' On a batch production site, 40 of the 100 units (240 of 600 kg) are booked in. A 500
            ' kg pallet is over what went in, so the screen asks a question showing "IN = 240
            ' Kgs", and answering No books nothing.
            Dim d As New ProductionData(pBatchProduction:=True)
            Dim strBarcode = d.Batch(100, 600)
            d.BookIn(strBarcode, 40, 240)
            Ui.Run(Sub(ui)
                       ' No answers the over-weight question. The accept dialog is closed whenever
                       ' it appears, and other dialogs are left to the harness.
                       ui.MessageBoxResult = DialogResult.No
                       ui.Answer = Function(dlg)
                                       If dlg.GetType().Name <> "frmProductionAccept" Then Return False
                                       dlg.Close()
                                       Return True
                                   End Function
                       Dim f = OpenOut(d, 500)
                       StockData.Click(f, "btnAccept")
                       ' 500 kg out against 240 kg in: asked, and No books nothing.
                       Assert.Contains(ui.Messages, Function(m) m.Contains("IN = 240 Kgs"))
                       Assert.Equal(0L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_ProductionJobOutput WHERE ProductionJobID = @p0", d.JobID)))

                       ' With the rest of the batch booked in (600 kg), the same pallet goes through unasked.
                       d.BookIn(strBarcode, 60, 360)
                       ' The messages are cleared so the assertion sees only the second accept,
                       ' and the screen is opened again to enter a fresh 500 kg pallet.
                       ui.Messages.Clear()
                       f = OpenOut(d, 500)
                       StockData.Click(f, "btnAccept")
                       Assert.DoesNotContain(ui.Messages, Function(m) m.Contains("Kgs"))
                   End Sub)
            ' A total of 500 proves that only the second pallet was booked. RecordStatus < 201
            ' leaves out rows in the status that deleting gives, as the planner test shows.
            Assert.Equal(500D, CDec(ProcurementFixture.Scalar("SELECT SUM(NetWeight) FROM PM_ProductionJobOutput WHERE ProductionJobID = @p0 AND RecordStatus < 201", d.JobID)))
        End Sub

        ''' <summary>
        ''' Input is booked in full, but there is no output. Stopping the line, even with Yes
        ''' answered, must show MSG_0070 and leave the line at status 2 and the job at status 1.
        ''' </summary>
        <Fact>
        Public Sub ProductionOut_BatchLineWithoutOutputCannotBeClosed()
            Dim d As New ProductionData(pBatchProduction:=True)
            d.BookIn(d.Batch(100, 600), 100, 600)
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = ProductionData.Open("frmProductionOut")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       StockData.Click(f, "btnStop")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0070"), ui.Messages)
                   End Sub)
            Assert.Equal(2, d.LineStatus())
            Assert.Equal(1, CInt(ProcurementFixture.Scalar("SELECT JobStatus FROM PM_ProductionJob WHERE ProductionJobID = @p0", d.JobID)))
        End Sub

        <Fact>
        Public Sub ProductionOut_LineInfoGivesTheYieldOfWhatWentInLessReturns()
            Dim d As New ProductionData()
            d.BookIn(d.Batch(100, 1000), 100, 1000)
            ' The test writes 720 of output, 100 of the raw item under type 2 and 50 of it under
            ' type 99. The info grid must report these as out, returned and waste.
            d.Output(1, 20, 720, 720)
            d.Output(2, 0, 100, 100, d.Raw)
            d.Output(99, 0, 50, 50, d.Raw)
            Dim info As New Dictionary(Of String, Object)
            Ui.Run(Sub(ui)
                       Dim f = ProductionData.Open("frmProductionOut")
                       ProductionData.Pick(f, "cboLocation", d.Site)
                       Dim g = StockData.Grid(f, "flexInfo")
                       ' The info grid has one row per column of QRY_ProductionLineInfo, with the
                       ' value in column 1. Row i is therefore named by the procedure's i-th
                       ' column, and the row count check confirms that layout.
                       Dim cmd As New SqlClient.SqlCommand("QRY_ProductionLineInfo", SystemGlobals.PMdb.cnn) With {.CommandType = CommandType.StoredProcedure}
                       cmd.Parameters.AddWithValue("@ProductionLineID", d.JobLineID)
                       Dim names = SystemFunctions.OpenDataTable(cmd).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList()
                       Assert.Equal(names.Count, g.Rows.Count)
                       For i As Integer = 0 To names.Count - 1
                           info(names(i)) = g(i, 1)
                       Next
                   End Sub)
            Assert.Equal(1000D, CDec(info("QuantityIn")))
            Assert.Equal(720D, CDec(info("QuantityOut")))
            Assert.Equal(100D, CDec(info("QuantityReturned")))
            Assert.Equal(50D, CDec(info("QuantityWaste")))
            ' 720 kg made from the 900 kg that stayed in: 80 %.
            Assert.Equal(80D, CDec(info("Yield")))
        End Sub

        ' ---------------------------------------------------------------- the planner's job rules

        <Fact>
        Public Sub ProductionJobs_JobWithAStartedLineIsNotDeletedButAPlannedOneIs()
            ' Deleting the job whose line has started must show MSG_0081, and the job keeps
            ' RecordStatus 2. The planned job must drop out of the list and end with RecordStatus
            ' 201.
            Dim started As New ProductionData(pLineStatus:=2)
            Dim planned As New ProductionData(pLineStatus:=1)
            Ui.Run(Sub(ui)
                       ui.MessageBoxResult = DialogResult.Yes
                       Dim f = ProductionData.Open("frmProductionJobs")
                       Dim prev = StockData.Grid(f, "flexPrevious")
                       StockData.ClickRow(prev, RowOf(prev, started.JobID))
                       ProductionData.Tool(f, "tbtnDelete")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0081"), ui.Messages)
                       StockData.ClickRow(prev, RowOf(prev, planned.JobID))
                       ProductionData.Tool(f, "tbtnDelete")
                       ' RowOf returns −1 once no data row holds the job's ID in column 0.
                       Assert.Equal(-1, RowOf(prev, planned.JobID))
                   End Sub)
            Assert.Equal(2, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_ProductionJob WHERE ProductionJobID = @p0", started.JobID)))
            Assert.Equal(201, CInt(ProcurementFixture.Scalar("SELECT RecordStatus FROM PM_ProductionJob WHERE ProductionJobID = @p0", planned.JobID)))
        End Sub

        <Fact>
        Public Sub ProductionJobs_StartBeforeTheAllowedDaysIsRefused()
            Dim d As New ProductionData()
            Dim strRef As String = d.Tag & " old"
            ' MinProductionDateDays (option 81) = 5; the option is shared, so it is put back.
            ProcurementFixture.Exec("UPDATE APP_Config SET OptionValue = '5' WHERE OptionID = 81")
            Try
                Ui.Run(Sub(ui)
                           Dim f = ProductionData.Open("frmProductionJobs")
                           ProductionData.Pick(f, "cboLocation", d.Site)
                           ProductionData.SetText(f, "txtJobRef", strRef)
                           ' Six days back is one day beyond the five allowed. Saving must show
                           ' MSG_0165, and no job with this reference may be written.
                           StockData.Ctl(Of DateTimePicker)(f, "dtpStart").Value = Date.Today.AddDays(-6)
                           ProductionData.Tool(f, "tbtnSave")
                           Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0165"), ui.Messages)
                       End Sub)
            Finally
                ' Finally resets the option even when an assertion inside Ui.Run fails.
                ProcurementFixture.Exec("UPDATE APP_Config SET OptionValue = NULL WHERE OptionID = 81")
            End Try
            Assert.Equal(0L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_ProductionJob WHERE JobRef = @p0", strRef)))
        End Sub

        <Fact>
        Public Sub ProductionJobs_SavedJobKeepsItsEmptyDepotAndDisplayUntilDates()
            ' An existing job is saved unchanged and confirmed with MSG_0052. Its DepotDate and
            ' DUDate must stay NULL instead of being filled with a date.
            Dim d As New ProductionData()
            Ui.Run(Sub(ui)
                       Dim f = ProductionData.Open("frmProductionJobs")
                       Dim prev = StockData.Grid(f, "flexPrevious")
                       StockData.ClickRow(prev, RowOf(prev, d.JobID))
                       ProductionData.Tool(f, "tbtnSave")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0052"), ui.Messages)
                   End Sub)
            Dim job = ProcurementFixture.Table("SELECT DepotDate, DUDate FROM PM_ProductionJob WHERE ProductionJobID = @p0", d.JobID)
            Assert.Equal(DBNull.Value, job.Rows(0)("DepotDate"))
            Assert.Equal(DBNull.Value, job.Rows(0)("DUDate"))
        End Sub

        <Fact>
        Public Sub ProductionJobs_ListFilterLeavesTheOpenJobsStatus()
            Dim d As New ProductionData()
            Ui.Run(Sub(ui)
                       Dim f = ProductionData.Open("frmProductionJobs")
                       Dim prev = StockData.Grid(f, "flexPrevious")
                       StockData.ClickRow(prev, RowOf(prev, d.JobID))
                       ' cboShowStatus only filters the list of jobs. Saving after changing it
                       ' must leave the selected job's JobStatus at 1.
                       ProductionData.Pick(f, "cboShowStatus", 2)
                       ProductionData.Tool(f, "tbtnSave")
                   End Sub)
            Assert.Equal(1, CInt(ProcurementFixture.Scalar("SELECT JobStatus FROM PM_ProductionJob WHERE ProductionJobID = @p0", d.JobID)))
        End Sub

        <Fact>
        Public Sub TraceDateCodes_ProductionAndHarvestDatesBothGetTheirCode()
            Dim d As New ProductionData()
            ' The line date is placed 400 to 3399 days ahead, so it is unlikely to meet trace
            ' codes left by earlier runs. The harvest date falls on the next day.
            Dim dayLine As Date = Date.Today.AddDays(400 + New Random().Next(3000))
            Dim dayHarvest As Date = dayLine.AddDays(1)
            ProcurementFixture.Exec("UPDATE PM_ProductionJobLine SET StartTime = @p1 WHERE ProductionLineID = @p0", d.JobLineID, dayLine)
            ProcurementFixture.Exec("INSERT INTO PM_HarvestAllocation (ConsignmentItemID, HarvestDate, RecordStatus) VALUES (0, @p0, 1)", dayHarvest)
            Ui.Run(Sub(ui)
                       ' The planner's save fills the production dates; procurement asks for the harvest dates.
                       Dim f = ProductionData.Open("frmProductionJobs")
                       Dim prev = StockData.Grid(f, "flexPrevious")
                       StockData.ClickRow(prev, RowOf(prev, d.JobID))
                       ProductionData.Tool(f, "tbtnSave")
                   End Sub)
            Dim code = Function(day As Date) ProcurementFixture.Scalar("SELECT GROUP_CONCAT(TraceCode) FROM PM_TraceDateCodes WHERE TraceDate = @p0 AND RecordStatus < 201", day)
            ' A code is the last digit of the year followed by the three-digit day of the year.
            ' For example, 15 March 2031 gives 1 and 074, so the code is "1074". The equality also
            ' expects exactly one code for the date.
            Assert.Equal((dayLine.Year Mod 10).ToString & dayLine.DayOfYear.ToString("000"), CStr(code(dayLine)))
            ' The planner's save gives the harvest date no code; only APP_FillTraceDateCodes, run
            ' with 1 and 0, gives it one.
            Assert.True(IsDBNull(code(dayHarvest)))
            ProcurementFixture.Exec("EXEC APP_FillTraceDateCodes @p0, @p1", 1, 0)
            Assert.Equal((dayHarvest.Year Mod 10).ToString & dayHarvest.DayOfYear.ToString("000"), CStr(code(dayHarvest)))
        End Sub

    End Class

End Namespace
