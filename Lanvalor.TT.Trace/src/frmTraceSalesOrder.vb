' Lets the user pick a customer and one of its sales orders, tick items on that order, and trace
' where they came from. The ticked items are written to TEMP_Selected under the current user. The
' APP_StockBatchIntake_TraceOrder procedure then builds the trace for that user, and each tab's
' grid is filled from its own procedure only when that tab is shown. The form-level flag
' blnTraceOK links the steps: the item reload clears it, a stored item sets it, and it gates every
' trace grid fill and enables the report and export buttons. The expected order is customer,
' order, tick items, Trace, then tabs, report or export.
Imports System.Data
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports RentaRio

Public Class frmTraceSalesOrder

    ''' <summary>
    ''' True only after btnTrace_Click has stored at least one selected item for gUserID;
    ''' FillTraceGrid returns with an empty grid while it is False, and btnReport (and through it
    ''' btnExportTrace) is enabled from it.
    ''' </summary>
    Private blnTraceOK As Boolean = False

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tabs for modules that are not installed are removed here. tbcTrace.TabPages then holds only
    ''' usable pages, and the export loop walks exactly those pages.
    ''' </summary>
    Private Sub frmTraceSalesOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            InitialiseModule()

            ' Filling the customer combo is the first step of the chain. Its SelectedIndexChanged
            ' loads the orders, and the order's SelectedIndexChanged loads the items.
            FillCustomerCombo(cboCustomer, False, False)

            FormatGrid(flexSelect, False, False, True)
            flexSelect.AllowEditing = True

            If myModules.ModuleInstalled(eModule.Allocation) = False Then
                tbcTrace.TabPages.Remove(tpgFieldHistory)
                tbcTrace.TabPages.Remove(tpgAllocation)
                tbcTrace.TabPages.Remove(tpgFieldDetails)
            End If

            If myModules.ModuleInstalled(eModule.QualityAssurance) = False Then
                tbcTrace.TabPages.Remove(tpgArrivalQA)
                tbcTrace.TabPages.Remove(tpgQA)
            End If

            If myModules.ModuleInstalled(eModule.Production) = False Then
                tbcTrace.TabPages.Remove(tpgProductionIn)
                tbcTrace.TabPages.Remove(tpgProductionOut)
            End If

            If myModules.ModuleInstalled(eModule.StockAdjustments) = False Then
                tbcTrace.TabPages.Remove(tpgAdjustments)
            End If

            ' Runs after the removals, so only the remaining pages are recoloured.
            For Each page As TabPage In tbcTrace.TabPages
                page.BackColor = System.Drawing.SystemColors.Control
            Next

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceSalesOrder_Load", eErrorLevel.SevereError, "", False)
        End Try
    End Sub

    Private Sub cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.GotFocus, cboOrder.GotFocus
        '===================================
        '   Change the combo's background
        '   colour when it gets the focus
        '===================================

        Dim ctl As Control
        ctl = CType(sender, Control)
        ctl.BackColor = Color.Yellow

    End Sub

    Private Sub cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCustomer.LostFocus, cboOrder.LostFocus
        '====================================
        '   Change the combo's background
        '   color back to white when it
        '   loses the focus
        '====================================

        Dim ctl As Control
        ctl = CType(sender, Control)
        ctl.BackColor = SystemColors.Window

    End Sub


    ''' <summary>
    ''' Every customer change rebuilds the order list. Clearing cboOrder there also clears the
    ''' previous order's selection.
    ''' </summary>
    Private Sub cboCustomer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCustomer.SelectedIndexChanged
        FillOrdersCombo()
    End Sub

    ''' <summary>
    ''' Rebuilds cboOrder with the orders of the selected customer, newest first; with no customer
    ''' selected the combo is left empty.
    ''' </summary>
    Private Sub FillOrdersCombo()
        Try
            With cboOrder
                ' Deselecting before clearing makes cboOrder_SelectedIndexChanged run with index
                ' -1, which empties the item grid rather than reloading it.
                .SelectedIndex = -1
                .Items.Clear()

                If cboCustomer.SelectedIndex <> -1 Then
                    ' AND binds tighter than OR, so a row matches when its status is at least 2
                    ' and either DepotID or CustomerID equals the chosen customer. DISTINCT keeps
                    ' one entry per order even though the view returns a row per item.
                    Dim strSelect As String = "SELECT DISTINCT SalesOrderID, OrderRef, OrderDate, OrderNo " & _
                                        "FROM dbo.VW_SalesOrders WHERE (DepotID = @CustomerID) AND (OrderStatus >= 2) OR " & _
                                        "(OrderStatus >= 2) AND (CustomerID = @CustomerID) ORDER BY OrderDate DESC"
                    Dim cmdSelect As New SqlCommand(strSelect, PMdb.cnn)
                    cmdSelect.Parameters.AddWithValue("@CustomerID", cboCustomer.ID)
                    Using datOutput As SqlDataReader = cmdSelect.ExecuteReader

                    Do While datOutput.Read
                        ' Display text is "OrderRef / OrderNo (OrderDate)", e.g. ref ABC and
                        ' number 123 give "ABC / 123 (date)"; with a null OrderRef it is just "123
                        ' (date)". The SalesOrderID is carried as the item's ID for later queries.
                        .Items.Add(New FlatComboBoxItem(IIf(IsNull(datOutput("OrderRef")), "", datOutput("OrderRef") & " / ") & datOutput("OrderNo") & " (" & datOutput("OrderDate") & ")", "", "", "", CInt(datOutput("SalesOrderID"))))
                    Loop

                    datOutput.Close()
                    End Using
                End If

            End With

        Catch sqlEx As SqlException
            ErrLog.WriteToErrLog(sqlEx, "frmViewDispatch FillOrdersCombo SqlException", eErrorLevel.StandardError, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDispatch FillOrdersCombo", eErrorLevel.StandardError, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 is an unbound Boolean tick box and every reader field is shifted one column right.
    ''' This makes grid column 1 SalesItemID, column 2 StockCode and column 3 Description, positions
    ''' that btnTrace_Click reads by index.
    ''' </summary>
    Private Sub FillSelectItemsGrid()
        '=================================================
        '   Fill the select grid with the list of
        '   products on the selected sales order
        '=================================================

        Dim datOutput As SqlDataReader = Nothing

        ' Loading a new item list invalidates any earlier trace, so the trace grids stay empty and
        ' the report is disabled until Trace is run again.
        blnTraceOK = False
        btnReport.Enabled = blnTraceOK

        Try
            Hourglass(True)

            Dim strSelect As String = "SELECT SalesItemID, StockCode, Description, QuantityOrdered, UnitName, UnitPrice, " & _
                                       "ROUND(QuantityPicked,2) AS QuantityPicked, ROUND(QuantityDispatched,2) AS QuantityDispatched " & _
                                       "FROM VW_SalesOrders WHERE (SalesOrderID = @SalesOrderID)"
            Dim cmdSelect As New SqlCommand(strSelect, PMdb.cnn)
            cmdSelect.Parameters.AddWithValue("@SalesOrderID", cboOrder.ID)
            datOutput = cmdSelect.ExecuteReader

            With flexSelect
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' One extra column for the tick box in front of the reader's fields.
                .Cols.Count = datOutput.FieldCount + 1

                Dim myRow As Row = .Rows.Add

                ' Row 0 is the caption row; it is marked fixed below so it is not treated as data
                ' or made editable.
                myRow.Item(0) = myCaptions.ReadCaption(141)   'Select ?
                .Cols(0).DataType = GetType(Boolean)

                For intCount As Integer = 0 To datOutput.FieldCount - 1
                    Dim c As Integer = intCount + 1
                    myRow.Item(c) = myCaptions.ReadDBCaption(datOutput.GetName(intCount))
                    Select Case datOutput.GetName(intCount)
                        Case "SalesItemID"
                            ' The ID stays in the grid for btnTrace_Click but is hidden from the
                            ' user.
                            .Cols(c).Visible = False
                    End Select
                Next

                .Rows.Fixed = 1

                If datOutput.HasRows Then
                    Do While datOutput.Read
                        myRow = .Rows.Add
                        myRow.Item(0) = False
                        For intCount As Integer = 0 To datOutput.FieldCount - 1
                            Dim c As Integer = intCount + 1
                            myRow.Item(c) = datOutput(intCount)
                        Next

                    Loop
                End If

                ' Sizing covers the header row too, so captions are never truncated.
                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, AutoSizeFlags.IgnoreMerged)

            End With

            datOutput.Close()

        Catch sqlEx As SqlException
            ErrLog.WriteToErrLog(sqlEx, "frmTraceSalesOrder FillSelectItemsGrid SqlException", eErrorLevel.SevereError, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceSalesOrder FillSelectItemsGrid", eErrorLevel.SevereError, "", False)
        Finally
            ' The reader is closed here as well, so an exception mid-read still releases the
            ' shared PMdb.cnn connection for the next command.
            If Not datOutput Is Nothing Then
                If datOutput.IsClosed = False Then datOutput.Close()
            End If

            flexSelect.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Only the tick-box column can be edited; all order data shown in the grid is read-only.
    ''' </summary>
    Private Sub flexSelect_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSelect.BeforeEdit

        Select Case e.Col
            Case 0
                e.Cancel = False
            Case Else
                e.Cancel = True
        End Select

    End Sub

    ''' <summary>
    ''' Replaces this user's previous selection with the ticked rows, runs the trace procedure and
    ''' moves to the first result tab. Later tab fills and the report all read results keyed by
    ''' gUserID, so they depend on this having run.
    ''' </summary>
    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click

        Try
            blnTraceOK = False

            'First clear down any existing selected items
            Dim strDelete As String = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            Dim cmdDelete As New SqlCommand(strDelete, PMdb.cnn)
            cmdDelete.Parameters.AddWithValue("@UserID", gUserID)
            cmdDelete.ExecuteNonQuery()
            txtStockCodes.Text = ""

            For Each myRow As Row In flexSelect.Rows
                ' Row 0 is the caption row and holds no item.
                If myRow.Index = 0 Then
                    Continue For
                End If
                If myRow.Item(0) = True Then
                    ' Builds a readable list of the traced items as "Description (StockCode)", one
                    ' per line.
                    txtStockCodes.Text = txtStockCodes.Text + myRow.Item(3) & " (" & myRow.Item(2) & ")" & vbNewLine
                    Dim myColumns As New clsColumnList("TEMP_Selected")
                    myColumns.AddFieldValue("UserID", gUserID, False)
                    ' Column 1 is the hidden SalesItemID, so TEMP_Selected stores sales item IDs
                    ' for the procedure.
                    myColumns.AddFieldValue("SelectedID", myRow.Item(1), False)
                    myColumns.AddFieldValue("SelectedText", myRow.Item(3), False)
                    ' The flag is set only when at least one insert reports a stored row; with
                    ' nothing ticked it stays False and the warning below is shown.
                    If myColumns.ExecuteAppend(PMdb.cnn, "SelectedID") > 0 Then
                        blnTraceOK = True
                    End If
                End If
            Next

            Dim cmdTrace As New SqlCommand()
            With cmdTrace
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_StockBatchIntake_TraceOrder"
                ' The trace can take a long time, so the timeout is raised to at least 240 seconds
                ' and never lowered.
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Parameters.Add(New SqlParameter("@UserID", gUserID))
            End With
            ' Runs even when nothing was selected; in that case the trace grids still stay empty
            ' because blnTraceOK is False.
            cmdTrace.ExecuteNonQuery()

            If blnTraceOK Then
                ' Changing the tab raises tbcTrace_SelectedIndexChanged, which fills the grid of
                ' whichever page is now second.
                tbcTrace.SelectedIndex = 1
            Else
                MessageBox.Show(myCaptions.ReadCaption("MSG_0024"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceSalesOrder btnTrace_Click", eErrorLevel.SevereError, "", False)
        Finally
            ' In Finally so that an exception anywhere above leaves the report and export buttons
            ' disabled.
            btnReport.Enabled = blnTraceOK

        End Try

    End Sub

    ''' <summary>
    ''' Each tab's grid is refilled from its procedure every time the tab is selected, so results
    ''' always reflect the latest trace for this user.
    ''' </summary>
    Private Sub tbcTrace_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcTrace.SelectedIndexChanged

        Select Case tbcTrace.SelectedTab.Name

            Case "tpgDispatch"
                FillTraceGrid(flexDispatch, "QRY_Trace_OrderDispatch")

            Case "tpgArrivalQA"
                FillTraceGrid(flexArrivalQA, "QRY_Trace_OrderArrivalQA")

            Case "tpgIntake"
                FillTraceGrid(flexIntake, "QRY_Trace_OrderIntake")

            Case "tpgAllocation"
                FillTraceGrid(flexHarvestAllocation, "QRY_Trace_OrderHarvest")

            Case "tpgProductionOut"
                FillTraceGrid(flexProductionOut, "QRY_Trace_OrderProductionOut")

            Case "tpgProductionIn"
                FillTraceGrid(flexProductionIn, "QRY_Trace_OrderProductionIn")

            Case "tpgQA"
                FillTraceGrid(flexQAActions, "QRY_Trace_OrderQAActions")

            Case "tpgFieldDetails"
                ' A config value other than "0" is taken as the name of a stored procedure to run
                ' instead of the default one; "0" means use QRY_Trace_OrderFieldDetails.
                If AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.GrowerTrace_TOSQLQuery) <> "0" Then
                    FillTraceGrid(flexFieldDetails, AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.GrowerTrace_TOSQLQuery))
                Else
                    FillTraceGrid(flexFieldDetails, "QRY_Trace_OrderFieldDetails")
                End If

            Case "tpgAdjustments"
                FillTraceGrid(flexAdjustments, "QRY_Trace_OrderAdjustments")

            ' Matched on the control's Name rather than a literal, but the same "0" means default
            ' rule applies.
            Case tpgFieldHistory.Name
                If AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.FieldHistory_SQLQuery) <> "0" Then
                    FillTraceGrid(flexFieldHistory, AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.FieldHistory_SQLQuery))
                Else
                    FillTraceGrid(flexFieldHistory, "QRY_Trace_OrderFieldHistory")
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Shared by both buttons; the sender's name decides whether every item row is ticked or
    ''' cleared, and the caption row is skipped.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click, btnClearAll.Click

        For Each row As Row In flexSelect.Rows
            If row.Index > 0 Then
                Dim myname = sender.name
                If myname = "btnSelectAll" Then
                    row.Item(0) = True
                Else
                    row.Item(0) = False
                End If
            End If
        Next
    End Sub

    Private Sub FillTraceGrid(ByVal flex As C1FlexGrid, ByVal pCommand As String)

        Dim datOutput As SqlDataReader = Nothing

        Try
            Hourglass(True)

            ' The grid is cleared before the blnTraceOK check so a tab shown before tracing shows
            ' nothing instead of stale rows.
            FormatGrid(flex, False, False, True)

            With flex
                .Clear()
                .Cols.Count = 0
                .Rows.Count = 0
            End With

            'Don't try and fill grid if batch wasn't traced
            If blnTraceOK = False Then Exit Sub

            Dim cmdSelect As New SqlCommand
            With cmdSelect
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = pCommand
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Parameters.AddWithValue("@UserID", gUserID)
            End With

            datOutput = cmdSelect.ExecuteReader

            With flex
                .Redraw = False
                .Cols.Count = datOutput.FieldCount

                Dim myRow As Row = .Rows.Add

                'Add the column names
                For intCount As Integer = 0 To datOutput.FieldCount - 1
                    ' Field names are turned into display captions; row 0 then becomes the fixed
                    ' header.
                    myRow.Item(intCount) = myCaptions.ReadDBCaption(datOutput.GetName(intCount))
                Next

                .Rows.Fixed = 1

                If datOutput.HasRows Then
                    Do While datOutput.Read
                        myRow = .Rows.Add
                        For intCount As Integer = 0 To datOutput.FieldCount - 1
                            ' Column types are set from the first data row only. A DateTime value
                            ' there gives the column a date format, and a column whose first value
                            ' is null keeps its default type.
                            If myRow.Index = 1 Then
                                If datOutput(intCount).GetType Is GetType(DateTime) Then
                                    .Cols(intCount).DataType = GetType(DateTime)
                                    .Cols(intCount).Format = DateTimeFormat()
                                End If
                            End If
                            myRow.Item(intCount) = datOutput.Item(intCount)
                        Next

                    Loop
                End If

                ' Sizing includes the header, so each column fits the wider of its caption and its
                ' data.
                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, AutoSizeFlags.IgnoreMerged)

            End With

            datOutput.Close()

        Catch sqlEx As SqlException
            ErrLog.WriteToErrLog(sqlEx, "frmTraceSalesOrder FillTraceGrid SqlException", eErrorLevel.StandardError, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceSalesOrder FillTraceGrid", eErrorLevel.SevereError, "", False)
        Finally
            If Not datOutput Is Nothing Then
                'We should explicitly close the reader here if the call to ExecuteReader succeeded
                If datOutput.IsClosed = False Then datOutput.Close()
            End If

            flex.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Any order change returns the user to the item list and empties it; it is reloaded only when
    ''' an order is actually selected.
    ''' </summary>
    Private Sub cboOrder_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOrder.SelectedIndexChanged

        tbcTrace.SelectedTab = tpgSalesItems
        flexSelect.Rows.Count = 0

        If cboOrder.SelectedIndex <> -1 Then
            FillSelectItemsGrid()
        End If
    End Sub

    ''' <summary>
    ''' Opens a crop trace form with the value in column 0 of each field details row. Row 0 is the
    ''' header, so a count above 1 means there is at least one result to pass on.
    ''' </summary>
    Private Sub btnTraceCrops_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraceCrops.Click

        Try

            With flexFieldDetails
                If .Rows.Count > 1 Then
                    Dim id As Integer
                    Dim frm As New frmTraceCrop
                    For id = 1 To .Rows.Count - 1
                        frm.TraceFieldCroppingID.Add(.Rows(id).Item(0))
                    Next
                    SystemGlobals.Forms.Add(frm, SystemGlobals.Forms.AppMDIForm)
                End If
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceSalesOrder btnTraceCrops_Click", eErrorLevel.StandardError, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the RPT_Trace_Order report for this user, so it reflects the last trace run; the
    ''' button is enabled only after a successful trace.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReport.Click
        '====================================
        '   View the trace report
        '====================================

        Try
            Dim cmdReport As New SqlCommand

            With cmdReport
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Trace_Order"
                .Parameters.AddWithValue("@UserID", gUserID)
            End With

            'Create an XSD for the report
            If blnDebug Then
                Try
                    Dim datReport As DataTable = OpenDataTable(cmdReport)
                    datReport.WriteXmlSchema("C:\Development\LanvalorTT\ProduceManager\Trace\Reports\TraceOrderReport.xsd")
                    datReport.Dispose()
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmTraceSalesOrder btnReport_Click Create XSD", eErrorLevel.SevereError, "", True)
                End Try
            End If
            'End of code to create XSD

            Dim myReport As New clsReports
            With myReport
                ' The report definition is loaded from the trace assembly's report file before the
                ' report is shown with cmdReport as its data source.
                .LoadReportFile("Lanvalor.TT.Trace", "TraceReports.xml")
                .ViewReport(cmdReport, "rptTraceOrder", Me, False, Nothing, Nothing, Nothing, Nothing)
            End With

        Catch sqlEx As SqlException
            ErrLog.WriteToErrLog(sqlEx, "frmTraceSalesOrder btnReport_Click SqlException", eErrorLevel.StandardError, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceSalesOrder btnReport_Click", eErrorLevel.StandardError, "", False)
        End Try

        Hourglass(False)

    End Sub

    ''' <summary>
    ''' Used by other screens to run a trace for a given order without user input. Selecting the
    ''' customer and then the order relies on the combos' change handlers to load the order list and
    ''' the item rows. Every item is then ticked and the Trace button's handler is called directly.
    ''' </summary>
    Public Sub Trace(ByVal iOrderID As Integer, ByVal iCustomerID As Integer)
        Try
            SelectComboItem(cboCustomer, iCustomerID, True)
            SelectComboItem(cboOrder, iOrderID, True)
            For Each row As Row In flexSelect.Rows
                If row.Index > 0 Then
                    row.Item(0) = True
                End If
            Next
            ' Sender and arguments are not used by the handler, so Nothing is passed.
            btnTrace_Click(Nothing, Nothing)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceSalesOrder Trace", eErrorLevel.StandardError, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Export follows the report button, so both become usable only after a successful trace.
    ''' </summary>
    Private Sub btnReport_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReport.EnabledChanged
        btnExportTrace.Enabled = btnReport.Enabled
    End Sub

    ''' <summary>
    ''' Writes each tab's grid into one workbook, with the tab text as the sheet name; cancelling
    ''' the dialog exports nothing.
    ''' </summary>
    Private Sub btnExportTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportTrace.Click
        '=========================================================
        '   Export trace grids to common XLS file
        '=========================================================
        Try

            Dim xlsData As New SaveFileDialog
            Dim xlsFileName As String = ""

            With xlsData
                .DefaultExt = ".xls"
                ' The order text is used in the default name, with "/" replaced by "-" because a
                ' slash cannot appear in a file name.
                .FileName = Me.Text & " (" & Replace(cboOrder.Text, "/", "-") & ")"
                .Filter = "Excel workbook|*.xls"
                .FilterIndex = 1
                If .ShowDialog() = DialogResult.OK Then
                    xlsFileName = .FileName
                End If
            End With

            If xlsFileName = "" Then Exit Sub

            For Each page As TabPage In tbcTrace.TabPages
                ' Selecting the page fills its grid through tbcTrace_SelectedIndexChanged before
                ' it is saved; the item list tab is exported as it stands.
                tbcTrace.SelectedTab = page
                For Each ctrl As Control In page.Controls
                    If TypeOf (ctrl) Is C1FlexGrid Then
                        ' Only fixed and visible cells are written, so the captions are kept and
                        ' the hidden SalesItemID column is left out.
                        DirectCast(ctrl, C1FlexGrid).SaveExcel(xlsFileName, page.Text, FileFlags.IncludeFixedCells Or FileFlags.VisibleOnly)
                    End If
                Next
            Next

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceBarcode btnExportTrace_Click", eErrorLevel.StandardError, "", False)
        End Try
    End Sub

    Private Sub txtStockCodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStockCodes.KeyDown

    End Sub

    Private Sub txtStockCodes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtStockCodes.KeyPress

    End Sub

    Private Sub txtStockCodes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtStockCodes.KeyUp

    End Sub
End Class
