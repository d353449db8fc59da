Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace SalesOrders

    ''' <summary>
    ''' The customers, stock codes and orders the Sales Orders tests work on, made afresh for each test with its own
    ''' names: a head customer (36 h dispatch time, euro prices) with one depot, a finished product of its own (10 per
    ''' box) and its box. Orders are written with the depot as their customer, as the order screens write them.
    ''' Reuses the Procurement tests' database helpers (own connection) and Ui (answers modal windows).
    ''' </summary>
    Public Class SalesData
        Public ReadOnly Tag As String = "S" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
        Public ReadOnly HeadID, DepotID, Product, Box As Integer

        Public Sub New()
            ProcurementFixture.SignIn()
            HeadID = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName, CustomerCode, CurrencyID, DefaultVAT, DispatchTime) VALUES (@p0, @p1, 2, 20, '36')", Tag & " foods", Tag)
            DepotID = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName, CustomerCode, ParentCustomerID) VALUES (@p0, @p1, @p2)", Tag & " depot", Tag & "D", HeadID)
            Box = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID) VALUES (10, @p0, 'Box', 3)", Tag & "B")
            Product = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID, CustomerID, StockCodeGroup, StockCodeSubGroup, QuantityPerUnit, UnitStockCodeID) " &
                                                "VALUES (3, @p0, 'Salad bag', 1, @p1, @p2, @p2, 10, @p3)", Tag & "P", HeadID, Tag, Box)
        End Sub

        ''' <summary>An order of the depot with one line of the product; returns its SalesItemID.</summary>
        Public Function Order(ByVal pStatus As Integer, ByVal pRequired As Date, ByVal pQuantity As Decimal, Optional ByVal pUnitPrice As Decimal = 0,
                              Optional ByVal pOrderDate As Object = Nothing, Optional ByVal pItemRef As String = Nothing) As Integer
            Dim so = ProcurementFixture.Insert("INSERT INTO PM_SalesOrder (CustomerID, OrderNo, OrderRef, OrderDate, DateRequired, OrderStatus) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                                               DepotID, "SO" & Tag & Orders, "REF" & Tag & Orders, If(pOrderDate, pRequired), pRequired, pStatus)
            Orders += 1
            Return ProcurementFixture.Insert("INSERT INTO PM_SalesOrderItems (SalesOrderID, StockCodeID, QuantityOrdered, UnitStockCodeID, UnitQuantity, UnitPrice, ItemRef) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)",
                                             so, Product, pQuantity, Box, pQuantity / 10, pUnitPrice, pItemRef)
        End Function
        Private Orders As Integer

        Public Function OrderOf(ByVal pSalesItemID As Integer) As Integer
            Return CInt(ProcurementFixture.Scalar("SELECT SalesOrderID FROM PM_SalesOrderItems WHERE SalesItemID = @p0", pSalesItemID))
        End Function

        ''' <summary>A lorry that took pQuantity of the line's product and pUnits boxes, on one pallet (batch).</summary>
        Public Function Dispatch(ByVal pSalesItemID As Integer, ByVal pQuantity As Decimal, ByVal pUnits As Decimal) As Integer
            Dim id = ProcurementFixture.Insert("INSERT INTO PM_Dispatch (GDN, CustomerID, DispatchDate, ETA, ConsignmentNo, LorryReg, Haulier, Complete) VALUES (@p0, @p1, @p2, @p2, @p3, @p4, @p5, 1)",
                                               "G" & Tag, DepotID, Date.Today, "C" & Tag, "LR" & Tag, "Haul " & Tag)
            Dim batch = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (Barcode, UserID) VALUES (@p0, 1)", "B" & Tag)
            For Each it In {(Product, pQuantity), (Box, pUnits)}
                Dim item = ProcurementFixture.Insert("INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID) VALUES (@p0, @p1)", batch, it.Item1)
                ProcurementFixture.Exec("INSERT INTO PM_DispatchItems (DispatchID, StockItemID, SalesItemID, Quantity) VALUES (@p0, @p1, @p2, @p3)", id, item, pSalesItemID, it.Item2)
            Next
            Return id
        End Function

        ' ---------------------------------------------------------------- screens
        Public Const Asm As String = "Lanvalor.TT.SalesOrders"

        ''' <summary>Opens a Sales Orders screen as T&amp;T Office's menu does (Forms.Show from the module DLL).</summary>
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

        Public Shared Function Grid(ByVal f As Form, ByVal pName As String) As C1.Win.C1FlexGrid.C1FlexGrid
            Return Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, pName)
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

        ''' <summary>Ticks the list item of this ID (a customer) in a checked list.</summary>
        Public Shared Sub Tick(ByVal lst As CheckedListBox, ByVal pID As Integer)
            For i As Integer = 0 To lst.Items.Count - 1
                If CType(lst.Items(i), SystemClasses.ListViewItemID).ID = pID Then
                    lst.SetItemChecked(i, True)
                    Exit Sub
                End If
            Next
            Throw New InvalidOperationException("no item " & pID & " in " & lst.Name)
        End Sub

        ''' <summary>Types into the cell at (row, column index) and presses Enter, as a user does.</summary>
        Public Shared Sub TypeAt(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal col As Integer, ByVal text As String)
            grid.Select(row, col)
            ' What F2 does (the stand-in's OnKeyDown cannot place the cursor past hidden frozen columns).
            Invoke(grid, "StartEditing", row, col)
            If grid.Editor Is Nothing Then Throw New InvalidOperationException("cell " & grid.Cols(col).Name & " is not editable")
            grid.Editor.Text = text
            Invoke(grid, "FinishEditing", False)
            Ui.Pump()
        End Sub

        Public Shared Sub Key(ByVal c As Control, ByVal k As Keys)
            GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {New KeyEventArgs(k)})
            Ui.Pump()
        End Sub

        Private Shared Sub Invoke(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal name As String, ParamArray args() As Object)
            GetType(C1.Win.C1FlexGrid.C1FlexGrid).BaseType.GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, args)
        End Sub

        ''' <summary>The forecast grid's column of this name on this day (each day has one block of columns).</summary>
        Public Shared Function DayCol(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pName As String, ByVal pDay As Date) As Integer
            For c As Integer = flex.Cols.Frozen To flex.Cols.Count - 1
                If flex.Cols(c).Name = pName AndAlso flex.Cols(c).UserData IsNot Nothing AndAlso CDate(flex.Cols(c).UserData) = pDay Then Return c
            Next
            Throw New InvalidOperationException("no " & pName & " column on " & pDay.ToShortDateString)
        End Function

        ''' <summary>The first data row whose cells in these two columns hold these values.</summary>
        Public Shared Function FindRow(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pCol1 As Integer, ByVal pValue1 As Object, ByVal pCol2 As Integer, ByVal pValue2 As Object) As Integer
            For r As Integer = flex.Rows.Fixed To flex.Rows.Count - 1
                If Convert.ToString(flex(r, pCol1)) = Convert.ToString(pValue1) AndAlso Convert.ToString(flex(r, pCol2)) = Convert.ToString(pValue2) Then Return r
            Next
            Return -1
        End Function

        ''' <summary>
        ''' frmPrintSalesOrders ends in clsReports.ViewReport: frmReports previews the report, or (no printer) says so.
        ''' Either way the layout embedded in the module must lay RPT_SalesOrders' rows out onto pages.
        ''' </summary>
        Public Shared Sub AssertReport(ByVal ui As Ui, ByVal pReport As String, ByVal cmd As SqlClient.SqlCommand, ByVal pRecords As Integer)
            Assert.True(SystemGlobals.Forms.IsLoaded("frmReports") OrElse ui.Messages.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0128")), pReport & ": " & String.Join(" | ", ui.Messages))
            Dim layouts As New clsReports
            layouts.LoadReportFile(Asm, "SalesOrderReports.xml")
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
