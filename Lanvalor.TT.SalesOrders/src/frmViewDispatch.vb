' Shows how each stock line of a chosen sales order was dispatched, grouped by GDN. Choosing a
' customer refills the order combo from VW_SalesOrders, and choosing an order rebuilds the
' flexDispatch grid from the QRY_SalesOrder_Dispatch stored procedure. The grid has five fixed
' header rows and five frozen columns with one row per stock line. After those columns come three
' columns per GDN, then three total columns and subtotal rows. Both combos turn yellow while they
' have focus.
Imports C1.Win.C1FlexGrid
Imports RentaRio
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.MenuItemFunctions
Imports Lanvalor.TT.Common.SystemGlobals

Public Class frmViewDispatch

    ''' <summary>
    ''' Adds three cell styles, indices 1 to 3, each named by QAScoreText and coloured by
    ''' QAScoreColour, based on Normal and using the grid's normal font. It then fills the customer
    ''' combo. Any exception is logged so the form still opens.
    ''' </summary>
    Private Sub frmViewDispatch_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call InitialiseModule()
            Call FormatGrid(flexDispatch, False, False, True)

            Dim NewStyle As CellStyle
            For iNdx As Integer = 1 To 3
                NewStyle = flexDispatch.Styles.Add(QAScoreText(iNdx), "Normal")
                NewStyle.ForeColor = QAScoreColour(iNdx)
                NewStyle.Font = flexDispatch.Styles(CellStyleEnum.Normal).Font
            Next iNdx

            Call FillCustomerCombo(cboCustomer, False, False)


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDispatch_Load", eErrorLevel.High, "", False)

        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the order list for the selected customer; cboCustomer_SelectedIndexChanged calls
    ''' it, and choosing an order from it drives FillGrid.
    ''' </summary>
    Private Sub FillOrdersCombo()
        Try
            With Me.cboOrder
                ' Deselecting and clearing first means no order from a previously chosen customer
                ' remains, even when no customer is now selected.
                .SelectedIndex = -1
                .Items.Clear()
                If Me.cboCustomer.SelectedIndex <> -1 Then
                    ' AND binds tighter than OR, so the filter is (DepotID matches AND status >=
                    ' 2) OR (CustomerID matches AND status >= 2). The chosen ID matches orders as
                    ' either depot or customer, and the newest SalesOrderID comes first.
                    Dim SQLString As String = _
                        "SELECT DISTINCT SalesOrderID, OrderRef, OrderDate FROM VW_SalesOrders " & _
                        "WHERE (DepotID = " & Me.cboCustomer.ID & ") AND (OrderStatus >= 2) OR " & _
                        "(CustomerID = " & Me.cboCustomer.ID & ") AND (OrderStatus >= 2) " & _
                               "ORDER BY SalesOrderID DESC"

                    Dim dr As SqlClient.SqlDataReader = PMdb.OpenDataReader(SQLString)
                    Do While dr.Read
                        ' The displayed text is OrderRef followed by the date in brackets, and the
                        ' item's ID holds SalesOrderID, which FillGrid passes to the stored
                        ' procedure.
                        .Items.Add(New FlatComboBoxItem(dr.Item("OrderRef") & " (" & dr.Item("OrderDate") & ")", "", "", "", dr.Item("SalesOrderID")))
                    Loop
                    dr.Close()
                End If
            End With
        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmViewDispatch FillOrdersCombo SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDispatch FillOrdersCombo", eErrorLevel.Medium, "", False)
        End Try
    End Sub

    Private Sub cboOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOrder.SelectedIndexChanged
        Call FillGrid()
    End Sub

    ''' <summary>
    ''' One handler serves both combos; the LostFocus handler below restores the window colour.
    ''' </summary>
    Private Sub cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOrder.GotFocus, cboCustomer.GotFocus
        Dim oCtrl As Control
        oCtrl = CType(sender, Control)
        oCtrl.BackColor = Color.Yellow
    End Sub

    Private Sub cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.LostFocus, cboOrder.LostFocus
        Dim oCtrl As Control
        oCtrl = CType(sender, Control)
        oCtrl.BackColor = System.Drawing.SystemColors.Window
    End Sub

    Private Sub cboCustomer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged
        Call FillOrdersCombo()
    End Sub

    ''' <summary>
    ''' Lays out the fixed header, then reads one record per stock line and dispatch. It merges
    ''' these into one row per stock line and one column group per GDN, then appends totals and
    ''' subtotals.
    ''' </summary>
    Private Sub FillGrid()
        Dim iRow As Integer
        Dim iQuantityCol As Integer


        With Me.flexDispatch
            ' Emptying the rows before the check leaves the grid blank when no order is selected.
            .Rows.Count = 0
        End With

        If Me.cboOrder.SelectedIndex = -1 Then Exit Sub

        Dim oDR As SqlClient.SqlDataReader = Nothing
        Try
            Hourglass(True)

            With flexDispatch
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Columns 0-4 are a hidden StockCodeID key, stock code, quantity ordered, unit
                ' name and unit quantity; every later column is added per dispatch or total.
                .Cols.Count = 5
                .Cols(0).Visible = False
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly

                ' Rows 0-3 label the GDN, consignment, haulier and ETA values that each dispatch
                ' group writes into the same rows. Merging lets identical text across a group's
                ' columns show as one cell.
                Dim Rw As Row = .Rows.Add
                Rw(3) = myCaptions.ReadDBCaption("GDN")
                Rw.AllowMerging = True
                Rw.TextAlignFixed = TextAlignEnum.CenterCenter

                Rw = .Rows.Add
                Rw(3) = myCaptions.ReadDBCaption("ConsignmentNo")
                Rw.AllowMerging = True
                Rw.TextAlignFixed = TextAlignEnum.CenterCenter

                Rw = .Rows.Add
                Rw(3) = myCaptions.ReadDBCaption("Haulier")
                Rw.AllowMerging = True
                Rw.TextAlignFixed = TextAlignEnum.CenterCenter

                Rw = .Rows.Add
                Rw(3) = myCaptions.ReadCaption(eCaptions.ETA)
                Rw.AllowMerging = True
                Rw.TextAlignFixed = TextAlignEnum.CenterCenter

                ''--Last Row
                Rw = .Rows.Add
                Rw(1) = myCaptions.ReadDBCaption("StockCode")
                Rw(2) = myCaptions.ReadDBCaption("QuantityOrdered")
                Rw(3) = myCaptions.ReadDBCaption("UnitName")
                Rw(4) = myCaptions.ReadDBCaption("UnitQuantity")

                Rw.AllowMerging = True
                Rw.TextAlignFixed = TextAlignEnum.CenterCenter

                ' These counts of 5 are where every later search and total loop starts.
                .Cols.Frozen = 5
                .Rows.Fixed = 5


            End With

            Dim oCMD As New SqlClient.SqlCommand

            With oCMD
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SalesOrder_Dispatch"
                .Parameters.Add(New SqlClient.SqlParameter("@SalesOrderID", cboOrder.ID))
            End With

            oDR = oCMD.ExecuteReader

            Dim oRW As Row, oCLMN As Column
            Dim iCol As Integer, nTotal As Single


            ' With no records, only the header remains and no total columns are added.
            If oDR.HasRows Then

                Do While oDR.Read
                    oRW = Nothing
                    ' Rows are matched on StockCodeID in hidden column 0, so a stock line with
                    ' several dispatches still gets one row.
                    If flexDispatch.Rows.Count > flexDispatch.Rows.Fixed Then
                        For iRow = flexDispatch.Rows.Fixed To flexDispatch.Rows.Count - 1
                            If flexDispatch.GetData(iRow, 0) = oDR("StockCodeID") Then
                                oRW = flexDispatch.Rows(iRow)
                                Exit For
                            End If
                        Next iRow
                    End If
                    If oRW Is Nothing Then
                        oRW = flexDispatch.Rows.Add
                        oRW(0) = oDR("StockCodeID")
                        oRW(1) = oDR("StockCode")
                        oRW(2) = oDR("QuantityOrdered")
                        oRW(3) = oDR("UnitName")
                        oRW(4) = oDR("UnitQuantity")
                    End If

                    ' A stock line with no dispatch keeps its row but gets no dispatch cells.
                    If IsNull(oDR("QuantityDispatched")) Then
                        Continue Do
                    End If

                    oCLMN = Nothing
                    If flexDispatch.Cols.Count > flexDispatch.Cols.Frozen Then
                        ' Dispatch columns are contiguous triples from column 5, so stepping by 3
                        ' visits only each group's first column, whose row 0 holds the GDN. Totals
                        ' are added only after the loop, so they never break this stepping.
                        For iCol = flexDispatch.Cols.Frozen To flexDispatch.Cols.Count - 1 Step 3
                            If flexDispatch.GetData(0, iCol) = oDR("GDN") Then
                                oCLMN = flexDispatch.Cols(iCol)
                                Exit For
                            End If
                        Next iCol
                    End If
                    If oCLMN Is Nothing Then
                        ' A new GDN gets three columns with the same text in rows 0-3; row 4 tells
                        ' quantity, units and pallets apart. The first GDN takes columns 5-7 and
                        ' the second 8-10.
                        For iCol = 1 To 3
                            oCLMN = flexDispatch.Cols.Add
                            oCLMN.TextAlignFixed = TextAlignEnum.CenterCenter
                            oCLMN(0) = oDR("GDN")
                            oCLMN(1) = oDR("ConsignmentNo")
                            oCLMN(2) = oDR("Haulier") & IIf(Not IsNull(oDR("LorryReg")), " (" & oDR("LorryReg") & ")", "")
                            oCLMN(3) = oDR("ETA")
                            Select Case iCol
                                Case 1
                                    iQuantityCol = oCLMN.Index
                                    oCLMN.Format = NumberFormat(eDecimals.OneDecimal)
                                    oCLMN(4) = myCaptions.ReadDBCaption("QuantityDispatched")
                                Case 2
                                    oCLMN.Format = NumberFormat(eDecimals.NoDecimals)
                                    oCLMN(4) = myCaptions.ReadDBCaption("UnitsDispatched")
                                Case 3
                                    oCLMN(4) = myCaptions.ReadCaption(eCaptions.Pallets)
                            End Select

                        Next iCol
                    Else
                        iQuantityCol = oCLMN.Index
                    End If

                    ' iQuantityCol is the group's first column, with units at +1 and pallets at
                    ' +2; a null UnitsDispatched shows as 0.
                    oRW(iQuantityCol) = FormatNumber(oDR("QuantityDispatched"), 1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    oRW(iQuantityCol + 1) = FormatNumber(NullToZero(oDR("UnitsDispatched"), 0), 0, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    oRW(iQuantityCol + 2) = oDR("NoPallets")
                Loop

                oCLMN = flexDispatch.Cols.Add
                oCLMN.Format = NumberFormat(eDecimals.OneDecimal)
                oCLMN.TextAlignFixed = TextAlignEnum.CenterCenter
                oCLMN(3) = myCaptions.ReadCaption(eCaptions.Total)
                oCLMN(4) = myCaptions.ReadDBCaption("QuantityDispatched")
                If flexDispatch.Cols.Count > flexDispatch.Cols.Frozen Then
                    For iRow = flexDispatch.Rows.Fixed To flexDispatch.Rows.Count - 1
                        nTotal = 0
                        ' Cols.Count already includes the new total column, so Count-2 is the last
                        ' pallets column. Two groups (5-10) plus the total at 11 give Count 12,
                        ' which sums columns 5 and 8. With no groups, the loop runs from 5 to 4
                        ' and the total stays 0.
                        For iCol = flexDispatch.Cols.Frozen To (flexDispatch.Cols.Count - 2) Step 3
                            nTotal += flexDispatch.Item(iRow, iCol)
                        Next iCol
                        oCLMN(iRow) = FormatNumber(nTotal, 1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    Next iRow
                End If

                oCLMN = flexDispatch.Cols.Add
                oCLMN.TextAlignFixed = TextAlignEnum.CenterCenter
                oCLMN(3) = myCaptions.ReadCaption(eCaptions.Total)
                oCLMN(4) = myCaptions.ReadDBCaption("UnitsDispatched")
                If flexDispatch.Cols.Count > flexDispatch.Cols.Frozen Then
                    For iRow = flexDispatch.Rows.Fixed To flexDispatch.Rows.Count - 1
                        nTotal = 0
                        ' Count has grown by one more column, so Count-3 is the last units column.
                        ' With two groups Count is 13, which sums columns 6 and 9.
                        For iCol = flexDispatch.Cols.Frozen + 1 To (flexDispatch.Cols.Count - 3) Step 3
                            nTotal += flexDispatch.Item(iRow, iCol)
                        Next iCol
                        oCLMN(iRow) = FormatNumber(nTotal, 0, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    Next iRow
                End If


                oCLMN = flexDispatch.Cols.Add
                oCLMN.Format = NumberFormat(eDecimals.OneDecimal)
                oCLMN.TextAlignFixed = TextAlignEnum.CenterCenter
                oCLMN(3) = myCaptions.ReadCaption(eCaptions.Total)
                oCLMN(4) = myCaptions.ReadCaption(eCaptions.Change)
                For iRow = flexDispatch.Rows.Fixed To flexDispatch.Rows.Count - 1
                    ' With three total columns added, Count-3 is the quantity total, so the change
                    ' is total dispatched minus QuantityOrdered. For example, 7.5 dispatched of
                    ' 10.0 gives -2.5 in Red, while zero or more uses Green.
                    nTotal = flexDispatch.Item(iRow, flexDispatch.Cols.Count - 3) - flexDispatch.Item(iRow, 2)
                    oCLMN(iRow) = FormatNumber(nTotal, 1, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
                    If nTotal < 0 Then
                        flexDispatch.SetCellStyle(iRow, oCLMN.Index, "Red")
                    Else
                        flexDispatch.SetCellStyle(iRow, oCLMN.Index, "Green")
                    End If
                Next iRow


            End If
            ' This closes the reader on the normal path; Finally covers the exception paths.
            oDR.Close()

            With flexDispatch
                ' Tree lines on column 1 show the subtotal rows added below as an outline.
                .Tree.Style = TreeStyleFlags.Simple
                .Tree.Column = 1
                .AllowMerging = AllowMergingEnum.RestrictAll Or AllowMergingEnum.Custom

                ' Starting at column 5 covers every dispatch and total column, including the
                ' change column. Level 0 grouped on -1 adds one grand-total row. When the customer
                ' combo has no selection or its first item selected, level-1 subtotals grouped on
                ' column 1 are also added.
                For iCol = 5 To .Cols.Count - 1
                    .Subtotal(AggregateEnum.Sum, 0, -1, iCol, myCaptions.ReadCaption(eCaptions.GrandTotal))
                    If cboCustomer.SelectedIndex <= 0 Then .Subtotal(AggregateEnum.Sum, 1, 1, iCol)
                Next iCol

                .AutoSizeCols()
                .Col = 0

            End With


        Catch SQLex As SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmViewDispatch FillGrid SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDispatch FillGrid", eErrorLevel.High, "", False)
        Finally
            If oDR IsNot Nothing Then
                If Not oDR.IsClosed Then
                    oDR.Close()
                End If
            End If
            ' Redraw and the hourglass are restored on every path, including after a logged
            ' exception, so the grid never stays frozen.
            flexDispatch.Redraw = True
            Hourglass(False)
        End Try

    End Sub

End Class
