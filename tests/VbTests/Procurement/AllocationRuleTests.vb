Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit

Namespace Procurement

    ''' <summary>
    ''' The allocation rules frmHarvestAllocation applies as crops are ticked and edited, as a user meets them.
    ''' </summary>
    Public Class AllocationRuleTests

        ''' <summary>
        ''' xUnit creates an instance for each test, so every test starts signed in with add, edit
        ''' and delete rights and with gConsignmentID reset to 0.
        ''' </summary>
        Public Sub New()
            ProcurementFixture.SignIn()
        End Sub

        ''' <summary>Opens the allocation screen on the scenario's consignment line (its allocation bound).</summary>
        Private Shared Function OpenLine(ByVal s As ProcurementScenario) As Form
            ' Set before Open, because the form is created inside Open. This overwrites SignIn's
            ' 0.
            SystemGlobals.gConsignmentID = s.ConsignmentID
            Return Open(Of Form)("frmHarvestAllocation")
        End Function

        Private Shared Function ItemRow(ByVal itemID As Integer) As DataRow
            ' Queries the database on each call, so it shows what the screen has written. Rows(0)
            ' throws when the ID has no row.
            Return ProcurementFixture.Table("SELECT * FROM PM_HarvestAllocationItems WHERE HarvestAllocationItemID = @p0", itemID).Rows(0)
        End Function

        <Fact>
        Public Sub UntickingACropIsRefusedWhileGoodsIntakeHoldsItAndOtherwiseClosesIt()
            Dim s As New ProcurementScenario()
            Dim itemID = s.ItemID(s.AddAllocation())
            ' A goods intake row at RecordStatus 0 that points at the allocation item is what
            ' holds the crop.
            Dim intakeID = ProcurementFixture.Insert("INSERT INTO PM_GoodsIntake (ConsignmentItemID, HarvestAllocationItemID, ItemCount, RecordStatus) VALUES (@p0, @p1, 480, 0)", s.ConsignmentItemID, itemID)
            Ui.Run(Sub(ui)
                       Dim f = OpenLine(s)
                       Dim flex = Grid(f, "flexHarvestAllocation")
                       Dim r = FindRow(flex, "PMFieldCroppingGUID", s.CroppingGuid)
                       ' Space on the Allocated cell toggles it. With the intake live, the screen
                       ' shows MSG_0133, keeps the box ticked and leaves the item at status 20.
                       ClickCheck(flex, r, "Allocated")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0133"), ui.Messages)
                       Assert.True(CBool(flex(r, "Allocated")))
                       Assert.Equal(20, CInt(ItemRow(itemID)("RecordStatus")))

                       ' The intake is closed outside the screen while the form stays open. The
                       ' second toggle then succeeds, so the refusal depends on the intake's
                       ' status at the moment of the click.
                       ProcurementFixture.Exec("UPDATE PM_GoodsIntake SET RecordStatus = 201 WHERE GoodsIntakeID = @p0", intakeID)
                       ClickCheck(flex, r, "Allocated")
                       Assert.False(CBool(flex(r, "Allocated")))
                   End Sub)
            ' Checked after Ui.Run has closed the form: the item is at 201, and the consignment
            ' view's TotalAllocated is NULL.
            Assert.Equal(201, CInt(ItemRow(itemID)("RecordStatus")))
            Assert.True(IsDBNull(ProcurementFixture.Scalar("SELECT TotalAllocated FROM VW_Consignments WHERE ConsignmentItemID = @p0", s.ConsignmentItemID)))
        End Sub

        <Fact>
        Public Sub TickingACropWithAnUnconfirmedSprayRecordAsksFirst_NoLeavesItUnallocated()
            Dim s As New ProcurementScenario()
            ProcurementFixture.Exec("UPDATE CW_FieldCropping SET Unconfirmed = 1 WHERE PMFieldCroppingGUID = @p0", s.CroppingGuid)
            Ui.Run(Sub(ui)
                       ' Set before opening, so every message box in this run, including the
                       ' unconfirmed-spray question, is answered No.
                       ui.MessageBoxResult = DialogResult.No
                       Dim f = OpenLine(s)
                       ' A crew is chosen and saved before the crop grid is read and ticked.
                       SelectByID(Combo(f, "cboHarvestCrew"), s.CrewA)
                       Click(f, "tbtnSave")
                       Dim flex = Grid(f, "flexHarvestAllocation")
                       Dim r = FindRow(flex, "PMFieldCroppingGUID", s.CroppingGuid)
                       ClickCheck(flex, r, "Allocated")
                       ' Matched by substring of the message text rather than by caption ID.
                       Assert.Contains(ui.Messages, Function(m) m.Contains("unconfirmed spray record"))
                       Assert.False(CBool(flex(r, "Allocated")))
                   End Sub)
            ' Counts items below status 201 across all allocations of the line. A count of 0 means
            ' answering No wrote no live item.
            Assert.Equal(0L, CLng(ProcurementFixture.Scalar("SELECT COUNT(*) FROM PM_HarvestAllocationItems i JOIN PM_HarvestAllocation a ON a.HarvestAllocationID = i.HarvestAllocationID " &
                                                            "WHERE a.ConsignmentItemID = @p0 AND i.RecordStatus < 201", s.ConsignmentItemID)))
        End Sub

        <Fact>
        Public Sub NewHarvestDateAsksFirst_NoKeepsTheOldDate_YesClosesTheCrops()
            Dim s As New ProcurementScenario()
            Dim allocationID = s.AddAllocation()
            Dim itemID = s.ItemID(allocationID)
            ' A lambda, so each call re-reads the saved date.
            Dim harvestDate = Function() CDate(ProcurementFixture.Scalar("SELECT HarvestDate FROM PM_HarvestAllocation WHERE HarvestAllocationID = @p0", allocationID)).Date
            Ui.Run(Sub(ui)
                       Dim f = OpenLine(s)
                       Dim dtp = CType(f.Controls.Find("dtpHarvest", True)(0), DateTimePicker)

                       ' First pass: answering No to MSG_0143 puts the picker back to tomorrow,
                       ' leaves the saved HarvestDate at tomorrow and keeps the item at status 20.
                       ui.MessageBoxResult = DialogResult.No
                       dtp.Value = Date.Today.AddDays(3)
                       Click(f, "tbtnSave")
                       Assert.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0143"), ui.Messages)
                       Assert.Equal(Date.Today.AddDays(1), dtp.Value.Date)
                       Assert.Equal(Date.Today.AddDays(1), harvestDate())
                       Assert.Equal(20, CInt(ItemRow(itemID)("RecordStatus")))

                       ' Second pass: answering Yes keeps the new date. Its effects are checked
                       ' after Ui.Run has closed the form.
                       ui.MessageBoxResult = DialogResult.Yes
                       dtp.Value = Date.Today.AddDays(3)
                       Click(f, "tbtnSave")
                   End Sub)
            Assert.Equal(Date.Today.AddDays(3), harvestDate())
            ' Yes moved the allocation to three days out and closed its crop item at 201.
            Assert.Equal(201, CInt(ItemRow(itemID)("RecordStatus")))
        End Sub

        <Fact>
        Public Sub UnitsGiveQuantityAndPallets_PalletsRaiseTheLabelsButNeverLowerThem()
            Dim s As New ProcurementScenario()
            ' The line is packed in units of 24 to the pallet.
            Dim unitID = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockCode, Description, DefaultCount, RecordStatus) VALUES (@p0, 'Crate', 24, 1)", "U" & s.Tag)
            ProcurementFixture.Exec("UPDATE PM_ConsignmentItems SET UnitStockCodeID = @p0 WHERE ConsignmentItemID = @p1", unitID, s.ConsignmentItemID)
            Dim itemID = s.ItemID(s.AddAllocation())
            Ui.Run(Sub(ui)
                       Dim f = OpenLine(s)
                       Dim flex = Grid(f, "flexHarvestAllocation")
                       Dim r = FindRow(flex, "PMFieldCroppingGUID", s.CroppingGuid)
                       ' Typing units sets quantity and pallets; typing pallets afterwards sets
                       ' labels.
                       Type(flex, r, "TotalUnits", "80")
                       ' 80 units of 12 = 960; 80 / 24 = 3.33 pallets, rounded to 3.
                       Assert.Equal(960, CInt(flex(r, "QuantityAllocated")))
                       Assert.Equal(3, CInt(flex(r, "TotalPallets")))
                       ' Raising pallets from 3 to 5 lifts PalletLabels to 5. Lowering pallets to
                       ' 2 then leaves the labels at 5.
                       Type(flex, r, "TotalPallets", "5")
                       Assert.Equal(5, CInt(flex(r, "PalletLabels")))
                       Type(flex, r, "TotalPallets", "2")
                       Assert.Equal(5, CInt(flex(r, "PalletLabels")))
                   End Sub)
            ' No save is clicked, yet after Ui.Run closes the screen the row holds the last
            ' values: 960, 80 units, 2 pallets and 5 labels.
            Dim row = ItemRow(itemID)
            Assert.Equal(960D, CDec(row("Quantity")))
            Assert.Equal(80, CInt(row("TotalUnits")))
            Assert.Equal(2, CInt(row("TotalPallets")))
            Assert.Equal(5, CInt(row("PalletLabels")))
        End Sub

        <Fact>
        Public Sub TickedCropsAreCutInTurnAtTheOpenCutOfTheirDrilling()
            Dim s As New ProcurementScenario()
            ' Crew B already has the drilling at its second cut.
            Dim other = s.AddAllocation(s.CrewB)
            ProcurementFixture.Exec("UPDATE PM_HarvestAllocationItems SET CutNumber = 2 WHERE HarvestAllocationID = @p0", other)
            ' A second drilling in the same field, assessed for the stock code and never cut.
            Dim secondGuid = Guid.NewGuid().ToString()
            ProcurementFixture.Exec("INSERT INTO CW_FieldCropping (PMFieldCroppingGUID, PMFieldID, CropCode, Variety, DrillDate) VALUES (@p0, @p1, @p2, 'Second', @p3)",
                                    secondGuid, s.FieldID, s.CropCode.ToString(), Date.Today.AddDays(-50))
            ProcurementFixture.Exec("INSERT INTO PM_FieldHarvestAssessment (PMFieldCroppingGUID, StockCodeID, IsCurrent, RecordStatus, YieldAmount) VALUES (@p0, @p1, 1, 1, 500)", secondGuid, s.StockCodeID)
            ' Read before the screen runs. The new allocation must take the next number, for
            ' example 41 when the highest is 40.
            Dim nextNo = CInt(ProcurementFixture.Scalar("SELECT MAX(AllocationNo) + 1 FROM PM_HarvestAllocation"))
            Ui.Run(Sub(ui)
                       Dim f = OpenLine(s)
                       ' tbtnNew starts a fresh allocation. Choosing Crew A and saving gives it a
                       ' header before any crop is ticked.
                       Click(f, "tbtnNew")
                       SelectByID(Combo(f, "cboHarvestCrew"), s.CrewA)
                       Click(f, "tbtnSave")
                       Dim flex = Grid(f, "flexHarvestAllocation")
                       Assert.True(FindRow(flex, "PMFieldCroppingGUID", secondGuid) > 0, "both drillings are offered")
                       ' The second drilling is ticked first, so it is expected first in harvest
                       ' order.
                       ClickCheck(flex, FindRow(flex, "PMFieldCroppingGUID", secondGuid), "Allocated")
                       ClickCheck(flex, FindRow(flex, "PMFieldCroppingGUID", s.CroppingGuid), "Allocated")
                   End Sub)
            Dim items = ProcurementFixture.Table("SELECT a.AllocationNo, i.PMFieldCroppingGUID, i.HarvestOrder, i.CutNumber FROM PM_HarvestAllocation a " &
                                                 "INNER JOIN PM_HarvestAllocationItems i ON i.HarvestAllocationID = a.HarvestAllocationID " &
                                                 "WHERE a.ConsignmentItemID = @p0 AND a.UserGroupID = @p1 ORDER BY i.HarvestOrder", s.ConsignmentItemID, s.CrewA)
            ' Only Crew A's items are counted: exactly two, ordered by HarvestOrder. The never-cut
            ' drilling gets cut 1, while the original drilling gets cut 2, the same cut Crew B's
            ' item holds.
            Assert.Equal(2, items.Rows.Count)
            Assert.Equal(nextNo, CInt(items.Rows(0)("AllocationNo")))
            Assert.Equal({secondGuid, s.CroppingGuid}, items.Rows.Cast(Of DataRow).Select(Function(x) x("PMFieldCroppingGUID").ToString()).ToArray())
            Assert.Equal({1, 2}, items.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("HarvestOrder"))).ToArray())
            Assert.Equal({1, 2}, items.Rows.Cast(Of DataRow).Select(Function(x) CInt(x("CutNumber"))).ToArray())
        End Sub

        <Fact>
        Public Sub OverAllocatingWarnsAndRaisesTheAcceptedQuantity()
            Dim s As New ProcurementScenario()
            Dim itemID = s.ItemID(s.AddAllocation())
            ' The 1200 is written straight to the item before opening, so the warning must come
            ' from the screen's load.
            ProcurementFixture.Exec("UPDATE PM_HarvestAllocationItems SET Quantity = 1200 WHERE HarvestAllocationItemID = @p0", itemID)
            Ui.Run(Sub(ui)
                       Dim f = OpenLine(s)
                       Assert.True(f.Controls.Find("lblQuantityWarning", True)(0).Visible)
                   End Sub)
            ' After closing, the line's QuantityAccepted has been raised to the allocated 1200.
            Assert.Equal(1200D, CDec(ProcurementFixture.Scalar("SELECT QuantityAccepted FROM PM_ConsignmentItems WHERE ConsignmentItemID = @p0", s.ConsignmentItemID)))
        End Sub

        <Fact>
        Public Sub StaleCropwalkerDataWarnsOnlyPastTheGracePeriod()
            Dim s As New ProcurementScenario()
            s.AddAllocation()
            ' The grace period is a shared APP_Config row; the Finally block puts it back to NULL.
            ProcurementFixture.Exec("UPDATE APP_Config SET OptionValue = '14' WHERE OptionID = @p0", CInt(clsConfig.eOptionID.opt_CWUpdateGracePeriod))
            Try
                Ui.Run(Sub(ui)
                           ' The farm's device last synchronised 20 days ago.
                           Dim f = OpenLine(s)
                           Dim lbl = f.Controls.Find("lblCWDataWarning", True)(0)
                           Assert.True(lbl.Visible)
                           ' 20 days exceeds the 14-day grace period, so the label shows, with the
                           ' day count in its text.
                           Assert.Contains("(20 days)", lbl.Text)
                       End Sub)
                ' LastUpdate at 10 days ago is inside the 14 days, so a fresh open must hide the
                ' label. The row lives in the DMSData database, named by its three-part name.
                ProcurementFixture.Exec("UPDATE DMSData.dbo.PM_Users SET LastUpdate = @p0 WHERE UserID = @p1", Date.Today.AddDays(-10), s.DmsUserID)
                Ui.Run(Sub(ui)
                           Dim f = OpenLine(s)
                           Assert.False(f.Controls.Find("lblCWDataWarning", True)(0).Visible)
                       End Sub)
            Finally
                ' Runs even when an assertion fails, so later tests do not inherit the 14-day
                ' setting.
                ProcurementFixture.Exec("UPDATE APP_Config SET OptionValue = NULL WHERE OptionID = @p0", CInt(clsConfig.eOptionID.opt_CWUpdateGracePeriod))
            End Try
        End Sub

    End Class

End Namespace
