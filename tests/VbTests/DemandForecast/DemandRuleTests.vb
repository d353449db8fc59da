Imports System.Reflection
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports RentaRio
Imports Xunit
Imports DemandForecast.DemandScreens

Namespace DemandForecast

    ''' <summary>
    ''' Grid helpers shared by the demand tests.
    ''' </summary>
    Friend Module GridRows
        ''' <summary>
        ''' Scans the data rows for the first whose cell in pCol matches pValue and returns its
        ''' index, or -1 when none does; callers pass pCol as a column index or a column name.
        ''' </summary>
        Public Function FindRow(ByVal grid As C1FlexGrid, ByVal pCol As Object, ByVal pValue As Object) As Integer
            ' Starting at Rows.Fixed leaves header rows out, so a header holding the same text
            ' never counts as a match.
            For r As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                ' Node rows are skipped. Values are compared as strings, so an Integer ID matches
                ' a cell holding the same digits whether stored as a number or as text, and a GUID
                ' string matches as it is.
                If Not grid.Rows(r).IsNode AndAlso Convert.ToString(grid.GetData(r, pCol)) = Convert.ToString(pValue) Then Return r
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Moves the mouse over row 1 of the grid, as a user does before clicking it.
        ''' </summary>
        Public Sub PointAtFirstRow(ByVal grid As C1FlexGrid)
            ' Row height is taken as the larger of the grid's default row size and the font height
            ' plus 4; for example a default of 20 and a 15-pixel font give h = 20.
            Dim h As Integer = Math.Max(grid.Rows.DefaultSize, grid.Font.Height + 4)
            ' One and a half row heights down is the middle of row 1, taking row 0 to have the
            ' same height: with h = 20, y = 30 lies between 20 and 40.
            Dim y As Integer = h + h \ 2
            ' OnMouseMove is protected, so it is found through reflection and invoked with no
            ' buttons pressed at x = 5; tests call this before raising flexVariety_Click so the
            ' grid has seen the pointer over a data row.
            grid.GetType.GetMethod("OnMouseMove", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, New Object() {New MouseEventArgs(MouseButtons.None, 0, 5, y, 0)})
        End Sub
    End Module

    ''' <summary>
    ''' The allocation rules the forecast jobs rest on: what the grower must grow for the demand, which fields can
    ''' take it and how allocated crop stands against demand.
    ''' </summary>
    Public Class DemandAllocationRules

        ''' <summary>
        ''' Planted crop whose region harvests a week early: checks the area, plants, sowing,
        ''' planting and harvest dates, and the trays the allocation screen works out for a demand
        ''' of 800.
        ''' </summary>
        <Fact>
        Public Sub PlantedCrop_ProgrammeGrossesUpWasteAndPlantLosses()
            Using d As New DemandData
                ' The region harvests a week (7 days) before the week the customer wants the crop.
                Dim intRegion As Integer = d.Region(Unique("DF pl region"), 7)
                Dim strGrower As String = Unique("DF pl grower")
                Dim intFarm, intFarmer As Integer
                d.Grower(strGrower, intRegion, intFarm, intFarmer)
                Dim strCode As String = Unique("DFP")
                Dim intStock As Integer = d.StockCode(strCode, "Planted celery", 1, True)
                Dim intCustomer As Integer = d.Customer(Unique("DF pl customer"))
                ' Week 29, 70 days from sowing to harvest, 25000 per ha, 20% waste, no drill
                ' width; then 28 days to planting (70 - 28 = 42 below), 50000 plants per ha, 20%
                ' lost, and 250, which the tray count divides by.
                d.Setup(intRegion, intStock, 29, 70, 25000, 20, 0, 28, 50000, 20, 250)
                ' Demand is wanted on the Monday of week 30; the region's 7 days move the harvest
                ' into week 29, the week set up.
                d.Demand(intCustomer, intStock, DemandData.WeekMonday(30, Today.Year), 800)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmFieldAllocation")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSupplier"), strGrower)
                               Choose(Ctl(Of FlatComboBox)(frm, "cboStockCode"), strCode & " - Planted celery")
                               Raise(frm, "btnFill_Click", Nothing, EventArgs.Empty)
                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexVariety")
                               ' One data row under the fixed row.
                               Assert.Equal(2, grid.Rows.Count)
                               ' 800 at 20% waste is 1000 to harvest in week 29: 0.04 ha at 25000 per ha; 50000 plants per
                               ' ha over 80% that survive is 2500 plants, sown 70 days before harvest and planted 28 days on.
                               Dim datHarvest As Date = DemandData.WeekMonday(29, Today.Year)
                               ' 800 / 0.8 = 1000 to harvest, and 1000 / 25000 = 0.04 ha.
                               Assert.Equal(0.04!, CSng(grid.GetData(1, "TotalArea")))
                               ' 0.04 ha x 50000 = 2000 plants needed, and 2000 / 0.8 = 2500 to
                               ' allow for the 20% lost.
                               Assert.Equal(2500, CInt(grid.GetData(1, "TotalPlants")))
                               Assert.Equal(datHarvest.AddDays(-70), CDate(grid.GetData(1, "DrillDate")))
                               ' Planting follows sowing by 28 days: 70 - 28 = 42 days before
                               ' harvest.
                               Assert.Equal(datHarvest.AddDays(-42), CDate(grid.GetData(1, "PlantDate")))
                               Assert.Equal(datHarvest, CDate(grid.GetData(1, "HarvestDate")))
                               ' TraysReq of 10 is 2500 plants divided by the last Setup argument,
                               ' 250; it is read from the per-user temp table rather than the
                               ' grid.
                               Assert.Equal(10D, CDec(TTCore.TTDatabase.Scalar("SELECT TraysReq FROM TEMP_SupplierDemandGC WHERE UserID = " & UserGlobals.gUserID)))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Three fields with different room left in the drill-to-harvest window: checks which are
        ''' offered for a 0.05 ha drilling, how their available area is styled, and that once
        ''' allocated the drilling cannot be picked again.
        ''' </summary>
        <Fact>
        Public Sub FieldAllocation_OffersOnlyFieldsWithRoomAndNoSecondAllocation()
            Using d As New DemandData
                Dim intRegion As Integer = d.Region(Unique("DF room region"))
                Dim strGrower As String = Unique("DF room grower")
                Dim intFarm, intFarmer, intFull, intExact, intPart As Integer
                d.Grower(strGrower, intRegion, intFarm, intFarmer)
                Dim strFull As String = d.Field(Unique("DF full"), intFarmer, intFarm, 5, intFull)
                ' Areas of 5, 0.05 and 1 ha; the second exactly fits a 0.05 ha drilling.
                Dim strExact As String = d.Field(Unique("DF exact"), intFarmer, intFarm, 0.05, intExact)
                Dim strPart As String = d.Field(Unique("DF part"), intFarmer, intFarm, 1, intPart)
                Dim strCode As String = Unique("DFR")
                Dim intStock As Integer = d.StockCode(strCode, "Room sprouts", 1)
                Dim intCustomer As Integer = d.Customer(Unique("DF room customer"))
                d.Setup(intRegion, intStock, 30, 90, 20000)
                Dim datHarvest As Date = DemandData.WeekMonday(30, Today.Year)
                d.Demand(intCustomer, intStock, datHarvest, 1000)
                ' Croppings over the same months leave 0.02 ha of one field and 0.5 ha of another.
                d.Cropping(intFull, datHarvest.AddDays(-120), datHarvest.AddDays(10), 4.98)
                ' Each cropping overlaps the drilling's window, 90 days before harvest up to
                ' harvest: 5 - 4.98 leaves 0.02 ha of the full field and 1 - 0.5 leaves 0.5 ha of
                ' the part field.
                d.Cropping(intPart, datHarvest.AddDays(-100), datHarvest.AddDays(-20), 0.5)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmFieldAllocation")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSupplier"), strGrower)
                               Choose(Ctl(Of FlatComboBox)(frm, "cboStockCode"), strCode & " - Room sprouts")
                               Raise(frm, "btnFill_Click", Nothing, EventArgs.Empty)
                               Dim variety As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexVariety")
                               variety.Row = 1
                               ' PointAtFirstRow comes before the click so the grid has seen the
                               ' pointer over a data row; the click then ticks Select, as the next
                               ' assertion checks.
                               PointAtFirstRow(variety)
                               Raise(frm, "flexVariety_Click", variety, EventArgs.Empty)
                               Assert.Equal(True, variety.GetData(1, "Select"))
                               Raise(frm, "btnFillFields_Click", Nothing, EventArgs.Empty)

                               ' 0.05 ha is wanted: the field with 0.02 ha left is not offered.
                               Dim fields As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexFields")
                               ' 0.02 ha is less than the 0.05 ha wanted, so the full field is
                               ' absent and FindRow gives -1.
                               Assert.Equal(-1, FindRow(fields, "PMFieldGUID", strFull))
                               Dim rExact As Integer = FindRow(fields, "PMFieldGUID", strExact)
                               Dim rPart As Integer = FindRow(fields, "PMFieldGUID", strPart)
                               ' The exact field has just the area needed and is styled AreaGreen;
                               ' the part field has 0.5 ha, more than needed, and is styled
                               ' AreaAmber.
                               Assert.Equal("AreaGreen", fields.GetCellStyle(rExact, fields.Cols("AvailableArea").Index).Name)
                               Assert.Equal(0.5!, CSng(fields.GetData(rPart, "AvailableArea")))
                               Assert.Equal("AreaAmber", fields.GetCellStyle(rPart, fields.Cols("AvailableArea").Index).Name)

                               fields(rExact, "Allocated") = True
                               Raise(frm, "btnSave_Click", Nothing, EventArgs.Empty)
                               ' Fully allocated, the drilling can no longer be ticked, and the field is now full.
                               variety.Row = 1
                               PointAtFirstRow(variety)
                               Raise(frm, "flexVariety_Click", variety, EventArgs.Empty)
                               ' Clicking again after the save no longer ticks Select, since the
                               ' drilling is fully allocated.
                               Assert.Equal(False, variety.GetData(1, "Select"))
                               ' The stored procedure is called directly with the supplier and the
                               ' same drill and harvest dates, to read field room outside the
                               ' screen.
                               Dim cmd As New SqlClient.SqlCommand("QRY_SupplierFieldCropAreas", SystemGlobals.PMdb.cnn) With {.CommandType = CommandType.StoredProcedure}
                               ' The supplier ID is looked up by the grower's Unique name.
                               cmd.Parameters.AddWithValue("@SupplierID", TTCore.TTDatabase.Scalar("SELECT SupplierID FROM PM_Supplier WHERE SupplierName = '" & strGrower & "'"))
                               cmd.Parameters.AddWithValue("@DrillDate", datHarvest.AddDays(-90))
                               cmd.Parameters.AddWithValue("@HarvestDate", datHarvest)
                               ' The exact field's available area in that window is now 0, after
                               ' its whole 0.05 ha went to the drilling.
                               Assert.Equal(0D, CDec(SystemFunctions.OpenDataTable(cmd).Select("PMFieldGUID = '" & strExact & "'")(0)("AvailableArea")))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Two harvest weeks for one stock code are allocated one after the other to one 5 ha field
        ''' in a single opening of the screen; each save must add its own allocation row.
        ''' </summary>
        <Fact>
        Public Sub FieldAllocation_ASecondAllocationInTheSameOpeningIsSaved()
            Using d As New DemandData
                Dim intRegion As Integer = d.Region(Unique("DF two region"))
                Dim strGrower As String = Unique("DF two grower")
                Dim intFarm, intFarmer, intField As Integer
                d.Grower(strGrower, intRegion, intFarm, intFarmer)
                Dim strGuid As String = d.Field(Unique("DF two field"), intFarmer, intFarm, 5, intField)
                Dim strCode As String = Unique("DFT")
                Dim intStock As Integer = d.StockCode(strCode, "Two leeks", 1)
                Dim intCustomer As Integer = d.Customer(Unique("DF two customer"))
                ' Weeks 30 and 32 each want 1000 at 20000 per ha, 0.05 ha apiece, well within the
                ' 5 ha field.
                For Each intWeek As Integer In {30, 32}
                    d.Setup(intRegion, intStock, intWeek, 90, 20000)
                    d.Demand(intCustomer, intStock, DemandData.WeekMonday(intWeek, Today.Year), 1000)
                Next

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmFieldAllocation")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSupplier"), strGrower)
                               Choose(Ctl(Of FlatComboBox)(frm, "cboStockCode"), strCode & " - Two leeks")
                               Raise(frm, "btnFill_Click", Nothing, EventArgs.Empty)
                               Dim variety As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexVariety")
                               ' Each drilling in turn is ticked and saved to the field; the grid is filled again after each save.
                               For r As Integer = 1 To 2
                                   ' The current row picks which drilling the click and the field
                                   ' list work on.
                                   variety.Row = r
                                   PointAtFirstRow(variety)
                                   Raise(frm, "flexVariety_Click", variety, EventArgs.Empty)
                                   Raise(frm, "btnFillFields_Click", Nothing, EventArgs.Empty)
                                   Dim fields As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexFields")
                                   ' ClickCheck ticks the field's Allocated cell, found by GUID
                                   ' afresh on each pass since the fields grid is filled again.
                                   Procurement.GridInput.ClickCheck(fields, FindRow(fields, "PMFieldGUID", strGuid), "Allocated")
                                   Raise(frm, "btnSave_Click", Nothing, EventArgs.Empty)
                                   ' After pass r, r allocation rows exist for the field, 1 then
                                   ' 2, so the second save added a row of its own.
                                   Assert.Equal(r, CInt(TTCore.TTDatabase.Scalar("SELECT COUNT(*) FROM PM_DemandAllocatonField WHERE PMFieldGUID = '" & strGuid & "'")))
                               Next
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Three stock codes share a region, field and demand of 900: one with no allocation, one
        ''' short and one met, each checked by figure and cell style on the status screen.
        ''' </summary>
        <Fact>
        Public Sub AllocationStatus_MissingShortAndMetDemand()
            Using d As New DemandData
                ' Allocated crop is harvested a week before the week it serves.
                Dim intRegion As Integer = d.Region(Unique("DF as region"), 7)
                Dim intFarm, intFarmer, intField As Integer
                d.Grower(Unique("DF as grower"), intRegion, intFarm, intFarmer)
                Dim strGuid As String = d.Field(Unique("DF as field"), intFarmer, intFarm, 5, intField)
                Dim intCustomer As Integer = d.Customer(Unique("DF as customer"))
                Dim datWeek As Date = Monday(Today)
                ' Harvest is a week before datWeek, matching the region's 7 days.
                Dim datHarvest As Date = datWeek.AddDays(-7)
                Dim intMissing As Integer = d.StockCode(Unique("DFAM"), "Missing", 1)
                Dim intShort As Integer = d.StockCode(Unique("DFAS"), "Short", 1)
                Dim intMet As Integer = d.StockCode(Unique("DFAO"), "Met", 1)
                For Each intStock As Integer In {intMissing, intShort, intMet}
                    ' The setup's harvest week is that earlier week's number; the last argument,
                    ' 10, is the waste percentage used in the figures below.
                    d.Setup(intRegion, intStock, SystemFunctions.GetWeekNo(datHarvest), 90, 20000, 10)
                    ' Demand is on the Wednesday of datWeek, 900 for each stock code.
                    d.Demand(intCustomer, intStock, datWeek.AddDays(2), 900)
                Next
                ' At 20000 per ha less 10% waste: 0.025 ha gives 450, 0.06 ha gives 1080.
                d.Allocation(strGuid, intShort, 0.025, datHarvest.AddDays(-90), datHarvest)
                ' 450 falls short of the 900 wanted and 1080 exceeds it.
                d.Allocation(strGuid, intMet, 0.06, datHarvest.AddDays(-90), datHarvest)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmDemandAllocationStatus")
                           Try
                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexAllocation")
                               Dim rMissing As Integer = FindRow(grid, "StockCodeID", intMissing)
                               Dim rShort As Integer = FindRow(grid, "StockCodeID", intShort)
                               Dim rMet As Integer = FindRow(grid, "StockCodeID", intMet)
                               Assert.Equal(0D, CDec(grid.GetData(rMissing, 3)))
                               ' With no allocation the cell shows 0 and its style is named after
                               ' the Missing QA score text.
                               Assert.Equal(SystemFunctions.QAScoreText(SystemFunctions.eQAScore.Missing), grid.GetCellStyle(rMissing, 3).Name)
                               Assert.Equal(450D, CDec(grid.GetData(rShort, 3)))
                               ' Short supply is styled Poor and met supply Good.
                               Assert.Equal("Poor", grid.GetCellStyle(rShort, 3).Name)
                               Assert.Equal(1080D, CDec(grid.GetData(rMet, 3)))
                               Assert.Equal("Good", grid.GetCellStyle(rMet, 3).Name)
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "OK")
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' Week numbering the jobs rest on: demand counts in its ISO week (Monday to Sunday), the forecast view's week
    ''' columns run across the year end, and setup harvest weeks are 1 to 53.
    ''' </summary>
    Public Class DemandWeekNumbering

        ''' <summary>
        ''' Demand at the very start and the very end of a Monday-to-Sunday week goes into that
        ''' week; demand on the next Monday starts the next week.
        ''' </summary>
        <Fact>
        Public Sub CustomerWeek_RunsFromMondayToTheEndOfSunday()
            Using d As New DemandData
                Dim strCustomer As String = Unique("DF wk customer")
                Dim intCustomer As Integer = d.Customer(strCustomer)
                Dim intStock As Integer = d.StockCode(Unique("DFWK"), "Week cabbage", 3, False, intCustomer, 10)
                Dim datWeek As Date = Monday(Today)
                d.Demand(intCustomer, intStock, datWeek, 15)
                ' 23:30 on Sunday, the last half hour of the week, still counts in it: 15 + 25 =
                ' 40.
                d.Demand(intCustomer, intStock, datWeek.AddDays(6).AddHours(23).AddMinutes(30), 25)
                d.Demand(intCustomer, intStock, datWeek.AddDays(7), 60)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmCustomerAvailabilityWeek")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboCustomer"), strCustomer)
                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexDemand")
                               Dim r As Integer = FindRow(grid, 0, intStock)
                               ' Row 2 holds each week's Monday; week columns step by two, so next
                               ' week sits in column 6, with column 5 holding this week's units as
                               ' in the edit test.
                               Assert.Equal(datWeek, CDate(grid.GetData(2, 4)))
                               ' Whole numbers show here with no decimals.
                               Assert.Equal("40", grid.GetData(r, 4))
                               Assert.Equal("60", grid.GetData(r, 6))
                               Assert.Equal(datWeek.AddDays(7), CDate(grid.GetData(2, 6)))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Chooses a range from week 50 of last year to week 3 of this year and checks that the
        ''' view's columns run across the year end, including the optional week 53.
        ''' </summary>
        <Fact>
        Public Sub ForecastView_WeeksRunOnAcrossTheYearEnd()
            Using d As New DemandData
                Dim strCustomer As String = Unique("DF ye customer")
                Dim intCustomer As Integer = d.Customer(strCustomer)
                Dim intStock As Integer = d.StockCode(Unique("DFYE"), "Year end sprouts", 1)
                Dim intYear As Integer = Today.Year
                ' The ISO year before has 52 or 53 weeks: the week holding 28 December is its last.
                Dim intLastWeeks As Integer = If(DemandData.WeekMonday(53, intYear - 1) = DemandData.WeekMonday(1, intYear), 52, 53)
                ' Last year's final week gets 30 and this year's week 1 gets 70.
                d.Demand(intCustomer, intStock, DemandData.WeekMonday(intLastWeeks, intYear - 1), 30)
                d.Demand(intCustomer, intStock, DemandData.WeekMonday(1, intYear), 70)
                ' Late on the last day of the range still counts.
                d.Demand(intCustomer, intStock, DemandData.WeekMonday(3, intYear).AddDays(6).AddHours(18), 5)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmViewDemandForecast")
                           Try
                               ' Weeks are chosen as "week/year" text in both combos.
                               Choose(Ctl(Of FlatComboBox)(frm, "cboWeekFrom"), "50/" & (intYear - 1))
                               Choose(Ctl(Of FlatComboBox)(frm, "cboWeekTo"), "3/" & intYear)
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelect"), strCustomer)
                               Raise(frm, "btnFill_Click", Nothing, EventArgs.Empty)
                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexDemand")
                               Dim r As Integer = FindRow(grid, 0, intCustomer)
                               ' Columns 4 to 7 are weeks 50 to 53 of the year before, 8 to 10 weeks 1 to 3.
                               Assert.Equal(intLastWeeks = 53, grid.Cols(7).Visible)
                               ' The data column for the last week is intLastWeeks - 50 + 4:
                               ' column 6 for a 52-week year, 7 for a 53-week year.
                               Assert.Equal("30.00", grid.GetData(r, intLastWeeks - 50 + 4))
                               ' Row 0 holds the week number and row 1 its Monday; week 1 comes at
                               ' column 8 whether or not week 53 is shown, its column being only
                               ' hidden.
                               Assert.Equal(1, CInt(grid.GetData(0, 8)))
                               Assert.Equal(DemandData.WeekMonday(1, intYear), CDate(grid.GetData(1, 8)))
                               Assert.Equal("70.00", grid.GetData(r, 8))
                               ' Week 3 is column 10; the Sunday 18:00 demand counts in it.
                               Assert.Equal("5.00", grid.GetData(r, 10))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "OK")
            End Using
        End Sub

        ''' <summary>
        ''' A range from week 52 of last year to week 2 of next year: checks that next year's weeks
        ''' follow this year's.
        ''' </summary>
        <Fact>
        Public Sub ForecastView_NextYearWeeksFollowThisYearsWeeks()
            Using d As New DemandData
                Dim strCustomer As String = Unique("DF ny customer")
                Dim intCustomer As Integer = d.Customer(strCustomer)
                Dim intStock As Integer = d.StockCode(Unique("DFNY"), "Next year swede", 1)
                Dim intYear As Integer = Today.Year
                d.Demand(intCustomer, intStock, DemandData.WeekMonday(1, intYear), 10)
                ' 10 in this year's week 1 and 40 in next year's week 1.
                d.Demand(intCustomer, intStock, DemandData.WeekMonday(1, intYear + 1), 40)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmViewDemandForecast")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboWeekFrom"), "52/" & (intYear - 1))
                               Choose(Ctl(Of FlatComboBox)(frm, "cboWeekTo"), "2/" & (intYear + 1))
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelect"), strCustomer)
                               Raise(frm, "btnFill_Click", Nothing, EventArgs.Empty)
                               Dim grid As C1FlexGrid = Ctl(Of C1FlexGrid)(frm, "flexDemand")
                               Dim r As Integer = FindRow(grid, 0, intCustomer)
                               ' Column 4 is week 52 of last year, 6 week 1 of this year and 59 week 1 of next year.
                               Assert.Equal(DemandData.WeekMonday(1, intYear + 1), CDate(grid.GetData(1, 59)))
                               ' Week 52 sits at column 4, week 53 at 5 and this year's week 1 at
                               ' 6; 53 columns per year put next year's week 1 at 6 + 53 = 59.
                               Assert.Equal("10.00", grid.GetData(r, 6))
                               Assert.Equal("40.00", grid.GetData(r, 59))
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Two harvest weeks with 90 and 95 days of growing: checks the limits of the chart's
        ''' duration axis.
        ''' </summary>
        <Fact>
        Public Sub DemandGrowthCurve_DurationAxisSpansShortestToLongest()
            Using d As New DemandData
                Dim strRegion As String = Unique("DF ax region")
                Dim intRegion As Integer = d.Region(strRegion)
                Dim strCode As String = Unique("DFAX")
                Dim intStock As Integer = d.StockCode(strCode, "Axis beans", 1)
                ' Both drillings fall in one drill week: 90 and 95 days before harvest.
                d.Setup(intRegion, intStock, 30, 90, 20000)
                ' Week 31 at 95 days drills 88 days before week 30's harvest Monday, the same
                ' drill week as week 30's 90 days.
                d.Setup(intRegion, intStock, 31, 95, 22000)

                Answer(Sub()
                           Dim frm As Form = ShowScreen("frmDemandGrowthCurve")
                           Try
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelectStockCode"), strCode & " - Axis beans")
                               Choose(Ctl(Of FlatComboBox)(frm, "cboSelectRegion"), strRegion)
                               Raise(frm, "btnFill_Click", Ctl(Of Control)(frm, "btnFill"), EventArgs.Empty)
                               Dim chart As C1.Win.C1Chart.C1Chart = Ctl(Of C1.Win.C1Chart.C1Chart)(frm, "chartGC")
                               ' Padded by 5 days each way.
                               Assert.Equal(85.0, chart.ChartArea.AxisY.Min)
                               ' 90 - 5 = 85 and 95 + 5 = 100.
                               Assert.Equal(100.0, chart.ChartArea.AxisY.Max)
                           Finally
                               CloseScreen(frm)
                           End Try
                       End Sub, "Yes", "OK")
            End Using
        End Sub

        ''' <summary>
        ''' Harvest weeks 50 to 54 are typed in; 54 is past the last week, so the save is refused
        ''' with a message and nothing is written.
        ''' </summary>
        <Fact>
        Public Sub DemandSetup_HarvestWeekPast53IsRefused()
            Using d As New DemandData
                Dim strRegion As String = Unique("DF hw region")
                Dim intRegion As Integer = d.Region(strRegion)
                Dim strCode As String = Unique("DFHW")
                d.StockCode(strCode, "Week leeks", 1)
                Dim boxes As List(Of String) = Nothing
                ' Answer returns a list of strings, searched below for the caption MSG_0011.
                boxes = Answer(Sub()
                                   Dim frm As Form = ShowScreen("frmDemandConfig")
                                   Try
                                       Ctl(Of RadioButton)(frm, "radDrilledCrop").Checked = True
                                       Dim lst As CheckedListBox = Ctl(Of CheckedListBox)(frm, "lstStockCodes")
                                       lst.SetItemChecked(lst.Items.Cast(Of Object).ToList.FindIndex(Function(i) i.ToString = strCode & " - Week leeks"), True)
                                       Ctl(Of TreeView)(frm, "tvRegions").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = strRegion).Checked = True
                                       Ctl(Of TextBox)(frm, "txtHarvestStart").Text = "50"
                                       Ctl(Of TextBox)(frm, "txtHarvestEnd").Text = "54"
                                       Ctl(Of TextBox)(frm, "txtCropDuration").Text = "80"
                                       Ctl(Of TextBox)(frm, "txtHarvestDuration").Text = "7"
                                       Raise(frm, "btnSave_Click", Nothing, EventArgs.Empty)
                                   Finally
                                       CloseScreen(frm)
                                   End Try
                               End Sub, "OK")
                ' The caption text is read through ReadCaption, so the check does not depend on
                ' its wording.
                Assert.Contains(boxes, Function(t) t.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0011")))
                ' No setup row for the region has a crop duration, so weeks 50 to 53 were not
                ' saved either.
                Assert.Equal(0, CInt(TTCore.TTDatabase.Scalar("SELECT COUNT(*) FROM PM_DemandSetup WHERE RegionID = " & intRegion & " AND CropDuration IS NOT NULL")))
            End Using
        End Sub

    End Class

End Namespace
