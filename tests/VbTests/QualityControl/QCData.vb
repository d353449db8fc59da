Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace QualityControl

    ''' <summary>
    ''' The delivery the Quality Control tests check, made afresh for each test with its own names: an intake and
    ''' stock location, a grower in a region, a produce code, a crate (2.5 kg) and a pallet code, a consignment line
    ''' on a field cropping, and a delivery (GRN) whose goods intake of 100 units / 120 kg became a stock batch (its
    ''' produce item and 40 crates, written as goods intake does). Reuses the Procurement tests' database helpers and
    ''' Ui (answers modal windows).
    ''' </summary>
    Public Class QCData
        Public ReadOnly Tag As String = "Q" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
        Public ReadOnly LocationID, RegionID, SupplierID, Produce, Crate, ConsignmentItemID, DeliveryID, FieldCroppingID As Integer
        Public ReadOnly GRN, Barcode As String

        Public Sub New(Optional ByVal pIntakeWeight As Decimal = 120)
            ProcurementFixture.SignIn()
            LocationID = ProcurementFixture.Insert("INSERT INTO PM_Location (LocationName, IntakeLocation, StockLocation) VALUES (@p0, 1, 1)", Tag & " intake")
            RegionID = ProcurementFixture.Insert("INSERT INTO PM_Region (RegionName) VALUES (@p0)", Tag & " region")
            SupplierID = ProcurementFixture.Insert("INSERT INTO PM_Supplier (SupplierName, SupplierTypeID, RegionID) VALUES (@p0, 1, @p1)", Tag & " farm", RegionID)
            Produce = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID) VALUES (1, @p0, 'Leeks', 1)", Tag & "L")
            Crate = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultWeight) VALUES (10, @p0, 'Crate', 2.5)", Tag & "C")
            ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultWeight) VALUES (11, @p0, 'Pallet', 20)", Tag & "P")
            Dim consignment = ProcurementFixture.Insert("INSERT INTO PM_Consignment (ConsignmentNo, SupplierID, OrderDate) VALUES (@p0, @p1, NOW())", Tag, SupplierID)
            ConsignmentItemID = ProcurementFixture.Insert("INSERT INTO PM_ConsignmentItems (ConsignmentID, StockCodeID, Quantity, DateRequired) VALUES (@p0, @p1, 100, NOW())", consignment, Produce)
            Dim field = ProcurementFixture.Insert("INSERT INTO CW_Field (PMFarmerID, FieldName) VALUES (0, @p0)", Tag & " field")
            Dim guid As String = System.Guid.NewGuid().ToString()
            FieldCroppingID = ProcurementFixture.Insert("INSERT INTO CW_FieldCropping (PMFieldCroppingGUID, PMFieldID, Variety) VALUES (@p0, @p1, 'Musselburgh')", guid, field)
            GRN = Tag & "G"
            Barcode = "INT" & Tag
            DeliveryID = ProcurementFixture.Insert("INSERT INTO PM_Delivery (GRN, LocationID, SupplierID, DispatchDate, DateArrived) VALUES (@p0, @p1, @p2, NOW(), NOW())", GRN, LocationID, SupplierID)
            ProcurementFixture.Insert("INSERT INTO PM_GoodsIntake (Barcode, SupplierID, DeliveryID, LocationID, ConsignmentItemID, StockCodeID, UnitStockCodeID, PMFieldCroppingGUID, ItemCount, UnitQuantity, NetWeight, DateArrived) " &
                                      "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, 100, 40, @p8, NOW())", Barcode, SupplierID, DeliveryID, LocationID, ConsignmentItemID, Produce, Crate, guid, pIntakeWeight)
            Dim batch = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (LocationID, Barcode, UserID) VALUES (@p0, @p1, 1)", LocationID, Barcode)
            AddItem(batch, Produce, 100, pIntakeWeight)
            AddItem(batch, Crate, 40, 0)
        End Sub

        Public Function AddItem(ByVal pBatchID As Integer, ByVal pCode As Integer, ByVal pQuantity As Decimal, ByVal pWeight As Decimal) As Integer
            Dim item = ProcurementFixture.Insert("INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID, SupplierID) VALUES (@p0, @p1, @p2)", pBatchID, pCode, SupplierID)
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, NetWeight) VALUES (@p0, 1, @p1, @p2)", item, pQuantity, If(pWeight = 0, Nothing, CObj(pWeight)))
            Return item
        End Function

        ''' <summary>Another open batch of the produce at the location (quantity, weight); returns its barcode.</summary>
        Public Function Batch(ByVal pSuffix As String, ByVal pQuantity As Decimal, ByVal pWeight As Decimal) As String
            Dim id = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (LocationID, Barcode, UserID) VALUES (@p0, @p1, 1)", LocationID, Barcode & pSuffix)
            AddItem(id, Produce, pQuantity, pWeight)
            Return Barcode & pSuffix
        End Function

        ''' <summary>A reject check already on the delivery line (reject weight, crates, gross; RejectType 1 arrival).</summary>
        Public Function Check(ByVal pRejectWeight As Decimal, Optional ByVal pCrates As Decimal = 0, Optional ByVal pGross As Decimal = 0,
                              Optional ByVal pRejectType As Integer = 1, Optional ByVal pExported As Boolean = False) As Integer
            Dim id = ProcurementFixture.Insert("INSERT INTO PM_ArrivalQACheck (LocationID, SampleCount, UsableSize, SampleSize, RejectType, QAFlag, UserID, DateEntered, Exported) VALUES (@p0, @p1, @p2, @p3, @p4, 1, 1, NOW(), @p5)",
                                               LocationID, pCrates, pGross, pRejectWeight, pRejectType, pExported)
            ProcurementFixture.Exec("INSERT INTO PM_ArrivalQACheckStock (ArrivalQAID, GRN, SupplierID, ConsignmentItemID, Barcode) VALUES (@p0, @p1, @p2, @p3, @p4)", id, GRN, SupplierID, ConsignmentItemID, Barcode)
            Return id
        End Function

        ''' <summary>The current total quantity or weight of one stock code in a batch (from its movements).</summary>
        Public Function Total(ByVal pBarcode As String, ByVal pCode As Integer, Optional ByVal pColumn As String = "TotalQuantity") As Decimal
            Return CDec(ProcurementFixture.Scalar("SELECT IFNULL(SUM(" & pColumn & "), 0) FROM VW_StockItems WHERE Barcode = @p0 AND StockCodeID = @p1", pBarcode, pCode))
        End Function

        Public Function BatchField(ByVal pBarcode As String, ByVal pColumn As String) As Object
            Return ProcurementFixture.Scalar("SELECT " & pColumn & " FROM PM_StockBatch WHERE Barcode = @p0", pBarcode)
        End Function

        ''' <summary>The QA actions written on a batch: "QAActionID:StockQuantity:StockPercentage" in order.</summary>
        Public Function Actions(ByVal pBarcode As String) As String
            Return CStr(ProcurementFixture.Scalar("SELECT IFNULL(GROUP_CONCAT(CONCAT(q.QAActionID, ':', CAST(q.StockQuantity AS DOUBLE), ':', CAST(ROUND(q.StockPercentage, 2) AS DOUBLE)) ORDER BY q.StockQAActionID SEPARATOR ' '), '') " &
                                                  "FROM PM_StockBatchQAAction q JOIN PM_StockBatch b ON b.StockBatchID = q.StockBatchID WHERE b.Barcode = @p0", pBarcode))
        End Function

        ' ---------------------------------------------------------------- screens
        Public Const Asm As String = "Lanvalor.TT.QualityControl"

        ''' <summary>Opens a Quality Control screen as T&amp;T Office's menu does (Forms.Show from the module DLL).</summary>
        Public Shared Function Open(ByVal pName As String) As Form
            SystemGlobals.Forms.Show(pName, True, Asm)
            Ui.Pump()
            Dim f = SystemGlobals.Forms.GetLoadedForm(pName)
            If f Is Nothing Then Throw New InvalidOperationException(pName & " did not open")
            Return f
        End Function

        Public Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal pName As String) As T
            Return CType(CObj(f.Controls.Find(pName, True)(0)), T)
        End Function

        Public Shared Sub Click(ByVal f As Form, ByVal pName As String)
            Ctl(Of Button)(f, pName).PerformClick()
            Ui.Pump()
        End Sub

        Public Shared Sub SelectID(ByVal cbo As ComboBox, ByVal pID As Integer)
            For i As Integer = 0 To cbo.Items.Count - 1
                If CType(cbo.Items(i), RentaRio.FlatComboBoxItem).ID = pID Then
                    cbo.SelectedIndex = i
                    Ui.Pump()
                    Exit Sub
                End If
            Next
            Throw New InvalidOperationException("no item " & pID & " in " & cbo.Name)
        End Sub

        ''' <summary>Types the text into the box and presses Enter, as a barcode scanner does.</summary>
        Public Shared Sub Scan(ByVal txt As TextBox, ByVal pText As String)
            txt.Text = pText
            GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(txt, New Object() {New KeyEventArgs(Keys.Enter)})
            Ui.Pump()
        End Sub

        ''' <summary>
        ''' Works frmRejectCheck as the checker does: scans the batch barcode (the form selects location, GRN, supplier,
        ''' stock code and crate unit), picks the field, types crates and gross weight (the form works out the reject
        ''' weight), enters a defect with its count, picks arrival or production and saves.
        ''' </summary>
        Public Sub RejectCheck(ByVal pCrates As Integer, ByVal pGross As Decimal, Optional ByVal pDefect As String = "",
                               Optional ByVal pProduction As Boolean = False)
            Dim f = Open("frmRejectCheck")
            Scan(Ctl(Of TextBox)(f, "txtBarcode"), Barcode)
            SelectID(Ctl(Of ComboBox)(f, "cboField"), FieldCroppingID)
            Ctl(Of TextBox)(f, "txtQuantity").Text = CStr(pCrates)
            Ctl(Of TextBox)(f, "txtGrossWeight").Text = CStr(pGross)
            If pDefect <> "" Then
                Dim flex = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRejects")
                GridInput.Type(flex, 1, "ArrivalQADefectID", pDefect)
                GridInput.Type(flex, 1, "DefectCount", "5")
            End If
            Ctl(Of RadioButton)(f, If(pProduction, "rdoProductionReject", "rdoArrivalReject")).Checked = True
            Click(f, "btnSave")
        End Sub

        ''' <summary>Ticks the grid rows of these barcodes (column 0) and clicks the grid, as a user does.</summary>
        Public Shared Sub Tick(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ParamArray pBarcodes() As String)
            Dim r As Integer = -1
            For Each bc In pBarcodes
                r = GridInput.FindRow(flex, "Barcode", bc)
                Assert.True(r > 0, bc & " is listed")
                flex(r, 0) = True
            Next
            flex.Select(r, 1)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(flex, New Object() {EventArgs.Empty})
            Ui.Pump()
        End Sub

        ''' <summary>
        ''' The print screens end in clsReports.ViewReport: frmReports previews the report, or (no printer) says so.
        ''' Either way the layout embedded in the module must lay the procedure's rows out onto pages.
        ''' </summary>
        Public Shared Sub AssertReport(ByVal ui As Ui, ByVal pFile As String, ByVal pReport As String, ByVal cmd As SqlClient.SqlCommand, ByVal pRecords As Integer)
            Assert.True(SystemGlobals.Forms.IsLoaded("frmReports") OrElse ui.Messages.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0128")), pReport & ": " & String.Join(" | ", ui.Messages))
            Dim layouts As New clsReports
            layouts.LoadReportFile(Asm, pFile)
            Dim rpt As New C1.C1Report.C1Report
            rpt.Load(layouts.ReportXml, pReport)
            cmd.Connection = SystemGlobals.PMdb.cnn
            rpt.DataSource.Recordset = SystemFunctions.OpenDataTable(cmd)
            rpt.Render()
            Assert.Equal(pRecords, CType(rpt.DataSource.Recordset, DataTable).Rows.Count)
            Assert.True(rpt.Page > 0, pReport & " has no pages")
        End Sub
    End Class

End Namespace
