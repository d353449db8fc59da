' Saves a lorry dispatch record and drives the cascading choice of depot, sales order, product and
' stock batch on the dispatch form. Choosing a location clears the consignment and refills the
' dispatch list. Choosing a depot refills the sales orders, and choosing a sales order refills its
' products. Saving builds the row from the tagged controls in tlpLorry, then either inserts it or
' updates it depending on intDispatchID. A stock batch can come from a scanned barcode or from the
' stock item combo, and both routes set the shared intStockBatchID before GetStockBatchDetails
' runs.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports System.Data.SqlClient
Imports Lanvalor.TT.StockControl
Imports RentaRio

Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

#Region "Form Level Variables"
#End Region

#Region "Controls"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Saves the lorry header after validation. Each control in tlpLorry whose Tag is not empty
    ''' supplies one column, and the Tag holds the column name. If the save fails, the exception is
    ''' logged, no confirmation is shown, and intDispatchID keeps its previous value.
    ''' </summary>
    Private Sub btnSaveLorry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSaveLorry.Click
        Try
            If Not ValidateLorry() Then Exit Sub
            Hourglass(True)
            Dim cl As New clsColumnList("PM_Dispatch")
            With cl
                .AddFieldValue("LocationID", cboLocation.ID, False)
                Dim ctl As Control
                For Each ctl In tlpLorry.Controls
                    Debug.Print(ctl.Tag)
                    If ctl.Tag <> "" Then
                        If TypeOf ctl Is TextBox Then
                            Dim txt As TextBox = CType(ctl, TextBox)
                            If txt.Tag = "GDN" Then
                                ' A GDN box that is blank or zero gets a new number from
                                ' GetNextGDN. The number is written back into the box, so the user
                                ' sees it and a later save reuses the same number.
                                If NullToZero(ctl.Text, 0) = 0 Then
                                    ctl.Text = GetNextGDN()
                                End If
                                .AddFieldValue(ctl.Tag, ZeroLenToNull(ctl.Text), False)
                            Else
                                .AddFieldValue(ctl.Tag, ZeroLenToNull(ctl.Text), True)
                            End If

                        ElseIf TypeOf ctl Is DateTimePicker Then
                            Dim dtp As DateTimePicker = CType(ctl, DateTimePicker)
                            .AddFieldValue(ctl.Tag, dtp.Value, False)
                        ElseIf TypeOf ctl Is FlatComboBox Then
                            Dim cbo As FlatComboBox = CType(ctl, FlatComboBox)
                            ' The haulier combo is stored by its trimmed text, not its ID, so a
                            ' haulier typed in that is not in the list still gets saved. The other
                            ' combos store the selected ID, or DBNull when nothing is selected.
                            If cbo.Name = "cboHaulier" Then
                                .AddFieldValue(ctl.Tag, cbo.Text.Trim, False)
                            ElseIf cbo.SelectedIndex <> -1 Then
                                .AddFieldValue(cbo.Tag, cbo.ID, False)
                            Else
                                .AddFieldValue(cbo.Tag, System.DBNull.Value, False)
                            End If
                        End If
                    End If
                Next
                .AddFieldValue("Complete", chkLorryComplete.Checked, False)
                .AddFieldValue("UserID", gUserID, False)
                ' The Dispatched column is stamped with the current time on every save, including
                ' updates.
                .AddFieldValue("Dispatched", Now, False)
                ' A DispatchID of 0 means the dispatch has not been saved yet. The insert returns
                ' the new DispatchID, which later saves then use to update the same row instead of
                ' adding another.
                If intDispatchID = 0 Then
                    intDispatchID = .ExecuteAppend(PMdb.cnn, "DispatchID")
                Else
                    .ExecuteUpdate(PMdb.cnn, "DispatchID = " & intDispatchID, True)
                End If
            End With
            NotifyUsers()
            ' intSavedDispatchID is updated and the dispatch list is refilled only when an ID
            ' exists, so the new record appears in FillDispatchCombo's list.
            If intDispatchID > 0 Then
                intSavedDispatchID = intDispatchID
                MessageBox.Show(myCaptions.ReadCaption("MSG_0036"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Call FillDispatchCombo()
            End If
        Catch SqlExcp As SqlException
            ErrLog.WriteToErrLog(SqlExcp, "frmDispatch btnSaveLorry_Click SqlException", eErrorLevel.HighestLevel, "", False)
        Catch Excp As Exception
            ErrLog.WriteToErrLog(Excp, "frmDispatch btnSaveLorry_Click", eErrorLevel.HighestLevel, "", False)
        End Try
        ' This sits outside the Try, so the hourglass is cleared whether the save succeeded or
        ' failed and was logged.
        Hourglass(False)
    End Sub

    ''' <summary>
    ''' Returns True only when both a location and a depot are selected. Both cases show the same
    ''' caption, and focus moves to the first missing combo. An exception is logged and leaves the
    ''' result False.
    ''' </summary>
    Private Function ValidateLorry() As Boolean
        ValidateLorry = False
        Try
            If cboLocation.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboLocation.Focus()
                Exit Function
            ElseIf cboDepot.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboDepot.Focus()
                Exit Function
            End If
            ValidateLorry = True
        Catch Excp As Exception
            ErrLog.WriteToErrLog(Excp, "frmDispatch ValidateLorry", eErrorLevel.LowestLevel, "", False)
        End Try
    End Function

    ''' <summary>
    ''' A new location makes the current consignment and dispatch list invalid, so the consignment
    ''' is cleared before the dispatch list is refilled for that location.
    ''' </summary>
    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        Call ClearConsignment()
        Call FillDispatchCombo()
    End Sub

    ''' <summary>
    ''' Keeps the barcode group at the same left edge and width as the stock item group when the tab
    ''' is resized.
    ''' </summary>
    Private Sub tabItem_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabItem.Resize
        grpBarcode.Left = grpStockItem.Left
        grpBarcode.Width = grpStockItem.Width
    End Sub

    ''' <summary>
    ''' Loads the depot's open sales orders into cboSalesOrder. For a new dispatch it also presets
    ''' the ETA. For a saved dispatch in single-order mode it tries to lock the combo to the order
    ''' already linked to that dispatch.
    ''' </summary>
    Private Sub FillSalesOrderCombo()
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader = Nothing
        Dim cbi As FlatComboBoxItem
        Dim strSQL As String
        Dim intDispatchTime As Integer
        Dim blnOK As Boolean
        Dim intSalesOrderID As Integer
        Dim intLoop As Integer
        Try
            ' AND binds tighter than OR. The filter is therefore (status 2, customer is the depot,
            ' recent) OR (status 2, depot is the depot, recent), so the same @CustomerID value
            ' matches either column. DateRequired must fall after 14 days ago, so on the 20th an
            ' order required on the 7th is included but one required on the 5th is not. Future
            ' dates always qualify.
            strSQL = "SELECT DISTINCT SalesOrderID, OrderNo, OrderRef, DateRequired " _
                   & "FROM dbo.VW_SalesOrders WHERE (OrderStatus = 2) " _
                   & "AND (CustomerID = @CustomerID) AND (DateRequired > DATEADD(dd, - 14, GETDATE())) " _
                   & "OR (DepotID = @CustomerID) AND (OrderStatus = 2) AND (DateRequired > DATEADD(dd, - 14, GETDATE())) " _
                   & "ORDER BY OrderRef"

            cmd = New SqlCommand(strSQL, PMdb.cnn)
            With cmd
                .Parameters.AddWithValue("@CustomerID", cboDepot.ID)
                dr = .ExecuteReader()
            End With
            With cboSalesOrder
                .BeginUpdate()
                .Items.Clear()
                Do While dr.Read
                    ' Display text is "OrderRef / OrderNo (DateRequired)". The "OrderRef / " part
                    ' is dropped when OrderRef is null, and the item's ID is the SalesOrderID.
                    cbi = New FlatComboBoxItem(IIf(IsNull(dr.Item("OrderRef")), "", dr("OrderRef") & " / ") & dr("OrderNo") & " (" & dr("DateRequired") & ")", "", "", "", dr.Item("SalesOrderID"))
                    .Items.Add(cbi)
                Loop
                dr.Close()
                ' A single order is selected automatically. With no orders or several, the sales
                ' order and stock item combos are cleared instead.
                If .Items.Count = 1 Then
                    .SelectedIndex = 0
                Else
                    ClearCombo(cboSalesOrder, False)
                    ClearCombo(cboStockItem, True)
                End If
                .EndUpdate()
                .Enabled = True
            End With
            If Not dr.IsClosed Then dr.Close()
            If intDispatchID = 0 Then
                ' For a new dispatch, the ETA is now plus the depot customer's DispatchTime in
                ' hours. For example, a DispatchTime of 6 at 09:00 gives an ETA of 15:00.
                intDispatchTime = NullToZero(PMdb.DLookup("DispatchTime", "PM_Customer", "CustomerID = " & cboDepot.ID), 0)
                dtpETA.Value = Date.Now.AddHours(intDispatchTime)
            Else
                If blnDispatchSingleOrder And cboDepot.ID > 0 Then
                    cmd = New SqlCommand
                    With cmd
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_Dispatch_SalesOrderList"
                        .Parameters.AddWithValue("@DispatchID", intDispatchID)
                    End With
                    ' Only the first row returned for this dispatch is used. Its SalesOrderID is
                    ' looked up in the list just loaded, and if found, the combo is locked to it.
                    dr = cmd.ExecuteReader()
                    If dr.HasRows Then
                        dr.Read()
                        intSalesOrderID = dr.Item("SalesOrderID")
                        dr.Close()
                        blnOK = False
                        For intLoop = 0 To cboSalesOrder.Items.Count - 1
                            cbi = CType(cboSalesOrder.Items(intLoop), FlatComboBoxItem)
                            If cbi.ID = intSalesOrderID Then
                                cboSalesOrder.SelectedItem = cbi
                                cboSalesOrder.Enabled = False
                                blnOK = True
                                Exit For
                            End If
                        Next 'intLoop

                        ' The linked order may not be in the list, for example because it is no
                        ' longer status 2 or falls outside the 14-day window. In that case both
                        ' combos are cleared rather than leaving a different order selected.
                        If Not blnOK Then
                            ClearCombo(cboSalesOrder, True)
                            ClearCombo(cboStockItem, True)
                        End If

                    End If
                End If
            End If

        Catch SQLExcp As SqlException
            ErrLog.WriteToErrLog(SQLExcp, "frmDispatch cboDepot_SelectedIndexChanged SqlException", eErrorLevel.LowestLevel, "", False)
        Catch Excp As Exception
            ErrLog.WriteToErrLog(Excp, "frmDispatch cboDepot_SelectedIndexChanged", eErrorLevel.LowestLevel, "", False)
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            Hourglass(False)
        End Try
    End Sub

    Private Sub cboDepot_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDepot.SelectedIndexChanged
        Call FillSalesOrderCombo()
    End Sub

    ''' <summary>
    ''' Loads the products of the chosen order into cboStockCode. A single product is selected
    ''' automatically. Otherwise the product chosen earlier, intPrevSalesItemID, is reselected if it
    ''' is set.
    ''' </summary>
    Private Sub cboSalesOrder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSalesOrder.SelectedIndexChanged
        Dim dr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim cbo As FlatComboBox
        Dim S As String
        Dim cbi As FlatComboBoxItem

        Try
            ClearCombo(cboStockCode, True)
            If cboSalesOrder.SelectedIndex = -1 Then Exit Sub
            cmd = New SqlCommand

            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_GetSalesOrderProducts"
                .Parameters.Add(New SqlParameter("@SalesOrderID", cboSalesOrder.ID))
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                cbo = cboStockCode
                With cbo
                    Do While dr.Read
                        cbi = New FlatComboBoxItem(dr("DisplayText"), "", "", "", dr("SalesItemID"))
                        .Items.Add(cbi)
                    Loop
                    dr.Close()
                    If .Items.Count = 1 Then
                        .SelectedIndex = 0
                    Else
                        If intPrevSalesItemID > 0 Then
                            SelectComboItem(cboStockCode, intPrevSalesItemID, True)
                        End If
                    End If
                    .EndUpdate()
                End With
                cbo = Nothing
            Else
                If Not dr.IsClosed Then dr.Close()
                ' An order with no products can be set to status 3 if the user confirms. The depot
                ' handler then reruns FillSalesOrderCombo, and because that query keeps only
                ' status 2 orders, this order drops out of the list.
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0116"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    S = "UPDATE PM_SalesOrder SET OrderStatus = 3 WHERE (SalesOrderID = @SalesOrderID)"
                    cmd = New SqlCommand(S, PMdb.cnn)
                    With cmd
                        .Parameters.AddWithValue("@SalesOrderID", cboSalesOrder.ID)
                        .ExecuteNonQuery()
                    End With
                    cboDepot_SelectedIndexChanged(sender, e)
                End If
            End If

        Catch SQLExcp As SqlException
            ErrLog.WriteToErrLog(SQLExcp, "frmDispatch cboSalesOrder_SelectedIndexChanged SqlException", eErrorLevel.LowestLevel, "", False)
        Catch Excp As Exception
            ErrLog.WriteToErrLog(Excp, "frmDispatch cboSalesOrder_SelectedIndexChanged", eErrorLevel.LowestLevel, "", False)
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            Hourglass(False)
        End Try
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Call ClearConsignment()
    End Sub

    Private Sub txtBarcode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyUp
        Dim bc As clsBarcode
        ' Only Enter triggers a lookup, so a scanner that ends its input with Enter submits the
        ' code in one step. A sales order must already be chosen.
        If e.KeyCode = Keys.Enter Then
            If cboSalesOrder.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
                cboSalesOrder.Focus()
                Exit Sub
            End If
            lblScanStatus.Text = myCaptions.ReadCaption(CStr(102))
            bc = New clsBarcode(BarcodeEngine)
            ' InterpretBarcode returns the stock batch ID, and a value of 0 or less counts as
            ' unrecognised. The text is upper-cased only when the scan succeeds.
            intStockBatchID = bc.InterpretBarcode(eBarcodeType.Product, txtBarcode.Text.Trim)
            If intStockBatchID > 0 Then
                lblScanStatus.Text = myCaptions.ReadCaption(CStr(103))
                txtBarcode.Text = UCase$(txtBarcode.Text.Trim)
            Else
                lblScanStatus.Text = myCaptions.ReadCaption(CStr(104))
            End If
            ' Batch details are refreshed even when the scan failed, so the display reflects the
            ' reset batch ID.
            Call GetStockBatchDetails()
            ' The scan is logged automatically only when auto-scan is both checked and enabled and
            ' the barcode resolved to a batch.
            If chkBarcodeAutoScan.Checked And chkBarcodeAutoScan.Enabled And intStockBatchID > 0 Then
                btnLogDispatch.PerformClick()
            End If
        End If
    End Sub

    Private Sub txtBarcode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged
        ' Emptying the barcode box resets the status caption and forgets the scanned batch, so a
        ' stale batch cannot be logged.
        If txtBarcode.Text = "" Then
            lblScanStatus.Text = myCaptions.ReadCaption(CStr(101))
            intStockBatchID = 0
        End If
    End Sub

    ''' <summary>
    ''' The manual route to a batch: the selected item's ID becomes intStockBatchID, or 0 when
    ''' nothing is selected. It feeds GetStockBatchDetails exactly as a barcode scan does.
    ''' </summary>
    Private Sub cboStockItem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStockItem.SelectedIndexChanged
        If cboStockItem.SelectedIndex = -1 Then
            intStockBatchID = 0
        Else
            intStockBatchID = cboStockItem.ID
        End If
        Call GetStockBatchDetails()
    End Sub

#End Region

End Class
