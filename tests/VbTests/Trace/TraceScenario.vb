Imports Lanvalor.TT.Common
Imports Xunit
Imports VbTests.Procurement

Namespace Trace

    ''' <summary>
    ''' The tests' own trace chain, every name and barcode carrying a tag of its own: a CropWalker drilling (with one
    ''' spray application) of a grower supplier, harvested for a consignment line (harvest allocation) and taken in
    ''' as intake INT{tag} (stock batch of raw stock code R{tag}, 100 in); 40 of it went into production job J{tag},
    ''' whose line finished on a day of its own (pack code P{tag}) and whose output PRO{tag} (10 of finished stock
    ''' code F{tag}) was dispatched on GDN G{tag} against sales order SO{tag} of customer Customer {tag}.
    ''' </summary>
    Public Class TraceScenario
        Private Shared ReadOnly rnd As New Random()
        ' Each scenario takes the next crop code from a random start: codes drawn one by one could meet in a run.
        Private Shared lastCrop As Integer = 800000 + rnd.Next(1, 90000)
        Public ReadOnly Tag As String
        Public FarmerID, FarmID, FieldID, CroppingID, SupplierID, RawCodeID, ProductCodeID As Integer
        Public ConsignmentID, ConsignmentItemID, AllocationID, AllocationItemID, IntakeID, IntakeBatchID, IntakeItemID As Integer
        Public JobID, LineID, OutputBatchID, OutputItemID, CustomerID, SalesOrderID, SalesItemID, DispatchID As Integer
        Public CroppingGuid, ConsignmentNo, IntakeBarcode, OutputBarcode, GDN, OrderNo, PackCode, Product As String
        Public LineFinished As Date

        Public Sub New()
            Tag = rnd.Next(100000, 999999).ToString()
            lastCrop += 1
            Dim crop As Integer = lastCrop
            ProcurementFixture.Exec("INSERT INTO CW_Crop (CropCode, Crop, Hide) VALUES (@p0, @p1, 0)", crop, "Crop " & Tag)
            FarmerID = ProcurementFixture.Insert("INSERT INTO CW_Farmer (FarmerName) VALUES (@p0)", "Farmer " & Tag)
            FarmID = ProcurementFixture.Insert("INSERT INTO CW_Farm (PMFarmerID, FarmName) VALUES (@p0, @p1)", FarmerID, "Farm " & Tag)
            FieldID = ProcurementFixture.Insert("INSERT INTO CW_Field (PMFieldGUID, PMFarmerID, PMFarmID, FieldName) VALUES (@p0, @p1, @p2, @p3)", Guid.NewGuid().ToString(), FarmerID, FarmID, "Field " & Tag)
            CroppingGuid = Guid.NewGuid().ToString()
            CroppingID = ProcurementFixture.Insert("INSERT INTO CW_FieldCropping (PMFieldCroppingGUID, PMFieldID, CropCode, Variety, Split, CropBlock, DrillDate, HarvestDate) " &
                                                   "VALUES (@p0, @p1, @p2, @p3, 'S1', @p4, @p5, @p6)", CroppingGuid, FieldID, crop, "Variety " & Tag, "B" & Tag, Date.Today.AddDays(-90), Date.Today.AddDays(-10))
            Product = "Spray " & Tag
            ProcurementFixture.Exec("INSERT INTO CW_FieldApplication (PMFieldCroppingID, ApplicationDate, ApplicationType, Product, Rate, UnitName) VALUES (@p0, @p1, 'Spray', @p2, 1.5, 'l/ha')", CroppingID, Date.Today.AddDays(-30), Product)
            SupplierID = ProcurementFixture.Insert("INSERT INTO PM_Supplier (SupplierName, SupplierTypeID, PMFarmID) VALUES (@p0, 1, @p1)", "Supplier " & Tag, FarmID)
            RawCodeID = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID) VALUES (1, @p0, @p1, 1)", "R" & Tag, "Raw " & Tag)
            ProductCodeID = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID) VALUES (3, @p0, @p1, 3)", "F" & Tag, "Packed " & Tag)

            ' Harvested for a consignment line and taken in.
            ConsignmentNo = "C" & Tag
            ConsignmentID = ProcurementFixture.Insert("INSERT INTO PM_Consignment (ConsignmentNo, SupplierID, OrderDate, OrderStatus) VALUES (@p0, @p1, @p2, 2)", ConsignmentNo, SupplierID, Date.Today.AddDays(-12))
            ConsignmentItemID = ProcurementFixture.Insert("INSERT INTO PM_ConsignmentItems (ConsignmentID, StockCodeID, Quantity, DateRequired) VALUES (@p0, @p1, 100, @p2)", ConsignmentID, RawCodeID, Date.Today.AddDays(-10))
            AllocationID = ProcurementFixture.Insert("INSERT INTO PM_HarvestAllocation (AllocationNo, ConsignmentItemID, HarvestDate, Priority) VALUES (@p0, @p1, @p2, 1)", CInt(Tag), ConsignmentItemID, Date.Today.AddDays(-10))
            AllocationItemID = ProcurementFixture.Insert("INSERT INTO PM_HarvestAllocationItems (HarvestAllocationID, PMFieldCroppingGUID, Quantity, TotalUnits, TotalPallets, HarvestOrder) VALUES (@p0, @p1, 100, 10, 1, 1)", AllocationID, CroppingGuid)
            IntakeBarcode = "INT" & Tag
            Dim intake = TakeIn(IntakeBarcode, ConsignmentItemID, 100)
            IntakeID = intake.Item1 : IntakeBatchID = intake.Item2 : IntakeItemID = intake.Item3
            ProcurementFixture.Exec("UPDATE PM_GoodsIntake SET PMFieldCroppingGUID = @p0, HarvestAllocationItemID = @p1 WHERE GoodsIntakeID = @p2", CroppingGuid, AllocationItemID, IntakeID)

            ' Packed on a production job whose line finished on a day no other scenario uses.
            LineFinished = Date.Today.AddDays(-rnd.Next(400, 20000)).AddHours(15)
            PackCode = "P" & Tag
            ProcurementFixture.Exec("INSERT INTO PM_TraceDateCodes (TraceCode, TraceDate) VALUES (@p0, @p1)", PackCode, LineFinished.Date)
            JobID = ProcurementFixture.Insert("INSERT INTO PM_ProductionJob (JobRef) VALUES (@p0)", "J" & Tag)
            LineID = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobLine (ProductionJobID, StockCodeID, Quantity, DUDate, StartTime, FinishTime) VALUES (@p0, @p1, 10, @p2, @p3, @p4)",
                                               JobID, ProductCodeID, LineFinished.Date.AddDays(3), LineFinished.AddHours(-2), LineFinished)
            AddInput(IntakeItemID, 40)
            OutputBarcode = "PRO" & Tag
            ProcurementFixture.Exec("INSERT INTO PM_ProductionJobOutput (ProductionJobID, Barcode, StockCodeID, ItemCount, NetWeight, DateOut) VALUES (@p0, @p1, @p2, 10, 40, @p3)", JobID, OutputBarcode, ProductCodeID, LineFinished)
            Dim output = AddBatch(OutputBarcode, ProductCodeID, 10, 5)
            OutputBatchID = output.Item1 : OutputItemID = output.Item2

            ' Sold and dispatched.
            CustomerID = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName) VALUES (@p0)", "Customer " & Tag)
            OrderNo = "SO" & Tag
            SalesOrderID = ProcurementFixture.Insert("INSERT INTO PM_SalesOrder (CustomerID, OrderNo, OrderRef, OrderDate, OrderStatus) VALUES (@p0, @p1, @p2, @p3, 3)", CustomerID, OrderNo, "R" & Tag, Date.Today.AddDays(-2))
            SalesItemID = ProcurementFixture.Insert("INSERT INTO PM_SalesOrderItems (SalesOrderID, StockCodeID, Quantity) VALUES (@p0, @p1, 10)", SalesOrderID, ProductCodeID)
            GDN = "G" & Tag
            DispatchID = ProcurementFixture.Insert("INSERT INTO PM_Dispatch (GDN, CustomerID, DispatchDate, Complete) VALUES (@p0, @p1, @p2, 1)", GDN, CustomerID, Date.Today.AddDays(-1))
            ProcurementFixture.Exec("INSERT INTO PM_DispatchItems (DispatchID, StockItemID, SalesItemID, Quantity, NetWeight) VALUES (@p0, @p1, @p2, 10, 40)", DispatchID, OutputItemID, SalesItemID)
        End Sub

        ''' <summary>A goods intake of raw stock for a consignment line and its stock batch; (intake, batch, item).</summary>
        Public Function TakeIn(ByVal barcode As String, ByVal consignmentItemID As Integer, ByVal quantity As Decimal) As Tuple(Of Integer, Integer, Integer)
            Dim intake = ProcurementFixture.Insert("INSERT INTO PM_GoodsIntake (Barcode, SupplierID, ConsignmentItemID, StockCodeID, ItemCount, NetWeight, DateArrived) VALUES (@p0, @p1, @p2, @p3, @p4, @p4, @p5)",
                                                   barcode, SupplierID, consignmentItemID, RawCodeID, quantity, Date.Today.AddDays(-9))
            Dim batch = AddBatch(barcode, RawCodeID, quantity, 1)
            Return Tuple.Create(intake, batch.Item1, batch.Item2)
        End Function

        ''' <summary>A stock batch with one item and the movement that booked it in; (batch, item).</summary>
        Public Function AddBatch(ByVal barcode As String, ByVal stockCodeID As Integer, ByVal quantity As Decimal, ByVal source As Integer) As Tuple(Of Integer, Integer)
            Dim batch = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (Barcode, QAStatus, DateAdded) VALUES (@p0, 3, @p1)", barcode, Date.Now)
            Dim item = ProcurementFixture.Insert("INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID, SupplierID) VALUES (@p0, @p1, @p2)", batch, stockCodeID, SupplierID)
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, NetWeight) VALUES (@p0, @p1, @p2, @p2)", item, source, quantity)
            Return Tuple.Create(batch, item)
        End Function

        ''' <summary>Books quantity of a stock item into the production job.</summary>
        Public Sub AddInput(ByVal stockItemID As Integer, ByVal quantity As Decimal)
            ProcurementFixture.Exec("INSERT INTO PM_ProductionJobInput (ProductionJobID, StockItemID, Quantity, NetWeight, DateIn) VALUES (@p0, @p1, @p2, @p2, @p3)", JobID, stockItemID, quantity, LineFinished.AddHours(-1))
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, NetWeight) VALUES (@p0, 4, @p1, @p1)", stockItemID, -quantity)
        End Sub

        ''' <summary>A second consignment of the same supplier, taken in as INT{tag}B and also packed on the job; its intake.</summary>
        Public Function AddOtherConsignmentIntoJob() As Integer
            Dim cons = ProcurementFixture.Insert("INSERT INTO PM_Consignment (ConsignmentNo, SupplierID, OrderDate, OrderStatus) VALUES (@p0, @p1, @p2, 2)", "D" & Tag, SupplierID, Date.Today.AddDays(-12))
            Dim item = ProcurementFixture.Insert("INSERT INTO PM_ConsignmentItems (ConsignmentID, StockCodeID, Quantity, DateRequired) VALUES (@p0, @p1, 50, @p2)", cons, RawCodeID, Date.Today.AddDays(-10))
            Dim intake = TakeIn("INT" & Tag & "B", item, 50)
            AddInput(intake.Item3, 20)
            Return item
        End Function
    End Class

End Namespace
