Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace StockControl

    ''' <summary>
    ''' The stock the Stock Control tests work on, made afresh for each test with its own names and barcodes: two
    ''' stock locations, a produce code (kg, 48 h use-by), a box and a pallet code, and batches of them written as
    ''' goods intake does (a batch, its items and their intake movements). Reuses the Procurement tests' database
    ''' helpers (own connection) and Ui (answers modal windows).
    ''' </summary>
    Public Class StockData
        Public ReadOnly Tag As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 7).ToUpper()
        Public ReadOnly LocationA, LocationB, Produce, Box, Pallet, SupplierID As Integer

        Public Sub New()
            ProcurementFixture.SignIn()
            LocationA = ProcurementFixture.Insert("INSERT INTO PM_Location (LocationName, StockLocation, IntakeLocation) VALUES (@p0, 1, 1)", Tag & " store A")
            LocationB = ProcurementFixture.Insert("INSERT INTO PM_Location (LocationName, StockLocation) VALUES (@p0, 1)", Tag & " store B")
            SupplierID = ProcurementFixture.Insert("INSERT INTO PM_Supplier (SupplierName) VALUES (@p0)", Tag & " farm")
            Produce = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID, DefaultUseBy, QAStatusID) VALUES (1, @p0, 'Lettuce', 1, 48, 1)", Tag & "L")
            Box = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID, DefaultWeight) VALUES (10, @p0, 'Box', 3, 0.5)", Tag & "B")
            Pallet = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultWeight) VALUES (11, @p0, 'Pallet', 20)", Tag & "P")
        End Sub

        ''' <summary>A batch at the location holding the produce (quantity, weight), boxes and one pallet.</summary>
        Public Function Batch(ByVal pPrefix As String, ByVal pLocation As Integer, ByVal pQuantity As Decimal, ByVal pWeight As Decimal,
                              Optional ByVal pBoxes As Integer = 10, Optional ByVal pPallets As Integer = 1) As String
            Dim strBarcode As String = pPrefix & Tag & Format(Batches, "00")
            Batches += 1
            Dim id As Integer = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (LocationID, Barcode, UserID) VALUES (@p0, @p1, 1)", pLocation, strBarcode)
            AddItem(id, Produce, pQuantity, pWeight, DateTime.Today.AddDays(2))
            If pBoxes > 0 Then AddItem(id, Box, pBoxes, 0, DateTime.Today.AddDays(30))
            If pPallets > 0 Then AddItem(id, Pallet, pPallets, 0, DateTime.Today.AddDays(30))
            Return strBarcode
        End Function
        Private Batches As Integer

        Public Function AddItem(ByVal pBatchID As Integer, ByVal pCode As Integer, ByVal pQuantity As Decimal, ByVal pWeight As Decimal, ByVal pUseBy As Object) As Integer
            Dim item As Integer = ProcurementFixture.Insert("INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID, SupplierID, UseByDate) VALUES (@p0, @p1, @p2, @p3)", pBatchID, pCode, SupplierID, pUseBy)
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, NetWeight) VALUES (@p0, 1, @p1, @p2)", item, pQuantity, If(pWeight = 0, Nothing, CObj(pWeight)))
            Return item
        End Function

        ''' <summary>The grid row of the batch's item of this stock code.</summary>
        Public Function ItemRow(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pBarcode As String, ByVal pCode As Integer) As Integer
            Dim strCode = CStr(ProcurementFixture.Scalar("SELECT StockCode FROM PM_StockCode WHERE StockCodeID = @p0", pCode))
            For r As Integer = flex.Rows.Fixed To flex.Rows.Count - 1
                If Convert.ToString(flex(r, "Barcode")) = pBarcode AndAlso Convert.ToString(flex(r, "StockCode")).StartsWith(strCode) Then Return r
            Next
            Return -1
        End Function

        Public Function BatchID(ByVal pBarcode As String) As Integer
            Return CInt(ProcurementFixture.Scalar("SELECT StockBatchID FROM PM_StockBatch WHERE Barcode = @p0", pBarcode))
        End Function

        ''' <summary>The current total of one stock code in a batch (from its movements).</summary>
        Public Function Quantity(ByVal pBarcode As String, ByVal pCode As Integer) As Decimal
            Return CDec(ProcurementFixture.Scalar("SELECT IFNULL(SUM(TotalQuantity), 0) FROM VW_StockItems WHERE Barcode = @p0 AND StockCodeID = @p1", pBarcode, pCode))
        End Function

        Public Function Weight(ByVal pBarcode As String, ByVal pCode As Integer) As Decimal
            Return CDec(ProcurementFixture.Scalar("SELECT IFNULL(SUM(TotalWeight), 0) FROM VW_StockItems WHERE Barcode = @p0 AND StockCodeID = @p1", pBarcode, pCode))
        End Function

        Public Function Field(ByVal pBarcode As String, ByVal pColumn As String) As Object
            Return ProcurementFixture.Scalar("SELECT " & pColumn & " FROM PM_StockBatch WHERE Barcode = @p0", pBarcode)
        End Function

        ' ---------------------------------------------------------------- screens
        Public Const Asm As String = "Lanvalor.TT.StockControl"

        ''' <summary>Opens a Stock Control screen as T&amp;T Office's menu does (Forms.Show from the module DLL).</summary>
        Public Shared Function Open(ByVal pName As String) As Form
            SystemGlobals.Forms.Show(pName, True, Asm)
            Ui.Pump()
            Dim f = SystemGlobals.Forms.GetLoadedForm(pName)
            If f Is Nothing Then Throw New InvalidOperationException(pName & " did not open")
            Return f
        End Function

        Public Shared Function Ctl(Of T As Control)(ByVal f As Form, ByVal pName As String) As T
            Dim c = f.Controls.Find(pName, True)
            If c.Length = 0 Then Throw New InvalidOperationException("no control " & pName)
            Return CType(CObj(c(0)), T)
        End Function

        Public Shared Function Grid(ByVal f As Form, ByVal pName As String) As C1.Win.C1FlexGrid.C1FlexGrid
            Return Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, pName)
        End Function

        Public Shared Sub Click(ByVal f As Form, ByVal pName As String)
            Dim c = f.Controls.Find(pName, True)
            If c.Length > 0 Then
                ' As a user does: first bring up the tab page the button is on.
                Dim p As Control = c(0)
                Do While p IsNot Nothing
                    If TypeOf p Is TabPage Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
                    p = p.Parent
                Loop
                Ui.Pump()
                CType(c(0), Button).PerformClick()
            Else
                For Each ts As ToolStrip In f.Controls.OfType(Of ToolStrip)()
                    If ts.Items.ContainsKey(pName) Then ts.Items(pName).PerformClick()
                Next
            End If
            Ui.Pump()
        End Sub

        Public Shared Sub SelectID(ByVal cbo As ComboBox, ByVal pID As Integer)
            For i As Integer = 0 To cbo.Items.Count - 1
                If TypeOf cbo.Items(i) Is RentaRio.FlatComboBoxItem AndAlso CType(cbo.Items(i), RentaRio.FlatComboBoxItem).ID = pID Then
                    cbo.SelectedIndex = i
                    Ui.Pump()
                    Exit Sub
                End If
            Next
            Throw New InvalidOperationException("no item " & pID & " in " & cbo.Name)
        End Sub

        ''' <summary>Ticks the list entries whose text starts with the test's tag.</summary>
        Public Sub TickMine(ByVal lst As CheckedListBox)
            For i As Integer = 0 To lst.Items.Count - 1
                lst.SetItemChecked(i, lst.Items(i).ToString.StartsWith(Tag))
            Next
        End Sub

        ''' <summary>Selects a grid row and clicks it.</summary>
        Public Shared Sub ClickRow(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal r As Integer)
            If r < flex.Rows.Fixed Then Throw New InvalidOperationException("no such row in " & flex.Name)
            flex.Select(r, flex.Cols.Fixed)
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(flex, New Object() {EventArgs.Empty})
            Ui.Pump()
        End Sub

        Public Shared Sub Key(ByVal c As Control, ByVal k As Keys)
            GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, New Object() {New KeyEventArgs(k)})
            Ui.Pump()
        End Sub

        ''' <summary>
        ''' A report preview opened (frmReports) or got as far as the printer check (MSG_0128 where the machine has no
        ''' printer); either way it had rows (not MSG_0028, no data) and raised no error.
        ''' </summary>
        Public Shared Sub AssertReportShown(ByVal ui As Ui)
            Dim blnShown As Boolean = SystemGlobals.Forms.IsLoaded("frmReports") OrElse ui.Messages.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0128"))
            Assert.True(blnShown, "report shown; messages: " & String.Join(" | ", ui.Messages))
            Assert.DoesNotContain(SystemGlobals.myCaptions.ReadCaption("MSG_0028"), ui.Messages)
            Assert.DoesNotContain(ui.Messages, Function(m) m.StartsWith("An error"))
        End Sub

        ''' <summary>Runs a rule's steps, failing on any error box the classes show (they report errors in one).</summary>
        Public Shared Sub Quietly(ByVal pSteps As Action)
            Dim msgs As New List(Of String)
            Ui.Run(Sub(ui)
                       pSteps()
                       msgs.AddRange(ui.Messages)
                   End Sub)
            Assert.Empty(msgs)
        End Sub

        ''' <summary>Types a barcode and presses Enter in the box.</summary>
        Public Shared Sub Scan(ByVal f As Form, ByVal pBox As String, ByVal pBarcode As String)
            Dim txt = Ctl(Of TextBox)(f, pBox)
            txt.Text = pBarcode
            Dim m = GetType(Control).GetMethod("OnKeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            m.Invoke(txt, New Object() {New KeyEventArgs(Keys.Enter)})
            Ui.Pump()
        End Sub

        Private Declare Function XQueryTree Lib "libX11" (ByVal d As IntPtr, ByVal w As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef n As Integer) As Integer

        ''' <summary>The child of a control whose window is on top on the screen (X's stacking order, not the Controls order).</summary>
        Public Shared Function TopWindow(ByVal c As Control) As Control
            Dim dpy = CType(System.Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms").GetProperty("Display", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), IntPtr)
            Dim root, parent, kids As IntPtr, n As Integer
            XQueryTree(dpy, c.Handle, root, parent, kids, n)
            Dim top = Runtime.InteropServices.Marshal.ReadIntPtr(kids, (n - 1) * IntPtr.Size)
            For Each k As Control In c.Controls
                XQueryTree(dpy, k.Handle, root, parent, kids, n)
                If parent = top Then Return k
            Next
            Return Nothing
        End Function
    End Class

End Namespace
