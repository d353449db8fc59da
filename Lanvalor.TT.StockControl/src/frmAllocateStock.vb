' Lets a user allocate stock batches to sales order items. Choosing a customer loads that
' customer's orders, and choosing an order loads its items. The selected item then drives two more
' grids: stock already allocated to it and stock still available. The item's ID is held in
' intSalesItemID, which FillItemsGrid and flexItems_Click set before calling FillCurrentGrid and
' FillAvailableGrid, so those two grids must be filled only after it changes. Allocating from the
' available grid, or pressing Delete on the current grid, reloads all three grids through
' FillItemsGrid.
Option Explicit On

Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports C1.Win.C1FlexGrid
Imports RentaRio

Public Class frmAllocateStock

#Region " Private Members "

    ''' <summary>
    ''' ID of the sales order item selected in flexItems, read from that grid's hidden column 0. It
    ''' is 0 when no item row is selected, and it is the parameter for both dependent grid queries
    ''' and for AllocateToOrder.
    ''' </summary>
    Private intSalesItemID As Integer = 0

#End Region

#Region " Form Control Events "

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmAllocateStock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            InitialiseModule()

            ' Format flex grids
            FormatGrid(flexItems, False, False, True)
            Dim QACount As Integer
            ' Adds one named style per QA score (1 to 3), named by its score text. FillItemsGrid
            ' later applies a style by that same name, which gives each AllocatedStatus cell its
            ' score's background colour.
            For QACount = 1 To 3
                With flexItems.Styles.Add(QAScoreText(QACount), "Normal")
                    .BackColor = QAScoreColour(QACount)
                End With
            Next

            ' Fill customer combo
            FillCustomerCombo(cboCustomer, False, False)

            ' Format flex grids
            FormatGrid(flexCurrent, False, False, True)
            FormatGrid(flexAllocate, False, False, True)
            ' Allocation is only possible when blnScreenAdd is set; the other controls stay usable
            ' for viewing.
            btnAllocate.Enabled = blnScreenAdd

        Catch ErrExcep As Exception
            ErrLog.WriteToErrLog(ErrExcep, "frmAllocateStock_Load", eErrorLevel.Normal, "", False)
        End Try

    End Sub

#End Region

#Region " Fill Grid Combos "

    ''' <summary>
    ''' Reloads cboOrder with the orders for the selected customer, newest SalesOrderID first. With
    ''' no customer selected it only empties the combo.
    ''' </summary>
    Private Sub FillOrdersCombo()
        Dim datReader As SqlDataReader = Nothing

        Try
            Dim strSQL As String

            With cboOrder
                ' Clearing the selection before the items means no stale order stays selected
                ' while the list is rebuilt or left empty.
                .SelectedIndex = -1
                .Items.Clear()

                If cboCustomer.SelectedIndex <> -1 Then
                    ' AND binds tighter than OR, so this returns orders with status 2 where either
                    ' DepotID or CustomerID equals the selected customer. DISTINCT removes repeats
                    ' the view may return for one order.
                    strSQL = "SELECT DISTINCT SalesOrderID, OrderRef, OrderDate FROM VW_SalesOrders" & _
                                                                " WHERE (DepotID = @CustomerID)" & _
                                                                " AND (OrderStatus = 2)" & _
                            " OR (CustomerID = @CustomerID)" & _
                                                                " AND (OrderStatus = 2)" & _
                                                                " ORDER BY SalesOrderID DESC"
                    Dim Command As New SqlCommand(strSQL, PMdb.cnn)
                    ' A single parameter serves both @CustomerID references in the query.
                    Command.Parameters.Add(New SqlParameter("@CustomerID", cboCustomer.ID))
                    datReader = Command.ExecuteReader()

                    Do While datReader.Read
                        ' Each entry shows as the order ref followed by its date in brackets.
                        ' SalesOrderID goes in as the last constructor argument, and FillItemsGrid
                        ' reads the selection back through cboOrder.ID.
                        .Items.Add(New FlatComboBoxItem(datReader("OrderRef") & " (" & datReader("OrderDate") & ")", "", "", "", datReader("SalesOrderID")))
                    Loop
                    datReader.Close()
                End If
            End With

        Catch SQLExcep As SqlException
            ErrLog.WriteToErrLog(SQLExcep, "frmAllocateStock FillOrdersCombo SqlException", eErrorLevel.SqlExceptn, "", False)
        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmAllocateStock FillOrdersCombo", eErrorLevel.SqlExceptn, "", False)
        Finally
            ' Closes the reader if an exception left it open, so the shared PMdb.cnn is not left
            ' holding an open reader for the next command.
            If Not datReader Is Nothing Then
                If Not datReader.IsClosed Then
                    datReader.Close()
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Highlights whichever order or customer combo has focus in yellow; the LostFocus handler
    ''' restores the window colour.
    ''' </summary>
    Private Sub cbo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOrder.GotFocus, cboCustomer.GotFocus
        Dim TB As Control = CType(sender, Control)
        TB.BackColor = Color.Yellow
    End Sub

    Private Sub cbo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOrder.LostFocus, cboCustomer.LostFocus
        Dim TB As Control = CType(sender, Control)
        TB.BackColor = SystemColors.Window
    End Sub

#End Region

#Region " Fill Data Grids "

    Private Sub cboCustomer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged

        FillOrdersCombo()

    End Sub

    ''' <summary>
    ''' Rebuilds flexItems from the items of the selected order, then refreshes the current and
    ''' available grids for the item now selected.
    ''' </summary>
    Private Sub FillItemsGrid()

        flexItems.Rows.Count = 0

        Dim datReader As SqlDataReader = Nothing

        Try
            Dim Command As New SqlCommand
            With Command
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesOrderItem"
                ' The order ID passes through NullToZero, so an order combo with no selection
                ' still sends a value.
                .Parameters.Add(New SqlParameter("@SalesOrderID", NullToZero(cboOrder.ID, 0)))
            End With

            Hourglass(True)
            datReader = Command.ExecuteReader()

            With flexItems
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Columns are created from the result set, so the grid layout follows whatever
                ' columns the stored procedure returns.
                .Cols.Count = datReader.FieldCount

                Dim header As Row = .Rows.Add()
                Dim count As Integer

                For count = 0 To datReader.FieldCount - 1
                    ' Header captions are translated from database column names, while Cols().Name
                    ' keeps the raw name. Lookups such as "QuantityOutstanding" and "Barcode" rely
                    ' on that raw name.
                    header.Item(count) = myCaptions.ReadDBCaption(datReader.GetName(count))
                    .Cols(count).Caption = header.Item(count)
                    .Cols(count).Name = datReader.GetName(count)
                Next
                ' Column 0 holds the row ID. It is hidden but still read by the click handlers and
                ' by the Finally block.
                .Cols(0).Visible = False

                ' Row 0 is the fixed header, which is why every handler treats only .Row > 0 as a
                ' real selection.
                .Rows.Fixed = 1

                If datReader.HasRows Then

                    Dim column As Integer
                    Dim ColumnName As String
                    While datReader.Read

                        ' Rows with a null first column (the ID) are skipped, so every data row
                        ' has a usable ID.
                        If Not IsNull(datReader(0)) Then

                            header = .Rows.Add

                            For column = 0 To datReader.FieldCount - 1

                                ColumnName = datReader.GetName(column)

                                ' AllocatedStatus is shown as score text rather than its stored
                                ' number. The same text names the style added in the Load handler,
                                ' which colours the cell.
                                If ColumnName = "AllocatedStatus" Then
                                    header.Item(column) = QAScoreText(CType(datReader(column), eQAScore))
                                    .SetCellStyle(header.Index, column, QAScoreText(CType(datReader(column), eQAScore)))
                                Else
                                    header.Item(column) = datReader(column)
                                End If
                            Next

                        End If

                    End While

                End If

                ' Sizes every column to fit its content, with 2 extra pixels of space.
                .AutoSizeCols(0, .Cols.Count - 1, 2)

            End With
            datReader.Close()

        Catch SQLExcep As SqlException
            ErrLog.WriteToErrLog(SQLExcep, "frmAllocateStock FillItemsGrid SqlException", eErrorLevel.SqlExceptn, "", False)
        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmAllocateStock FillItemsGrid", eErrorLevel.Normal, "", False)
        Finally
            If Not datReader Is Nothing Then
                If Not datReader.IsClosed Then
                    datReader.Close()
                End If
            End If

            ' Runs in Finally, so even after a failed load intSalesItemID is reset from the grid's
            ' current row and the dependent grids are refreshed to match. With no data row
            ' selected it stays 0.
            intSalesItemID = 0
            With flexItems
                If .Row > 0 Then
                    intSalesItemID = .Item(.Row, 0)
                End If
                .Redraw = True
            End With
            FillCurrentGrid()
            FillAvailableGrid()

            Hourglass(False)
        End Try

    End Sub

    Private Sub cboOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOrder.SelectedIndexChanged

        FillItemsGrid()

    End Sub

    ''' <summary>
    ''' Fills flexCurrent with the existing allocations for intSalesItemID. Column 0 is the
    ''' allocation ID used by the Delete key handler.
    ''' </summary>
    Private Sub FillCurrentGrid()

        flexCurrent.Rows.Count = 0
        ' The rebuild drops the previous selection, so printing stays off until SelChange reports
        ' a data row.
        btnPrintLabel.Enabled = False

        Dim datReader As SqlDataReader = Nothing

        Try
            Dim Command As New SqlCommand
            With Command
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesOrderItem_Allocation"
                .Parameters.Add(New SqlParameter("@SalesItemID", intSalesItemID))
            End With

            Hourglass(True)
            datReader = Command.ExecuteReader()

            With flexCurrent
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = datReader.FieldCount

                Dim header As Row = .Rows.Add()
                Dim count As Integer

                For count = 0 To datReader.FieldCount - 1
                    header.Item(count) = myCaptions.ReadDBCaption(datReader.GetName(count))
                    .Cols(count).Caption = header.Item(count)
                    .Cols(count).Name = datReader.GetName(count)
                Next
                .Cols(0).Visible = False

                .Rows.Fixed = 1

                If datReader.HasRows Then

                    Dim column As Integer
                    While datReader.Read
                        header = .Rows.Add
                        For column = 0 To datReader.FieldCount - 1
                            header.Item(column) = datReader(column)
                        Next
                    End While

                End If

                .AutoSizeCols()

            End With
            datReader.Close()

        Catch SQLExcep As SqlException
            ErrLog.WriteToErrLog(SQLExcep, "frmAllocateStock FillCurrentGrid SqlException", eErrorLevel.SqlExceptn, "", False)
        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmAllocateStock FillCurrentGrid", eErrorLevel.Normal, "", False)
        Finally
            If Not datReader Is Nothing Then
                If Not datReader.IsClosed Then
                    datReader.Close()
                End If
            End If
            With flexCurrent
                .Redraw = True
            End With

            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Clicking an item row makes it the current item and reloads both dependent grids. Clicking
    ''' the header sets the ID to 0, which empties them.
    ''' </summary>
    Private Sub flexItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexItems.Click

        With flexItems
            If .Row > 0 Then
                intSalesItemID = .Item(.Row, 0)
            Else
                intSalesItemID = 0
            End If
        End With

        FillCurrentGrid()
        FillAvailableGrid()

    End Sub

    ''' <summary>
    ''' Fills flexAllocate with stock available to intSalesItemID. The grid must provide Barcode and
    ''' QuantityAvailable columns, which flexAllocate_Click and btnAllocate_Click read by name.
    ''' </summary>
    Private Sub FillAvailableGrid()

        flexAllocate.Rows.Count = 0

        Dim datReader As SqlDataReader = Nothing

        Try
            Dim Command As New SqlCommand
            With Command
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesOrderItem_AvailableStock"
                .Parameters.Add(New SqlParameter("@SalesItemID", intSalesItemID))
            End With

            Hourglass(True)
            datReader = Command.ExecuteReader()

            With flexAllocate
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = datReader.FieldCount

                Dim header As Row = .Rows.Add()
                Dim count As Integer

                For count = 0 To datReader.FieldCount - 1
                    header.Item(count) = myCaptions.ReadDBCaption(datReader.GetName(count))
                    .Cols(count).Caption = header.Item(count)
                    .Cols(count).Name = datReader.GetName(count)
                Next
                .Cols(0).Visible = False

                .Rows.Fixed = 1

                If datReader.HasRows Then

                    Dim column As Integer
                    While datReader.Read
                        header = .Rows.Add
                        For column = 0 To datReader.FieldCount - 1
                            header.Item(column) = datReader(column)
                        Next
                    End While

                End If

                .AutoSizeCols()

            End With
            datReader.Close()

        Catch SQLExcep As SqlException
            ErrLog.WriteToErrLog(SQLExcep, "frmAllocateStock FillAvailableGrid SqlException", eErrorLevel.SqlExceptn, "", False)
        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmAllocateStock FillAvailableGrid", eErrorLevel.Normal, "", False)
        Finally
            If Not datReader Is Nothing Then
                If Not datReader.IsClosed Then
                    datReader.Close()
                End If
            End If
            ' Hidden on every reload because its Tag and quantity belong to an available row that
            ' may no longer exist. A fresh click on flexAllocate shows it again.
            grpAllocate.Visible = False
            With flexAllocate
                .Redraw = True
            End With

            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Picks an available stock row. Its barcode is stored in grpAllocate.Tag for
    ''' btnAllocate_Click, and the quantity box is prefilled with the full available quantity.
    ''' </summary>
    Private Sub flexAllocate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexAllocate.Click

        With flexAllocate
            If .Row > 0 Then
                grpAllocate.Tag = .Item(.Row, "Barcode")
                txtQuantity.Text = .Item(.Row, "QuantityAvailable")
                grpAllocate.Visible = True
            Else
                grpAllocate.Visible = False
            End If
        End With

    End Sub

    ''' <summary>
    ''' Validates the quantity, asks for confirmation if the item needs nothing more, then allocates
    ''' from the batch whose barcode is in grpAllocate.Tag to intSalesItemID.
    ''' </summary>
    Private Sub btnAllocate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAllocate.Click

        ' A non-numeric quantity is only rejected when Allocate All is off, because Allocate All
        ' ignores the box.
        If Not IsNumeric(txtQuantity.Text) And Not chkAllocateAll.Checked Then
            MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Exclamation, MyApp)
            txtQuantity.Focus()
        Else

            If Not chkAllocateAll.Checked Then
                ' With Option Strict off, the text is converted to a number for the comparison.
                ' For example, "12" against 9 available is rejected, while "9" passes.
                If txtQuantity.Text > Lanvalor.TT.Common.SystemFunctions.NullToZero(flexAllocate.GetData(flexAllocate.Row, "QuantityAvailable"), 0) Then
                    MsgBox(myCaptions.ReadCaption("MSG_0039"), MsgBoxStyle.Exclamation, MyApp)
                    txtQuantity.Focus()
                    Exit Sub
                End If
            End If

            ' Outstanding 0 or less means the item is already covered. Over-allocating needs a
            ' Yes, and the default button is No.
            If Lanvalor.TT.Common.SystemFunctions.NullToZero(flexItems.GetData(flexItems.Row, "QuantityOutstanding"), 0) <= 0 Then

                If MessageBox.Show(myCaptions.ReadCaption("MSG_0102"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If
            End If

            Try
                Dim objStock As New clsStockBatch
                ' Nothing is allocated, and nothing is reported, when no batch matches the stored
                ' barcode.
                If objStock.BatchExists(grpAllocate.Tag) Then
                    If chkAllocateAll.Checked Then
                        ' Allocate All takes the whole QuantityAvailable from the selected
                        ' available row instead of the typed amount.
                        objStock.PrimaryItem.AllocateToOrder(intSalesItemID, NullToZero(flexAllocate.GetData(flexAllocate.Row, "QuantityAvailable"), 0))
                    Else
                        objStock.PrimaryItem.AllocateToOrder(intSalesItemID, NullToZero(txtQuantity.Text.Trim, 0))
                    End If
                    ' Reloads the items grid, and through it the current and available grids, so
                    ' the new allocation and the reduced stock appear.
                    FillItemsGrid()
                End If

            Catch Excep As Exception
                ErrLog.WriteToErrLog(Excep, "frmAllocateStock btnAllocate_Click", eErrorLevel.SqlExceptn, "", False)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Delete on an allocation row removes it after the permission check and a confirmation whose
    ''' default is No.
    ''' </summary>
    Private Sub flexCurrent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexCurrent.KeyUp

        If e.KeyCode = Keys.Delete Then
            With flexCurrent
                If .Row > 0 Then
                    If Not UserGlobals.HasPermission(ePermissionType.Delete, True) Then
                        Exit Sub
                    End If

                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                        Dim SQLstring As String
                        ' The allocation row is not removed from the table. Its RecordStatus is
                        ' set to Deleted, matched by the ID in hidden column 0.
                        Dim collist As New clsColumnList("PM_StockBatchAllocation")
                        collist.AddFieldValue("RecordStatus", eRecordStatus.Deleted, False)
                        SQLstring = collist.BuildUpdateCommand("StockAllocationID = " & CInt(.Item(.Row, 0)), True)

                        Dim SQLcommand As New SqlCommand(SQLstring, PMdb.cnn)
                        SQLcommand.ExecuteNonQuery()
                        ' Refreshes all three grids so outstanding and available quantities
                        ' reflect the removed allocation.
                        FillItemsGrid()
                    End If
                End If
            End With
        End If

    End Sub

    Private Sub flexCurrent_SelChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexCurrent.SelChange

        ' Printing needs a real data row, not the header.
        btnPrintLabel.Enabled = (flexCurrent.Row > 0)

    End Sub

    ''' <summary>
    ''' Prints the label of the batch whose barcode is on the selected allocation row, or shows a
    ''' message if no batch matches.
    ''' </summary>
    Private Sub btnPrintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintLabel.Click

        Dim objStock As New clsStockBatch
        Dim strBatch As String = CStr(flexCurrent.Cols.Item("Barcode").Item(flexCurrent.Row))

        If objStock.BatchExists(strBatch) Then
            objStock.PrintLabel(0, True)
        Else
            MessageBox.Show(myCaptions.ReadCaption((104)), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            flexCurrent.Focus()
        End If

    End Sub

#End Region

    Private Sub chkAllocateAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllocateAll.CheckedChanged
        ' The quantity box is disabled under Allocate All, since that option always uses the full
        ' available quantity.
        txtQuantity.Enabled = Not chkAllocateAll.Checked
    End Sub
End Class
