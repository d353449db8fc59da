Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports Xunit
Imports VbTests.Procurement

Namespace Dispatch

    ''' <summary>
    ''' The tests' own data: a dispatch site, a customer with one depot, a product (by kg) with its box and pallet, a
    ''' confirmed order of the depot's for 100 kg in 10 boxes required today, and a QA-checked intake batch at the site
    ''' holding 60 kg (300 kg net) in 6 boxes on 1 pallet.
    ''' </summary>
    Public Class DispatchScenario
        ''' <summary>
        ''' Shared by every scenario in the run, so the tags of successive scenarios come from one
        ''' sequence.
        ''' </summary>
        Private Shared ReadOnly rnd As New Random()
        ''' <summary>
        ''' Six digits from 100000 to 999998, because Random.Next excludes its upper bound. The tag
        ''' is added to every name, code, barcode and reference the scenario inserts, so this
        ''' scenario's rows can be told apart from other rows in the same database.
        ''' </summary>
        Public ReadOnly Tag As String
        Public LocationID, CustomerID, DepotID, ProductID, BoxID, PalletID, SalesOrderID, SalesItemID As Integer
        Public StockBatchID, ProductItemID, BoxItemID, PalletItemID As Integer
        Public Barcode, OrderRef As String

        ''' <summary>
        ''' qaStatus lets a test build the intake batch with a QA status other than 3. Every row is
        ''' inserted here through ProcurementFixture.Insert, so each ID field holds a real identity
        ''' that a screen can select.
        ''' </summary>
        Public Sub New(Optional ByVal qaStatus As Integer = 3)
            Tag = rnd.Next(100000, 999999).ToString()
            LocationID = ProcurementFixture.Insert("INSERT INTO PM_Location (LocationName, LocationLevel, IntakeLocation, StockLocation) VALUES (@p0, 1, 1, 1)", "Site " & Tag)
            CustomerID = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName, CustomerCode) VALUES (@p0, @p1)", "Customer " & Tag, "C" & Tag)
            ' The depot is a second customer row whose ParentCustomerID is the customer just
            ' inserted. The sales order below and every lorry from AddDispatch are raised against
            ' the depot, not the parent.
            DepotID = ProcurementFixture.Insert("INSERT INTO PM_Customer (CustomerName, CustomerCode, ParentCustomerID, DispatchTime) VALUES (@p0, @p1, @p2, '6')", "Depot " & Tag, "D" & Tag, CustomerID)
            ProductID = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultUnitID) VALUES (3, @p0, @p1, 1)", "P" & Tag, "Lettuce " & Tag)
            BoxID = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultWeight, DefaultCount) VALUES (10, @p0, @p1, 0.5, 10)", "B" & Tag, "Box " & Tag)
            PalletID = ProcurementFixture.Insert("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description, DefaultWeight) VALUES (11, @p0, @p1, 20)", "L" & Tag, "Pallet " & Tag)
            OrderRef = "R" & Tag
            ' OrderDate is now and DateRequired is noon today, so the order always falls on
            ' today's date.
            SalesOrderID = ProcurementFixture.Insert("INSERT INTO PM_SalesOrder (CustomerID, OrderNo, OrderRef, OrderDate, DateRequired, OrderStatus) VALUES (@p0, @p1, @p2, @p3, @p4, 2)",
                                                     DepotID, "SO" & Tag, OrderRef, Date.Now, Date.Today.AddHours(12))
            ' The single order line asks for 100 of the product, with 10 of the box as its unit
            ' quantity.
            SalesItemID = ProcurementFixture.Insert("INSERT INTO PM_SalesOrderItems (SalesOrderID, StockCodeID, Quantity, UnitStockCodeID, UnitQuantity) VALUES (@p0, @p1, 100, @p2, 10)",
                                                    SalesOrderID, ProductID, BoxID)
            Barcode = "INT" & Tag
            ' The batch is inserted before AddItem runs, because AddItem reads StockBatchID.
            StockBatchID = ProcurementFixture.Insert("INSERT INTO PM_StockBatch (LocationID, Barcode, QAStatus, UserID) VALUES (@p0, @p1, @p2, 1)", LocationID, Barcode, qaStatus)
            ' 60 at 300 net gives 5 net per unit, the same factor AddLoad uses. The box and pallet
            ' items carry no net weight.
            ProductItemID = AddItem(ProductID, 60, 300)
            BoxItemID = AddItem(BoxID, 6, 0)
            PalletItemID = AddItem(PalletID, 1, 0)
        End Sub

        ''' <summary>
        ''' The item row itself holds no quantity; its stock is the sum of its movements (see
        ''' StockOf). Each item gets one opening movement dated yesterday. The function returns the
        ''' item's identity, not the movement's.
        ''' </summary>
        Private Function AddItem(ByVal stockCodeID As Integer, ByVal quantity As Decimal, ByVal weight As Decimal) As Integer
            Dim id = ProcurementFixture.Insert("INSERT INTO PM_StockBatchItems (StockBatchID, StockCodeID) VALUES (@p0, @p1)", StockBatchID, stockCodeID)
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, Quantity, NetWeight, MovementDate) VALUES (@p0, 1, @p1, @p2, @p3)",
                                    id, quantity, weight, Date.Now.AddDays(-1))
            Return id
        End Function

        ''' <summary>A lorry of the site to the depot (GDN and haulier of its own, today).</summary>
        Public Function AddDispatch(Optional ByVal complete As Boolean = False) As Integer
            ' @p3 is passed once and used for both DispatchDate and ETA, so the lorry is due the
            ' day it leaves. The GDN is the tag, so all lorries added by one scenario share one
            ' GDN.
            Return ProcurementFixture.Insert("INSERT INTO PM_Dispatch (LocationID, GDN, CustomerID, DispatchDate, ETA, LorryReg, Haulier, Complete, UserID) VALUES (@p0, @p1, @p2, @p3, @p3, @p4, @p5, @p6, 1)",
                                             LocationID, Tag, DepotID, Date.Today, "LR" & Tag, "Haulier " & Tag, complete)
        End Function

        ''' <summary>A loaded line: the given kg of the batch's product and boxes on the lorry, with their movements out.</summary>
        Public Function AddLoad(ByVal dispatchID As Integer, ByVal kg As Decimal, ByVal boxes As Decimal, Optional ByVal position As Integer = 1) As Integer
            ' Net weight is kg * 5, matching the batch's 60 kg to 300 net. For example, loading 20
            ' kg writes Quantity 20 and NetWeight 100.
            Dim id = ProcurementFixture.Insert("INSERT INTO PM_DispatchItems (DispatchID, StockItemID, SalesItemID, Position, Quantity, NetWeight, UserID, Updated) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, 1, @p6)",
                                               dispatchID, ProductItemID, SalesItemID, position, kg, kg * 5, Date.Now)
            ' Each dispatch line takes stock out through a movement of the negated amounts, with
            ' MovementSourceID pointing at that line. After AddLoad(d, 20, 2) on a fresh scenario,
            ' StockOf gives 40 for ProductItemID and 4 for BoxItemID.
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, MovementSourceID, Quantity, NetWeight) VALUES (@p0, 12, @p1, @p2, @p3)", ProductItemID, id, -kg, -kg * 5)
            ' The boxes go on a second dispatch line at the same position, with a count and no net
            ' weight.
            Dim box = ProcurementFixture.Insert("INSERT INTO PM_DispatchItems (DispatchID, StockItemID, SalesItemID, Position, Quantity, UserID, Updated) VALUES (@p0, @p1, @p2, @p3, @p4, 1, @p5)",
                                                dispatchID, BoxItemID, SalesItemID, position, boxes, Date.Now)
            ProcurementFixture.Exec("INSERT INTO PM_StockBatchMovements (StockItemID, MovementSource, MovementSourceID, Quantity) VALUES (@p0, 12, @p1, @p2)", BoxItemID, box, -boxes)
            ' Only the product line's ID is returned; the box line shares its DispatchID and
            ' position.
            Return id
        End Function

        ''' <summary>
        ''' Sums the item's movements whose RecordStatus is below 201, giving 0 when there are none.
        ''' A movement set to 201 or higher drops out of the stock.
        ''' </summary>
        Public Function StockOf(ByVal stockItemID As Integer) As Decimal
            Return CDec(ProcurementFixture.Scalar("SELECT IFNULL(SUM(Quantity), 0) FROM PM_StockBatchMovements WHERE StockItemID = @p0 AND RecordStatus < 201", stockItemID))
        End Function
    End Class

    ''' <summary>
    ''' Opens the Dispatch screens as T&amp;T Office does (Lanvalor.TT.Common's Forms.Show of the form in Lanvalor.TT.Dispatch.dll from
    ''' AppPath) and works their controls.
    ''' </summary>
    Public Module DispatchScreens
        ''' <summary>
        ''' The assembly Forms.Show loads screens from, and the default assembly for report layouts
        ''' in AssertReportShown.
        ''' </summary>
        Public Const Asm As String = "Lanvalor.TT.Dispatch"

        ''' <summary>
        ''' Pump lets the form load before it is looked up. The assertion fails the test when no
        ''' form is loaded under that name.
        ''' </summary>
        Public Function Open(ByVal name As String) As Form
            SystemGlobals.Forms.Show(name, True, Asm)
            Ui.Pump()
            Dim f = SystemGlobals.Forms.GetLoadedForm(name)
            Assert.NotNull(f)
            Return f
        End Function

        ''' <summary>
        ''' Searches the whole control tree and takes the first match. A missing name indexes an
        ''' empty array and throws.
        ''' </summary>
        Public Function Ctl(Of T As Control)(ByVal f As Form, ByVal name As String) As T
            Return CType(f.Controls.Find(name, True)(0), T)
        End Function

        ''' <summary>Opens frmDispatch on the scenario's site and, when given, one of its lorries.</summary>
        Public Function OpenDispatch(ByVal s As DispatchScenario, Optional ByVal dispatchID As Integer = 0) As Form
            Dim f = Open("frmDispatch")
            ' The location is chosen before the lorry. SelectByID throws when the ID is not among
            ' the combo's items.
            ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboLocation"), s.LocationID)
            If dispatchID > 0 Then ProcurementScreens.SelectByID(ProcurementScreens.Combo(f, "cboDispatch"), dispatchID)
            Return f
        End Function

        ''' <summary>Types a value into a cell and presses Enter (the grid's own validation and after-edit run).</summary>
        Public Sub TypeCell(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal col As Integer, ByVal text As String)
            ' OnKeyDown and FinishEditing are non-public, so they are reached by reflection. F2
            ' opens the cell's editor, and FinishEditing commits the typed text.
            grid.Select(row, col)
            GetType(C1.Win.C1FlexGrid.C1FlexGrid).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New KeyEventArgs(Keys.F2)})
            ' When F2 opened no editor, the test fails here rather than on a null reference.
            Assert.NotNull(grid.Editor)
            grid.Editor.Text = text
            GetType(C1.Win.C1FlexGrid.C1FlexGrid).GetMethod("FinishEditing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {False})
        End Sub

        ''' <summary>Clicks a link label on its link text where the label draws it, as a user does.</summary>
        Public Sub ClickLink(ByVal lnk As LinkLabel)
            ' Draws the label into a bitmap and scans it column by column, left to right, for the
            ' first pixel exactly in LinkColor. The mouse events are then sent at that point on
            ' the link text.
            Using bmp As New Drawing.Bitmap(lnk.Width, lnk.Height)
                lnk.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, lnk.Width, lnk.Height))
                For x As Integer = 0 To bmp.Width - 1
                    For y As Integer = 0 To bmp.Height - 1
                        If bmp.GetPixel(x, y).ToArgb() = lnk.LinkColor.ToArgb() Then
                            ' Mouse down then up at the same point, through the protected
                            ' handlers. Pump then lets the resulting work run before the method
                            ' returns.
                            For Each m In {"OnMouseDown", "OnMouseUp"}
                                GetType(LinkLabel).GetMethod(m, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lnk, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
                            Next
                            Ui.Pump()
                            Return
                        End If
                    Next
                Next
            End Using
            ' Reached only when no pixel of the drawn label matches LinkColor's ARGB exactly.
            Throw New InvalidOperationException(lnk.Name & " shows no link text")
        End Sub

        ''' <summary>The first data row whose column holds the value (-1 when none).</summary>
        Public Function FindRow(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal col As Integer, ByVal value As Object) As Integer
            ' Starts past the fixed rows, so header captions never match. Both sides are compared
            ' as strings, with an empty cell read as "", so a value of 5 finds a cell holding 5 or
            ' "5". The column is given by index, unlike GridInput.FindRow.
            For r As Integer = grid.Rows.Fixed To grid.Rows.Count - 1
                If Object.Equals(CStr(If(grid(r, col), "")), CStr(value)) Then Return r
            Next
            Return -1
        End Function

        ''' <summary>Closes the stock label dialog clsStockBatch.PrintLabel opens (counted in labels).</summary>
        Public Function CloseLabels(ByVal labels As List(Of String)) As Func(Of Form, Boolean)
            ' Meant for Ui.Answer. Any other modal form gets False, so a message box then receives
            ' Ui.MessageBoxResult. The label dialog adds its type name, a colon and its first
            ' control's text to labels and is closed, so a test counts printed labels by counting
            ' entries.
            Return Function(dlg)
                       If Not TypeOf dlg Is Lanvalor.TT.StockControl.frmStockLabel Then Return False
                       labels.Add(dlg.GetType().Name & ":" & dlg.Controls(0).Text)
                       dlg.Close()
                       Return True
                   End Function
        End Function

        ''' <summary>
        ''' A print ends in clsReports.ViewReport: frmReports previews it, or (no printer) says so; either way the
        ''' layout (DispatchReports.xml unless named) must lay the procedure's rows onto pages.
        ''' </summary>
        Public Sub AssertReportShown(ByVal ui As Ui, ByVal reportName As String, ByVal records As Integer, ByVal procedure As String, ByVal param As String, ByVal value As Integer,
                                     Optional ByVal layoutAsm As String = Asm, Optional ByVal layoutFile As String = "DispatchReports.xml")
            ' Two routes lead to the same final checks: the live preview when frmReports is
            ' loaded, otherwise a fresh render of the same layout.
            Dim rpt As C1.C1Report.C1Report
            If SystemGlobals.Forms.IsLoaded("frmReports") Then
                Dim frm = SystemGlobals.Forms.GetLoadedForm("frmReports")
                ' Report is read by reflection whether public or not, giving the C1Report the
                ' preview holds.
                rpt = CType(frm.GetType().GetProperty("Report", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(frm), C1.C1Report.C1Report)
                Assert.Equal(reportName, rpt.ReportName)
            Else
                ' With no preview, MSG_0128 must be among the messages Ui captured. The failure
                ' text lists every captured message.
                Assert.True(ui.Messages.Contains(SystemGlobals.myCaptions.ReadCaption("MSG_0128")), reportName & " preview: " & String.Join(" | ", ui.Messages))
                ' Runs on the application's own connection with exactly one named parameter,
                ' unlike the Procurement helper, which takes name/value pairs.
                Dim cmd As New SqlClient.SqlCommand(procedure, SystemGlobals.PMdb.cnn) With {.CommandType = CommandType.StoredProcedure}
                cmd.Parameters.AddWithValue(param, value)
                Dim layouts As New clsReports
                ' layoutAsm and layoutFile default to this module's assembly and
                ' DispatchReports.xml; reports of other modules pass their own.
                layouts.LoadReportFile(layoutAsm, layoutFile)
                rpt = New C1.C1Report.C1Report
                rpt.Load(layouts.ReportXml, reportName)
                rpt.DataSource.Recordset = SystemFunctions.OpenDataTable(cmd)
                rpt.Render()
            End If
            ' Both routes end here. The bound DataTable must hold exactly records rows, and at
            ' least one page must have been laid out.
            Assert.Equal(records, CType(rpt.DataSource.Recordset, DataTable).Rows.Count)
            Assert.True(rpt.Page > 0, reportName & " has no pages")
        End Sub
    End Module

End Namespace
