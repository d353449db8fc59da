' Drives the lorry tab of the dispatch form: it loads the items on the current dispatch into a
' grid with summed columns, lets the user change a selected item's position or remove it, and
' reloads the grid after each change. It also fills the pallet type and stock item combos, checks
' whether a delivery note number is already used on the same date by another dispatch, shows the
' remaining ordered quantity for the chosen sales item, and proposes the next delivery note
' number. Shared form fields tie these together: intDispatchID picks the dispatch,
' intDispatchItemID is set by the grid selection and consumed by the position update and removal,
' intProductUnitType switches between bulk (0) and unit (1) display, and intSalesItemID is set by
' GetSalesStatus. Each database routine catches exceptions and writes them to the error log
' instead of raising them.
Imports System.Data.SqlClient
Imports System.Math
Imports Lanvalor.TT.Common
Imports RentaRio

Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

#Region "Lorry tab"

#Region "Lorry Grid"

    ''' <summary>
    ''' Rebuilds flexLorry from QRY_DispatchItems for intDispatchID: one caption row built from the
    ''' field names, then one row per record, then sum subtotals on columns 5, 6 and 7. The Finally
    ''' block hides grpUpdatePosition, so after any reload no item is shown as selected for update.
    ''' </summary>
    Private Sub FillLorryGrid()
        Dim sdrData As SqlDataReader = Nothing
        Dim cmdData As SqlCommand
        Dim intCol As Integer
        Dim objRow As C1.Win.C1FlexGrid.Row

        Try

            SystemFunctions.Hourglass(True)
            ' Clearing the selected item means the position update and remove buttons act on no
            ' item until the user picks a row again.
            intDispatchItemID = 0

            ' open connection and get data reader
            cmdData = New SqlCommand()
            With cmdData
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_DispatchItems"
                .Parameters.Add(New SqlClient.SqlParameter("@DispatchID", intDispatchID))
                sdrData = .ExecuteReader()
            End With

            ' set up grid
            With flexLorry
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The column count follows the reader, so the procedure's column order defines the
                ' grid layout; the fixed indices used later (0 for the ID, 1 for the position, 5
                ' to 7 for subtotals) depend on that order.
                .Cols.Count = sdrData.FieldCount
                ' add caption row
                objRow = .Rows.Add()
                For intCol = 0 To sdrData.FieldCount - 1
                    objRow.Item(intCol) = SystemGlobals.myCaptions.ReadDBCaption(sdrData.GetName(intCol))
                    ' The raw field name is kept in both UserData and Name, so a column can be
                    ' found by field name whatever caption is shown.
                    .Cols(intCol).UserData = sdrData.GetName(intCol)
                    .Cols(intCol).Name = sdrData.GetName(intCol)
                    ' set visibility of quantity / weight columns
                    Select Case sdrData.GetName(intCol)
                        Case "Quantity", "NetWeight"
                            ' Unit type 1 hides the bulk columns Quantity and NetWeight, and unit
                            ' type 0 hides the unit columns; any other value leaves all four
                            ' visible.
                            If intProductUnitType = 1 Then
                                .Cols(intCol).Visible = False
                            End If
                        Case "UnitQuantity", "UnitDescription"
                            If intProductUnitType = 0 Then
                                .Cols(intCol).Visible = False
                            End If
                    End Select
                Next
                ' The caption row becomes the fixed header, so data rows start at row 1, which
                ' flexLorry_SelChange relies on.
                .Rows.Fixed = 1
                .Cols(0).Visible = False            ' invisible 'ID' column

                ' Add the data rows
                If sdrData.HasRows Then
                    While sdrData.Read()
                        objRow = .Rows.Add()
                        For intCol = 0 To sdrData.FieldCount - 1
                            objRow.Item(intCol) = sdrData.Item(intCol)
                        Next
                    End While
                End If

                .SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
                ' Each call adds a sum below the data for one column (5, then 6, then 7); these
                ' indices assume the procedure's column order.
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, 5, "")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, 6, "")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, 7, "")
                ' The last argument adds 2 pixels of spare width to each auto-sized column.
                .AutoSizeCols(0, .Cols.Count - 1, 2)    ' adjust some column widths
            End With

        Catch oExcept As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch FillLorryGrid SqlException", eErrorLevel.High, "", False)
        Catch oExcept As Exception
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch FillLorryGrid", eErrorLevel.Normal, "", False)
        Finally
            ' Runs even after an error, so the reader is closed and Redraw is switched back on;
            ' otherwise the grid would stay frozen.
            If Not sdrData Is Nothing Then
                If Not sdrData.IsClosed Then sdrData.Close()
            End If
            flexLorry.Redraw = True
            grpUpdatePosition.Visible = False
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Prints using intSavedDispatchID rather than intDispatchID; the dialog is modal and disposed
    ''' once closed.
    ''' </summary>
    Private Sub btnPrintGDN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintGDN.Click
        ' display print dispatch screen
        Dim frmPrint As New frmPrintDispatch()
        frmPrint.DispatchID = intSavedDispatchID
        frmPrint.ShowDialog()
        frmPrint.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the dispatch item ID from the hidden column 0 and, when it is positive, shows the
    ''' update group with the combo preset from the position in column 1: a stored position of 3
    ''' selects combo index 2.
    ''' </summary>
    Private Sub flexLorry_SelChange(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles flexLorry.SelChange
        ' row has been selected
        intDispatchItemID = 0
        grpUpdatePosition.Visible = False
        With flexLorry
            ' Row 0 is the fixed caption row, so selecting it never sets an item.
            If .Row > 0 Then
                intDispatchItemID = .GetData(.Row, 0)
                If intDispatchItemID > 0 Then
                    cboUpdatePosition.SelectedIndex = SystemFunctions.NullToZero(.GetData(.Row, 1), 0) - 1
                    grpUpdatePosition.Visible = True
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Positions are stored one-based while combo indices are zero-based, so index 2 is saved as
    ''' position 3, matching the offset undone in flexLorry_SelChange. After the write the grid is
    ''' reloaded, which also clears the selection.
    ''' </summary>
    Private Sub btnUpdatePosition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdatePosition.Click
        ' update vehicle position
        Dim clColumns As clsColumnList
        If cboUpdatePosition.SelectedIndex <> -1 Then
            Try
                clColumns = New clsColumnList("VW_UP_DispatchItem")
                clColumns.AddFieldValue("Position", CInt(cboUpdatePosition.SelectedIndex + 1), False)
                clColumns.ExecuteUpdate(SystemGlobals.PMdb.cnn, "SelDispatchItemID=" & intDispatchItemID, True)
                FillLorryGrid()
            Catch oExcept As Exception
                SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch btnUpdatePosition_Click", eErrorLevel.High, "", False)
            End Try
        End If
    End Sub

#End Region

#Region "Fill the Pallet type combo"

    ''' <summary>
    ''' Fills cboPalletType with a leading Default entry carrying ID 0, followed by the stock codes
    ''' the query selects, shown as "code - description" and carrying StockCodeID. Index 0 is
    ''' selected after every refill, so the combo always falls back to Default.
    ''' </summary>
    Public Sub FillPalletCombo()
        Dim sdrData As SqlDataReader = Nothing
        Dim cmdData As SqlCommand
        Dim strSQLQuery As String
        Dim cboItem As FlatComboBoxItem

        Try
            SystemFunctions.Hourglass(True)
            ' open connection and get data reader
            strSQLQuery = "SELECT * FROM PM_StockCode WHERE (RecordStatus < 201 AND Hide = 0 AND StockTypeID = 11) ORDER BY StockCode, Description"
            cmdData = New SqlCommand(strSQLQuery, SystemGlobals.PMdb.cnn)
            sdrData = cmdData.ExecuteReader()

            With cboPalletType
                .BeginUpdate()
                .Items.Clear()

                .Items.Add(New FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(CStr(eCaptionList.Default)), "", "", "", 0))

                While sdrData.Read()
                    cboItem = New FlatComboBoxItem(sdrData("StockCode") & " - " & sdrData("Description"), "", "", "", CInt(sdrData("StockCodeID")))
                    .Items.Add(cboItem)
                End While

                sdrData.Close()

                .SelectedIndex = 0
                .EndUpdate()
            End With

        Catch oExcept As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch FillPalletCombo SqlException", eErrorLevel.Normal, "", False)
        Catch oExcept As Exception
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch FillPalletCombo", eErrorLevel.Normal, "", False)
        Finally
            If Not sdrData Is Nothing Then
                If Not sdrData.IsClosed Then sdrData.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Returns True when another dispatch on the date in dtpDispatch already uses the GDN typed in
    ''' txtGDN. Non-numeric text returns False without querying. With blnFill set, the first match's
    ''' consignment, lorry registration, haulier and driver are copied into the form, using each
    ''' control's Tag as the column name. On an exception, the value blnFound held at that point is
    ''' returned.
    ''' </summary>
    Private Function LookupGDN(ByVal blnFill As Boolean) As Boolean
        ' look up delivery note
        Dim sdrData As SqlDataReader = Nothing
        Dim cmdData As SqlCommand
        Dim strSQL As String
        Dim blnFound As Boolean

        Try
            If Not IsNumeric(txtGDN.Text) Then Return False

            ' GDN goes in as a parameter, while the date comes from SQLDate and the integer
            ' dispatch ID is concatenated; excluding the current DispatchID stops a dispatch being
            ' edited from matching itself.
            strSQL = "SELECT * FROM VW_Dispatch WHERE (GDN = @GDN) AND (DispatchDate = " & _
                        SystemFunctions.SQLDate(dtpDispatch.Value, True) & ") AND (DispatchID <> " & intDispatchID & ")"

            cmdData = New SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
            cmdData.Parameters.AddWithValue("@GDN", txtGDN.Text)
            sdrData = cmdData.ExecuteReader()
            blnFound = sdrData.Read()

            If blnFill Then
                If blnFound Then
                    ' Prefixing "" turns a DBNull column into an empty string instead of failing
                    ' on assignment to Text.
                    txtConsignment.Text = "" & sdrData.Item(txtConsignment.Tag)
                    txtLorryReg.Text = "" & sdrData.Item(txtLorryReg.Tag)
                    cboHaulier.Text = "" & sdrData.Item(cboHaulier.Tag)
                    txtDriver.Text = "" & sdrData.Item(txtDriver.Tag)
                End If
            End If
            sdrData.Close()
        Catch oExcept As Exception
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch LookupGDN", eErrorLevel.Normal, "", False)
        Finally
            If Not sdrData Is Nothing Then
                If Not sdrData.IsClosed Then sdrData.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try

        Return blnFound

    End Function

    ''' <summary>
    ''' Only for a new dispatch (ID 0): every edit reruns the lookup, and btnLookup is shown only
    ''' while a match exists, so clicking it always has something to copy.
    ''' </summary>
    Private Sub txtGDN_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGDN.TextChanged
        ' delivery note number has changed, do we need to find out if it already exists ?
        If intDispatchID = 0 Then
            btnLookup.Visible = LookupGDN(False)
        End If
    End Sub

    Private Sub btnLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLookup.Click
        ' lookup GDN code
        LookupGDN(True)
    End Sub

    ''' <summary>
    ''' Red marks free stock mode; the choice is saved to the DispatchFreeStock setting, and the
    ''' stock item list is reloaded because the procedure it uses depends on this box.
    ''' </summary>
    Private Sub chkFreeStock_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFreeStock.CheckedChanged
        If chkFreeStock.Checked Then chkFreeStock.ForeColor = Color.Red Else chkFreeStock.ForeColor = Color.Black
        SystemGlobals.mySettings.OptionValue("DispatchFreeStock") = chkFreeStock.Checked
        FillStockItemCombo()
    End Sub

    ''' <summary>
    ''' GetSalesStatus runs first, so intSalesItemID and the remaining quantity label are up to date
    ''' before the stock items for the new code are loaded.
    ''' </summary>
    Private Sub cboStockCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStockCode.SelectedIndexChanged
        ' fill ordered quantity
        GetSalesStatus()
        FillStockItemCombo()
    End Sub

    ''' <summary>
    ''' Looks up the sales order line (intSalesItemID when barcoded, otherwise the selected stock
    ''' code's ID) and shows what remains to pick. Bulk: 500 ordered less 120 picked shows "380.0"
    ''' plus the unit name; with PalletQuantity 40 it appends "9.5" pallets. Unit type: UnitQuantity
    ''' less UnitsPicked, shown with no decimals as "N x description". With no match, intSalesItemID
    ''' becomes 0 and the label keeps its old text.
    ''' </summary>
    Private Sub GetSalesStatus()
        ' get details of selected sales item
        Dim sdrList As SqlDataReader = Nothing
        Dim cmdSales As SqlCommand
        Dim strSQLQuery As String
        Dim sngQuantity As Single

        Try
            strSQLQuery = "SELECT * FROM VW_SalesOrders WHERE (SalesItemID = @SalesItemID)"

            cmdSales = New SqlCommand(strSQLQuery, SystemGlobals.PMdb.cnn)
            If chkBarcoded.Checked Then
                cmdSales.Parameters.AddWithValue("@SalesItemID", intSalesItemID)
            Else
                cmdSales.Parameters.AddWithValue("@SalesItemID", cboStockCode.ID)
            End If

            sdrList = cmdSales.ExecuteReader()
            If sdrList.Read() Then
                intSalesItemID = CInt(sdrList("SalesItemID"))

                If intProductUnitType = 0 Then                                                      ' bulk ?
                    sngQuantity = sdrList("QuantityOrdered") - SystemFunctions.NullToZero((sdrList("QuantityPicked")), 0)
                    lblOrderQuantity.Text = FormatNumber(sngQuantity, 1) & " " & sdrList("UnitName")
                    ' The Tag holds the remaining quantity as a Single, separate from the
                    ' formatted label text.
                    lblOrderQuantity.Tag = sngQuantity              ' save quantity remaining
                    ' palleted ?
                    If SystemFunctions.NullToZero((sdrList("PalletQuantity")), 0) > 0 Then
                        lblOrderQuantity.Text = lblOrderQuantity.Text & ", " & FormatNumber((sngQuantity / sdrList("PalletQuantity")), 1) & " " & SystemGlobals.myCaptions.ReadCaption(112)
                    End If
                Else
                    sngQuantity = SystemFunctions.NullToZero(sdrList("UnitQuantity"), 0) - SystemFunctions.NullToZero(sdrList("UnitsPicked"), 0)
                    lblOrderQuantity.Text = FormatNumber(sngQuantity, 0) & " x " & sdrList("UnitDescription")
                    lblOrderQuantity.Tag = sngQuantity
                End If
            Else
                intSalesItemID = 0
            End If
            ' close data reader
            sdrList.Close()

        Catch oExcept As Exception
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch GetSalesStatus", eErrorLevel.High, "", False)
        Finally
            If Not sdrList Is Nothing Then
                If Not sdrList.IsClosed Then sdrList.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Fills cboStockItem from the free or allocated stock procedure for the selected sales item
    ''' and location. Each entry shows the barcode, the pallet number in brackets when present and
    ''' the first movement, then the bulk total or unit count, and carries StockBatchID. The sales
    ''' item comes from cboStockCode.ID even when barcoded.
    ''' </summary>
    Private Sub FillStockItemCombo()
        ' find then fill stock item combo
        Dim sdrData As SqlDataReader = Nothing
        Dim cmdData As SqlCommand
        Dim strSQL As String
        Dim cboItem As FlatComboBoxItem

        Try

            SystemFunctions.Hourglass(True)
            ' open connection and get data reader
            cmdData = New SqlCommand()
            With cmdData
                .CommandType = CommandType.StoredProcedure
                .Connection = SystemGlobals.PMdb.cnn
                If chkFreeStock.Checked Then
                    .CommandText = "QRY_Dispatch_Stock_Free"
                Else
                    .CommandText = "QRY_Dispatch_Stock_Allocated"
                End If
                .Parameters.AddWithValue("@SalesItemID", cboStockCode.ID)
                .Parameters.AddWithValue("@LocationID", cboLocation.ID)
            End With
            sdrData = cmdData.ExecuteReader()

            ' fill stock item combo
            With cboStockItem
                .BeginUpdate()
                .Items.Clear()
                While sdrData.Read()
                    ' strSQL is used here only as a buffer for the display text, not for a query.
                    strSQL = sdrData("Barcode") & IIf(Not SystemFunctions.IsNull(sdrData("PalletNo")), " (" & sdrData("PalletNo") & ") ", "") & " " & sdrData("FirstMovement")
                    If intProductUnitType = 0 Then
                        strSQL += " (" & sdrData("TotalQuantity") & " " & sdrData("UnitName") & ")"
                    Else
                        strSQL += " (" & sdrData("UnitQuantity") & " x " & sdrData("UnitDescription") & ")"
                    End If
                    cboItem = New FlatComboBoxItem(strSQL, "", "", "", CInt(sdrData("StockBatchID")))
                    .Items.Add(cboItem)
                End While
                sdrData.Close()
                ' A single match is selected automatically; with none or several, the combo is
                ' left blank so the user must choose.
                If .Items.Count = 1 Then
                    .SelectedIndex = 0
                Else
                    .SelectedIndex = -1
                    .Text = ""
                End If
                .EndUpdate()
            End With

        Catch oExcept As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch FillStockItemCombo SqlException", eErrorLevel.Normal, "", False)
        Catch oExcept As Exception
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch FillStockItemCombo", eErrorLevel.Normal, "", False)
        Finally
            If Not sdrData Is Nothing Then
                If Not sdrData.IsClosed Then sdrData.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Red marks auto-calculation as on; the choice is saved to the AutoCalcStock setting, and
    ''' nothing is reloaded.
    ''' </summary>
    Private Sub chkAutoCalcStock_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoCalcStock.CheckedChanged
        If chkAutoCalcStock.Checked Then chkAutoCalcStock.ForeColor = Color.Red Else chkAutoCalcStock.ForeColor = Color.Black

        SystemGlobals.mySettings.OptionValue("AutoCalcStock") = chkAutoCalcStock.Checked
    End Sub

    Private Sub btnRemoveItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveItem.Click
        ' remove lorry item
        Dim cmdList As SqlCommand

        ' The second button (No) is the default, so pressing Enter does not delete.
        If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0006"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Try
                ' ok, we're deleting this item
                cmdList = New SqlCommand()
                With cmdList
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "UP_RemoveDispatchItem"
                    ' Removes the item last selected in the grid; the reload that follows resets
                    ' that selection and ClearPallet runs after it.
                    .Parameters.AddWithValue("@DispatchItemID", intDispatchItemID)
                    .ExecuteNonQuery()
                End With
                FillLorryGrid()
                ClearPallet()
            Catch oExcept As Exception
                SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch btnRemoveItem_Click", eErrorLevel.Normal, "", False)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Proposes the next GDN as one more than the GDN on the dispatch with the highest DispatchID,
    ''' not the largest GDN: if the newest dispatch has 1041, the result is 1042. With no such rows,
    ''' or on an error, it returns 1.
    ''' </summary>
    Private Function GetNextGDN() As Integer
        ' find next number from dispatch items table
        Dim sdrData As SqlDataReader = Nothing
        Dim strSQLQuery As String
        Dim intGDN As Integer

        Try

            strSQLQuery = "SELECT GDN FROM VW_Dispatch WHERE (GDN IS NOT NULL) ORDER BY DispatchID DESC"
            sdrData = SystemGlobals.PMdb.OpenDataReader(strSQLQuery)

            intGDN = 1              ' first time
            ' is there a record ?
            If sdrData.Read Then
                intGDN = SystemFunctions.NullToZero(sdrData(0), 0) + 1
            End If
            sdrData.Close()

            Return intGDN

        Catch oExcept As Exception
            SystemGlobals.ErrLog.WriteToErrLog(oExcept, "frmDispatch GetNextGDN", eErrorLevel.High, "", False)
            Return 1
        Finally
            If Not sdrData Is Nothing Then
                If Not sdrData.IsClosed Then sdrData.Close()
            End If
        End Try
    End Function

End Class
