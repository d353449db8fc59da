Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports RentaRio
Imports Xunit

Namespace SupplyForecast

    ''' <summary>
    ''' One test per Supply Forecast job, each through the screen T&amp;T Office opens for it (menu rows 5101-5105, Lanvalor.TT.Common's Forms.Show),
    ''' against ProduceManager_Dist through the SQL Server stand-in.
    ''' </summary>
    Public Class SupplyJobTests

        ''' <summary>
        ''' FindRow scans the rows below the fixed ones and skips node (group) rows. It compares
        ''' cell and value as strings, so an Integer id matches however the cell holds it. It
        ''' returns -1 when no row matches, which fails the callers' r &gt; 0 checks.
        ''' </summary>
        Friend Shared Function FindRow(ByVal grid As C1FlexGrid, ByVal pCol As Integer, ByVal pValue As Object) As Integer
            For r As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                If Not grid.Rows(r).IsNode AndAlso Convert.ToString(grid.GetData(r, pCol)) = Convert.ToString(pValue) Then Return r
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Empty or null cells count as 0 before conversion, so a blank forecast cell reads as 0
        ''' rather than throwing.
        ''' </summary>
        Private Shared Function Num(ByVal v As Object) As Decimal
            Return CDec(SystemFunctions.NullToZero(v, 0))
        End Function

        <Fact>
        Public Sub CustomerAvailability_SharesAShortWeeksSupplyProRata()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                Dim intCustomer As Integer = s.Customer()
                Dim intOther As Integer = s.Customer()
                ' Week-start dates keep the demand at +2 and +3 days and the assessment at +1 day
                ' inside the first week the grid shows.
                Dim datWeek As Date = SystemFunctions.GetWeekStartDate(Today)
                ' Demand 60 of the week's 100; supply 50 (25 t/ha over 2 ha), so this customer can have 30.
                s.Insert("PM_DemandForecast", "DemandForecastID", "CustomerID, StockCodeID, Quantity, DateRequired", intCustomer & ", " & intStock & ", 60, " & SupplyScreens.SQLDate(datWeek.AddDays(2)))
                ' The other customer's 40 brings the week's demand to 100, so this customer's
                ' share is 60%.
                s.Insert("PM_DemandForecast", "DemandForecastID", "CustomerID, StockCodeID, Quantity, DateRequired", intOther & ", " & intStock & ", 40, " & SupplyScreens.SQLDate(datWeek.AddDays(3)))
                Dim intFarmer As Integer, gField As Guid, gCrop As Guid
                s.Grower(s.Region(), intFarmer)
                ' The 2 ha cropping ends this week, so its 25 per ha gives this week's supply of
                ' 50.
                s.Cropping(s.Field(intFarmer, gField), "1", datWeek.AddDays(-60), datWeek, 2, gCrop)
                s.Assessment(gCrop, intStock, datWeek.AddDays(1), 25)

                ' ShowScreen opens the form by name for menu row 5101.
                Dim frm As Form = s.ShowScreen("frmCustomerAvailability", 5101)
                Try
                    ' Choosing the customer and clicking Fill loads the grid for this customer
                    ' only.
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboCustomer"), intCustomer)
                    SupplyScreens.Click(frm, "btnFill")
                    Dim grid As C1FlexGrid = SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexForecast")
                    Dim r As Integer = FindRow(grid, 2, intStock)
                    Assert.True(r > 0, "no row for the stock code")
                    ' The first week (this one) is in columns 4 (forecast) and 5 (available).
                    Assert.Equal(datWeek, CDate(grid.GetData(1, 4)))
                    Assert.Equal(60D, Num(grid.GetData(r, 4)))
                    Assert.Equal(30D, Num(grid.GetData(r, 5)))
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub HarvestAssessment_SavesTheYieldOfTheChosenCropping()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                ' A random code from 900000 upward keeps this crop apart from seeded ones. INSERT
                ' IGNORE leaves any existing row with that code as it is.
                Dim strCrop As String = CStr(900000 + New Random().Next(99999))
                SupplyScreens.Exec("INSERT IGNORE INTO CW_Crop (CropCode, Crop) VALUES ('" & strCrop & "', 'Test crop')")
                ' The registered delete removes the crop again when s is disposed.
                s.OnDispose("DELETE FROM CW_Crop WHERE CropCode = '" & strCrop & "'")
                ' DefaultCrop 1 makes intStock the crop's default stock code, which the field
                ' choice below picks up.
                s.Insert("PM_StockCodeCrops", "StockCodeCropID", "StockCodeID, CropCode, DefaultCrop", intStock & ", '" & strCrop & "', 1")
                Dim intFarmer As Integer, gField As Guid, gCrop As Guid
                Dim intSupplier As Integer = s.Grower(s.Region(), intFarmer)
                Dim intField As Integer = s.Field(intFarmer, gField)
                ' The cropping started 50 days ago and ends in 20 days, so it is current today,
                ' over 2 ha.
                s.Cropping(intField, strCrop, Today.AddDays(-50), Today.AddDays(20), 2, gCrop)

                Dim frm As Form = s.ShowScreen("frmHarvestAssessment", 5102)
                Try
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSupplier"), intSupplier)
                    ' The field's only current cropping is picked with it, and its crop's default stock code.
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboField"), intField)
                    Assert.Equal(intStock, SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboStockCode").ID)
                    ' A stock code without setup or default unit is assessed per ha (unit 16): 3000 over 2 ha is 6000.
                    Assert.Equal(16, SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboYieldUnit").ID)
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboQuality"), SystemFunctions.eQAScore.NonDam)
                    ' Setting the per-unit yield recalculates the total: 3000 × 2 ha = 6000.
                    SupplyScreens.Ctl(Of TextBox)(frm, "txtEstYield").Text = "3000"
                    Assert.Equal(6000, SystemFunctions.NullToZero(SupplyScreens.Ctl(Of TextBox)(frm, "txtTotalYield").Text))
                    ' Save is raised through its handler, and any "OK" prompts are answered. The
                    ' texts collected are added to the failure message below.
                    Dim texts As List(Of String) = SupplyScreens.Answer("OK", Sub() SupplyScreens.Raise(frm, "tbtnSave_Click", Nothing, EventArgs.Empty))

                    Dim dt As DataTable = SystemFunctions.OpenDataTable(New SqlClient.SqlCommand(
                        "SELECT StockCodeID, UnitID, YieldPerUnit, YieldAmount, TotalAmount, QAScore, TargetCut, IsCurrent, SupplierID FROM VW_FieldHarvestAssessmentDetails WHERE PMFieldCroppingGUID = '" & gCrop.ToString & "'", SystemGlobals.PMdb.cnn))
                    Assert.True(dt.Rows.Count = 1, "saved " & dt.Rows.Count & " assessments; " & String.Join(" | ", texts))
                    Dim dr As DataRow = dt.Rows(0)
                    Assert.Equal(intStock, CInt(dr("StockCodeID")))
                    Assert.Equal(16, CInt(dr("UnitID")))
                    Assert.Equal(3000D, CDec(dr("YieldAmount")))
                    Assert.Equal(6000D, CDec(dr("TotalAmount")))
                    Assert.Equal(1, CInt(dr("QAScore")))
                    ' TargetCut is saved as 100 even though the test never sets it.
                    Assert.Equal(100D, CDec(dr("TargetCut")))
                    Assert.Equal(intSupplier, CInt(dr("SupplierID")))
                    ' The list of the cropping's assessments now shows it.
                    Dim grid As C1FlexGrid = SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexPrevious")
                    ' Two rows remain, one of them the assessment just saved.
                    Assert.Equal(2, grid.Rows.Count)
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub HarvestAssessment_ShowsTheGrowthStageOfEachAssessmentOpened()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                ' This uses the database's existing Lettuce crop instead of making one.
                Dim strCrop As String = CStr(SupplyScreens.Scalar("SELECT CropCode FROM CW_Crop WHERE Crop = 'Lettuce'"))
                Dim intFarmer As Integer, gField As Guid, gCrop As Guid
                Dim intSupplier As Integer = s.Grower(s.Region(), intFarmer)
                Dim intField As Integer = s.Field(intFarmer, gField)
                s.Cropping(intField, strCrop, Today.AddDays(-50), Today.AddDays(20), 2, gCrop)
                ' Two current assessments with the same dates differ only in stage. intEarly keeps
                ' the first id, the Early one.
                Dim intEarly As Integer = 0
                For Each strStage As String In {"Early", "Late"}
                    Dim id As Integer = s.Insert("PM_FieldHarvestAssessment", "HarvestAssessmentID", "PMFieldCroppingGUID, StockCodeID, IsCurrent, RecordStatus, AssessmentDate, EndDate, GrowthStage, QAScore, TargetCut, YieldAmount, UserID, Updated",
                                                 "'" & gCrop.ToString & "', " & intStock & ", 1, 0, " & SupplyScreens.SQLDate(Today) & ", " & SupplyScreens.SQLDate(Today.AddDays(7)) & ", '" & strStage & "', 1, 50, 20, 1, NOW()")
                    If intEarly = 0 Then intEarly = id
                Next

                Dim frm As Form = s.ShowScreen("frmHarvestAssessment", 5102)
                Try
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSupplier"), intSupplier)
                    ' The field's only cropping is picked with it and its latest assessment shown.
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboField"), intField)
                    Dim cbo As FlatComboBox = SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboGrowthStage")
                    ' Of the two, the one inserted second, Late, is shown when the field is
                    ' chosen.
                    Assert.Equal("Late", cbo.Text)
                    ' Opening the other one from the list shows its stage instead.
                    Dim grid As C1FlexGrid = SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexPrevious")
                    ' The Early row is found by its HarvestAssessmentID column. The double-click
                    ' handler is raised directly, with the grid as sender.
                    grid.Row = FindRow(grid, grid.Cols("HarvestAssessmentID").Index, intEarly)
                    SupplyScreens.Raise(frm, "flexPrevious_DoubleClick", grid, EventArgs.Empty)
                    Assert.Equal("Early", cbo.Text)
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub HarvestAssessment_ListsTheStockCodesOfASeededCrop()
            Using s As New SupplyScreens
                ' The sample's Lettuce crop, which the sample's stock code LET is cut from.
                Dim strCrop As String = CStr(SupplyScreens.Scalar("SELECT CropCode FROM CW_Crop WHERE Crop = 'Lettuce'"))
                Dim intFarmer As Integer, gField As Guid, gCrop As Guid
                Dim intSupplier As Integer = s.Grower(s.Region(), intFarmer)
                Dim intField As Integer = s.Field(intFarmer, gField)
                s.Cropping(intField, strCrop, Today.AddDays(-50), Today.AddDays(20), 2, gCrop)

                Dim frm As Form = s.ShowScreen("frmHarvestAssessment", 5102)
                Try
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSupplier"), intSupplier)
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboField"), intField)
                    Dim cbo As FlatComboBox = SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboStockCode")
                    ' The stock codes are matched by their display text, in code and description
                    ' form.
                    Assert.Contains("LET - Iceberg lettuce", cbo.Items.Cast(Of FlatComboBoxItem)().Select(Function(i) i.Text))
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        <Fact>
        Public Sub SupplySetup_SaveWritesTheValuesToTheCheckedWeeks()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                Dim intRegion As Integer = s.Region()
                ' The display text and region name are read so the list and tree items can be
                ' found by what they show.
                Dim strCode As String = CStr(SupplyScreens.Scalar("SELECT DisplayText FROM VW_StockCode WHERE StockCodeID = " & intStock))
                Dim strRegion As String = CStr(SupplyScreens.Scalar("SELECT RegionName FROM PM_Region WHERE RegionID = " & intRegion))

                Dim frm As Form = s.ShowScreen("frmSupplyConfig", 5103)
                Try
                    ' Drilled crop is chosen because it sets the default unit checked in the rows
                    ' below.
                    SupplyScreens.Ctl(Of RadioButton)(frm, "radDrilledCrop").Checked = True
                    Dim lst As CheckedListBox = SupplyScreens.Ctl(Of CheckedListBox)(frm, "lstStockCodes")
                    ' The stock code is checked in the list by its display text.
                    lst.SetItemChecked(lst.Items.Cast(Of Object).ToList.FindIndex(Function(o) o.ToString = strCode), True)
                    Dim tv As TreeView = SupplyScreens.Ctl(Of TreeView)(frm, "tvRegions")
                    ' Single fails the test unless exactly one region node shows this name.
                    tv.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = strRegion).Checked = True
                    ' Planting weeks 10 to 12 set the range of weeks the values are written to.
                    For Each pair As String() In {({"txtPlantStart", "10"}), ({"txtPlantEnd", "12"}), ({"txtCropDuration", "70"}), ({"txtHarvestDuration", "14"}),
                                                   ({"txtHarvestPer", "90"}), ({"txtWastePer", "5"}), ({"txtYieldPerUnit", "4"}), ({"txtYieldPerHa", "30"})}
                        SupplyScreens.Ctl(Of TextBox)(frm, pair(0)).Text = pair(1)
                    Next
                    Dim texts As List(Of String) = SupplyScreens.Click(frm, "btnSave", "OK")

                    Dim dt As DataTable = SystemFunctions.OpenDataTable(New SqlClient.SqlCommand(
                        "SELECT DrillWeek, CropDuration, HarvestDuration, HarvestPer, WastePer, UnitID, YieldPerUnit, DefaultYield FROM PM_SupplySetup WHERE StockCodeID = " & intStock & " AND RegionID = " & intRegion & " ORDER BY DrillWeek", SystemGlobals.PMdb.cnn))
                    ' Every week of the new stock code and region gets its row; only weeks 10 to 12 take the values.
                    Assert.True(dt.Rows.Count = 53, dt.Rows.Count & " rows; " & String.Join(" | ", texts))
                    For Each dr As DataRow In dt.Rows
                        If CInt(dr("DrillWeek")) >= 10 And CInt(dr("DrillWeek")) <= 12 Then
                            Assert.Equal(70, CInt(dr("CropDuration")))
                            Assert.Equal(14, CInt(dr("HarvestDuration")))
                            Assert.Equal(90D, CDec(dr("HarvestPer")))
                            Assert.Equal(5D, CDec(dr("WastePer")))
                            ' A drilled crop's default unit is the second, kg/m2 (10).
                            Assert.Equal(10, CInt(dr("UnitID")))
                            Assert.Equal(4D, CDec(dr("YieldPerUnit")))
                            Assert.Equal(30D, CDec(dr("DefaultYield")))
                        Else
                            ' Weeks outside 10 to 12 get a row with CropDuration left NULL.
                            Assert.True(IsDBNull(dr("CropDuration")), "week " & CStr(dr("DrillWeek")) & " was written")
                        End If
                    Next
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        ''' <summary>Setup rows of the test's own for one stock code and region.</summary>
        Friend Shared Function Setup(ByVal s As SupplyScreens, ByVal pStock As Integer, ByVal pRegion As Integer, ByVal pWeek As Integer,
                                     ByVal pCrop As Integer, ByVal pHarvest As Integer, ByVal pDefaultYield As Single, ByVal pYieldPerUnit As Single) As Integer
            ' Every row written here uses UnitID 9. The values go straight into the SQL text.
            Return s.Insert("PM_SupplySetup", "SupplySetupID", "RegionID, StockCodeID, DrillWeek, CropDuration, HarvestDuration, UnitID, DefaultYield, YieldPerUnit",
                            pRegion & ", " & pStock & ", " & pWeek & ", " & pCrop & ", " & pHarvest & ", 9, " & pDefaultYield & ", " & pYieldPerUnit)
        End Function

        <Fact>
        Public Sub SupplyGrowthCurve_ChartsEachDrillWeeksHarvestAndYield()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                Dim intRegion As Integer = s.Region()
                ' Week 10 has a crop of 60 days and a harvest of 14 days, yielding 2000. Week 20
                ' has 80 and 10 days, yielding 8000.
                Setup(s, intStock, intRegion, 10, 60, 14, 2000, 0)
                Setup(s, intStock, intRegion, 20, 80, 10, 8000, 0)

                Dim frm As Form = s.ShowScreen("frmSupplyGrowthCurve", 5104)
                Try
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSelectStockCode"), intStock)
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboSelectRegion"), intRegion)
                    SupplyScreens.Click(frm, "btnFill")
                    Dim grid As C1FlexGrid = SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexGC")
                    ' Three rows are expected, two of them for the two drill weeks.
                    Assert.Equal(3, grid.Rows.Count)
                    ' The second week's harvest ends at 80 + 10 = 90 days.
                    Assert.Equal(90, CInt(grid.GetData(2, "EndCropDuration")))

                    Dim chart As C1.Win.C1Chart.C1Chart = SupplyScreens.Ctl(Of C1.Win.C1Chart.C1Chart)(frm, "chartGC")
                    Dim serie As C1.Win.C1Chart.ChartDataSeries = chart.ChartGroups(0).ChartData.SeriesList(0)
                    ' Week 10's candle runs from day 60 to day 74 after drilling.
                    Assert.Equal(74.0, CDbl(serie.Y(10)))
                    Assert.Equal(60.0, CDbl(serie.Y1(10)))
                    ' The day axis spans the earliest harvest start to the latest harvest end, 5 days each side.
                    Assert.Equal(55.0, chart.ChartArea.AxisY.Min)
                    Assert.Equal(95.0, chart.ChartArea.AxisY.Max)
                    ' The yield axis spans 2000 to 8000 with 5% each side.
                    Assert.Equal(1900.0, chart.ChartArea.AxisY2.Min, 3)
                    Assert.Equal(8400.0, chart.ChartArea.AxisY2.Max, 3)
                    Assert.True(SupplyScreens.Ctl(Of Control)(frm, "btnPrint").Enabled)
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' A grower with demand allocated to its field in the week of pDate (2 ha at 1000 less 10% waste: 1800) and
        ''' an assessment of 1500 harvested from that week.
        ''' </summary>
        Friend Shared Function SupplierWithDemandAndSupply(ByVal s As SupplyScreens, ByVal pStock As Integer, ByVal pDate As Date) As Integer
            ' The region comes from s and is used both for the grower and for the demand setup.
            Dim intRegion As Integer = s.Region()
            Dim intFarmer As Integer, gField As Guid, gCrop As Guid
            Dim intSupplier As Integer = s.Grower(intRegion, intFarmer)
            Dim intField As Integer = s.Field(intFarmer, gField)
            ' The setup's harvest week is the week number of pDate, which ties it to the
            ' allocation's harvest date. That gives 2 ha × 1000 less 10% waste, so 1800 is the
            ' demand.
            s.Insert("PM_DemandSetup", "DemandSetupID", "RegionID, StockCodeID, HarvestWeek, DefaultYield, WastePer", intRegion & ", " & pStock & ", " & SystemFunctions.GetWeekNo(pDate) & ", 1000, 10")
            s.Insert("PM_DemandAllocatonField", "DemandFieldID", "PMFieldGUID, StockCodeID, TotalArea, HarvestDate", "'" & gField.ToString & "', " & pStock & ", 2, " & SupplyScreens.SQLDate(pDate))
            ' The 1 ha cropping ends on pDate. The 1500 assessment on that date is the grower's
            ' supply for the week.
            s.Cropping(intField, "1", pDate.AddDays(-70), pDate, 1, gCrop)
            s.Assessment(gCrop, pStock, pDate, 1500)
            Return intSupplier
        End Function

        <Fact>
        Public Sub SupplyVDemand_ShowsEachGrowersWeeklyBalance()
            Using s As New SupplyScreens
                Dim intStock As Integer = s.StockCode()
                ' Two days after the week start keeps every date inside this week, the first one
                ' the grid shows.
                Dim datDay As Date = SystemFunctions.GetWeekStartDate(Today).AddDays(2)
                Dim intSupplier As Integer = SupplierWithDemandAndSupply(s, intStock, datDay)

                Dim frm As Form = s.ShowScreen("frmViewSupplyvDemand", 5105)
                Try
                    ' The weeks start at this one, in columns 3 (demand), 4 (supply) and 5 (balance).
                    SupplyScreens.Choose(SupplyScreens.Ctl(Of FlatComboBox)(frm, "cboStockCode"), intStock)
                    Dim grid As C1FlexGrid = SupplyScreens.Ctl(Of C1FlexGrid)(frm, "flexForecast")
                    ' The grower is found in column 1 by the supplier id.
                    Dim r As Integer = FindRow(grid, 1, intSupplier)
                    Assert.True(r > 0, "no row for the grower")
                    Assert.Equal(1800D, Num(grid.GetData(r, 3)))
                    Assert.Equal(1500D, Num(grid.GetData(r, 4)))
                    ' The balance is supply less demand: 1500 - 1800 = -300.
                    Assert.Equal(-300D, Num(grid.GetData(r, 5)))
                Finally
                    SupplyScreens.CloseScreen(frm)
                End Try
            End Using
        End Sub

    End Class

End Namespace
