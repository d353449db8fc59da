Imports Xunit

Namespace TTOffice

    ''' <summary>
    ''' The admin screens of T&amp;T Office, each opened by its menu row's action: a row is added, edited and
    ''' soft-deleted through the screen's grid.
    ''' </summary>
    Public Class AdminJobTests

        <Fact>
        Public Sub Customers()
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
            AddEditDelete(1112, ";frmUserGroupsAdmin;True", "flexUserGroups", "PM_UserGroup", "UserGroupID", "GroupName", NewName("G"), "GroupName", NewName("H"),
                          pSetup:=Sub(f, grid) TypeAt(grid, grid.Rows.Count - 1, "GroupTypeID", "Team"))
        End Sub

        ''' <summary>A raw-material stock code (type 1) of the test's own; returns its ID and display text.</summary>
        Private Shared Function NewStockCode(ByRef pText As String) As Integer
            Dim strCode As String = NewName("S")
            TTCore.TTDatabase.Scalar("INSERT INTO PM_StockCode (StockTypeID, StockCode, Description) VALUES (1, '" & strCode & "', 'Price test')")
            pText = strCode & " - Price test (no unit)"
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
                AddEditDelete(11101, ";frmCustomerPrices;True", "flexRaw", "PM_CustomerPrice", "CustomerPriceID", "StockCodeID", strStock, "UnitCost", "2.75",
                              pSetup:=Sub(f, grid) Procurement.ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboCustomer"), intCustomer))
            Finally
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
                AddEditDelete(11102, ";frmSupplierPrices;True", "flexRaw", "PM_SupplierPrice", "SupplierPriceID", "StockCodeID", strStock, "UnitCost", "1.5",
                              pSetup:=Sub(f, grid) Procurement.ProcurementScreens.SelectByID(Ctl(Of RentaRio.FlatComboBox)(f, "cboSupplier"), intSupplier))
            Finally
                Remove("PM_StockCode", "StockCodeID", intStock)
                Remove("PM_Supplier", "SupplierID", intSupplier)
            End Try
        End Sub

    End Class

End Namespace
