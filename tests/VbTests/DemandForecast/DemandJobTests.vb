Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports RentaRio
Imports Xunit
Imports DemandForecast.DemandScreens

Namespace DemandForecast

    ''' <summary>
    ''' One test per Demand Forecast job, each through the screen T&amp;T Office opens for it (menu rows 5001-5007, Lanvalor.TT.Common's Forms.Show).
    ''' </summary>
    Public Class DemandJobTests

        ''' <summary>
        ''' Seeds three demand lines for one customer and stock code, two in the current
        ''' Monday-based week and one in the next, then fills the forecast view and checks that the
        ''' customer's row sums each week into its own column.
        ''' </summary>
        <Fact>
        Public Sub ViewDemandForecast_ShowsEachCustomersWeeklyTotals()
            ' The Using block disposes the DemandData fixture when the test ends, whether the
            ' assertions pass or throw. Every record the test needs is created through it, with
            ' names built by Unique so the by-name choices on the screen select this test's
            ' records.
            Using d As New DemandData
                Dim strCustomer As String = Unique("DF view customer")
                Dim intCustomer As Integer = d.Customer(strCustomer)
                Dim intStock As Integer = d.StockCode(Unique("DFV"), "View test leeks", 1)
                ' Monday(Today) anchors every date to the start of the current week, so the day
                ' offsets below land on fixed weekdays whatever day the test runs.
                Dim datWeek As Date = Monday(Today)
                ' Tuesday (Monday + 1, 120) and Thursday (Monday + 3, 30) share a week, so the
                ' view must show 120 + 30 = 150 for it; Monday + 8 is the following Tuesday and
                ' stands alone in the next week.
                d.Demand(intCustomer, intStock, datWeek.AddDays(1), 120)
                d.Demand(intCustomer, intStock, datWeek.AddDays(3), 30)
                d.Demand(intCustomer, intStock, datWeek.AddDays(8), 80)

                ' All screen work runs inside the lambda given to Answer along with the strings
                ' "Yes" and "OK". The Try/Finally closes the form even when an assertion fails, so
                ' the screen is not left open.
                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmViewDemandForecast")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelect"), strCustomer)
                               ' No real click happens, so Raise calls the form's btnFill_Click
                               ' handler by name with the button as sender, after the customer has
                               ' been chosen.
                               Raise(frm, "btnFill_Click", Ctl(Of Control)(frm, "btnFill"), EventArgs.Empty)

                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexDemand")
                               ' Column 0 holds the customer ID. FindRow gives -1 when no data row
                               ' matches, so r > 0 is the check that a row exists at all.
                               Dim r As Integer = FindRow(grid, 0, intCustomer)
                               Assert.True(r > 0, "no row for the customer")
                               ' Column 2 of the same row holds the stock code ID the demand was
                               ' entered against.
                               Assert.Equal(intStock, CInt(grid.GetData(r, 2)))
                               ' The 'from' week is this week, in column 4; next week follows.
                               Assert.Equal("150.00", grid.GetData(r, 4))
                               ' The following Tuesday's 80 is the only demand in next week, so
                               ' column 5 shows it alone; the two-decimal text format is part of
                               ' what is checked.
                               Assert.Equal("80.00", grid.GetData(r, 5))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Opens the customer week screen, types a quantity and then a unit count for this week,
        ''' and checks that both edits end in one demand record with its dates, plus a pending MRP
        ''' request from this week's Monday.
        ''' </summary>
        <Fact>
        Public Sub CustomerWeeklyDemand_EditSavesTheWeekAndAsksForMRP()
            Using d As New DemandData
                Dim strCustomer As String = Unique("DF week customer")
                Dim intCustomer As Integer = d.Customer(strCustomer)
                ' The last argument, 12, is the figure the screen converts by: 240 entered as a
                ' quantity shows as 240 / 12 = 20.0 units, and 25 units are saved as 25 x 12 =
                ' 300.
                Dim intStock As Integer = d.StockCode(Unique("DFW"), "Leeks 12x", 3, False, intCustomer, 12)

                Answer(Sub()
                           ' No fill button is raised on this screen: choosing the customer is
                           ' enough for the grid to carry the stock code's row.
                           Dim frm As Form = ShowScreen("frmCustomerAvailabilityWeek")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboCustomer"), strCustomer)
                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexDemand")
                               ' Column 0 of this grid holds the stock code ID, not the customer.
                               Dim r As Integer = FindRow(grid, 0, intStock)
                               Assert.True(r > 0, "no row for the customer's stock code")

                               ' 240 in this week's quantity column (4) gives 20 units of 12.
                               grid(r, 4) = "240"
                               ' Setting a cell from code does not run the grid's edit events, so
                               ' AfterEdit is raised by hand with the edited row and column;
                               ' without it the units column would not be recalculated.
                               Raise(frm, "flexDemand_AfterEdit", grid, New RowColEventArgs(r, 4))
                               Assert.Equal("20.0", grid.GetData(r, 5))
                               ' 25 units write 300 into the same week's record.
                               grid(r, 5) = "25"
                               ' The second edit goes through the units column; the same handler
                               ' turns 25 units back into a quantity of 300 for the week.
                               Raise(frm, "flexDemand_AfterEdit", grid, New RowColEventArgs(r, 5))

                               Dim dt As DataTable = Table("SELECT Quantity, UnitQuantity, DateRequired, CustomerDateRequired FROM PM_DemandForecast WHERE CustomerID = " & intCustomer)
                               ' A single row after two edits shows the second edit updated the
                               ' week's record in place instead of adding another.
                               Assert.Equal(1, dt.Rows.Count)
                               Assert.Equal(300D, CDec(dt.Rows(0)("Quantity")))
                               Assert.Equal(25D, CDec(dt.Rows(0)("UnitQuantity")))
                               ' DateRequired is the week's Monday, while CustomerDateRequired
                               ' falls two days later, on the Wednesday.
                               Assert.Equal(Monday(Today), CDate(dt.Rows(0)("DateRequired")))
                               Assert.Equal(Monday(Today).AddDays(2), CDate(dt.Rows(0)("CustomerDateRequired")))
                               ' The save also leaves an MRP request for the stock code that is
                               ' not yet processed (Processed IS NULL), dated from this week's
                               ' Monday.
                               Assert.Equal(Monday(Today), CDate(TTCore.TTDatabase.Scalar("SELECT DateFrom FROM PM_MRPRequests WHERE Processed IS NULL AND StockCodeID = " & intStock)))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Fills the setup form for a drilled crop, one stock code, one region and harvest weeks 10
        ''' to 12, checks the yield the form derives, then saves and reads back the PM_DemandSetup
        ''' rows.
        ''' </summary>
        <Fact>
        Public Sub DemandSetup_SaveWritesTheCheckedRegionsStockCodesAndWeeks()
            Using d As New DemandData
                Dim strRegion As String = Unique("DF region")
                Dim intRegion As Integer = d.Region(strRegion)
                Dim strCode As String = Unique("DFS")
                Dim intStock As Integer = d.StockCode(strCode, "Setup carrots", 1)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmDemandConfig")
                           Try
                               ' The drilled-crop option is set before the other inputs; the yield
                               ' unit and yield per hectare checked below are asserted under that
                               ' option.
                               Ctl(Of RadioButton)(frm, "radDrilledCrop").Checked = True
                               Dim lst As CheckedListBox = Ctl(Of CheckedListBox)(frm, "lstStockCodes")
                               ' Items are matched on their displayed text, stock code and
                               ' description joined by " - ", and ticked by index; FindIndex
                               ' returns -1 if the text is absent, and SetItemChecked then throws
                               ' an out-of-range error.
                               lst.SetItemChecked(lst.Items.Cast(Of Object).ToList.FindIndex(Function(i) i.ToString = strCode & " - Setup carrots"), True)
                               Dim tv As TreeView = Ctl(Of TreeView)(frm, "tvRegions")
                               ' Single throws unless exactly one top-level region node carries
                               ' the name.
                               tv.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = strRegion).Checked = True
                               Ctl(Of TextBox)(frm, "txtHarvestStart").Text = "10"
                               Ctl(Of TextBox)(frm, "txtHarvestEnd").Text = "12"
                               Ctl(Of TextBox)(frm, "txtCropDuration").Text = "90"
                               Ctl(Of TextBox)(frm, "txtHarvestDuration").Text = "14"
                               ' Harvest percentage 80 enters the yield derivation below as 80%.
                               Ctl(Of TextBox)(frm, "txtHarvestPer").Text = "80"
                               Ctl(Of TextBox)(frm, "txtWastePer").Text = "5"
                               Ctl(Of TextBox)(frm, "txtDrillWidth").Text = "1.5"
                               Ctl(Of TextBox)(frm, "txtYieldPerUnit").Text = "2"
                               ' A drilled crop defaults to kg/m2: 1.5 m x 5000 x 80% x 2 = 12000 per hectare.
                               Assert.Equal("kg/m2", Ctl(Of FlatComboBox)(frm, "cboYieldUnit").Text)
                               ' The derived yield is read back as formatted text, with a
                               ' thousands separator and one decimal.
                               Assert.Equal("12,000.0", Ctl(Of TextBox)(frm, "txtYieldPerHa").Text)

                               ' Save is raised by hand like the fill buttons and writes the
                               ' ticked stock code and region.
                               Raise(frm, "btnSave_Click", Ctl(Of Control)(frm, "btnSave"), EventArgs.Empty)

                               Dim dt As DataTable = Table("SELECT HarvestWeek, CropDuration, DefaultYield, UnitID, WastePer FROM PM_DemandSetup WHERE RegionID = " & intRegion & " AND StockCodeID = " & intStock & " ORDER BY HarvestWeek")
                               ' 53 rows come back for the one region and stock code, one for each
                               ' week of the year; only weeks 10 to 12, the range typed in, carry
                               ' a crop duration, and the rest keep CropDuration null.
                               Assert.Equal(53, dt.Rows.Count)
                               Dim saved = dt.Rows.Cast(Of DataRow).Where(Function(x) Not IsDBNull(x("CropDuration"))).ToList
                               ' ORDER BY HarvestWeek in the query keeps this array comparison in
                               ' week order.
                               Assert.Equal({10, 11, 12}, saved.Select(Function(x) CInt(x("HarvestWeek"))).ToArray)
                               Assert.All(saved, Sub(x)
                                                     ' Each saved week carries the same crop duration and
                                                     ' derived yield: the whole range is filled with one
                                                     ' set of values.
                                                     Assert.Equal(90, CInt(x("CropDuration")))
                                                     Assert.Equal(12000D, CDec(x("DefaultYield")))
                                                     Assert.Equal(10, CInt(x("UnitID")))
                                                 End Sub)
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Copies one region's setup for a stock code onto another region, then edits one copied
        ''' week in the edit grid and checks the change stays on the target region's row.
        ''' </summary>
        <Fact>
        Public Sub DemandSetup_CopyThenEditOneWeekInTheGrid()
            Using d As New DemandData
                Dim strFrom As String = Unique("DF copy from")
                Dim intFrom As Integer = d.Region(strFrom)
                Dim strTo As String = Unique("DF copy to")
                Dim intTo As Integer = d.Region(strTo)
                Dim strCode As String = Unique("DFC")
                Dim strText As String = strCode & " - Copy onions"
                Dim intStock As Integer = d.StockCode(strCode, "Copy onions", 1)
                ' The source region gets harvest week 20 with crop duration 60 and yield 15000,
                ' the values later found on the target region.
                d.Setup(intFrom, intStock, 20, 60, 15000, 3)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmDemandConfig")
                           Try
                               Ctl(Of RadioButton)(frm, "radDrilledCrop").Checked = True
                               Choose(Ctl(Of FlatComboBox)(frm, "cboCopyStockCode"), strText)
                               ' Source stock code and region are chosen in the copy combos; the
                               ' target is given by the ticked stock code and the ticked region
                               ' node.
                               Choose(Ctl(Of FlatComboBox)(frm, "cboCopyRegion"), strFrom)
                               Dim lst As CheckedListBox = Ctl(Of CheckedListBox)(frm, "lstStockCodes")
                               lst.SetItemChecked(lst.Items.Cast(Of Object).ToList.FindIndex(Function(i) i.ToString = strText), True)
                               Ctl(Of TreeView)(frm, "tvRegions").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = strTo).Checked = True

                               Raise(frm, "btnCopy_Click", Ctl(Of Control)(frm, "btnCopy"), EventArgs.Empty)
                               ' The copy gives the target region a full set of 53 week rows, and
                               ' week 20 carries the source's crop duration of 60.
                               Assert.Equal(53, CInt(TTCore.TTDatabase.Scalar("SELECT COUNT(*) FROM PM_DemandSetup WHERE RegionID = " & intTo)))
                               Assert.Equal(60, CInt(TTCore.TTDatabase.Scalar("SELECT CropDuration FROM PM_DemandSetup WHERE RegionID = " & intTo & " AND HarvestWeek = 20")))

                               ' The edit tab lists the copied weeks; a changed cell is saved to its week's row.
                               Ctl(Of TabControl)(frm, "tbcDemand").SelectedIndex = 1
                               ' Stock code then region choose which setup rows the edit grid
                               ' lists.
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelectStockCode"), strText)
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelectRegion"), strTo)
                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexDemandEdit")
                               ' FindRow also takes a column name; here the week number 20 locates
                               ' the row copied from the source.
                               Dim r As Integer = FindRow(grid, "HarvestWeek", 20)
                               Assert.Equal(15000D, CDec(grid.GetData(r, "DefaultYield")))
                               grid(r, "CropDuration") = 75
                               ' RowColEventArgs needs a column index, so the name is turned into
                               ' one through Cols; the handler writes the new value to the
                               ' database at once, as the next query shows.
                               Raise(frm, "flexDemandEdit_AfterEdit", grid, New RowColEventArgs(r, grid.Cols("CropDuration").Index))
                               Assert.Equal(75, CInt(TTCore.TTDatabase.Scalar("SELECT CropDuration FROM PM_DemandSetup WHERE RegionID = " & intTo & " AND HarvestWeek = 20")))
                               ' The source region still holds 60, so the copy made separate rows
                               ' and the edit reached only the target.
                               Assert.Equal(60, CInt(TTCore.TTDatabase.Scalar("SELECT CropDuration FROM PM_DemandSetup WHERE RegionID = " & intFrom & " AND HarvestWeek = 20")))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Sets up harvest weeks 30 and 31 for one region and stock code, fills the growth curve
        ''' and checks the listed drill and harvest dates, the yield text and the summary row the
        ''' chart is built from.
        ''' </summary>
        <Fact>
        Public Sub DemandGrowthCurve_ListsEachHarvestWeeksDrillingAndCharts()
            Using d As New DemandData
                Dim strRegion As String = Unique("DF gc region")
                Dim intRegion As Integer = d.Region(strRegion)
                Dim strCode As String = Unique("DFG")
                Dim intStock As Integer = d.StockCode(strCode, "Curve beans", 1)
                ' Week 30: 90 days from drilling to harvest, yield 20000; week 31 below: 95 days,
                ' yield 22000.
                d.Setup(intRegion, intStock, 30, 90, 20000)
                d.Setup(intRegion, intStock, 31, 95, 22000)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmDemandGrowthCurve")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelectStockCode"), strCode & " - Curve beans")
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelectRegion"), strRegion)
                               Raise(frm, "btnFill_Click", Ctl(Of Control)(frm, "btnFill"), EventArgs.Empty)

                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexGC")
                               ' One fixed row plus a data row for each of the two harvest weeks.
                               Assert.Equal(3, grid.Rows.Count)
                               ' Harvested on the Monday of week 30, drilled 90 days before.
                               Dim datHarvest As Date = DemandData.WeekMonday(30, Today.Year)
                               ' 90 days is 12 weeks and 6 days, so week 30's drilling falls on
                               ' the Tuesday 13 weeks before its harvest Monday.
                               Assert.Equal(datHarvest.AddDays(-90), CDate(grid.GetData(1, "DrillDate")))
                               Assert.Equal(datHarvest, CDate(grid.GetData(1, "HarvestDate")))
                               Assert.Equal(30, CInt(grid.GetData(1, "HarvestWeek")))
                               ' Week 31's yield appears in row 2 with a thousands separator and
                               ' no decimals.
                               Assert.Equal("22,000", grid.GetData(2, "DefaultYield"))
                               ' Both drillings fall in one drill week, charted from 90 to 95 days.
                               Assert.True(Ctl(Of Control)(frm, "btnPrint").Enabled)
                               ' Week 31 is harvested 7 days later but drilled 95 days before,
                               ' that is 88 days before week 30's harvest: the Thursday of the
                               ' same drill week, so the per-user summary holds one row spanning
                               ' 90 to 95 days.
                               Dim dt As DataTable = Table("SELECT MinDays, MaxDays FROM VW_TEMP_DemandGC WHERE UserID = " & UserGlobals.gUserID)
                               Assert.Equal(1, dt.Rows.Count)
                               Assert.Equal(90, CInt(dt.Rows(0)("MinDays")))
                               Assert.Equal(95, CInt(dt.Rows(0)("MaxDays")))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Gives a grower in the region a demand of 1000 in harvest week 30 and checks the
        ''' quantity, area, drill length and drill date the supplier growth curve shows for it.
        ''' </summary>
        <Fact>
        Public Sub SupplierGrowthCurve_ShowsWhatTheGrowerMustDrill()
            Using d As New DemandData
                Dim intRegion As Integer = d.Region(Unique("DF sgc region"))
                Dim strGrower As String = Unique("DF sgc grower")
                Dim intFarm, intFarmer As Integer
                ' Grower is given intFarm and intFarmer to fill; the grower's name is what the
                ' supplier combo is chosen by.
                d.Grower(strGrower, intRegion, intFarm, intFarmer)
                Dim strCode As String = Unique("DFSG")
                Dim intStock As Integer = d.StockCode(strCode, "Grower parsnips", 1)
                Dim intCustomer As Integer = d.Customer(Unique("DF sgc customer"))
                ' Waste 20% and drill width 2.5 m are the two extra arguments the figures below
                ' depend on.
                d.Setup(intRegion, intStock, 30, 90, 20000, 20, 2.5)
                ' Demand falls on the Wednesday of week 30 and still counts toward that harvest
                ' week.
                d.Demand(intCustomer, intStock, DemandData.WeekMonday(30, Today.Year).AddDays(2), 1000)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmSupplierGrowthCurve")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelectStockCode"), strCode & " - Grower parsnips")
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelectSupplier"), strGrower)
                               Raise(frm, "btnFill_Click", Ctl(Of Control)(frm, "btnFill"), EventArgs.Empty)

                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexGC")
                               ' A single data row under the fixed row: the one harvest week with
                               ' demand.
                               Assert.Equal(2, grid.Rows.Count)
                               ' 1000 wanted at 20% waste is 1250 to harvest: 0.0625 ha at 20000 per ha, 250 m of 2.5 m drills.
                               Assert.Equal("1,250.00", grid.GetData(1, "QuantityReq"))
                               ' 0.0625 ha is 625 square metres; at 2.5 m per drill that is 625 /
                               ' 2.5 = 250 metres.
                               Assert.Equal("0.0625", grid.GetData(1, "AreaReq"))
                               Assert.Equal("250", grid.GetData(1, "MetresReq"))
                               ' Drilling is 90 days, the crop duration set up, before the week 30
                               ' harvest Monday.
                               Assert.Equal(DemandData.WeekMonday(30, Today.Year).AddDays(-90), CDate(grid.GetData(1, "DrillDate")))
                               Assert.True(Ctl(Of Control)(frm, "btnPrint").Enabled)
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Walks a grower's drilling for week 30 through the allocation screen: fill, tick, list
        ''' fields, allocate to a 5 ha field, check the stored allocation, then delete it from the
        ''' current allocation grid.
        ''' </summary>
        <Fact>
        Public Sub FieldAllocation_AllocatesTheDrillingToAFieldAndRemovesIt()
            Using d As New DemandData
                Dim intRegion As Integer = d.Region(Unique("DF fa region"))
                Dim strGrower As String = Unique("DF fa grower")
                Dim intFarm, intFarmer, intField As Integer
                Dim intSupplier As Integer = d.Grower(strGrower, intRegion, intFarm, intFarmer)
                ' Field returns the field's GUID, by which both the fields grid and the allocation
                ' table are searched; its 5 is the field area in hectares, shown back as
                ' AvailableArea.
                Dim strGuid As String = d.Field(Unique("DF fa field"), intFarmer, intFarm, 5, intField)
                Dim strCode As String = Unique("DFA")
                Dim intStock As Integer = d.StockCode(strCode, "Field swedes", 1)
                Dim intCustomer As Integer = d.Customer(Unique("DF fa customer"))
                d.Setup(intRegion, intStock, 30, 90, 20000)
                Dim datHarvest As Date = DemandData.WeekMonday(30, Today.Year)
                ' 1000 wanted at 20000 per hectare needs 1000 / 20000 = 0.05 ha, the TotalArea
                ' asserted below.
                d.Demand(intCustomer, intStock, datHarvest, 1000)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmFieldAllocation")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSupplier"), strGrower)
                               Choose(Ctl(Of FlatComboBox)(frm, "cboStockCode"), strCode & " - Field swedes")
                               Raise(frm, "btnFill_Click", Ctl(Of Control)(frm, "btnFill"), EventArgs.Empty)
                               Dim variety As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexVariety")
                               Assert.Equal(2, variety.Rows.Count)
                               ' The ! suffix makes 0.05 a Single, matching CSng so both sides are
                               ' compared as the same type.
                               Assert.Equal(0.05!, CSng(variety.GetData(1, "TotalArea")))
                               ' Before anything is allocated, the AllocatedArea cell is styled
                               ' TotalRed; after the save it turns TotalGreen, and after the
                               ' delete back to TotalRed.
                               Assert.Equal("TotalRed", variety.GetCellStyle(1, variety.Cols("AllocatedArea").Index).Name)

                               ' Tick the drilling, list the fields with room for it and allocate it to the field.
                               variety.Row = 1
                               variety(1, "Select") = True
                               ' The field list follows the ticked drilling, so Row and the Select
                               ' tick are set before this handler is raised with no sender.
                               Raise(frm, "btnFillFields_Click", Nothing, EventArgs.Empty)
                               Dim fields As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexFields")
                               Dim r As Integer = FindRow(fields, "PMFieldGUID", strGuid)
                               Assert.Equal(5.0!, CSng(fields.GetData(r, "AvailableArea")))
                               ' Ticking Allocated and then saving is what writes the allocation
                               ' row.
                               fields(r, "Allocated") = True
                               Raise(frm, "btnSave_Click", Nothing, EventArgs.Empty)

                               Dim dt As DataTable = Table("SELECT TotalArea, DrillDate, PlantDate, HarvestDate, RecordStatus FROM PM_DemandAllocatonField WHERE PMFieldGUID = '" & strGuid & "'")
                               Assert.Equal(1, dt.Rows.Count)
                               Assert.Equal(0.05D, CDec(dt.Rows(0)("TotalArea")))
                               ' For this stock code PlantDate equals DrillDate, both 90 days
                               ' before the harvest Monday.
                               Assert.Equal(datHarvest.AddDays(-90), CDate(dt.Rows(0)("DrillDate")))
                               Assert.Equal(datHarvest.AddDays(-90), CDate(dt.Rows(0)("PlantDate")))
                               Assert.Equal(datHarvest, CDate(dt.Rows(0)("HarvestDate")))
                               Assert.Equal("TotalGreen", variety.GetCellStyle(1, variety.Cols("AllocatedArea").Index).Name)

                               ' The week's current allocation lists it; Delete removes it (soft delete).
                               variety.Row = 1
                               ' Row is set first and the event carries empty ranges, so the
                               ' current-allocation grid is filled for row 1's week.
                               Raise(frm, "flexVariety_AfterSelChange", variety, New RangeEventArgs(Nothing, Nothing))
                               Dim current As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexCurrent")
                               ' One allocation row under the fixed row.
                               Assert.Equal(2, current.Rows.Count)
                               current.Row = 1
                               ' A Delete key released on the current allocation's row removes it;
                               ' the KeyUp handler is raised directly.
                               Raise(frm, "flexCurrent_KeyUp", current, New KeyEventArgs(Keys.Delete))
                               ' The allocation row is kept with RecordStatus set to 201, and the
                               ' variety row's style returns to TotalRed.
                               Assert.Equal(201, CInt(TTCore.TTDatabase.Scalar("SELECT RecordStatus FROM PM_DemandAllocatonField WHERE PMFieldGUID = '" & strGuid & "'")))
                               Assert.Equal("TotalRed", variety.GetCellStyle(1, variety.Cols("AllocatedArea").Index).Name)
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Gives a stock code demand of 1000 this week and an allocation of 0.05 ha at 20000 per
        ''' hectare, then checks the status grid lists demand and allocated crop side by side with
        ''' the Good style.
        ''' </summary>
        <Fact>
        Public Sub DemandAllocationStatus_ShowsDemandAgainstAllocatedCropPerWeek()
            Using d As New DemandData
                Dim intRegion As Integer = d.Region(Unique("DF st region"))
                Dim intFarm, intFarmer, intField As Integer
                d.Grower(Unique("DF st grower"), intRegion, intFarm, intFarmer)
                Dim strGuid As String = d.Field(Unique("DF st field"), intFarmer, intFarm, 5, intField)
                Dim strCode As String = Unique("DFST")
                Dim intStock As Integer = d.StockCode(strCode, "Status kale", 1)
                Dim intCustomer As Integer = d.Customer(Unique("DF st customer"))
                Dim datWeek As Date = Monday(Today)
                ' The setup's harvest week is this week's number from GetWeekNo, so the allocation
                ' harvested on this Monday serves this week's demand.
                d.Setup(intRegion, intStock, SystemFunctions.GetWeekNo(datWeek), 90, 20000)
                d.Demand(intCustomer, intStock, datWeek.AddDays(1), 1000)
                ' 0.05 ha at 20000 per ha meets the 1000 wanted.
                d.Allocation(strGuid, intStock, 0.05, datWeek.AddDays(-90), datWeek)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmDemandAllocationStatus")
                           Try
                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexAllocation")
                               Dim r As Integer = FindRow(grid, "StockCodeID", intStock)
                               Assert.True(r > 0, "no row for the stock code")
                               Assert.Equal(strCode, grid.GetData(r, "StockCode"))
                               ' Row 1 holds the week's Monday above its columns; in the stock
                               ' code's row, column 2 is the demand and column 3 the allocated
                               ' crop.
                               Assert.Equal(datWeek, CDate(grid.GetData(1, 2)))
                               Assert.Equal(1000D, CDec(grid.GetData(r, 2)))
                               Assert.Equal(1000D, CDec(grid.GetData(r, 3)))
                               ' Allocated 1000 meets the demand of 1000 exactly, which is styled
                               ' Good.
                               Assert.Equal("Good", grid.GetCellStyle(r, 3).Name)
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

    End Class

End Namespace
