Imports Lanvalor.TT.Common

Namespace Procurement

    ''' <summary>
    ''' The tests' own data: a CropWalker farm (with its DMS user, a field and a drilling of a crop of its own),
    ''' the supplier for that farm, a stock code cut from that crop (12 per unit, 240 per pallet) with the
    ''' drilling's current harvest assessment for it, a consignment line of 1000 ordered today and required
    ''' tomorrow, and two harvest crews.
    ''' </summary>
    Public Class ProcurementScenario
        ''' <summary>
        ''' One shared Random serves every scenario for its tags, its UCNs and the start of the ID
        ''' range.
        ''' </summary>
        Private Shared ReadOnly rnd As New Random()
        ' Each scenario takes the next number from a random start: numbers drawn one by one could meet in a run.
        Private Shared lastId As Integer = 900000 + rnd.Next(1, 90000)
        ''' <summary>
        ''' Tag is a random six-digit number, from 100000 to 999998, put into names and codes so
        ''' that each scenario's rows can be told apart.
        ''' </summary>
        Public ReadOnly Tag As String
        Public CropCode, DmsUserID, FarmerID, FarmID, FieldID, Ucn, CroppingID, SupplierID, StockCodeID As Integer
        Public ConsignmentID, ConsignmentItemID, CrewA, CrewB As Integer
        Public CroppingGuid As String
        Public ConsignmentNo, StockCode As String

        ''' <summary>
        ''' The rows go in parent-first order, because each insert uses IDs returned by the ones
        ''' before it.
        ''' </summary>
        Public Sub New(Optional ByVal withAssessment As Boolean = True, Optional ByVal withUcn As Boolean = True)
            Tag = rnd.Next(100000, 999999).ToString()
            ' lastId starts somewhere from 900001 to 989999 and rises by one per scenario, serving
            ' both as crop code and as DMS user ID.
            lastId += 1
            CropCode = lastId
            DmsUserID = lastId
            ' The crop code is stored as text here and in the cropping row, but as a number in
            ' PM_StockCodeCrops.
            ProcurementFixture.Exec("INSERT INTO CW_Crop (CropCode, Crop, Hide) VALUES (@p0, @p1, 0)", CropCode.ToString(), "Crop " & Tag)
            ProcurementFixture.Exec("INSERT INTO DMSData.dbo.PM_Users (UserID, UserName, LastUpdate) VALUES (@p0, @p1, @p2)", DmsUserID, "cw" & Tag, Date.Today.AddDays(-20))
            FarmerID = ProcurementFixture.Insert("INSERT INTO CW_Farmer (FarmerName, FarmerCode, UserID) VALUES (@p0, @p1, @p2)", "Farmer " & Tag, "F" & Tag, DmsUserID)
            FarmID = ProcurementFixture.Insert("INSERT INTO CW_Farm (PMFarmerID, FarmName) VALUES (@p0, @p1)", FarmerID, "Farm " & Tag)
            ' With no UCN, the value 0 is kept in Ucn while the UCN column is left out of the
            ' insert below.
            Ucn = If(withUcn, rnd.Next(1000, 99999), 0)
            ' The shorter statement has no @p4, so the Ucn passed fifth is unused when withUcn is
            ' False.
            FieldID = ProcurementFixture.Insert("INSERT INTO CW_Field (PMFieldGUID, PMFarmerID, PMFarmID, FieldName" & If(withUcn, ", UCN) VALUES (@p0, @p1, @p2, @p3, @p4)", ") VALUES (@p0, @p1, @p2, @p3)"),
                                                Guid.NewGuid().ToString(), FarmerID, FarmID, "Field " & Tag, Ucn)
            CroppingGuid = Guid.NewGuid().ToString()
            ' The drilling was drilled 60 days ago and has an EHD five days ahead.
            CroppingID = ProcurementFixture.Insert("INSERT INTO CW_FieldCropping (PMFieldCroppingGUID, PMFieldID, CropCode, Variety, Split, CropBlock, DrillDate, EHD, Unconfirmed) " &
                                                   "VALUES (@p0, @p1, @p2, @p3, 'A', 'B1', @p4, @p5, 0)", CroppingGuid, FieldID, CropCode.ToString(), "Variety " & Tag, Date.Today.AddDays(-60), Date.Today.AddDays(5))
            SupplierID = ProcurementFixture.Insert("INSERT INTO PM_Supplier (SupplierName, SupplierTypeID, PMFarmID, RecordStatus) VALUES (@p0, 1, @p1, 1)", "Supplier " & Tag, FarmID)
            StockCode = "T" & Tag
            ' The figures 12 per unit and 240 per pallet drive every unit and pallet count the
            ' tests expect.
            StockCodeID = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockCode, Description, QuantityPerUnit, PalletQuantity, RecordStatus) VALUES (@p0, @p1, 12, 240, 1)", StockCode, "Heads " & Tag)
            ProcurementFixture.Exec("INSERT INTO PM_StockCodeCrops (StockCodeID, CropCode, RecordStatus) VALUES (@p0, @p1, 1)", StockCodeID, CropCode)
            If withAssessment Then
                ' The stock code link on the drilling is this current assessment; leaving it out
                ' leaves the drilling with no stock code.
                ProcurementFixture.Exec("INSERT INTO PM_FieldHarvestAssessment (PMFieldCroppingGUID, StockCodeID, IsCurrent, RecordStatus, YieldAmount, QAScore) VALUES (@p0, @p1, 1, 1, 1200, 1)", CroppingGuid, StockCodeID)
            End If
            ConsignmentNo = "C" & Tag
            ConsignmentID = ProcurementFixture.Insert("INSERT INTO PM_Consignment (ConsignmentNo, SupplierID, OrderDate, OrderStatus, DeliveryName, RecordStatus) VALUES (@p0, @p1, @p2, 2, 'Packhouse', 1)", ConsignmentNo, SupplierID, Date.Now)
            ' The line orders 1000, required tomorrow; that is the date the harvest tests expect.
            ConsignmentItemID = ProcurementFixture.Insert("INSERT INTO PM_ConsignmentItems (ConsignmentID, StockCodeID, Quantity, DateRequired, RecordStatus) VALUES (@p0, @p1, 1000, @p2, 1)", ConsignmentID, StockCodeID, Date.Today.AddDays(1))
            CrewA = ProcurementFixture.Insert("INSERT INTO PM_UserGroup (GroupName, GroupTypeID, RecordStatus) VALUES (@p0, 1, 1)", "Crew " & Tag & " A")
            CrewB = ProcurementFixture.Insert("INSERT INTO PM_UserGroup (GroupName, GroupTypeID, RecordStatus) VALUES (@p0, 1, 1)", "Crew " & Tag & " B")
        End Sub

        ''' <summary>An allocation of the line to crew A for tomorrow with the drilling on it (quantity 480, 2 pallets).</summary>
        Public Function AddAllocation(Optional ByVal crew As Integer = 0) As Integer
            ' AllocationNo is one more than the highest existing number, and IFNULL makes it 1
            ' when the table is empty. A crew of 0 means crew A.
            Dim id As Integer = ProcurementFixture.Insert("INSERT INTO PM_HarvestAllocation (AllocationNo, ConsignmentItemID, UserGroupID, HarvestDate, Priority, UserID, RecordStatus) " &
                                                          "VALUES ((SELECT n FROM (SELECT IFNULL(MAX(AllocationNo), 0) + 1 AS n FROM PM_HarvestAllocation) x), @p0, @p1, @p2, 1, @p3, 1)",
                                                          ConsignmentItemID, If(crew = 0, CrewA, crew), Date.Today.AddDays(1), UserGlobals.gUserID)
            ' The figures match the stock code: 480 / 12 = 40 units and 480 / 240 = 2 pallets,
            ' which gives the two barcode labels.
            ProcurementFixture.Exec("INSERT INTO PM_HarvestAllocationItems (HarvestAllocationID, PMFieldCroppingGUID, Quantity, TotalUnits, TotalPallets, HarvestOrder, CutNumber, UserID, RecordStatus) " &
                                    "VALUES (@p0, @p1, 480, 40, 2, 1, 1, @p2, 20)", id, CroppingGuid, UserGlobals.gUserID)
            Return id
        End Function

        Public Function ItemID(ByVal allocationID As Integer) As Integer
            ' Only the allocation's item with RecordStatus below 201 is returned.
            Return CInt(ProcurementFixture.Scalar("SELECT HarvestAllocationItemID FROM PM_HarvestAllocationItems WHERE HarvestAllocationID = @p0 AND RecordStatus < 201", allocationID))
        End Function
    End Class

End Namespace
