Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports VbTests.StockControl
Imports Xunit

Namespace Production

    ''' <summary>
    ''' What the Production tests work on, made afresh for each test with its own names: a site (a stock location at
    ''' level 1) with one production line under it, a raw produce code, the product the line makes (a mix of the raw
    ''' code), a box and a pallet code, a job at the site for the raw code with one line on the production line, and
    ''' stock batches of raw produce at the site. Reuses the Procurement tests' database helpers and Ui, and the Stock
    ''' Control tests' screen helpers.
    ''' </summary>
    Public Class ProductionData
        Public ReadOnly Tag As String = "P" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
        Public ReadOnly Site, Line, SupplierID, Raw, Product, Box, Pallet, JobID, JobLineID As Integer

        ''' <param name="pLineStatus">the job line's APP_ProductionStatus (1 planned, 2 started)</param>
        Public Sub New(Optional ByVal pLineStatus As Integer = 2, Optional ByVal pBatchProduction As Boolean = False)
            ProcurementFixture.SignIn()
            SystemGlobals.gProductionID = 0
            Site = ProcurementFixture.Insert("INSERT INTO PM_Location (LocationName, LocationLevel, StockLocation, BatchProduction) VALUES (@p0, 1, 1, @p1)", Tag & " site", pBatchProduction)
            Line = ProcurementFixture.Insert("INSERT INTO PM_Location (LocationName, ParentLocationID, LocationLevel, ProductionLine) VALUES (@p0, @p1, 2, 1)", Tag & " line", Site)
            SupplierID = ProcurementFixture.Insert("INSERT INTO PM_Supplier (SupplierName, SupplierTypeID) VALUES (@p0, 1)", Tag & " farm")
            Dim kg As Integer = CInt(ProcurementFixture.Scalar("SELECT MIN(UnitID) FROM APP_Unit WHERE QuantityType = 1"))
            Raw = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID) VALUES (1, @p0, 'Raw carrots', @p1)", Tag & "R", kg)
            Box = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultWeight, DefaultCount) VALUES (10, @p0, 'Box', 0.5, 20)", Tag & "B")
            Pallet = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultWeight) VALUES (11, @p0, 'Pallet', 20)", Tag & "P")
            Product = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID, UnitStockCodeID, QuantityPerUnit, Packout) VALUES (3, @p0, 'Carrot pack', @p1, @p2, 12, 5)", Tag & "F", kg, Box)
            ProcurementFixture.Exec("INSERT INTO PM_StockCodeMix (ParentStockCodeID, StockCodeID, PercentMix) VALUES (@p0, @p1, 100)", Product, Raw)
            JobID = ProcurementFixture.Insert("INSERT INTO PM_ProductionJob (JobRef, LocationID, StockCodeID, StartTime, FinishTime, JobStatus, Priority, UserID, RecordStatus) VALUES (@p0, @p1, @p2, @p3, @p3, 1, 1, 1, 2)",
                                              Tag & " job", Site, Raw, Date.Today)
            JobLineID = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobLine (ProductionJobID, LocationID, StockCodeID, Quantity, UnitStockCodeID, StartTime, FinishTime, Status, UserID, RecordStatus) VALUES (@p0, @p1, @p2, 500, @p3, @p4, @p4, @p5, 1, 2)",
                                                  JobID, Line, Product, Box, Date.Now, pLineStatus)
        End Sub

        ''' <summary>A batch of raw produce at the site (QA status 3 passes into production), with boxes when given.</summary>
        Public Function Batch(ByVal pQuantity As Decimal, ByVal pWeight As Decimal, Optional ByVal pBoxes As Integer = 0, Optional ByVal pQAStatus As Integer = 3) As String
            Dim strBarcode As String = Tag & "B" & Batches
            Batches += 1
            Dim id As Integer = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (LocationID, Barcode, QAStatus, UserID) VALUES (@p0, @p1, @p2, 1)", Site, strBarcode, pQAStatus)
            AddItem(id, Raw, pQuantity, pWeight)
            If pBoxes > 0 Then AddItem(id, Box, pBoxes, 0)
            Return strBarcode
        End Function
        Private Batches As Integer

        Private Sub AddItem(ByVal pBatchID As Integer, ByVal pCode As Integer, ByVal pQuantity As Decimal, ByVal pWeight As Decimal)
            Dim item As Integer = ProcurementFixture.Insert("INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID, SupplierID) VALUES (@p0, @p1, @p2)", pBatchID, pCode, SupplierID)
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, NetWeight) VALUES (@p0, 1, @p1, @p2)", item, pQuantity, If(pWeight = 0, Nothing, CObj(pWeight)))
        End Sub

        Public Function BatchID(ByVal pBarcode As String) As Integer
            Return CInt(ProcurementFixture.Scalar("SELECT StockBatchID FROM PM_StockBatch WHERE Barcode = @p0", pBarcode))
        End Function

        ''' <summary>The stock left of a code in a batch, and its weight (from the movements).</summary>
        Public Function Quantity(ByVal pBarcode As String, ByVal pCode As Integer) As Decimal
            Return CDec(ProcurementFixture.Scalar("SELECT IFNULL(SUM(TotalQuantity), 0) FROM VW_StockItems WHERE Barcode = @p0 AND StockCodeID = @p1", pBarcode, pCode))
        End Function
        Public Function Weight(ByVal pBarcode As String, ByVal pCode As Integer) As Decimal
            Return CDec(ProcurementFixture.Scalar("SELECT IFNULL(SUM(TotalWeight), 0) FROM VW_StockItems WHERE Barcode = @p0 AND StockCodeID = @p1", pBarcode, pCode))
        End Function

        ''' <summary>Stock booked into the job (what production in writes), as goods going into it.</summary>
        Public Sub BookIn(ByVal pBarcode As String, ByVal pQuantity As Decimal, ByVal pWeight As Decimal)
            Dim item As Integer = CInt(ProcurementFixture.Scalar("SELECT StockItemID FROM VW_StockItems WHERE Barcode = @p0 AND StockCodeID = @p1", pBarcode, Raw))
            Dim input As Integer = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobInput (ProductionJobID, LocationID, SourceLocationID, StockItemID, Quantity, NetWeight, DateIn, UserID) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, 1)",
                                                             JobID, Line, Site, item, pQuantity, pWeight, Date.Now)
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, MovementSourceID, Quantity, NetWeight) VALUES (@p0, 4, @p1, @p2, @p3)", item, input, -pQuantity, -pWeight)
        End Sub

        ''' <summary>An output of the job on its line (1 final, 2 return, 99 waste).</summary>
        Public Function Output(ByVal pType As Integer, ByVal pUnits As Decimal, ByVal pItems As Decimal, ByVal pWeight As Decimal, Optional ByVal pCode As Integer = 0) As Integer
            Dim id As Integer = ProcurementFixture.Insert("INSERT INTO PM_ProductionJobOutput (ProductionJobID, LocationID, SourceLocationID, OutputType, StockCodeID, UnitQuantity, ItemCount, NetWeight, UserID) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, 1)",
                                                          JobID, Site, Line, pType, If(pCode = 0, Product, pCode), pUnits, pItems, pWeight)
            ProcurementFixture.Exec("UPDATE PM_ProductionJobOutput SET Barcode = @p1 WHERE ProductionOutputID = @p0", id, Tag & "O" & id)
            Return id
        End Function

        Public Function LineStatus() As Integer
            Return CInt(ProcurementFixture.Scalar("SELECT Status FROM PM_ProductionJobLine WHERE ProductionLineID = @p0", JobLineID))
        End Function

        ' ---------------------------------------------------------------- screens
        Public Const Asm As String = "Lanvalor.TT.Production"

        ''' <summary>Opens a Production screen as T&amp;T Office's menu does (Forms.Show from the module DLL).</summary>
        Public Shared Function Open(ByVal pName As String) As Form
            SystemGlobals.Forms.Show(pName, True, Asm)
            Ui.Pump()
            Dim f = SystemGlobals.Forms.GetLoadedForm(pName)
            If f Is Nothing Then Throw New InvalidOperationException(pName & " did not open")
            Return f
        End Function

        ''' <summary>The first open form of this name (a dialog a button opened).</summary>
        Public Shared Function Dialog(ByVal pName As String) As Form
            Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = pName AndAlso x.Visible)
        End Function

        Public Shared Function Combo(ByVal f As Form, ByVal pName As String) As RentaRio.FlatComboBox
            Return StockData.Ctl(Of RentaRio.FlatComboBox)(f, pName)
        End Function

        Public Shared Sub Pick(ByVal f As Form, ByVal pCombo As String, ByVal pID As Integer)
            StockData.SelectID(Combo(f, pCombo), pID)
        End Sub

        ''' <summary>Clicks a button of the planner's toolbar (toolStripProduction).</summary>
        Public Shared Sub Tool(ByVal f As Form, ByVal pName As String)
            StockData.Ctl(Of ToolStrip)(f, "toolStripProduction").Items(pName).PerformClick()
            Ui.Pump()
        End Sub

        Public Shared Sub SetText(ByVal f As Form, ByVal pBox As String, ByVal pText As String)
            StockData.Ctl(Of Control)(f, pBox).Text = pText
            Ui.Pump()
        End Sub
    End Class

End Namespace
