Imports System.Drawing
Imports System.Windows.Forms
Imports Lanvalor.TT.Common
Imports VbTests.Procurement
Imports Xunit

Namespace TTOffice

    ''' <summary>
    ''' The admin screens of T&amp;T Office, each opened by its menu row's action: a row is added, edited and
    ''' soft-deleted through the screen's grid. Also the grid's own jobs there: a refused edit and the grid menu.
    ''' </summary>
    Public Class AdminJobTests

        <Fact>
        Public Sub Customers()
            ' Arguments: the menu ID, the menu row's action text naming the form, the grid
            ' control, then the table, its key column and a text column.
            AddEditDelete(1101, ";frmCustomerAdmin;True", "flexCustomers", "PM_Customer", "CustomerID", "CustomerName")
        End Sub

        <Fact>
        Public Sub Suppliers()
            AddEditDelete(1102, ";frmSupplierAdmin;True", "flexSuppliers", "PM_Supplier", "SupplierID", "SupplierName")
        End Sub

        <Fact>
        Public Sub Locations()
            AddEditDelete(1104, ";frmLocationAdmin;True", "flexLocations", "PM_Location", "LocationID", "LocationName")
        End Sub

        <Fact>
        Public Sub Regions()
            AddEditDelete(1105, ";frmRegionAdmin;True", "flexRegions", "PM_Region", "RegionID", "RegionName")
        End Sub

        <Fact>
        Public Sub Machinery()
            AddEditDelete(1106, ";frmMachineryAdmin;True", "flexItems", "PM_Machine", "MachineID", "MachineDescription")
        End Sub

        <Fact>
        Public Sub HarvestReasons()
            AddEditDelete(1107, ";frmHarvestReasonAdmin;True", "flexReasons", "PM_FieldHarvestReason", "FieldHarvestReasonID", "HarvestReason", True)
        End Sub

        <Fact>
        Public Sub Certificates()
            AddEditDelete(1108, ";frmCertificateAdmin;True", "flexCertificate", "PM_Certificate", "CertificateID", "CertificateName")
        End Sub

        <Fact>
        Public Sub Employees()
            AddEditDelete(1109, ";frmEmployee;True", "flexItems", "PM_Employee", "EmployeeID", "EmployeeName")
        End Sub

        <Fact>
        Public Sub UserGroups()
            ' The last grid row is the add row, so the setup fills GroupTypeID there before the
            ' row is added.
            AddEditDelete(1112, ";frmUserGroupsAdmin;True", "flexUserGroups", "PM_UserGroup", "UserGroupID", "GroupName", NewName("G"), "GroupName", NewName("H"),
                          pSetup:=Sub(f, grid) TypeAt(grid, grid.Rows.Count - 1, "GroupTypeID", "Team"))
        End Sub

        ''' <summary>
        ''' HarvestLeadTime is an Integer column of the Regions grid: text that is no whole number is refused there, so the
        ''' cell keeps its value and nothing reaches PM_Region; a number typed after it is saved.
        ''' </summary>
        <Fact>
        Public Sub Regions_ALeadTimeThatIsNoNumberIsRefused()
            ' Open comes first because Scalar runs on the shared connection that Open makes.
            TTCore.TTDatabase.Open()
            Dim strName As String = NewName("R")
            ' The region is seeded with lead time 5, so a refusal can be checked against a known
            ' value in both the grid and the table.
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Region (RegionName, RegionLevel, HarvestLeadTime) VALUES ('" & strName & "', 1, 5)")
            Dim id As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT RegionID FROM PM_Region WHERE RegionName = '" & strName & "'"))
            ' The error log's current length, so only errors written during this test are checked
            ' afterwards.
            Dim lngLog As Long = ProcurementFixture.ErrorLogLength()
            Try
                Ui.Run(Sub(ui)
                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(Open(1105, ";frmRegionAdmin;True"), "flexRegions")
                           Dim r As Integer = FindRow(grid, "RegionID", id)
                           TypeAt(grid, r, "HarvestLeadTime", "abc")
                           ' After the refused text the cell still shows 5, and the table still
                           ' holds 5.
                           Assert.Equal(5, CInt(grid(r, Col(grid, "HarvestLeadTime"))))
                           Assert.Equal(5, CInt(TTCore.TTDatabase.Scalar("SELECT HarvestLeadTime FROM PM_Region WHERE RegionID = " & id)))
                           ' A number typed after the refusal is saved, so the cell was not left
                           ' stuck in a failed edit.
                           TypeAt(grid, r, "HarvestLeadTime", "7")
                           Assert.Equal(7, CInt(TTCore.TTDatabase.Scalar("SELECT HarvestLeadTime FROM PM_Region WHERE RegionID = " & id)))
                           ' The refusal raises no message.
                           Assert.Empty(ui.Messages)
                           CloseAll()
                       End Sub)
                ' Checked after Ui.Run returns, against errors logged since the test began.
                Assert.DoesNotContain("frmRegionAdmin", ProcurementFixture.ErrorsSince(lngLog))
            Finally
                ' Cleanup runs in Finally, so a failed assert leaves no seeded region behind.
                Remove("PM_Region", "RegionID", id)
            End Try
        End Sub

        ''' <summary>A table whose sync control row lets it upload stays editable (013 clsTablePermission).</summary>
        <Fact>
        Public Sub Regions_ATableThatSyncsBothWaysCanStillBeEdited()
            TTCore.TTDatabase.Open()
            Dim strName As String = NewName("R")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Region (RegionName, RegionLevel, HarvestLeadTime) VALUES ('" & strName & "', 1, 5)")
            Dim id As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT RegionID FROM PM_Region WHERE RegionName = '" & strName & "'"))
            ' A control row that lets PM_Region both upload and download.
            TTCore.TTDatabase.Scalar("INSERT INTO APP_DataSyncControl (TableName, Upload, Download) VALUES ('PM_Region', 1, 1)")
            Try
                Ui.Run(Sub(ui)
                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(Open(1105, ";frmRegionAdmin;True"), "flexRegions")
                           TypeAt(grid, FindRow(grid, "RegionID", id), "HarvestLeadTime", "7")
                           Assert.Equal(7, CInt(TTCore.TTDatabase.Scalar("SELECT HarvestLeadTime FROM PM_Region WHERE RegionID = " & id)))
                           CloseAll()
                       End Sub)
            Finally
                ' Removed in Finally, so later runs of the Regions grid do not find this control
                ' row.
                TTCore.TTDatabase.Scalar("DELETE FROM APP_DataSyncControl WHERE TableName = 'PM_Region'")
                Remove("PM_Region", "RegionID", id)
            End Try
        End Sub

        ''' <summary>A saved root location given a parent in the grid is stored under it, one level below (LocationLevel 2).</summary>
        <Fact>
        Public Sub Locations_AParentPickedInTheGridIsSavedWithTheChildLevel()
            TTCore.TTDatabase.Open()
            Dim strParent As String = NewName("L"), strChild As String = NewName("M")
            ' Both locations start as roots at level 1.
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Location (LocationName, LocationLevel) VALUES ('" & strParent & "', 1)")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Location (LocationName, LocationLevel) VALUES ('" & strChild & "', 1)")
            Dim idParent As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT LocationID FROM PM_Location WHERE LocationName = '" & strParent & "'"))
            Dim idChild As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT LocationID FROM PM_Location WHERE LocationName = '" & strChild & "'"))
            Try
                Ui.Run(Sub(ui)
                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(Open(1104, ";frmLocationAdmin;True"), "flexLocations")
                           ' The parent is typed by its name, and the saved value must be its
                           ' LocationID.
                           TypeAt(grid, FindRow(grid, "LocationID", idChild), "ParentLocationID", strParent)
                           CloseAll()
                       End Sub)
                ' Read after the screen is closed, so what is checked is what was stored.
                Assert.Equal(idParent, CInt(TTCore.TTDatabase.Scalar("SELECT ParentLocationID FROM PM_Location WHERE LocationID = " & idChild)))
                ' The child moves one level below its level-1 parent, to 2.
                Assert.Equal(2, CInt(TTCore.TTDatabase.Scalar("SELECT LocationLevel FROM PM_Location WHERE LocationID = " & idChild)))
            Finally
                ' The child goes first because it now points at the parent.
                Remove("PM_Location", "LocationID", idChild)
                Remove("PM_Location", "LocationID", idParent)
            End Try
        End Sub

        ''' <summary>A grid menu item (013 GridFunctions) as the menu runs it: the click on the grid makes it the current grid.</summary>
        Private Shared Sub GridMenu(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pItem As EventHandler)
            ' OnMouseClick is not public, so it is invoked by reflection with a single left click
            ' at (5, 5). This runs the grid's click handling, as a real click would, before the
            ' menu item runs.
            GetType(Control).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
            ' The menu item receives the grid as its sender.
            pItem(grid, EventArgs.Empty)
        End Sub

        Private Shared Function Buttons(ByVal c As Control) As IEnumerable(Of Button)
            ' Collects the buttons at every depth: a control's own buttons plus those of each
            ' child's subtree, and nothing for a control with no children.
            Return c.Controls.OfType(Of Button).Concat(c.Controls.Cast(Of Control).SelectMany(Function(x) Buttons(x)))
        End Function

        ''' <summary>
        ''' The grid menu's Print on the Regions grid: OK in the printer dialog, then the preview shows the page (white on
        ''' the grey preview area) with the grid's cells drawn on it.
        ''' </summary>
        <Fact>
        Public Sub GridMenu_PrintShowsThePageInThePreview()
            ' shot stays Nothing if the preview never opens, which Assert.NotNull then reports.
            Dim shot As Bitmap = Nothing
            Ui.Run(Sub(ui)
                       ' Handles two dialogs: it captures the preview, or presses OK in the
                       ' printer dialog, and returns False for anything else.
                       ui.Answer = Function(dlg)
                                       If TypeOf dlg Is PrintPreviewDialog Then
                                           Dim ppc As PrintPreviewControl = CType(dlg, PrintPreviewDialog).PrintPreviewControl
                                           ' The preview is drawn to a bitmap before the dialog is
                                           ' closed.
                                           shot = New Bitmap(ppc.Width, ppc.Height)
                                           ppc.DrawToBitmap(shot, New Rectangle(0, 0, ppc.Width, ppc.Height))
                                           dlg.Close()
                                           Return True
                                       End If
                                       ' the printer dialog
                                       Dim ok As Button = Buttons(dlg).FirstOrDefault(Function(b) b.Text = "OK")
                                       ' A dialog with no OK button anywhere is left alone.
                                       If ok Is Nothing Then Return False
                                       ' Pressing OK lets printing go on into the preview.
                                       ok.PerformClick()
                                       Return True
                                   End Function
                       Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(Open(1105, ";frmRegionAdmin;True"), "flexRegions")
                       GridMenu(grid, AddressOf GridFunctions.PrintGrid)
                       CloseAll()
                   End Sub)
            Assert.NotNull(shot)
            ' Pure white pixels count as page, and pixels with all channels under 100 count as
            ' ink; the grey preview area counts as neither.
            Dim white As Integer = 0, ink As Integer = 0
            For x As Integer = 0 To shot.Width - 1
                For y As Integer = 0 To shot.Height - 1
                    Dim p As Color = shot.GetPixel(x, y)
                    If p.R = 255 AndAlso p.G = 255 AndAlso p.B = 255 Then
                        white += 1
                    ElseIf p.R < 100 AndAlso p.G < 100 AndAlso p.B < 100 Then
                        ink += 1
                    End If
                Next
            Next
            ' Integer division: an 800×600 capture has 480000 pixels, so more than 24000 must be
            ' white.
            Assert.True(white > shot.Width * shot.Height \ 20, "no page in the preview")
            ' A single dark pixel is enough to count as drawn.
            Assert.True(ink > 0, "nothing drawn on the page")
        End Sub

        ''' <summary>
        ''' The grid menu's Filter on the Harvest reasons grid (a name and a tick box, no number column) with "Total rows"
        ''' ticked and a search for text in no row: frmFilterGrid copies, totals and filters without an error, and shows no row.
        ''' </summary>
        <Fact>
        Public Sub GridMenu_FilterWithTotalsOnAGridWithNoNumberColumn()
            TTCore.TTDatabase.Open()
            Dim strReason As String = NewName("Frost")
            ' Seeds a reason the grid will list, so the filter has at least one row to hide.
            TTCore.TTDatabase.Scalar("INSERT INTO PM_FieldHarvestReason (HarvestReason) VALUES ('" & strReason & "')")
            Dim id As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT FieldHarvestReasonID FROM PM_FieldHarvestReason WHERE HarvestReason = '" & strReason & "'"))
            Dim lngLog As Long = ProcurementFixture.ErrorLogLength()
            ' -1 stays if frmFilterGrid never opens, which fails the final check for 0.
            Dim intShown As Integer = -1
            Try
                Ui.Run(Sub(ui)
                           ui.Answer = Function(dlg)
                                           ' Only frmFilterGrid is handled; every other dialog
                                           ' gets False.
                                           If dlg.GetType.Name <> "frmFilterGrid" Then Return False
                                           Ctl(Of CheckBox)(dlg, "chkTotalRows").Checked = True
                                           ' A fresh name that no row contains.
                                           Ctl(Of TextBox)(dlg, "txtSearch").Text = NewName("none")
                                           Dim flex = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(dlg, "flex")
                                           ' Counts the visible data rows after the fixed header
                                           ' rows: with 1 fixed row and 4 rows in all, rows 1 to 3
                                           ' are counted.
                                           intShown = Enumerable.Range(flex.Rows.Fixed, flex.Rows.Count - flex.Rows.Fixed).Count(Function(r) flex.Rows(r).Visible)
                                           ' Counted before closing, while the filtered grid still
                                           ' exists.
                                           dlg.Close()
                                           Return True
                                       End Function
                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(Open(1107, ";frmHarvestReasonAdmin;True"), "flexReasons")
                           GridMenu(grid, AddressOf GridFunctions.FilterGrid)
                           CloseAll()
                       End Sub)
            Finally
                Remove("PM_FieldHarvestReason", "FieldHarvestReasonID", id)
            End Try
            ' Checked after cleanup, over everything logged since the test began.
            Assert.DoesNotContain("frmFilterGrid", ProcurementFixture.ErrorsSince(lngLog))
            ' With no number column there is no totals row, so the search found nothing to show.
            Assert.Equal(0, intShown)
        End Sub

        ''' <summary>A raw-material stock code (type 1) of the test's own; returns its ID and display text.</summary>
        Private Shared Function NewStockCode(ByRef pText As String) As Integer
            ' Each call makes its own code, so prices from different tests never share a stock
            ' code.
            Dim strCode As String = NewName("S")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description) VALUES (1, '" & strCode & "', 'Price test')")
            ' The text the stock code column shows for this code, which the price tests type in to
            ' pick it.
            pText = strCode & " - Price test (no unit)"
            ' The ID comes back as the result, and the display text comes back through pText.
            Return CInt(TTCore.TTDatabase.Scalar("SELECT StockCodeID FROM PM_StockCode WHERE StockCode = '" & strCode & "'"))
        End Function

        <Fact>
        Public Sub CustomerPrices()
            TTCore.TTDatabase.Open()
            Dim strStock As String = Nothing
            Dim intStock As Integer = NewStockCode(strStock)
            Dim strCustomer As String = NewName("C")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Customer (CustomerName) VALUES ('" & strCustomer & "')")
            Dim intCustomer As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT CustomerID FROM PM_Customer WHERE CustomerName = '" & strCustomer & "'"))
            Try
                ' The stock code is picked by its display text, and the unit cost is set to 2.75.
                ' The setup selects the test customer, so the grid works on that customer's
                ' prices.
                AddEditDelete(11101, ";frmCustomerPrices;True", "flexRaw", "PM_CustomerPrice", "CustomerPriceID", "StockCodeID", strStock, "UnitCost", "2.75",
                              pSetup:=Sub(f, grid) Procurement.ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboCustomer"), intCustomer))
            Finally
                ' The stock code and customer made for this test are removed in Finally.
                Remove("PM_StockCode", "StockCodeID", intStock)
                Remove("PM_Customer", "CustomerID", intCustomer)
            End Try
        End Sub

        <Fact>
        Public Sub SupplierPrices()
            TTCore.TTDatabase.Open()
            Dim strStock As String = Nothing
            Dim intStock As Integer = NewStockCode(strStock)
            Dim strSupplier As String = NewName("P")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Supplier (SupplierName) VALUES ('" & strSupplier & "')")
            Dim intSupplier As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT SupplierID FROM PM_Supplier WHERE SupplierName = '" & strSupplier & "'"))
            Try
                ' As for customer prices, with the test supplier selected in cboSupplier.
                AddEditDelete(11102, ";frmSupplierPrices;True", "flexRaw", "PM_SupplierPrice", "SupplierPriceID", "StockCodeID", strStock, "UnitCost", "1.5",
                              pSetup:=Sub(f, grid) Procurement.ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboSupplier"), intSupplier))
            Finally
                Remove("PM_StockCode", "StockCodeID", intStock)
                Remove("PM_Supplier", "SupplierID", intSupplier)
            End Try
        End Sub

        ''' <summary>A price added by picking a stock code on the add row is saved with the row's default dates, the current year.</summary>
        <Fact>
        Public Sub SupplierPrices_ANewPriceIsSavedWithItsDefaultDates()
            TTCore.TTDatabase.Open()
            Dim strStock As String = Nothing
            Dim intStock As Integer = NewStockCode(strStock)
            Dim strSupplier As String = NewName("P")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Supplier (SupplierName) VALUES ('" & strSupplier & "')")
            Dim intSupplier As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT SupplierID FROM PM_Supplier WHERE SupplierName = '" & strSupplier & "'"))
            Try
                Ui.Run(Sub(ui)
                           Dim f As Form = Open(11102, ";frmSupplierPrices;True")
                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRaw")
                           Procurement.ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboSupplier"), intSupplier)
                           ' Picking a stock code on the add row alone is enough to save a new
                           ' price.
                           TypeAt(grid, grid.Rows.Count - 1, "StockCodeID", strStock)
                           CloseAll()
                       End Sub)
                ' CObj makes both sides Object, as Scalar returns Object. A run in 2024 expects
                ' DateFrom 2024-01-01 and DateTo 2024-12-31.
                Assert.Equal(CObj(New Date(Date.Today.Year, 1, 1)), TTCore.TTDatabase.Scalar("SELECT DateFrom FROM PM_SupplierPrice WHERE SupplierID = " & intSupplier))
                Assert.Equal(CObj(New Date(Date.Today.Year, 12, 31)), TTCore.TTDatabase.Scalar("SELECT DateTo FROM PM_SupplierPrice WHERE SupplierID = " & intSupplier))
            Finally
                ' The supplier's price rows go first, then the stock code and supplier they refer
                ' to.
                TTCore.TTDatabase.Scalar("DELETE FROM PM_SupplierPrice WHERE SupplierID = " & intSupplier)
                Remove("PM_StockCode", "StockCodeID", intStock)
                Remove("PM_Supplier", "SupplierID", intSupplier)
            End Try
        End Sub

        ''' <summary>A unit cost typed on the add row before its stock code is picked is saved with the new price.</summary>
        <Fact>
        Public Sub CustomerPrices_ACostTypedBeforeTheStockCodeIsSaved()
            TTCore.TTDatabase.Open()
            Dim strStock As String = Nothing
            Dim intStock As Integer = NewStockCode(strStock)
            Dim strCustomer As String = NewName("C")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_Customer (CustomerName) VALUES ('" & strCustomer & "')")
            Dim intCustomer As Integer = CInt(TTCore.TTDatabase.Scalar("SELECT CustomerID FROM PM_Customer WHERE CustomerName = '" & strCustomer & "'"))
            Try
                Ui.Run(Sub(ui)
                           Dim f As Form = Open(11101, ";frmCustomerPrices;True")
                           Dim grid = Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(f, "flexRaw")
                           Procurement.ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboCustomer"), intCustomer)
                           ' The cost is typed first, so it must be kept on the add row until the
                           ' stock code creates the price.
                           TypeAt(grid, grid.Rows.Count - 1, "UnitCost", "2.75")
                           TypeAt(grid, grid.Rows.Count - 1, "StockCodeID", strStock)
                           CloseAll()
                       End Sub)
                ' NullToZero turns a missing row or a NULL cost into 0, so the assert fails on a
                ' value rather than on a conversion.
                Assert.Equal(2.75, CDbl(SystemFunctions.NullToZero(TTCore.TTDatabase.Scalar("SELECT UnitCost FROM PM_CustomerPrice WHERE CustomerID = " & intCustomer), 0)))
            Finally
                TTCore.TTDatabase.Scalar("DELETE FROM PM_CustomerPrice WHERE CustomerID = " & intCustomer)
                Remove("PM_StockCode", "StockCodeID", intStock)
                Remove("PM_Customer", "CustomerID", intCustomer)
            End Try
        End Sub

    End Class

End Namespace
