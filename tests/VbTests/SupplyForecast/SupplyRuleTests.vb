Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports RentaRio
Imports Xunit

Namespace SupplyForecast

    ''' <summary>
    ''' The rules the Supply Forecast jobs rest on: week numbering across a year end, the supply setup's copies and yield, and the
    ''' growth curve's yield axis.
    ''' </summary>
    Public Class SupplyRuleTests

        ''' <summary>
        ''' Selects a combo item by its shown text, such as "52/" and a year, where
        ''' SupplyScreens.Choose matches by ID. A text not in the list throws, naming the combo, so
        ''' the test stops on a week the screen doesn't offer.
        ''' </summary>
        Private Shared Sub ChooseText(ByVal cbo As FlatComboBox, ByVal pText As String)
            For i As Integer = 0 To cbo.Items.Count - 1
                If CType(cbo.Items(i), FlatComboBoxItem).Text = pText Then
                    cbo.SelectedIndex = i
                    Return
                End If
            Next
            Throw New ArgumentException(pText & " is not in " & cbo.Name)
        End Sub

        ''' <summary>
        ''' Fills a DataTable from a query on the PM database connection, so a test can read back
        ''' what a screen saved.
        ''' </summary>
        Private Shared Function Table(ByVal pSQL As String) As DataTable
            Return SystemFunctions.OpenDataTable(New SqlClient.SqlCommand(pSQL, SystemGlobals.PMdb.cnn))
        End Function

        ' ------------------------------------------------------------------ week numbering

        <Fact>
        Public Sub CustomerAvailability_WeeksIntoNextYearAreNumberedAsThatYearsWeeks()
            Using s As New SupplyScreens
                ' The form comes back already loaded. Everything after this line sits in Try, so
                ' CloseScreen runs even when an assert fails.
                Dim frm As Form = s.ShowScreen("frmCustomerAvailability", 5101)
                Try
                    ' The range runs across the year end: week 52 of this year to week 2 of next
                    ' year.
                    ChooseText(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboWeekFrom"), "52/" & Today.Year)
                    ChooseText(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboWeekTo"), "2/" & (Today.Year + 1))
                    SupplyScreens.Click(frm, "btnFill")
                    Dim grid As C1FlexGrid = SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexForecast")
                    ' Row 1 of the grid holds each week's start date. The first week column, 4,
                    ' must start on the Monday that GetWeekStart gives for week 52.
                    Assert.Equal(SystemFunctions.GetWeekStart(52, Today.Year), CDate(grid.GetData(1, 4)))
                    Dim weeks As New List(Of Integer)
                    ' Week columns begin at 4 and take two columns each. Row 0 holds the week
                    ' number, and each header must equal GetWeekNo of the date below it.
                    For c As Integer = 4 To grid.Cols.Count - 1 Step 2
                        weeks.Add(CInt(grid.GetData(0, c)))
                        Assert.Equal(SystemFunctions.GetWeekNo(CDate(grid.GetData(1, c))), CInt(grid.GetData(0, c)))
                    Next
                    ' The last two headers must be 1 and 2. For example, 52, 1, 2 passes, while
                    ' 52, 53, 54 fails because next year's weeks would be counted on from this
                    ' year's.
                    Assert.Equal(New Integer() {1, 2}, weeks.Skip(weeks.Count - 2).ToArray)
                Finally
                    ' Only the form is closed here. The rows the test made are deleted when the
                    ' Using block disposes s.
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub SupplyVDemand_WeekOneOfNextYearFindsItsOwnColumn()
            Using s As New SupplyScreens
                ' The stock code, and so every setup and demand row keyed on it, is deleted when s
                ' is disposed.
                Dim intStock As Integer = s.StockCode()
                Dim datMonday As Date = SystemFunctions.GetWeekStart(1, Today.Year + 1)
                ' The grower's demand and supply fall on the Wednesday of next year's week 1, two
                ' days after that week's Monday.
                Dim intSupplier As Integer = SupplyJobTests.SupplierWithDemandAndSupply(s, intStock, datMonday.AddDays(2))

                Dim frm As Form = s.ShowScreen("frmViewSupplyvDemand", 5105)
                Try
                    ' Items 1-53 are this year's weeks, 54 on next year's: week 52 to week 2 of next year.
                    SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboWeekFrom").SelectedIndex = 51
                    ' With SelectedIndex 51 on cboWeekFrom, this gives a range that starts in this
                    ' year and ends in next year.
                    SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboWeekTo").SelectedIndex = 54
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboStockCode"), intStock)
                    Dim grid As C1FlexGrid = SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexForecast")
                    ' FindRow looks for the supplier ID in column 1. The assert then requires a
                    ' row above the header.
                    Dim r As Integer = SupplyJobTests.FindRow(grid, 1, intSupplier)
                    Assert.True(r > 0, "no row for the grower")
                    ' Week blocks begin at column 3 and are three columns wide, with each block's
                    ' Monday in row 1. The loop steps block by block until it reaches next year's
                    ' week-1 Monday. If no block has that date, it runs past the last column and
                    ' the test fails there.
                    Dim c As Integer = 3
                    Do Until CDate(grid.GetData(1, c)) = datMonday
                        c += 3
                    Loop
                    ' NullToZero turns an empty cell into 0, so a missing value fails as a wrong
                    ' number rather than as a cast error. The week's first column must show 1800
                    ' and the next one 1500.
                    Assert.Equal(1800D, CDec(SystemFunctions.NullToZero(grid.GetData(r, c))))
                    Assert.Equal(1500D, CDec(SystemFunctions.NullToZero(grid.GetData(r, c + 1))))
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        ' ------------------------------------------------------------------ supply setup

        <Fact>
        Public Sub SupplySetupCopy_TakesTheSourceWeeksValuesAndHarvestSplit()
            Using s As New SupplyScreens
                Dim intSource As Integer = s.StockCode()
                Dim intTarget As Integer = s.StockCode()
                Dim intSourceRegion As Integer = s.Region()
                Dim intTargetRegion As Integer = s.Region()
                ' This is the source's setup for drill week 10. The asserts below expect 55 and 20
                ' back as its CropDuration and DefaultYield.
                Dim intSetup As Integer = SupplyJobTests.Setup(s, intSource, intSourceRegion, 10, 55, 7, 20, 0)
                ' The source week gets one harvest window, days 1 to 7 at 60.
                SupplyScreens.Exec("INSERT INTO PM_SupplySetupHarvest (SupplySetupID, DayFrom, DayTo, HarvestPer) VALUES (" & intSetup & ", 1, 7, 60)")
                ' The stock list and the region tree are matched by their shown text, not by ID,
                ' so the target's display text and region name are read first.
                Dim strTarget As String = CStr(SupplyScreens.Scalar("SELECT DisplayText FROM VW_StockCode WHERE StockCodeID = " & intTarget))
                Dim strRegion As String = CStr(SupplyScreens.Scalar("SELECT RegionName FROM PM_Region WHERE RegionID = " & intTargetRegion))

                Dim frm As Form = s.ShowScreen("frmSupplyConfig", 5103)
                Try
                    ' The drilled-crop option is set before any copy source is chosen.
                    SupplyScreens.Ctl(Of RadioButton)(frm, "radDrilledCrop").Checked = True
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboCopyStockCode"), intSource)
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboCopyRegion"), intSourceRegion)
                    Dim lst As CheckedListBox = SupplyScreens.Ctl(Of CheckedListBox)(frm, "lstStockCodes")
                    ' If the text isn't found, FindIndex returns -1 and SetItemChecked then
                    ' throws. Only the target code is checked.
                    lst.SetItemChecked(lst.Items.Cast(Of Object).ToList.FindIndex(Function(o) o.ToString = strTarget), True)
                    ' Single throws unless exactly one top-level node has this name. Name() makes
                    ' region names unique to this test.
                    SupplyScreens.Ctl(Of TreeView)(frm, "tvRegions").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = strRegion).Checked = True
                    ' Every confirmation the copy shows is answered Yes.
                    SupplyScreens.Click(frm, "btnCopy", "Yes")

                    ' The LEFT JOIN keeps a setup row that has no harvest windows. Deleted
                    ' windows, those with RecordStatus of 201 or more, are left out.
                    Dim dt As DataTable = Table("SELECT s.DrillWeek, s.CropDuration, s.DefaultYield, h.DayFrom, h.DayTo, h.HarvestPer FROM PM_SupplySetup s LEFT JOIN PM_SupplySetupHarvest h ON h.SupplySetupID = s.SupplySetupID AND h.RecordStatus < 201 " &
                                                "WHERE s.StockCodeID = " & intTarget & " AND s.RegionID = " & intTargetRegion & " AND s.DrillWeek IN (10, 11) ORDER BY s.DrillWeek")
                    ' Each week must give exactly one row. A second harvest window copied into
                    ' week 10 would add a row and fail here.
                    Assert.Equal(2, dt.Rows.Count)
                    Assert.Equal(55, CInt(dt.Rows(0)("CropDuration")))
                    Assert.Equal(20D, CDec(dt.Rows(0)("DefaultYield")))
                    ' The target's week 10 must carry the source's window: it ends on day 7 and
                    ' takes 60.
                    Assert.Equal(7, CInt(dt.Rows(0)("DayTo")))
                    Assert.Equal(60D, CDec(dt.Rows(0)("HarvestPer")))
                    ' A week the source has no row for is left as it was.
                    Assert.True(IsDBNull(dt.Rows(1)("CropDuration")))
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub SupplySetupCopyFromDemand_TakesTheDemandGrowthOfEachDrillWeek()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                Dim intRegion As Integer = s.Region()
                ' Demand harvests week 20 after 70 days, so it drills in week 10.
                s.Insert("PM_DemandSetup", "DemandSetupID", "RegionID, StockCodeID, HarvestWeek, CropDuration, HarvestDuration, HarvestPer, WastePer, UnitID, DefaultYield",
                         intRegion & ", " & intStock & ", 20, 70, 7, 90, 5, 9, 25")
                ' The code and region are found by text on the screen, so their display texts are
                ' read here.
                Dim strCode As String = CStr(SupplyScreens.Scalar("SELECT DisplayText FROM VW_StockCode WHERE StockCodeID = " & intStock))
                Dim strRegion As String = CStr(SupplyScreens.Scalar("SELECT RegionName FROM PM_Region WHERE RegionID = " & intRegion))

                Dim frm As Form = s.ShowScreen("frmSupplyConfig", 5103)
                Try
                    SupplyScreens.Ctl(Of RadioButton)(frm, "radDrilledCrop").Checked = True
                    Dim lst As CheckedListBox = SupplyScreens.Ctl(Of CheckedListBox)(frm, "lstStockCodes")
                    lst.SetItemChecked(lst.Items.Cast(Of Object).ToList.FindIndex(Function(o) o.ToString = strCode), True)
                    SupplyScreens.Ctl(Of TreeView)(frm, "tvRegions").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = strRegion).Checked = True
                    ' The copy runs only for the checked code and region, with Yes given to each
                    ' confirmation.
                    SupplyScreens.Click(frm, "btnCopyDemand", "Yes")

                    ' Only setup rows the copy filled have a CropDuration, so the filter leaves
                    ' out weeks it didn't touch.
                    Dim dt As DataTable = Table("SELECT DrillWeek, CropDuration, HarvestDuration, DefaultYield FROM PM_SupplySetup WHERE StockCodeID = " & intStock & " AND RegionID = " & intRegion & " AND CropDuration IS NOT NULL")
                    ' Exactly one drill week must be filled, the one the demand's harvest week 20
                    ' points back to.
                    Assert.Equal(1, dt.Rows.Count)
                    Assert.Equal(10, CInt(dt.Rows(0)("DrillWeek")))
                    Assert.Equal(70, CInt(dt.Rows(0)("CropDuration")))
                    Assert.Equal(7, CInt(dt.Rows(0)("HarvestDuration")))
                    ' The demand's DefaultYield, 25, is carried over as it is.
                    Assert.Equal(25D, CDec(dt.Rows(0)("DefaultYield")))
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        ''' <summary>Opens the edit tab on the stock code and region and selects the setup row of pWeek.</summary>
        Private Shared Function EditWeek(ByVal frm As Form, ByVal pStock As Integer, ByVal pRegion As Integer, ByVal pWeek As Integer) As C1FlexGrid
            ' Choosing the stock code and region fills flexSupplyEdit with that pair's setup rows.
            SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSelectStockCode"), pStock)
            SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSelectRegion"), pRegion)
            Dim grid As C1FlexGrid = SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexSupplyEdit")
            ' Column 1 of the edit grid holds the drill week. If the week has no row, the row set
            ' here comes from FindRow's not-found result.
            grid.Row = SupplyJobTests.FindRow(grid, 1, pWeek)
            ' Setting Row from code is followed by a direct call to the selection handler, so the
            ' screen responds to the chosen week as it would after a click.
            SupplyScreens.Raise(frm, "flexSupplyEdit_AfterSelChange", grid, Nothing)
            Return grid
        End Function

        <Fact>
        Public Sub CopyPreviousHarvest_ReplacesTheWeeksSplitWithTheWeekBefores()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                Dim intRegion As Integer = s.Region()
                ' There are two neighbouring drill weeks, 9 and 10, with the same setup values.
                ' Only their harvest splits differ.
                Dim intWeek9 As Integer = SupplyJobTests.Setup(s, intStock, intRegion, 9, 60, 10, 20, 0)
                Dim intWeek10 As Integer = SupplyJobTests.Setup(s, intStock, intRegion, 10, 60, 10, 20, 0)
                ' Week 9 is split into days 1–5 at 40 and days 6–10 at 60. Week 10 starts with one
                ' window, days 1–3 at 100.
                SupplyScreens.Exec("INSERT INTO PM_SupplySetupHarvest (SupplySetupID, DayFrom, DayTo, HarvestPer) VALUES (" & intWeek9 & ", 1, 5, 40), (" & intWeek9 & ", 6, 10, 60), (" & intWeek10 & ", 1, 3, 100)")

                Dim frm As Form = s.ShowScreen("frmSupplyConfig", 5103)
                Try
                    EditWeek(frm, intStock, intRegion, 10)
                    ' With week 10 selected, the button takes the split from the week before it,
                    ' week 9.
                    SupplyScreens.Click(frm, "btnCopyPreviousHarvest")

                    ' Only live windows are read, with RecordStatus below 201. Week 10's old 1–3
                    ' window must not be among them.
                    Dim dt As DataTable = Table("SELECT DayFrom, DayTo, HarvestPer FROM PM_SupplySetupHarvest WHERE RecordStatus < 201 AND SupplySetupID = " & intWeek10 & " ORDER BY DayFrom")
                    ' The result must be week 9's split exactly: windows starting on days 1 and 6
                    ' and taking 40 and 60. So the copy replaces the week's split rather than
                    ' adding to it.
                    Assert.Equal(New Integer() {1, 6}, dt.Rows.Cast(Of DataRow).Select(Function(dr) CInt(dr("DayFrom"))).ToArray)
                    Assert.Equal(New Decimal() {40D, 60D}, dt.Rows.Cast(Of DataRow).Select(Function(dr) CDec(dr("HarvestPer"))).ToArray)
                    ' The harvest grid shows them: the header, two windows and the new row.
                    Assert.Equal(4, SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexHarvest").Rows.Count)
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub EditingTheYieldOfATonnesPerHectareWeek_SetsItsYieldPerHectare()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                Dim intRegion As Integer = s.Region()
                ' This is a week-9 setup. The asserts below expect its DefaultYield to move from
                ' 20 to the edited value.
                Dim intSetup As Integer = SupplyJobTests.Setup(s, intStock, intRegion, 9, 60, 10, 20, 0)

                Dim frm As Form = s.ShowScreen("frmSupplyConfig", 5103)
                Try
                    Dim grid As C1FlexGrid = EditWeek(frm, intStock, intRegion, 9)
                    ' The column is found by name, so it doesn't depend on where the grid places
                    ' YieldPerUnit.
                    Dim c As Integer = grid.Cols("YieldPerUnit").Index
                    grid(grid.Row, c) = 35.5
                    ' Writing the cell from code is not a user edit, so the edit handler is called
                    ' directly with that row and column.
                    SupplyScreens.Raise(frm, "flexSupplyEdit_AfterEdit", grid, New RowColEventArgs(grid.Row, c))

                    Dim dt As DataTable = Table("SELECT YieldPerUnit, DefaultYield FROM PM_SupplySetup WHERE SupplySetupID = " & intSetup)
                    ' The edit must be saved to YieldPerUnit and also copied into DefaultYield,
                    ' both as 35.5.
                    Assert.Equal(35.5D, CDec(dt.Rows(0)("YieldPerUnit")))
                    Assert.Equal(35.5D, CDec(dt.Rows(0)("DefaultYield")))
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        ' ------------------------------------------------------------------ growth curve

        <Fact>
        Public Sub GrowthCurve_ChartsYieldPerUnitWhenNoWeekHasAYieldPerHectare()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                Dim intRegion As Integer = s.Region()
                ' Both setups pass 0 as the fourth value after the week, and the last values are 4
                ' and 6. The chart is expected to plot those last values.
                SupplyJobTests.Setup(s, intStock, intRegion, 10, 60, 14, 0, 4)
                SupplyJobTests.Setup(s, intStock, intRegion, 20, 80, 10, 0, 6)

                Dim frm As Form = s.ShowScreen("frmSupplyGrowthCurve", 5104)
                Try
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSelectStockCode"), intStock)
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSelectRegion"), intRegion)
                    ' Fill draws the curve for the chosen stock code and region.
                    SupplyScreens.Click(frm, "btnFill")
                    Dim chart As C1.Win.C1Chart.C1Chart = SupplyScreens.Ctl(Of C1.Win.C1Chart.C1Chart)(frm, "chartGC")
                    ' The right-hand axis title must be the YieldPerUnit caption from the
                    ' database, not a per-hectare caption.
                    Assert.Equal(SystemGlobals.myCaptions.ReadDBCaption("YieldPerUnit"), chart.ChartArea.AxisY2.Text)
                    ' Point 20 of the first series in the second chart group must read 6, the
                    ' value given to the week-20 setup.
                    Assert.Equal(6.0, CDbl(chart.ChartGroups(1).ChartData.SeriesList(0).Y(20)))
                    ' The expected bounds are 4 × 0.95 = 3.8 and 6 × 1.05 = 6.3, 5% beyond the
                    ' lowest and highest plotted values. They are compared to 3 decimal places.
                    Assert.Equal(3.8, chart.ChartArea.AxisY2.Min, 3)
                    Assert.Equal(6.3, chart.ChartArea.AxisY2.Max, 3)
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

    End Class

End Namespace
