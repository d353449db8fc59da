' Records customer returns against sales order lines that have already been dispatched, either by
' scanning an existing stock batch barcode or by choosing the customer, order and line by hand.
' Selections cascade from one combo to the next: location fills the store list and the
' previous-returns grid, customer fills orders, order fills dispatched lines, line picks the unit
' type, and unit and pallet types set the weights used for net weight. The form-level fields
' sngUnitWeight, sngPalletWeight and intQuantityType are set by those selection handlers and read
' by UpdateNetWeight, ValidateData and Accept. Accept validates the entry, inserts a
' PM_SalesOrderReturns row and gives it a barcode. When the stock control module is installed, it
' also creates or extends a stock batch and prints a label.
Imports System.data.sqlclient
Imports Lanvalor.TT.Common


Public Class frmCustomerReturns
    ''' <summary>
    ''' Weight of one unit, taken from the selected unit type's DefaultWeight. UpdateNetWeight
    ''' multiplies it by the quantity and subtracts the result from gross. It is reset to 0 when the
    ''' unit type lookup finds no row.
    ''' </summary>
    Dim sngUnitWeight As Single = 0
    ''' <summary>
    ''' Weight of the selected pallet type, read from PM_StockCode. It is subtracted once from gross
    ''' in UpdateNetWeight and added once to the gross estimate in ValidateData. It is 0 when no
    ''' pallet type is selected.
    ''' </summary>
    Dim sngPalletWeight As Single = 0
    ''' <summary>
    ''' QuantityType of the selected line's stock code. Value 2 shows the item count box and stores
    ''' ItemCount as item count × quantity; any other value stores the net weight as ItemCount. It
    ''' keeps its previous value when the line lookup returns no row.
    ''' </summary>
    Dim intQuantityType As Integer
    ''' <summary>
    ''' Read once at load and handed to clsBarcode when Accept generates a barcode for a return that
    ''' was not scanned.
    ''' </summary>
    Dim BarcodeEngine As StockControl.eBarcodeEngine
    Private myConfig As New Common.clsConfig
    ''' <summary>
    ''' Bound to flexPrevious at load. FillPreviousGrid reapplies the saved layout after it rebuilds
    ''' the columns from the query.
    ''' </summary>
    Private myGridSettings As Common.clsGridSettings

#Region "Form Routines"
    ''' <summary>
    ''' myGridSettings is created before FillLocationCombo runs. Selecting the stored default
    ''' location can raise cboLocation_SelectedIndexChanged, which reaches FillPreviousGrid and its
    ''' LoadGridSettings call.
    ''' </summary>
    Private Sub frmCustomerReturns_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SystemFunctions.Hourglass(True)
            InitialiseModule()
            myGridSettings = New clsGridSettings(flexPrevious)
            FillLocationCombo()
            FillUnitCombos()
            SystemFunctions.FillCustomerCombo(cboCustomer, False, False)
            GridFunctions.FormatGrid(flexPrevious, False, False, True)
            BarcodeEngine = myConfig.GetSetting(clsConfig.eOptionID.DefaultBarcodeEngineByNo)
            ' The option is stored as False the first time. Later, restoring Checked raises
            ' chkBarcoded_CheckedChanged only when the value actually changes, and that handler
            ' writes the option back and shows or hides the barcode box.
            If mySettings.OptionValue("ReturnBarcoded") = Nothing Then
                mySettings.OptionValue("ReturnBarcoded") = False
            Else
                chkBarcoded.Checked = mySettings.OptionValue("ReturnBarcoded")
            End If
            ' Accept and Delete follow the current user's add and delete rights for this screen.
            btnAccept.Enabled = UserGlobals.blnScreenAdd
            btnDelete.Enabled = UserGlobals.blnScreenDelete
            ClearDetails()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns_Load", eErrorLevel.Medium, "", False)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub FillLocationCombo()
        Try
            Dim strSQL As String = "SELECT LocationID, LocationName FROM VW_Location WHERE (LocationLevel = 1) ORDER BY LocationName"
            ' Defaults to the intake location saved by cboLocation_SelectedIndexChanged.
            ' NullToZero turns an absent option into 0.
            Dim intDef As Integer = NullToZero(mySettings.OptionValue("IntakeLocationID"))
            SystemFunctions.FillComboSQL(cboLocation, strSQL, False, intDef)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillLocationCombo", eErrorLevel.Low, "", False)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Public Sub FillUnitCombos()
        Try
            SystemFunctions.Hourglass(True)
            Dim strSQL As String
            strSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 10) ORDER BY DisplayText"
            SystemFunctions.FillComboSQL(cboUnitType, strSQL, True, Nothing)
            strSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 11) ORDER BY DisplayText"
            SystemFunctions.FillComboSQL(cboPalletType, strSQL, True, Nothing)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillUnitCombos", eErrorLevel.Low, "", False)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Every toggle empties txtBarcode, so txtBarcode_TextChanged resets the scan status and clears
    ''' the stock code and customer combos when the box held text. The red caption marks barcoded
    ''' mode, and the choice is saved as ReturnBarcoded for the next session.
    ''' </summary>
    Private Sub chkBarcoded_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBarcoded.CheckedChanged
        txtBarcode.Visible = chkBarcoded.Checked
        txtBarcode.Text = ""
        If chkBarcoded.Checked Then
            chkBarcoded.ForeColor = Color.Red
        Else
            chkBarcoded.ForeColor = SystemColors.ControlText
        End If
        mySettings.OptionValue("ReturnBarcoded") = chkBarcoded.Checked
    End Sub

    ''' <summary>
    ''' One handler serves every data entry control: the focused control is painted yellow, and
    ''' ctrl_LostFocus restores the window colour.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.GotFocus, cboStockCode.GotFocus, txtBarcode.GotFocus, txtGrossWeight.GotFocus, txtNetWeight.GotFocus, txtItemCount.GotFocus, txtQuantity.GotFocus, cboCustomer.GotFocus, cboUnitType.GotFocus, cboOrder.GotFocus, cboPalletType.GotFocus, cboStore.GotFocus
        Dim mybox As Control = CType(sender, Control)
        mybox.BackColor = Color.Yellow
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.LostFocus, cboStockCode.LostFocus, txtBarcode.LostFocus, txtGrossWeight.LostFocus, txtNetWeight.LostFocus, txtItemCount.LostFocus, txtQuantity.LostFocus, cboCustomer.LostFocus, cboUnitType.LostFocus, cboOrder.LostFocus, cboPalletType.LostFocus, cboStore.LostFocus
        Dim mybox As Control = CType(sender, Control)
        mybox.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' The barcode label and scan status label are shown only while the barcode box is shown, which
    ''' depends on chkBarcoded.
    ''' </summary>
    Private Sub txtBarcode_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarcode.VisibleChanged
        lblBarcode.Visible = txtBarcode.Visible
        lblScanStatus.Visible = txtBarcode.Visible
    End Sub

    Private Sub lnkCustomer_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCustomer.LinkClicked
        SystemFunctions.FillCustomerCombo(cboCustomer, False, False)
    End Sub

    ''' <summary>
    ''' The intake location option is saved only for a real selection. The store list and grid are
    ''' still refreshed using whatever cboLocation.ID currently reports.
    ''' </summary>
    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        If cboLocation.SelectedIndex <> -1 Then
            mySettings.OptionValue("IntakeLocationID") = cboLocation.ID
        End If
        FillStoreCombo()
        FillPreviousGrid()
    End Sub

    ''' <summary>
    ''' Joins FNC_GetTopLocationID to itself to list every stock location that shares the selected
    ''' location's top-level location. The selected location is preselected when it appears among
    ''' them. The combo and its label are shown only when there is more than one store; Accept uses
    ''' cboStore.ID when it is positive and otherwise falls back to the location ID.
    ''' </summary>
    Private Sub FillStoreCombo()
        Dim co As SqlCommand
        Dim dr As SqlDataReader = Nothing
        Dim strSQL As String
        Try
            With cboStore
                strSQL = "SELECT VW_Location.LocationID, VW_Location.LocationName FROM FNC_GetTopLocationID() FNC_GetTopLocationID_1 INNER JOIN " & _
                        "FNC_GetTopLocationID() FNC_GetTopLocationID ON FNC_GetTopLocationID_1.TopLocationID = FNC_GetTopLocationID.TopLocationID INNER JOIN " & _
                        "VW_Location ON FNC_GetTopLocationID.LocationID = VW_Location.LocationID WHERE (FNC_GetTopLocationID_1.LocationID = @LocationID) AND (VW_Location.StockLocation = 1) ORDER BY VW_Location.LocationName"
                co = New SqlCommand(strSQL, PMdb.cnn)
                co.Parameters.AddWithValue("@LocationID", cboLocation.ID)
                dr = co.ExecuteReader
                .BeginUpdate()
                .Items.Clear()
                Do While dr.Read
                    Dim cboItem As New FlatComboBoxItem(dr(1), , , , dr(0))
                    .Items.Add(cboItem)
                    If cboItem.ID = cboLocation.ID Then .SelectedItem = cboItem
                Loop
                If .Items.Count > 1 Then
                    .Visible = True
                    lblStore.Visible = True
                Else
                    .Visible = False
                    lblStore.Visible = False
                End If
                .EndUpdate()
                dr.Close()
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillStoreCombo", eErrorLevel.Low, "", False)
        Finally
            ' Closes a reader left open by an exception. With an open reader on the shared
            ' PMdb.cnn, later commands on that connection fail unless multiple active result sets
            ' are enabled.
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Resets only the order-specific entries. Location, unit type, pallet type and quantity stay
    ''' as they are, so repeated returns of the same packaging need less typing.
    ''' </summary>
    Private Sub ClearDetails()
        txtBarcode.Text = ""
        SystemFunctions.FillCustomerCombo(cboCustomer, False, False)
        SystemFunctions.ClearCombo(cboOrder, True)
        SystemFunctions.ClearCombo(cboStockCode, True)
        txtGrossWeight.Text = "0"
        chkReject.Checked = False
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ClearDetails()
    End Sub

    ''' <summary>
    ''' Lists orders with OrderStatus 2 or higher where the selected customer is either the depot or
    ''' the customer, newest SalesOrderID first. The item text is "OrderRef / OrderNo (OrderDate)",
    ''' or just "OrderNo (OrderDate)" when OrderRef is null. The item ID is SalesOrderID.
    ''' </summary>
    Private Sub FillOrdersCombo()
        Dim co As SqlCommand
        Dim dr As SqlDataReader
        Dim strSQL As String
        Try
            SystemFunctions.ClearCombo(cboOrder, True)
            With cboOrder
                If cboCustomer.SelectedIndex <> -1 Then
                    ' AND binds tighter than OR, so the filter reads as (depot matches and status
                    ' ≥ 2) or (customer matches and status ≥ 2).
                    strSQL = "SELECT DISTINCT SalesOrderID, OrderRef, OrderDate, OrderNo FROM VW_SalesOrders " & _
                           "WHERE (DepotID = @CustomerID) AND (OrderStatus >= 2) " & _
                           "OR (CustomerID = @CustomerID) AND (OrderStatus >= 2) ORDER BY SalesOrderID DESC"
                    co = New SqlCommand(strSQL, PMdb.cnn)
                    co.Parameters.AddWithValue("@CustomerID", cboCustomer.ID)
                    dr = co.ExecuteReader
                    Do While dr.Read()
                        .Items.Add(New FlatComboBoxItem( _
                                   IIf(IsNull(dr("OrderRef")), "", dr("OrderRef") & " / ") & dr("OrderNo") & " (" & dr("OrderDate") & ")", , , , dr("SalesOrderID")))
                    Loop
                    dr.Close()
                    ' A single order is selected automatically, which raises
                    ' cboOrder_SelectedIndexChanged and fills the line combo.
                    If .Items.Count = 1 Then .SelectedIndex = 0
                End If
            End With
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillOrdersCombo SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillOrdersCombo", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub cboCustomer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged
        FillOrdersCombo()
    End Sub

    Private Sub cboOrder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOrder.SelectedIndexChanged
        FillOrderStockCodeCombo()
    End Sub

    ''' <summary>
    ''' Fills the line combo from QRY_SalesOrderItem_Dispatched. Each item shows StockCode but
    ''' carries SalesItemID as its ID, and later handlers and Accept treat cboStockCode.ID as a
    ''' SalesItemID. A single line is selected automatically, which loads its unit defaults.
    ''' </summary>
    Private Sub FillOrderStockCodeCombo()
        Dim co As SqlCommand
        Dim dr As SqlDataReader = Nothing
        Try
            SystemFunctions.Hourglass(True)
            SystemFunctions.ClearCombo(cboStockCode, True)
            co = New SqlCommand
            With co
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesOrderItem_Dispatched"
                .Parameters.AddWithValue("@SalesOrderID", cboOrder.ID)
                dr = .ExecuteReader
            End With
            With cboStockCode
                If dr.HasRows Then
                    Do While dr.Read
                        .Items.Add(New FlatComboBoxItem(dr("StockCode"), , , , dr("SalesItemID")))
                    Loop
                End If
                dr.Close()
                If .Items.Count = 1 Then .SelectedIndex = 0
            End With
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillOrderStockCodeCombo SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillOrderStockCodeCombo", eErrorLevel.Low, "", False)
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the dispatch search, prefiltered to the current customer when one is chosen. When the
    ''' dialog returns a barcode, the form switches to barcoded mode and simulates Enter to run the
    ''' scan lookup. It then makes sure the customer and order lists are filled before selecting the
    ''' dialog's SalesOrderID and SalesItemID, because each selection needs the combo that the
    ''' previous step populated.
    ''' </summary>
    Private Sub lnkOrder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOrder.LinkClicked
        Dim frm As New frmFindSalesDispatch
        If cboCustomer.ID > 0 Then frm.CustomerID = cboCustomer.ID
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            If frm.Barcode = Nothing Then
                chkBarcoded.Checked = False
                txtBarcode.Text = ""
            Else
                ' Checked is set before the text because CheckedChanged empties txtBarcode.
                chkBarcoded.Checked = True
                txtBarcode.Text = frm.Barcode
                Dim Args As New Windows.Forms.KeyEventArgs(Keys.Enter)
                txtBarcode_KeyUp(sender, Args)
            End If
            If cboCustomer.ID <= 0 Then
                SystemFunctions.FillCustomerCombo(cboCustomer, False, False)
                SystemFunctions.SelectComboItem(cboCustomer, frm.CustomerID, True)
            Else
                ' Calling the handler directly refills the orders even when the customer selection
                ' does not change.
                cboCustomer_SelectedIndexChanged(sender, e)
            End If
            SystemFunctions.SelectComboItem(cboOrder, frm.SalesOrderID, True)
            SystemFunctions.SelectComboItem(cboStockCode, frm.SalesItemID, True)
        End If
    End Sub

    ''' <summary>
    ''' An emptied barcode resets the scan status caption and clears the stock code and customer
    ''' combos, so values from an earlier scan do not carry into a manual entry.
    ''' </summary>
    Private Sub txtBarcode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged
        If txtBarcode.Text = "" Then
            lblScanStatus.Text = myCaptions.ReadCaption(101)
            SystemFunctions.ClearCombo(cboStockCode, False)
            SystemFunctions.ClearCombo(cboCustomer, False)
        End If
    End Sub

    ''' <summary>
    ''' Runs only on Enter. The status shows caption 102 while looking up, 103 once the batch is
    ''' found and 104 when it is not. ValidateData accepts a barcoded return only while the status
    ''' equals caption 103.
    ''' </summary>
    Private Sub txtBarcode_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyUp
        If e.KeyCode = Keys.Enter Then
            lblScanStatus.Text = myCaptions.ReadCaption(102)
            Dim batX As New StockControl.clsStockBatch
            ' The batch is looked up by the trimmed, upper-cased text, and the box is then
            ' normalised to that same form.
            If batX.BatchExists(txtBarcode.Text.Trim.ToUpper) Then
                lblScanStatus.Text = myCaptions.ReadCaption(103)
                txtBarcode.Text = UCase(txtBarcode.Text.Trim)
                Dim dr As SqlDataReader = Nothing
                Try
                    Dim OrderExists As Boolean = False
                    Dim intSalesItemID As Integer = 0
                    ' Finds a dispatch record with RecordStatus below 201 for the batch's primary
                    ' stock item. Only the first row read supplies the SalesItemID.
                    Dim strSQL As String = "SELECT * FROM PM_DispatchItems WHERE (RecordStatus < 201) AND (StockItemID = @StockItemID)"
                    Dim cm As New SqlCommand(strSQL, PMdb.cnn)
                    cm.Parameters.AddWithValue("@StockItemID", batX.PrimaryItem.StockItemID)
                    dr = cm.ExecuteReader()
                    If dr.Read Then
                        OrderExists = True
                        intSalesItemID = dr("SalesItemID")
                    End If
                    If Not dr.IsClosed Then dr.Close()
                    ' A batch with no such dispatch record gets a warning, and the combos are left
                    ' unchanged.
                    If Not OrderExists Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0112"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    Dim intDepotID As Integer = 0
                    Dim intOrderID As Integer = 0
                    ' Resolves the order and its depot from the line. Both IDs stay 0 when no row
                    ' is found, and selecting 0 then matches nothing.
                    strSQL = "SELECT * FROM VW_SalesOrders WHERE (SalesItemID = @SalesItemID)"
                    cm = New SqlCommand(strSQL, PMdb.cnn)
                    cm.Parameters.AddWithValue("@SalesItemID", intSalesItemID)
                    dr = cm.ExecuteReader()
                    If dr.Read Then
                        intDepotID = dr("DepotID")
                        intOrderID = dr("SalesOrderID")
                    End If
                    If Not dr.IsClosed Then dr.Close()
                    ' The order of calls matters: selecting the customer refills the orders,
                    ' selecting the order refills the lines, and only then can the line be
                    ' selected. The depot is used as the customer because FillOrdersCombo also
                    ' matches on DepotID.
                    SystemFunctions.SelectComboItem(cboCustomer, intDepotID, True)
                    SystemFunctions.SelectComboItem(cboOrder, intOrderID, True)
                    SystemFunctions.SelectComboItem(cboStockCode, intSalesItemID, True)
                    ' Packaging comes from the batch's own items: the secondary pack sets the unit
                    ' type and the pallet item sets the pallet type. When several items share a
                    ' type, the last one wins, and selecting the unit type resets the quantity to
                    ' its DefaultCount.
                    For Each sku As StockControl.clsStockItem In batX.StockItems
                        If sku.StockTypeID = StockControl.eStockType.SecondaryPack Then
                            SystemFunctions.SelectComboItem(cboUnitType, sku.StockCodeID, True)
                        ElseIf sku.StockTypeID = StockControl.eStockType.Pallets Then
                            SystemFunctions.SelectComboItem(cboPalletType, sku.StockCodeID, True)
                        End If
                    Next
                    txtQuantity.Focus()
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmCustomerReturns txtBarcode_KeyUp", eErrorLevel.Low, "", False)
                Finally
                    If dr IsNot Nothing Then
                        If Not dr.IsClosed Then dr.Close()
                    End If
                End Try
            Else
                lblScanStatus.Text = myCaptions.ReadCaption(104)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected line's stock code into the global gStockCodeID, which ValidateData uses
    ''' for weight estimates. The unit is taken from the order line if set, otherwise from the stock
    ''' code's default unit, otherwise 0. QuantityPerUnit fills the item count, and QuantityType 2
    ''' makes the item count box visible.
    ''' </summary>
    Private Sub cboStockCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStockCode.SelectedIndexChanged
        Try
            Dim cm As SqlCommand
            Dim dr As SqlDataReader
            Dim strSQL As String = "SELECT PM_SalesOrderItems.UnitStockCodeID AS SalesOrderUnit, VW_StockCode.UnitStockCodeID AS " & _
                                   "StockCodeUnit, VW_StockCode.StockCodeID, VW_StockCode.QuantityPerUnit, VW_StockCode.QuantityType " & _
                                   "FROM PM_SalesOrderItems INNER JOIN VW_StockCode ON PM_SalesOrderItems.StockCodeID = " & _
                                   "VW_StockCode.StockCodeID WHERE (PM_SalesOrderItems.SalesItemID = @SalesItemID)"
            cm = New SqlCommand(strSQL, PMdb.cnn)
            cm.Parameters.AddWithValue("@SalesItemID", cboStockCode.ID)
            dr = cm.ExecuteReader()
            Dim intUnitStockCodeID As Integer = 0
            Dim intCountPerUnit As Integer = 0
            If dr.Read Then
                gStockCodeID = dr("StockCodeID")
                If Not IsNull(dr("SalesOrderUnit")) Then
                    intUnitStockCodeID = dr("SalesOrderUnit")
                ElseIf Not IsNull(dr("StockCodeUnit")) Then
                    intUnitStockCodeID = dr("StockCodeUnit")
                End If
                intCountPerUnit = NullToZero(dr("QuantityPerUnit"))
                intQuantityType = NullToZero(dr("QuantityType"))
                Select Case intQuantityType
                    Case 2
                        txtItemCount.Visible = True
                    Case Else
                        txtItemCount.Visible = False
                End Select
            End If
            ' The reader is closed before the unit type is selected, because that selection runs
            ' its own reader on the same connection.
            If Not dr.IsClosed Then dr.Close()
            SystemFunctions.SelectComboItem(cboUnitType, intUnitStockCodeID, True)
            ' The item count is written even while the box is hidden, and it is 0 when no line row
            ' was read.
            txtItemCount.Text = intCountPerUnit
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns cboStockCode_SelectedIndexChanged", eErrorLevel.Low, "", False)
        End Try
    End Sub

    Private Sub txtItemCount_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtItemCount.VisibleChanged
        lblItemCount.Visible = txtItemCount.Visible
    End Sub

    ''' <summary>
    ''' Net = gross − quantity × unit weight − pallet weight, floored at 0, and computed only when
    ''' gross is positive and the net box is visible. For example, gross 520, quantity 20, unit
    ''' weight 1.5 and pallet 20 give 470. Gross 40 with the same values gives −10, which becomes 0.
    ''' This also runs after every unit or pallet change.
    ''' </summary>
    Private Sub UpdateNetWeight(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtQuantity.TextChanged, txtGrossWeight.TextChanged
        Try
            Dim myQuantity As Integer = NullToZero(txtQuantity.Text)
            Dim mySingle As Single = NullToZero(txtGrossWeight.Text)
            Dim mySingleNet As Single = 0
            If mySingle > 0 And txtNetWeight.Visible = True Then
                mySingleNet = mySingle - (myQuantity * sngUnitWeight) - sngPalletWeight
                If mySingleNet < 0 Then mySingleNet = 0
            End If
            txtNetWeight.Text = mySingleNet
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns UpdateNetWeight", eErrorLevel.Low, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' IsPalletised defaults to True, so a null value or a missing row leaves the pallet combo
    ''' visible. txtQuantity.Tag keeps the unit's DefaultCount alongside the text.
    ''' </summary>
    Private Sub cboUnitType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnitType.SelectedIndexChanged
        Dim dr As SqlDataReader = Nothing
        Dim blnPalletise As Boolean = True
        Try
            Dim cm As SqlCommand
            Dim strSQL As String = "SELECT * FROM VW_StockCode WHERE (StockCodeID = @StockCodeID)"
            Dim intQuantity As Integer = 0
            cm = New SqlCommand(strSQL, PMdb.cnn)
            cm.Parameters.AddWithValue("@StockCodeID", cboUnitType.ID)
            dr = cm.ExecuteReader
            If dr.Read Then
                sngUnitWeight = NullToZero(dr("DefaultWeight"))
                intQuantity = NullToZero(dr("DefaultCount"))
                If Not IsNull(dr("IsPalletised")) Then blnPalletise = dr("IsPalletised")
            Else
                sngUnitWeight = 0
            End If
            dr.Close()
            txtQuantity.Text = FormatNumber(intQuantity, 0)
            txtQuantity.Tag = FormatNumber(intQuantity, 0)
            cboPalletType.Visible = blnPalletise
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns cboUnitType_SelectedIndexChanged", eErrorLevel.Low, "", False)
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
        End Try
        ' Runs after the Finally, so net weight is recalculated even when the lookup failed and
        ' left sngUnitWeight unchanged.
        UpdateNetWeight(sender, e)
    End Sub

    Private Sub cboPalletType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPalletType.SelectedIndexChanged
        With cboPalletType
            If .SelectedIndex <> -1 Then
                ' Reads PM_StockCode directly by the pallet type's ID. Clearing the selection sets
                ' the weight back to 0 before net weight is recomputed.
                sngPalletWeight = NullToZero(PMdb.DLookup("DefaultWeight", "PM_StockCode", "StockCodeID = " & .ID))
            Else
                sngPalletWeight = 0
            End If
        End With
        UpdateNetWeight(sender, e)
    End Sub

    Private Sub cboPalletType_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPalletType.VisibleChanged
        lblPalletType.Visible = cboPalletType.Visible
    End Sub

    ''' <summary>
    ''' Checks the entries in screen order. The first failure shows a message, focuses the offending
    ''' control and returns False; an exception also returns False because of the initial
    ''' assignment. True is returned only after every check passes, and a missing gross weight may
    ''' be filled in along the way.
    ''' </summary>
    Private Function ValidateData() As Boolean
        ValidateData = False
        Dim sngDefaultUnit As Single
        Try
            If cboLocation.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboLocation.Focus()
                Exit Function
            End If
            ' Without a chosen store, and only when stock control is installed, the location
            ' itself must be a stock location. The DLookup result is compared as the string
            ' "False".
            If cboStore.ID <= 0 And myModules.ModuleInstalled(eModule.StockControl) Then
                If PMdb.DLookup("StockLocation", "PM_Location", "LocationID=" & cboLocation.ID) = "False" Then
                    MsgBox(myCaptions.ReadCaption("MSG_0095"), MsgBoxStyle.Critical, MyApp)
                    cboLocation.Focus()
                    Exit Function
                End If
            End If
            If cboCustomer.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboCustomer.Focus()
                Exit Function
            End If
            If cboOrder.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboOrder.Focus()
                Exit Function
            End If
            If cboStockCode.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboStockCode.Focus()
                Exit Function
            End If
            ' Barcoded mode needs both a barcode and a status still showing the found-batch
            ' caption from txtBarcode_KeyUp.
            If chkBarcoded.Checked = True Then
                If txtBarcode.Text.Trim = "" Then
                    MsgBox(myCaptions.ReadCaption("MSG_0030"), MsgBoxStyle.Critical, MyApp)
                    txtBarcode.Focus()
                    Exit Function
                End If
                If Not lblScanStatus.Text = myCaptions.ReadCaption(103) Then
                    MsgBox(myCaptions.ReadCaption("MSG_0030"), MsgBoxStyle.Critical, MyApp)
                    txtBarcode.Focus()
                    Exit Function
                End If
            End If
            ' Quantity must be positive unless the unit combo is on its first entry while the net
            ' weight box is visible.
            If cboUnitType.SelectedIndex <> 0 Or txtNetWeight.Visible = False Then
                If NullToZero(txtQuantity.Text) <= 0 Then
                    MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, MyApp)
                    txtQuantity.Focus()
                    Exit Function
                End If
            End If
            If txtItemCount.Visible Then
                If NullToZero(txtItemCount.Text) = 0 Then
                    MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, MyApp)
                    txtItemCount.Focus()
                    Exit Function
                End If
            End If
            ' A missing gross weight is estimated. With QuantityType 2 it is DefaultWeight × item
            ' count × quantity + pallet weight (0.25 × 12 × 10 + 20 = 50); otherwise
            ' QuantityPerUnit × quantity + pallet weight (5 × 10 + 20 = 70). If the stock code
            ' gives no positive figure, the unit type's DefaultGrossWeight × quantity + pallet
            ' weight is tried.
            If txtGrossWeight.Visible Then
                If NullToZero(txtGrossWeight.Text) <= 0 Then
                    sngDefaultUnit = 0
                    Select Case intQuantityType
                        Case 2
                            sngDefaultUnit = NullToZero(PMdb.DLookup("DefaultWeight", "VW_StockCode", "StockCodeID = " & gStockCodeID))
                            If sngDefaultUnit > 0 Then
                                ' Assigning the text raises UpdateNetWeight, so the net weight is
                                ' refreshed before it is checked below.
                                txtGrossWeight.Text = sngDefaultUnit * NullToZero(txtItemCount.Text) * NullToZero(txtQuantity.Text) + sngPalletWeight
                            End If
                        Case Else
                            sngDefaultUnit = NullToZero(PMdb.DLookup("QuantityPerUnit", "VW_StockCode", "StockCodeID = " & gStockCodeID))
                            If sngDefaultUnit > 0 Then
                                txtGrossWeight.Text = sngDefaultUnit * NullToZero(txtQuantity.Text) + sngPalletWeight
                            End If
                    End Select
                    If sngDefaultUnit <= 0 Then
                        sngDefaultUnit = NullToZero(PMdb.DLookup("DefaultGrossWeight", "VW_StockCode", "StockCodeID = " & cboUnitType.ID))
                        If sngDefaultUnit > 0 Then
                            txtGrossWeight.Text = sngDefaultUnit * NullToZero(txtQuantity.Text) + sngPalletWeight
                        End If
                    End If
                End If
                ' And binds before Or: a non-numeric gross always fails, while a zero or negative
                ' gross fails only when QuantityType is 1.
                If Not IsNumeric(txtGrossWeight.Text) Or NullToZero(txtGrossWeight.Text) <= 0 And intQuantityType = 1 Then
                    MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, MyApp)
                    txtGrossWeight.Focus()
                    Exit Function
                End If
            End If
            If txtNetWeight.Visible Then
                If Not IsNumeric(txtNetWeight.Text) Or NullToZero(txtNetWeight.Text) <= 0 And intQuantityType = 1 Then
                    MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, MyApp)
                    txtNetWeight.Focus()
                    Exit Function
                End If
            End If
            Return True
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns ValidateData", eErrorLevel.Low, "", False)
        End Try
    End Function

    ''' <summary>
    ''' Validates, then inserts one PM_SalesOrderReturns row and keeps the new SalesReturnID from
    ''' ExecuteAppend for the barcode update, the batch work and the label. Once the insert has run,
    ''' a later exception is logged but the row stays.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Try
            SystemFunctions.Hourglass(True)
            ' Jumping to Response skips all saving but still clears the hourglass.
            If Not ValidateData() Then GoTo Response
            Dim intReturnID As Integer = 0
            Dim co As clsColumnList = New clsColumnList("PM_SalesOrderReturns")
            With co
                .AddFieldValue("CustomerID", cboCustomer.ID)
                .AddFieldValue("SalesItemID", cboStockCode.ID)
                If chkBarcoded.Checked = True Then
                    .AddFieldValue("Barcode", txtBarcode.Text)
                End If
                .AddFieldValue("LocationID", cboLocation.ID)
                Select Case intQuantityType
                    Case 2
                        ' For QuantityType 2, 12 items per unit × 10 units stores ItemCount 120;
                        ' for other types, the net weight is stored as ItemCount.
                        .AddFieldValue("ItemCount", NullToZero(txtItemCount.Text) * NullToZero(txtQuantity.Text))
                    Case Else
                        .AddFieldValue("ItemCount", NullToZero(txtNetWeight.Text))
                End Select
                ' Unit and pallet are stored only when the combo is past its first entry, so index
                ' 0 is treated as no selection.
                If cboUnitType.SelectedIndex > 0 Then
                    .AddFieldValue("UnitStockCodeID", cboUnitType.ID)
                    .AddFieldValue("UnitQuantity", txtQuantity.Text)
                End If
                If cboPalletType.SelectedIndex > 0 Then
                    .AddFieldValue("PalletStockCodeID", cboPalletType.ID)
                End If
                .AddFieldValue("GrossWeight", NullToZero(txtGrossWeight.Text))
                .AddFieldValue("NetWeight", NullToZero(txtNetWeight.Text))
                ' Falls back to the location as the store when no store is chosen, for example
                ' when the store combo is hidden.
                If cboStore.ID <= 0 Then
                    .AddFieldValue("StoreID", cboLocation.ID)
                Else
                    .AddFieldValue("StoreID", cboStore.ID)
                End If
                .AddFieldValue("Rejected", chkReject.Checked)
                .AddFieldValue("UserID", UserGlobals.gUserID)
                intReturnID = .ExecuteAppend(PMdb.cnn, "SalesReturnID")
            End With
            Dim strBarcode As String
            ' A return that was not scanned gets a REF barcode generated from its SalesReturnID,
            ' which is written back onto the row just inserted. A scanned return reuses the
            ' scanned text.
            If Not chkBarcoded.Checked Then
                Dim co2 As Object = New clsColumnList("PM_SalesOrderReturns")
                Dim bar As StockControl.clsBarcode = New StockControl.clsBarcode(BarcodeEngine)
                With co2
                    strBarcode = bar.GenerateBarcode(StockControl.eBarcodeType.REF, intReturnID)
                    .AddFieldValue("Barcode", strBarcode, True)
                    .ExecuteUpdate(PMdb.cnn, "SalesReturnID=" & intReturnID)
                End With
            Else
                strBarcode = txtBarcode.Text
            End If
            ' A barcode with no batch gets a new batch built from the return. An existing batch is
            ' reopened if closed, gains any missing unit or pallet item, and every item in it
            ' receives a CustomerReturn movement for this return.
            If myModules.ModuleInstalled(eModule.StockControl) Then
                Dim bat As New StockControl.clsStockBatch
                If Not bat.BatchExists(strBarcode) Then
                    bat.CreateBatchReturn(intReturnID)
                Else
                    If bat.Closed Then
                        Dim co3 As New clsColumnList("PM_StockBatch")
                        co3.AddFieldValue("Closed", False)
                        co3.ExecuteUpdate(PMdb.cnn, "StockBatchID=" & bat.StockBatchID, True)
                    End If
                    ' Reads the IDs back from the saved row, so a unit or pallet left on the first
                    ' combo entry comes back as 0 and is skipped.
                    Dim intUnitStockCodeID As Integer = NullToZero(PMdb.DLookup("UnitStockCodeID", "PM_SalesOrderReturns", "SalesReturnID=" & intReturnID))
                    If intUnitStockCodeID > 0 Then
                        If Not bat.ItemExists(intUnitStockCodeID) Then
                            Dim sku As New StockControl.clsStockItem(bat.StockBatchID, intUnitStockCodeID, 0)
                            bat.StockItems.Add(sku)
                        End If
                    End If
                    Dim intPalletStockCodeID As Integer = NullToZero(PMdb.DLookup("PalletStockCodeID", "PM_SalesOrderReturns", "SalesReturnID=" & intReturnID))
                    If intPalletStockCodeID > 0 Then
                        If Not bat.ItemExists(intPalletStockCodeID) Then
                            Dim sku As New StockControl.clsStockItem(bat.StockBatchID, intPalletStockCodeID, 0)
                            bat.StockItems.Add(sku)
                        End If
                    End If
                    For Each sku As StockControl.clsStockItem In bat.StockItems
                        sku.AddMovement(StockControl.eMovementSource.CustomerReturn, intReturnID, DateTime.MinValue, "", "")
                    Next
                End If
                ' Generated-barcode batches are given the return's source data before their label
                ' prints. Scanned batches print with the other flag value.
                If Not chkBarcoded.Checked Then
                    bat.AddSourceCustomerReturnData(intReturnID)
                    bat.PrintLabel(0, False)
                Else
                    bat.PrintLabel(0, True)
                End If
            End If
            ' Clearing the barcode raises TextChanged when it held text, which also clears the
            ' stock code and customer combos ready for the next return.
            FillPreviousGrid()
            txtBarcode.Text = ""
            txtGrossWeight.Text = "0"
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns btnAccept_Click SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns btnAccept_Click", eErrorLevel.High, "", False)
        End Try
Response:
        SystemFunctions.Hourglass(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from QRY_SalesOrderReturns_Previous for the current location. The header
    ''' row uses captions looked up from the column names, and each column is named so that Barcode
    ''' can be read by name. Column 0 is hidden but still holds the return ID that btnDelete_Click
    ''' reads.
    ''' </summary>
    Private Sub FillPreviousGrid()
        Dim dr As SqlDataReader = Nothing
        Try
            SystemFunctions.Hourglass(True)
            Dim r As C1.Win.C1FlexGrid.Row
            Dim cm As SqlCommand
            Dim c As Integer
            cm = New SqlCommand
            With cm
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesOrderReturns_Previous"
                .Parameters.AddWithValue("@LocationID", cboLocation.ID)
                dr = .ExecuteReader
            End With
            With flexPrevious
                ' Drawing is suspended while rows are added and restored in Finally, even after an
                ' error.
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = dr.FieldCount
                r = .Rows.Add()
                For c = 0 To dr.FieldCount - 1
                    r.Item(c) = myCaptions.ReadDBCaption(dr.GetName(c))
                    .Cols(c).Name = dr.GetName(c)
                Next
                ' Row 0 is the fixed header, which is why the reprint and delete handlers require
                ' .Row > 0.
                .Rows.Fixed = 1
                .Cols(0).Visible = False
                If dr.HasRows Then
                    Do While dr.Read
                        r = .Rows.Add()
                        For c = 0 To dr.FieldCount - 1
                            r.Item(c) = dr(c)
                        Next
                    Loop
                End If
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With
            myGridSettings.LoadGridSettings()
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillPreviousGrid SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns FillPreviousGrid", eErrorLevel.Low, "", False)
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            flexPrevious.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Reprints only when the selected row's Barcode still matches an existing batch; otherwise
    ''' nothing happens.
    ''' </summary>
    Private Sub btnReprintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReprintLabel.Click
        With flexPrevious
            If .Row > 0 Then
                Dim bat As New StockControl.clsStockBatch
                If bat.BatchExists(.GetData(.Row, "Barcode")) Then bat.PrintLabel(0, True)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Looks up the batch by the row's barcode, with quotes doubled for the N'' literal, then asks
    ''' for confirmation with No as the default. UP_RemoveCustomerReturn receives both the batch ID
    ''' and the return ID from hidden column 0.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            With flexPrevious
                If .Row > 0 Then
                    ' This lookup runs before the confirmation, so it happens even when the user
                    ' answers No.
                    Dim intStockBatchID As Integer = PMdb.DLookup("StockBatchID", "PM_StockBatch", "Barcode=N'" & Replace(.Cols("Barcode")(.Row) & "", "'", "''") & "'")
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = _
                                   Windows.Forms.DialogResult.Yes Then
                        Dim intReturnID As Integer = .GetData(.Row, 0)
                        Dim cm As SqlCommand
                        cm = New SqlCommand
                        With cm
                            .Connection = PMdb.cnn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "UP_RemoveCustomerReturn"
                            .Parameters.AddWithValue("@StockBatchID", intStockBatchID)
                            .Parameters.AddWithValue("@ReturnID", intReturnID)
                            .ExecuteNonQuery()
                        End With
                        ' The grid is refilled so the removed return disappears from the list.
                        FillPreviousGrid()
                    End If
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerReturns btnDelete_Click", eErrorLevel.Medium, "", False)
        End Try
    End Sub

#End Region
End Class
