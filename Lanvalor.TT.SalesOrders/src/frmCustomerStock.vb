' Lists the customer stock records for the chosen sales orders in an editable grid, and saves each
' edit to the database as soon as it is made. The customer combo and the two date pickers drive
' FillOrdersCombo, which then refills the invoice-number combo. The grid itself is rebuilt only
' when the Fill Grid button is clicked. FillCustomerStocksGrid names each grid column after the
' stored procedure's result field, so BeforeEdit, AfterEdit and the styling code can all address
' columns by name. Clicking a row loads that record's history into the second grid. The blnBinding
' and bIsLoading flags are shared by all handlers and stop fills from running while the form is
' loading or a combo is being rebuilt.
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.ControlFunctions
Imports Lanvalor.TT.Common.clsColumnList
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common

Public Class frmCustomerStock

    ''' <summary>
    ''' Maps each status ID to its status text. It is filled once at load, in ListIndex order, and
    ''' set as the DataMap of the CustomerStockStatusID column, so the grid shows text and offers a
    ''' dropdown while the stored value stays the ID.
    ''' </summary>
    Dim cboStatus As New System.Collections.Specialized.ListDictionary
    Private GreenBackStyle As C1.Win.C1FlexGrid.CellStyle
    Private GreenForeStyle As C1.Win.C1FlexGrid.CellStyle
    Private AmberForeStyle As C1.Win.C1FlexGrid.CellStyle
    Private RedForeStyle As C1.Win.C1FlexGrid.CellStyle
    Private YellowBackStyle As C1.Win.C1FlexGrid.CellStyle
    Private TotalsStyle As C1.Win.C1FlexGrid.CellStyle
    ''' <summary>
    ''' Number of decimals used for quantity columns, read from configuration at load. It applies to
    ''' ReadOnlyStyle and to every quantity column format set in FillCustomerStocksGrid.
    ''' </summary>
    Private StockQuantityDecimals As Integer
    Private ReadOnlyStyle As C1.Win.C1FlexGrid.CellStyle

    ''' <summary>
    ''' Decides in AfterEdit whether an edited column may be auto-sized.
    ''' </summary>
    Private myGridSettings As clsGridSettings
    ''' <summary>
    ''' Starts True, so FillCustomerStocksGrid exits at once until Load has finished. Handlers set
    ''' it around combo refills to suppress a grid fill while the lists are changing.
    ''' </summary>
    Private blnBinding As Boolean = True
    ''' <summary>
    ''' Makes the change handlers return early while Load sets the controls' initial values, so
    ''' those assignments do not save settings or refill lists.
    ''' </summary>
    Private bIsLoading As Boolean = True
    Private lBottomRow As Long

    Private Sub frmCustomerStock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Load has to run in this order: styles, then combos, then the saved date offsets.
            ' Only after that are blnBinding and bIsLoading cleared, so that handlers fired by
            ' these assignments do nothing.
            bIsLoading = True
            InitialiseModule()

            FormatGrid(flexItems, True, False, True)
            FormatGrid(flexHistory, True, False, True)

            grpeInfo.Expanded = False

            ' Each style is added to flexItems only, derived from "Normal". The QA score colours
            ' give the green, amber and red variance bands used per row later.
            GreenBackStyle = flexItems.Styles.Add("Green", "Normal")
            GreenBackStyle.ForeColor = Color.White
            GreenBackStyle.BackColor = QAScoreColour(SystemFunctions.eQAScore.Green)

            GreenForeStyle = flexItems.Styles.Add("GreenFore", "Normal")
            GreenForeStyle.ForeColor = QAScoreColour(SystemFunctions.eQAScore.Green)

            AmberForeStyle = flexItems.Styles.Add("AmberFore", "Normal")
            AmberForeStyle.ForeColor = QAScoreColour(SystemFunctions.eQAScore.Amber)

            RedForeStyle = flexItems.Styles.Add("RedFore", "Normal")
            RedForeStyle.ForeColor = QAScoreColour(SystemFunctions.eQAScore.Red)

            YellowBackStyle = flexItems.Styles.Add("YellowBack", "Normal")
            YellowBackStyle.ForeColor = Color.Black
            YellowBackStyle.BackColor = Color.Yellow

            TotalsStyle = flexItems.Styles.Add("TotalsStyle", "Normal")
            TotalsStyle.ForeColor = Color.White
            TotalsStyle.BackColor = Color.Gray
            TotalsStyle.Font = New Font(TotalsStyle.Font, FontStyle.Bold)
            TotalsStyle.Format = NumberFormat(0)

            ReadOnlyStyle = flexItems.Styles.Add("ReadOnly", "Normal")
            ReadOnlyStyle.BackColor = Color.Beige
            ReadOnlyStyle.Format = NumberFormat(0)

            ' Wraps flexItems so AfterEdit can ask whether a column may be auto-sized.
            myGridSettings = New clsGridSettings(flexItems)

            FillCustomerCombo(cboCustomer, False, True)

            Dim cmdGetStatus As SqlClient.SqlCommand
            Dim sql As String
            Dim sdrStatus As SqlClient.SqlDataReader = Nothing

            sdrStatus = Nothing
            ' Loads every status row, ordered by ListIndex, into cboStatus. The reader is closed
            ' straight away so that the shared connection is free for the next command.
            sql = "SELECT * FROM APP_CustomerStockStatus ORDER BY ListIndex"
            cmdGetStatus = New SqlClient.SqlCommand(sql, PMdb.cnn)
            sdrStatus = cmdGetStatus.ExecuteReader
            Do While sdrStatus.Read
                cboStatus.Add(sdrStatus("CustomerStockStatusID"), sdrStatus("CustomerStockStatus"))
            Loop
            sdrStatus.Close()

            ' First run: when no "to" offset is saved, both offsets get defaults and are saved.
            ' The default range is today to 14 days ahead.
            If mySettings.OptionValue("SalesForecastToDays") Is Nothing Then
                mySettings.OptionValue("SalesForecastToDays") = 14
                mySettings.OptionValue("SalesForecastFromDays") = 0
                mySettings.SaveNow()
            End If

            ' Offsets are stored in days relative to today, so the range moves forward each day
            ' the form is opened. A saved 14 always means today plus 14 days.
            dtpFrom.Value = DateAdd(DateInterval.Day, CInt(mySettings.OptionValue("SalesForecastFromDays")), Date.Today)
            dtpTo.Value = DateAdd(DateInterval.Day, CInt(mySettings.OptionValue("SalesForecastToDays")), Date.Today)

            ' Seeds the invoice combo with "(All)" so it has a selection before the first invoice
            ' fill.
            cboInvoiceNumber.Items.Add(New RentaRio.FlatComboBoxItem("(All)", "", "", "", 0))
            cboInvoiceNumber.SelectedIndex = 0

            ' Overrides the zero-decimal format given to ReadOnlyStyle above, now that the
            ' configured value is known.
            StockQuantityDecimals = myConfig.GetSetting(clsConfig.eOptionID.StockQuantityDecimals)
            ReadOnlyStyle.Format = NumberFormat(StockQuantityDecimals)

            ' blnBinding must be False before FillOrdersCombo runs, so that normal use begins with
            ' the guard open.
            blnBinding = False

            FillOrdersCombo()

            bIsLoading = False

        Catch ex As Exception
            ' blnBinding is cleared on failure too, so that Fill Grid still works after a failed
            ' load.
            ErrLog.WriteToErrLog(ex, "frmCustomerStock_Load", eErrorLevel.Critical, "", False)
            blnBinding = False
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the order list for the current customer and date range, then always rebuilds the
    ''' invoice-number list. The invoice list depends on the selected order, so it has to follow
    ''' this method.
    ''' </summary>
    Private Sub FillOrdersCombo()
        Debug.Print("FillOrdersCombo")
        Try
            With cboOrder
                ' The selection is cleared before the items, so no stale order stays selected.
                ' With no customer selected the list is left empty.
                .SelectedIndex = -1
                .Items.Clear()
                If cboCustomer.SelectedIndex <> -1 Then
                    Dim sql As String
                    Dim sdr As SqlClient.SqlDataReader
                    ' AND binds tighter than OR, so a row matches in either of two cases. In the
                    ' first, its depot matches; in the second, its customer matches. Both cases
                    ' still need status 3 and DateRequired inside the range. A customer ID of 0
                    ' matches every depot and customer.
                    sql = "SELECT DISTINCT SalesOrderID, OrderRef, OrderDate FROM VW_SalesOrders WHERE (DepotID = " & cboCustomer.ID & " OR " & cboCustomer.ID & " =0) " & _
                        "AND (OrderStatus = 3) AND DateRequired BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(dtpTo.Value, True) & " OR (CustomerID = " & cboCustomer.ID & " OR " & _
                         cboCustomer.ID & " = 0 ) AND (OrderStatus = 3) AND DateRequired BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(dtpTo.Value, True) & "  ORDER BY SalesOrderID DESC"

                    sdr = PMdb.OpenDataReader(sql)
                    ' "(All)" carries ID 0. Selecting it passes @SalesOrderID 0 to the stored
                    ' procedures, while every real order carries its SalesOrderID and is shown as
                    ' "OrderRef (OrderDate)".
                    .Items.Add(New RentaRio.FlatComboBoxItem("(All)", "", "", "", 0))
                    Do While sdr.Read()
                        .Items.Add(New RentaRio.FlatComboBoxItem(sdr("OrderRef") & " (" & sdr("OrderDate") & ")", "", "", "", CInt(sdr("SalesOrderID"))))
                    Loop
                    sdr.Close()
                    .SelectedIndex = 0
                End If
            End With

            ' This also runs when no customer is selected. In that case the invoice list holds
            ' only "(All)".
            FillInvoiceNumberCombo()
        Catch exSQL As SqlClient.SqlException
            ErrLog.WriteToErrLog(exSQL, "frmCustomerStock FillOrdersCombo SqlException", eErrorLevel.Serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerStock FillOrdersCombo", eErrorLevel.Serious, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the order refreshes nothing. The grid is filled only from the Fill Grid button.
    ''' </summary>
    Private Sub cboOrder_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOrder.SelectedIndexChanged
        If bIsLoading Then Exit Sub

    End Sub

    ''' <summary>
    ''' Shared by both combos: the focused combo is painted yellow, and LostFocus below restores the
    ''' window colour.
    ''' </summary>
    Private Sub cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboOrder.GotFocus, cboCustomer.GotFocus
        Dim ctl As Control
        ctl = CType(sender, Control)
        ctl.BackColor = Color.Yellow
    End Sub

    Private Sub cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.LostFocus, cboOrder.LostFocus
        Dim ctl As Control
        ctl = CType(sender, Control)
        ctl.BackColor = SystemColors.Window
    End Sub

    Private Sub cboCustomer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged
        If bIsLoading Then Exit Sub

        ' ID 0 means all customers. The Customer column is always shown in that case, so the
        ' checkbox is forced on and locked to match.
        If cboCustomer.ID = 0 Then
            chkShowCustomer.Checked = True
            chkShowCustomer.Enabled = False
        Else
            chkShowCustomer.Enabled = True
        End If

        ' Guard pattern used by every refill handler. If the guard is already set it is left
        ' alone; otherwise it is raised for the refill and lowered afterwards. This keeps a grid
        ' fill from running while the combos change.
        If blnBinding Then
            FillOrdersCombo()
        Else
            blnBinding = True
            FillOrdersCombo()
            blnBinding = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds flexItems from QRY_CustomerStocks for the current filters. It sets each column's
    ''' name, type, style, format and visibility from the result fields, colours each row, and
    ''' appends a grand total row. The history grid is emptied because its selected record no longer
    ''' applies.
    ''' </summary>
    Private Sub FillCustomerStocksGrid()
        If blnBinding Then Exit Sub
        flexHistory.Clear()
        flexHistory.Rows.Count = 0
        flexHistory.Cols.Count = 0

        flexItems.Rows.Count = 0
        ' With no order selected the grid stays empty. This happens when no customer is selected,
        ' because FillOrdersCombo then leaves cboOrder empty.
        If cboOrder.SelectedIndex = -1 Then Exit Sub

        Dim sdrAlloc As SqlClient.SqlDataReader = Nothing
        Dim cmdSO As New SqlClient.SqlCommand
        Dim i, x, j As Integer
        Dim r As C1.Win.C1FlexGrid.Row
        Dim s As C1.Win.C1FlexGrid.CellStyle

        Try
            Hourglass(True)

            With flexItems
                ' Word-wrap style, used later for every Comments cell.
                s = .Styles.Add("WrapStyle")
                s.WordWrap = True

                .Redraw = False

                .Clear()
                .Rows.Count = 0
                ' 36 columns are created up front. Result fields are written into them by
                ' position, so the procedure must return no more than 36 fields; otherwise
                ' .Cols(i) throws and the fill ends in the Catch.
                .Cols.Count = 36
                .Cols(1).Visible = False
                .Cols(2).Visible = False
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly

                r = .Rows.Add

                ' The first six result fields stay fixed while scrolling, and row 0 is the single
                ' header row.
                .Cols.Fixed = 6
                .Rows.Fixed = 1

                With cmdSO
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_CustomerStocks"
                    .CommandTimeout = 160
                    ' The pickers are widened to the start of the first day and the end of the
                    ' last day, so every record dated on the last day is included.
                    .Parameters.Add(New SqlClient.SqlParameter("@CustomerID", cboCustomer.ID))
                    .Parameters.Add(New SqlClient.SqlParameter("@SalesOrderID", cboOrder.ID))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateFrom", StartOfDate(dtpFrom.Value)))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateTo", EndOfDate(dtpTo.Value)))
                    Dim cbix As RentaRio.FlatComboBoxItem = CType(cboInvoiceNumber.SelectedItem, RentaRio.FlatComboBoxItem)
                    If cbix IsNot Nothing Then
                        ' "(All)" at index 0 becomes an empty string. Any other selection sends
                        ' the invoice number text, because invoice items all carry ID 0.
                        .Parameters.Add(New SqlClient.SqlParameter("@InvoiceNumber", IIf(cboInvoiceNumber.SelectedIndex = 0, "", cbix.Text)))
                    End If
                    .Parameters.Add(New SqlClient.SqlParameter("@OnlyShowNonInvoicedOrders", IIf(chkShowUninvoiced.Checked = True, 1, 0)))
                End With

                sdrAlloc = cmdSO.ExecuteReader

                If sdrAlloc.FieldCount > 0 Then
                    For i = 0 To sdrAlloc.FieldCount - 1
                        Debug.Print(CStr(.Cols(i).UserData))
                        ' Row 0 gets the caption for each field name. The raw field name is kept
                        ' as both UserData and Name, and every later Select and .Cols("...")
                        ' lookup depends on that.
                        r(i) = myCaptions.ReadDBCaption(sdrAlloc.GetName(i))
                        .Cols(i).UserData = sdrAlloc.GetName(i)
                        .Cols(i).Name = sdrAlloc.GetName(i)

                        Select Case .Cols(i).UserData
                            Case "QuantityOrdered", "QuantityDispatched", "ItemsDispatched", "QuantityAccepted", _
                                 "QuantityRejected", "QuantityASTY", "QuantityASTYRejected", "QuantityASTYAccepted", _
                                 "LabourCost", "RawMaterialCost"
                                ' These columns are typed as Single so that sums and sorting work
                                ' on numbers, not text.
                                .Cols(i).DataType = GetType(Single)
                        End Select

                        Select Case .Cols(i).UserData
                            ' These are the columns BeforeEdit can allow to be edited, and they
                            ' keep the default look. Every other non-fixed column gets its own
                            ' style, named after the field, with the read-only beige back colour.
                            Case "QuantityDispatched", "ItemsDispatched", "OrderRef", _
                                 "CustomerStockStatusID", "QuantityAccepted", _
                                 "QuantityRejected", "QuantityASTY", "QuantityASTYRejected", "QuantityASTYAccepted", _
                                 "LabourCost", "RawMaterialCost", _
                                 "Comments"
                            Case Else
                                If i >= .Cols.Fixed Then
                                    .Cols(i).Style = flexItems.Styles.Add(CStr(.Cols(i).UserData), "Normal")
                                    .Cols(i).Style.BackColor = ReadOnlyStyle.BackColor
                                End If
                        End Select

                        ' Accepted quantities get the green style instead, replacing any style set
                        ' just above.
                        Select Case .Cols(i).UserData
                            Case "QuantityASTYAccepted", "QuantityAccepted"
                                .Cols(i).Style = GreenBackStyle
                            Case "CustomerStockStatusID"
                                .Cols(i).DataMap = cboStatus
                        End Select

                        ' Money columns get two decimals.
                        Select Case .Cols(i).UserData
                            Case "InvoiceValue", "ValueInvoiced", "ValueCredited", "LabourCost", _
                                 "RawMaterialCost"
                                .Cols(i).Format = LocalizationFunctions.NumberFormat(2)
                        End Select

                        ' Quantities follow the configured stock decimals. The variance percentage
                        ' columns are shown as whole numbers.
                        Select Case .Cols(i).UserData
                            Case "QuantityDispatched", "QuantityOrdered", "QuantityAccepted", _
                                 "QuantityRejected", "VariantQuantity", "QuantityASTY", _
                                 "QuantityASTYAccepted", "QuantityASTYRejected", "ASTYVariantQuantity", _
                                 "OverallVariantQuantity"
                                .Cols(i).Format = LocalizationFunctions.NumberFormat(StockQuantityDecimals)
                            Case "VariantQuantity_PC", _
                                 "ASTYVariantQuantity_PC", "OverallVariantQuantity_PC"
                                .Cols(i).Format = LocalizationFunctions.NumberFormat(0)
                        End Select
                    Next i

                    Do While sdrAlloc.Read
                        r = .Rows.Add
                        For i = 0 To sdrAlloc.FieldCount - 1
                            r(i) = sdrAlloc(i)
                        Next
                        ' The absolute percentage is rounded by CInt, and a null counts as 0.
                        ' Below 2 is green, 20 or more is red, and anything between is amber. For
                        ' example, -1.4 becomes 1 and is green, 1.6 becomes 2 and is amber, and
                        ' 19.5 becomes 20 and is red.
                        j = CInt(Math.Abs(NullToZero(sdrAlloc("OverallVariantQuantity_PC"), 0)))
                        If j < 2 Then
                            .SetCellStyle(r.Index, .Cols("OverallVariantQuantity_PC").Index, GreenForeStyle)
                        ElseIf j >= 20 Then
                            .SetCellStyle(r.Index, .Cols("OverallVariantQuantity_PC").Index, RedForeStyle)
                        Else
                            .SetCellStyle(r.Index, .Cols("OverallVariantQuantity_PC").Index, AmberForeStyle)
                        End If

                        j = CInt(Math.Abs(NullToZero(sdrAlloc("VariantQuantity_PC"), 0)))
                        If j < 2 Then
                            .SetCellStyle(r.Index, .Cols("VariantQuantity_PC").Index, GreenForeStyle)
                        ElseIf j >= 20 Then
                            .SetCellStyle(r.Index, .Cols("VariantQuantity_PC").Index, RedForeStyle)
                        Else
                            .SetCellStyle(r.Index, .Cols("VariantQuantity_PC").Index, AmberForeStyle)
                        End If

                        ' Comments cells wrap, so the row auto-size below can fit long text.
                        .SetCellStyle(r.Index, .Cols("Comments").Index, s)

                        ' Rows with dispatch data show QuantityDispatched in the read-only style.
                        ' BeforeEdit blocks edits to the dispatch columns on these rows for the
                        ' same reason.
                        If sdrAlloc("HasDispatchData") = 0 Then

                        Else
                            .SetCellStyle(r.Index, .Cols("QuantityDispatched").Index, ReadOnlyStyle)
                        End If

                        ' Yellow marks rows that have an accepted quantity but no invoice number
                        ' yet.
                        If NullToEmptyString(sdrAlloc("InvoiceNumber"), "") = "" And NullToZero(sdrAlloc("QuantityAccepted"), 0) > 0 Then
                            .SetCellStyle(r.Index, .Cols("InvoiceNumber").Index, YellowBackStyle)
                        End If
                    Loop

                    .AutoSizeCols(0, .Cols.Count - 1, 2)

                    ' For all customers the Customer column is always shown. For one customer it
                    ' is hidden only when the checkbox is cleared; otherwise it keeps its current
                    ' visibility.
                    If cboCustomer.ID = 0 Then
                        .Cols("Customer").Visible = True
                    ElseIf chkShowCustomer.Checked = False Then
                        .Cols("Customer").Visible = False
                    End If
                    .Cols("HasDispatchData").Visible = False

                    ' The weight-returns view shows the variance columns, and the invoicing view
                    ' shows the price and invoice columns. Both read the radio buttons at fill
                    ' time, so switching views takes effect at the next Fill Grid.
                    .Cols("VariantQuantity").Visible = rdoWeightReturnsView.Checked
                    .Cols("VariantQuantity_PC").Visible = rdoWeightReturnsView.Checked
                    .Cols("ASTYVariantQuantity").Visible = rdoWeightReturnsView.Checked
                    .Cols("ASTYVariantQuantity_PC").Visible = rdoWeightReturnsView.Checked

                    .Cols("UnitPrice").Visible = rdoInvoicingView.Checked
                    .Cols("InvoiceValue").Visible = rdoInvoicingView.Checked
                    .Cols("ValueInvoiced").Visible = rdoInvoicingView.Checked
                    .Cols("ValueCredited").Visible = rdoInvoicingView.Checked
                    .Cols("InvoiceNumber").Visible = rdoInvoicingView.Checked

                    ' Auto-sizing may make Comments very wide. It is capped at a third of the grid
                    ' width, and the rows are then resized so the wrapped text fits.
                    If .Cols("Comments").Width > (.Width / 3) Then
                        .Cols("Comments").Width = .Width / 3
                        .AutoSizeRows()
                    End If

                    For i = 0 To sdrAlloc.FieldCount - 1
                        Debug.Print(flexItems.Cols(i).Name & ": " & flexItems.Cols(i).Format)
                    Next
                End If

                ' Level 0 with group column -1 gives a single grand total over all data rows,
                ' placed below them with the caption "Total".
                .SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("QuantityOrdered").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("QuantityDispatched").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("ItemsDispatched").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("QuantityAccepted").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("QuantityRejected").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("VariantQuantity").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("QuantityASTY").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("QuantityASTYAccepted").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("QuantityASTYRejected").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("LabourCost").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("RawMaterialCost").Index, "Total")
                ' Invoicing columns are totalled only when they are visible.
                If rdoInvoicingView.Checked Then
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("UnitPrice").Index, "Total")
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("InvoiceValue").Index, "Total")
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("ValueCredited").Index, "Total")
                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("ValueInvoiced").Index, "Total")
                End If
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("ASTYVariantQuantity").Index, "Total")
                .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, .Cols("OverallVariantQuantity").Index, "Total")

                ' At this point the grand total is the last row. Its non-fixed cells get the grey
                ' bold totals style.
                For x = .Cols.Fixed To .Cols.Count - 1
                    .SetCellStyle(.Rows.Count - 1, x, .Styles("TotalsStyle"))
                Next
                flexItems.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 0)

            End With


        Catch exSQL As SqlClient.SqlException
            ErrLog.WriteToErrLog(exSQL, "frmCustomerStock FillCustomerStocksGrid SqlException", eErrorLevel.Serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerStock FillCustomerStocksGrid", eErrorLevel.Critical, "", False)
        Finally
            ' The reader may already be closed, or never opened if the command failed, so it is
            ' closed only when still open. Redraw and the cursor are always restored.
            If (sdrAlloc Is Nothing) = False Then
                If sdrAlloc.IsClosed = False Then sdrAlloc.Close()
            End If
            flexItems.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Each edited cell is saved at once. OrderRef goes to PM_SalesOrder for the order that
    ''' owns the row's SalesItemID, and SOID stays 0 if none is found. Every other column goes
    ''' to PM_CustomerStock. If a save throws, the error is logged, the user is told, and the
    ''' grid keeps the edited value.
    ''' </summary>
    Private Sub flexItems_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexItems.AfterEdit
        Try
            With flexItems
                ' Refits the edited column only when the grid settings allow it.
                If myGridSettings.CanAutosizeCol(e.Col) Then .AutoSizeCol(e.Col, 2)


                ' OrderRef belongs to the sales order, not to the stock record. The order is found
                ' through the row's SalesItemID.
                If .Cols(e.Col).Name = "OrderRef" Then
                    Dim SOID As Long
                    Dim sql As String = "SELECT SalesOrderID FROM VW_SalesOrders WHERE SalesItemID = @SalesItemID"
                    Dim cmdID As New SqlClient.SqlCommand(sql, PMdb.cnn)
                    cmdID.Parameters.AddWithValue("@SalesItemID", flexItems(e.Row, "SalesItemID"))
                    Dim sdr As SqlClient.SqlDataReader = cmdID.ExecuteReader
                    If sdr.Read Then SOID = sdr(0)
                    sdr.Close()
                    Dim CL As New Lanvalor.TT.Common.clsColumnList("PM_SalesOrder")
                    CL.AddFieldValue(flexItems.Cols(e.Col).Name, flexItems(e.Row, e.Col), False)
                    ' The update is limited to the order found above.
                    sql = CL.BuildUpdateCommand("SalesOrderID = " & SOID, True)
                    Dim cmdUpdate As New SqlClient.SqlCommand(sql, PMdb.cnn)
                    cmdUpdate.ExecuteNonQuery()
                Else
                    Dim CL As New Lanvalor.TT.Common.clsColumnList("PM_CustomerStock")
                    CL.AddFieldValue(flexItems.Cols(e.Col).Name, flexItems(e.Row, e.Col), False)

                    ' A positive CustomerStockID means a stock record already exists, so the edit
                    ' becomes an UPDATE. Zero or null means the row has no record yet, and one is
                    ' inserted.
                    If NullToZero(.Item(e.Row, "CustomerStockID"), 0) > 0 Then
                        ' A status edit to a non-zero status first calls the history procedure.
                        ' The UPDATE has not run yet, so at that moment the stored row still holds
                        ' the previous values.
                        If .Cols(e.Col).Name = "CustomerStockStatusID" And NullToZero(.Item(e.Row, "CustomerStockStatusID"), 0) > 0 Then
                            Dim upd As New SqlClient.SqlCommand("QRY_CustomerStocksHistoryAdd", PMdb.cnn)
                            upd.CommandType = CommandType.StoredProcedure
                            upd.Parameters.AddWithValue("@CustomerStockID", .Item(e.Row, "CustomerStockID"))
                            upd.ExecuteNonQuery()
                        End If

                        Dim strSQL As String = CL.BuildUpdateCommand("CustomerStockID = " & .Item(e.Row, "CustomerStockID"), True)

                        Dim cmd As New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                        cmd.ExecuteNonQuery()
                    Else
                        ' A new record is linked to its sales item. ExecuteAppend returns the new
                        ' CustomerStockID.
                        CL.AddFieldValue("SalesItemID", flexItems(e.Row, "SalesItemID"), True)
                        Dim CustomerStockID As Long = CL.ExecuteAppend(PMdb.cnn, "CustomerStockID")
                        ' The new ID is written back into the row, so later edits on the same row
                        ' update this record instead of inserting another.
                        .Item(e.Row, "CustomerStockID") = CustomerStockID
                        If NullToZero(.Item(e.Row, "CustomerStockID"), 0) = 0 Then
                            MessageBox.Show("An error has occurred. Please refresh grid before continuing", MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                End If

            End With

        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "frmEnterHarvestData flexHarvest_AfterEdit", eErrorLevel.Minor, "", False)
            MessageBox.Show("An error has occurred. Please refresh grid before continuing", MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub flexItems_AfterSort(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.SortColEventArgs) Handles flexItems.AfterSort

    End Sub



    Private Sub flexItems_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexItems.BeforeEdit
        Try
            lBottomRow = flexItems.BottomRow

            ' Row 0 is the header and is never checked here.
            If e.Row > 0 Then
                ' Whitelist of editable columns. Every other column is refused by the final Else.
                If flexItems.Cols(e.Col).Name = "CustomerStockStatusID" Or flexItems.Cols(e.Col).Name = "OrderRef" Or flexItems.Cols(e.Col).Name = "QuantityAccepted" _
                   Or flexItems.Cols(e.Col).Name = "QuantityRejected" Or flexItems.Cols(e.Col).Name = "QuantityASTY" Or flexItems.Cols(e.Col).Name = "QuantityASTYRejected" _
                   Or flexItems.Cols(e.Col).Name = "QuantityASTYAccepted" Or flexItems.Cols(e.Col).Name = "LabourCost" _
                   Or flexItems.Cols(e.Col).Name = "RawMaterialCost" Or flexItems.Cols(e.Col).Name = "Comments" Or flexItems.Cols(e.Col).Name = "InvoiceNumber" Or _
                   flexItems.Cols(e.Col).Name = "ValueInvoiced" Or flexItems.Cols(e.Col).Name = "ValueCredited" Then
                    e.Cancel = False
                ElseIf (flexItems.Cols(e.Col).Name = "QuantityDispatched" Or flexItems.Cols(e.Col).Name = "ItemsDispatched") And flexItems.Item(e.Row, "HasDispatchData") = 0 Then
                    e.Cancel = False
                Else
                    e.Cancel = True
                End If
                ' The last row is the grand total row and is never editable.
                If e.Row = flexItems.Rows.Count - 1 Then e.Cancel = True
            End If
        Catch Ex As Exception
            ErrLog.WriteToErrLog(Ex, "frmEnterHarvestData flexDispatch_BeforeEdit", eErrorLevel.Minor, "", False)
        End Try
    End Sub

    Private Sub dtpFrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged
        If bIsLoading Then Exit Sub
        ' Saves the picker as a day offset from today. For example, choosing three days ago stores
        ' -3, and the next load sets the picker to today minus 3. The orders list is then refilled
        ' under the binding guard.
        mySettings.OptionValue("SalesForecastFromDays") = DateDiff(DateInterval.Day, Date.Today, dtpFrom.Value)
        mySettings.SaveNow()
        If blnBinding Then
            FillOrdersCombo()
        Else
            blnBinding = True
            FillOrdersCombo()
            blnBinding = False
        End If
    End Sub

    Private Sub dtpTo_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTo.ValueChanged
        If bIsLoading Then Exit Sub
        ' Same as the "from" picker: the offset is saved and the orders are refilled.
        mySettings.OptionValue("SalesForecastToDays") = DateDiff(DateInterval.Day, Date.Today, dtpTo.Value)
        mySettings.SaveNow()
        If blnBinding Then
            FillOrdersCombo()
        Else
            blnBinding = True
            FillOrdersCombo()
            blnBinding = False
        End If
    End Sub

    Private Sub grpeInfo_ExpandedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpeInfo.ExpandedStateChanged
        If grpeInfo.Expanded Then
            ' Expanded, the right panel is the group's width plus 200 plus the splitter width, and
            ' the splitter can move. For example, a container 1000 wide with a group 30 wide and a
            ' splitter 4 wide puts the splitter at 766. Collapsed, the panel is exactly the
            ' group's width (970) and the splitter is locked.
            Dim nWidth As Integer = 200 + grpeInfo.Width + SplitContainer1.SplitterWidth
            SplitContainer1.SplitterDistance = SplitContainer1.Width - nWidth
            SplitContainer1.IsSplitterFixed = False
        Else
            SplitContainer1.SplitterDistance = SplitContainer1.Width - grpeInfo.Width
            SplitContainer1.IsSplitterFixed = True
        End If
    End Sub


    Private Sub flexItems_BeforeMouseDown(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.BeforeMouseDownEventArgs) Handles flexItems.BeforeMouseDown
        ' Only clicks on the header row start a sort.
        Dim Row As Integer = flexItems.MouseRow
        If Row = 0 Then
            Dim Col As Integer = flexItems.MouseCol
            ' If the clicked column's sort flag is Ascending, the sort is Descending; any other
            ' flag gives Ascending.
            Dim v As C1.Win.C1FlexGrid.SortFlags = flexItems.Cols(Col).Sort
            If v = C1.Win.C1FlexGrid.SortFlags.Ascending Then
                v = C1.Win.C1FlexGrid.SortFlags.Descending
            Else
                v = C1.Win.C1FlexGrid.SortFlags.Ascending
            End If
            Dim c As C1.Win.C1FlexGrid.Column
            ' Every column's sort flag is reset to None before sorting, so only the clicked column
            ' can carry one afterwards.
            For Each c In flexItems.Cols
                flexItems.Cols(c.Name).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Next

            flexItems.Sort(v, Col)
        End If
    End Sub


    Private Sub flexItems_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexItems.Click
        Try
            With flexItems
                ' Only data rows load history. A null CustomerStockID becomes 0, which is what a
                ' row without a record, or the total row, passes.
                If .Row > 0 And .Row >= .Rows.Fixed Then
                    FillHistoryGrid(NullToZero(.Item(.Row, "CustomerStockID"), 0))
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerStock flexItems_Click", eErrorLevel.Critical, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds flexHistory from QRY_CustomerStocksHistory for a single stock record.
    ''' </summary>
    Private Sub FillHistoryGrid(ByVal iCustomerStockID As Integer)
        flexHistory.Rows.Count = 0
        Dim sdrHistory As SqlClient.SqlDataReader = Nothing
        Dim cmdHistory As SqlClient.SqlCommand
        Dim i, j As Integer
        Dim r As C1.Win.C1FlexGrid.Row

        Try
            Hourglass(True)
            With flexHistory
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Three columns are created, with the first one hidden. The procedure's fields are
                ' written by position, so it must return no more than three.
                .Cols.Count = 3 : .Cols(0).Visible = False
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
                r = .Rows.Add
                .Rows.Fixed = 1

                cmdHistory = New SqlClient.SqlCommand
                With cmdHistory
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_CustomerStocksHistory"
                    .Parameters.Add(New SqlClient.SqlParameter("@CustomerStockID", iCustomerStockID))
                End With
                sdrHistory = cmdHistory.ExecuteReader

                ' When there are no rows, the header stays blank and the grid keeps only its empty
                ' fixed row.
                If sdrHistory.HasRows Then
                    For i = 0 To sdrHistory.FieldCount - 1
                        r(i) = myCaptions.ReadDBCaption(sdrHistory.GetName(i))
                        .Cols(i).UserData = sdrHistory.GetName(i)
                        .Cols(i).Name = sdrHistory.GetName(i)
                    Next

                    If sdrHistory.HasRows Then
                        Do While sdrHistory.Read
                            r = .Rows.Add
                            For i = 0 To sdrHistory.FieldCount - 1
                                r(i) = sdrHistory(i)
                            Next
                        Loop
                    End If

                    ' The reader is closed in Finally, and Redraw and the cursor are restored
                    ' there, whether or not the query succeeded.
                    .AutoSizeCols(0, .Cols.Count - 1, 2)
                End If
            End With
        Catch exSQL As SqlClient.SqlException
            ErrLog.WriteToErrLog(exSQL, "frmCustomerStock FillCustomerStocksGrid SqlException", eErrorLevel.Serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerStock FillCustomerStocksGrid", eErrorLevel.Critical, "", False)
        Finally
            If (sdrHistory Is Nothing) = False Then
                If sdrHistory.IsClosed = False Then sdrHistory.Close()
            End If
            flexHistory.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ' Sept 2011 added to allow for Weight Returns vs Invoicing views
    Private Sub rdoView(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoInvoicingView.CheckedChanged, rdoWeightReturnsView.CheckedChanged
        ' The invoice filter is shown only in the invoicing view. Leaving that view also clears
        ' and locks the uninvoiced-only option, so a hidden filter cannot narrow the next fill.
        If rdoInvoicingView.Checked Then
            cboInvoiceNumber.Visible = True
            lblInvoiceNumber.Visible = True
            chkShowUninvoiced.Enabled = True
        Else
            cboInvoiceNumber.Visible = False
            lblInvoiceNumber.Visible = False
            chkShowUninvoiced.Enabled = False
            chkShowUninvoiced.Checked = False
        End If

        ' Entering the invoicing view refills the invoice list under the binding guard. The grid
        ' itself is not refilled here.
        If blnBinding Then
            If rdoInvoicingView.Checked Then FillInvoiceNumberCombo()
        Else
            blnBinding = True
            If rdoInvoicingView.Checked Then FillInvoiceNumberCombo()
            blnBinding = False
        End If

        If bIsLoading Then Exit Sub
    End Sub

    ''' <summary>
    ''' Rebuilds the invoice list for the current customer, order and dates. The dates are passed as
    ''' the picker values, not widened to whole days as the grid query does.
    ''' </summary>
    Private Sub FillInvoiceNumberCombo()
        Debug.Print("FillInvoiceNumberCombo")
        Dim sdrInvoiceNums As SqlClient.SqlDataReader = Nothing
        Try
            With cboInvoiceNumber
                .SelectedIndex = -1
                .Items.Clear()

                ' "(All)" is always item 0. FillCustomerStocksGrid reads index 0 as no invoice
                ' filter.
                .Items.Add(New RentaRio.FlatComboBoxItem("(All)", "", "", "", 0))

                ' Without a customer, only "(All)" is listed.
                If cboCustomer.SelectedIndex <> -1 Then

                    Dim cmdInvoiceNumbers As SqlClient.SqlCommand
                    cmdInvoiceNumbers = New SqlClient.SqlCommand
                    With cmdInvoiceNumbers
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_GetInvoiceNumbers"
                        .Parameters.Add(New SqlClient.SqlParameter("@CustomerID", cboCustomer.ID))
                        .Parameters.Add(New SqlClient.SqlParameter("@SalesOrderID", cboOrder.ID))
                        .Parameters.Add(New SqlClient.SqlParameter("@DateFrom", dtpFrom.Value))
                        .Parameters.Add(New SqlClient.SqlParameter("@DateTo", dtpTo.Value))
                    End With

                    sdrInvoiceNums = cmdInvoiceNumbers.ExecuteReader

                    If sdrInvoiceNums.HasRows Then
                        Do While sdrInvoiceNums.Read
                            .Items.Add(New RentaRio.FlatComboBoxItem(CStr(sdrInvoiceNums("InvoiceNumber")), "", "", "", 0))
                        Loop
                        sdrInvoiceNums.Close()
                    End If

                    sdrInvoiceNums.Close()
                End If

                ' Selects "(All)", so the grid is unfiltered by invoice until the user picks one.
                .SelectedIndex = 0

            End With
        Catch exSQL As SqlClient.SqlException
            ErrLog.WriteToErrLog(exSQL, "frmCustomerStock FillInvoiceNumberCombo SqlException", eErrorLevel.Serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmCustomerStock FillInvoiceNumberCombo", eErrorLevel.Serious, "", False)
        Finally
            If (sdrInvoiceNums Is Nothing) = False Then
                If sdrInvoiceNums.IsClosed = False Then sdrInvoiceNums.Close()
            End If
        End Try
    End Sub


    Private Sub cboInvoiceNumber_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboInvoiceNumber.SelectedIndexChanged
        ' Sept 2011 - no longer triggers a fill of the grid
        If bIsLoading Then Exit Sub
        ' -- now triggered by Fill Grid button click
    End Sub

    ' Sept 2011
    Private Sub btnFillGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillGrid.Click
        ' This is the only call that fills flexItems.
        FillCustomerStocksGrid()
    End Sub

    Private Sub lblOrder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblOrder.LinkClicked
        If bIsLoading Then Exit Sub

        ' The order link refreshes the orders list on demand, using the same binding guard as the
        ' other refill handlers.
        If blnBinding Then
            FillOrdersCombo()
        Else
            blnBinding = True
            FillOrdersCombo()
            blnBinding = False
        End If
    End Sub
End Class
