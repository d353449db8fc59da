' Lets the user choose a supplier, then one of its consignments, tick items on that consignment
' and trace where they went. The choice flows from the supplier combo to the consignment combo to
' the item grid. The Trace button writes the ticked item IDs into TEMP_Selected under the current
' user ID and runs a stored procedure. After that, each trace tab's grid is filled from its own
' stored procedure the first time the tab is shown. The form-level flag blnTraceOK links these
' steps: it is set only when at least one item was stored, it controls whether trace grids load,
' and it enables the report and export buttons.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports RentaRio

Public Class frmTraceConsignment
    ''' <summary>
    ''' True only after the last Trace run stored at least one selected item. Loading a
    ''' consignment's items or starting a trace resets it; FillTraceGrid and the report and export
    ''' buttons depend on it.
    ''' </summary>
    Dim blnTraceOK As Boolean = False

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub frmTraceConsignment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ctrlTP As TabPage

        Try
            InitialiseModule()

            FillSupplierCombo(cboSupplier, False, 1)

            FormatGrid(flexSelect, False, False, True)
            ' The whole grid allows editing, but flexSelect_BeforeEdit cancels edits outside
            ' column 0, so only the Select checkbox can be changed.
            flexSelect.AllowEditing = True

            ' Pages are removed rather than hidden, so the tab loops in btnTrace_Click and
            ' btnExportTrace_Click only see pages for installed modules. Which page sits at index
            ' 1 therefore depends on the installed modules.
            If Not myModules.ModuleInstalled(eModule.HarvestAllocation) Then
                tbcTrace.TabPages.Remove(tpgAllocation)
                tbcTrace.TabPages.Remove(tpgFieldDetails)
                tbcTrace.TabPages.Remove(tpgFieldHistory)
            End If
            If Not myModules.ModuleInstalled(eModule.QualityAssurance) Then
                tbcTrace.TabPages.Remove(tpgArrivalQA)
                tbcTrace.TabPages.Remove(tpgQA)
            End If
            If Not myModules.ModuleInstalled(eModule.Production) Then
                tbcTrace.TabPages.Remove(tpgProductionIn)
                tbcTrace.TabPages.Remove(tpgProductionOut)
            End If
            If Not myModules.ModuleInstalled(eModule.StockControl) Then
                tbcTrace.TabPages.Remove(tpgAdjustments)
            End If

            For Each ctrlTP In tbcTrace.TabPages
                ctrlTP.BackColor = SystemColors.Control
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment_Load", eErrorLevel.Normal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the consignment list for the chosen supplier; with no supplier (ID of zero or less)
    ''' the combo is left empty. Each entry shows the consignment number with its required date in
    ''' brackets and carries the ConsignmentID from column 0 as its last constructor argument. The
    ''' descending order lists the highest consignment numbers first.
    ''' </summary>
    Private Sub FillConsignmentCombo()
        Dim cmdData As SqlCommand
        Dim rdrData As SqlDataReader
        Dim strSQL As String
        Dim cboItem As FlatComboBoxItem

        Try
            ClearCombo(cboConsignment, True)
            With cboConsignment
                If cboSupplier.ID > 0 Then
                    strSQL = "SELECT DISTINCT ConsignmentID, ConsignmentNo, DateRequired FROM VW_Consignments WHERE (SupplierID = @SupplierID) ORDER BY ConsignmentNo DESC"
                    cmdData = New SqlCommand(strSQL, PMdb.cnn)
                    cmdData.Parameters.AddWithValue("@SupplierID", cboSupplier.ID)
                    rdrData = cmdData.ExecuteReader()
                    While rdrData.Read
                        cboItem = New FlatComboBoxItem(rdrData("ConsignmentNo") & " (" & rdrData("DateRequired") & ")", "", "", "", rdrData(0))
                        .Items.Add(cboItem)
                    End While
                    rdrData.Close()
                End If
            End With
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment FillConsignmentCombo SqlException", eErrorLevel.Serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment FillConsignmentCombo", eErrorLevel.Serious, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the items of the selected consignment into flexSelect, with an extra leading checkbox
    ''' column. Clearing blnTraceOK first means a new consignment invalidates any earlier trace, so
    ''' report and export stay disabled until Trace runs again.
    ''' </summary>
    Private Sub FillSelectItemsGrid()
        Dim rdrData As SqlDataReader = Nothing
        Dim cmdData As SqlCommand
        Dim flex As C1FlexGrid
        Dim strSQL As String
        Dim Row As Row
        Dim ct As Integer
        Dim dc As Integer

        blnTraceOK = False
        btnReport.Enabled = blnTraceOK

        Try
            Hourglass(True)

            strSQL = "SELECT ConsignmentItemID, StockCode, Description, Quantity, UnitName, TotalAllocated, TotalOutstanding FROM VW_Consignments WHERE (ConsignmentID = @ConsignmentID)"

            cmdData = New SqlCommand(strSQL, PMdb.cnn)
            cmdData.Parameters.AddWithValue("@ConsignmentID", cboConsignment.ID)
            rdrData = cmdData.ExecuteReader()

            flex = flexSelect
            With flex
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' One extra column is added, so reader field n goes to grid column n + 1. For
                ' example, the seven fields give eight columns, and StockCode (field 1) lands in
                ' column 2.
                .Cols.Count = rdrData.FieldCount + 1
                ' This first row becomes the fixed header once Rows.Fixed = 1 is set below, and
                ' its captions are localised.
                Row = .Rows.Add
                Row.Item(0) = myCaptions.ReadCaption(141)
                ' Column names matter because btnSelect_Click addresses "Select" and
                ' btnTrace_Click reads "ConsignmentItemID" and "Description" by name.
                .Cols(0).Name = "Select"
                .Cols(0).DataType = GetType(System.Boolean)

                For dc = 0 To rdrData.FieldCount - 1
                    ct = dc + 1
                    Row.Item(ct) = myCaptions.ReadDBCaption(rdrData.GetName(dc))
                    .Cols(ct).Name = rdrData.GetName(dc)
                    Select Case rdrData.GetName(dc)
                        Case "ConsignmentItemID"
                            ' The ID column is hidden but kept, because btnTrace_Click reads it to
                            ' fill TEMP_Selected.
                            .Cols(ct).Visible = False
                    End Select
                Next

                .Rows.Fixed = 1

                If rdrData.HasRows Then
                    While rdrData.Read()
                        Row = .Rows.Add
                        ' Every item row starts unticked.
                        Row.Item(0) = False
                        For dc = 0 To rdrData.FieldCount - 1
                            ct = dc + 1
                            Row.Item(ct) = rdrData(dc)
                        Next
                    End While
                End If
                .AutoSizeCols()
            End With
            rdrData.Close()
        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment FillSelectItemsGrid SqlException", eErrorLevel.Normal, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment FillSelectItemsGrid", eErrorLevel.Normal, "", False)
        Finally
            ' The Finally block closes the reader and restores redraw and the cursor even when
            ' loading fails part way.
            If Not rdrData Is Nothing Then
                If Not rdrData.IsClosed Then
                    rdrData.Close()
                End If
            End If
            flexSelect.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Only column 0, the Select checkbox, can be edited; edits to any data cell are cancelled.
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
    ''' Deleting this user's TEMP_Selected rows first stops an earlier selection from being traced
    ''' again. Rows are keyed by gUserID, so users sharing the table keep separate selections.
    ''' </summary>
    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click
        Dim cmd As SqlCommand
        Dim strSQL As String
        Dim Row As Row
        Dim tb As TabPage
        Dim ctrl As Control
        Dim flex As C1FlexGrid

        Try
            blnTraceOK = False
            strSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            cmd = New SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()

            With flexSelect
                For Each Row In .Rows
                    ' Row 0 is the header row, so it is skipped.
                    If Not (Row.Index = 0) Then
                        If Row(0) = True Then
                            With New clsColumnList("TEMP_Selected")
                                .AddFieldValue("UserID", gUserID, False)
                                .AddFieldValue("SelectedID", Row("ConsignmentItemID"), False)
                                .AddFieldValue("SelectedText", Row("Description"), False)
                                ' blnTraceOK becomes True only when an append returns a positive
                                ' result, so with nothing ticked it stays False.
                                If .ExecuteAppend(PMdb.cnn, "SelectedID") > 0 Then
                                    blnTraceOK = True
                                End If
                            End With
                        End If
                    End If
                Next
            End With


            ' The procedure receives only the user ID, which ties it to the rows just written to
            ' TEMP_Selected for that user.
            cmd = New SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_StockBatchIntake_TraceConsignment"
                ' CommandTimeout is in seconds; raising it to at least 240 gives a long trace time
                ' to finish.
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Parameters.Add(New SqlParameter("@UserID", gUserID))
            End With
            cmd.ExecuteNonQuery()

            'Clear grids as we repopulate the tabs when they are clicked on
            'This avoids duplication problems
            For Each tb In tbcTrace.TabPages
                If tb Is tpgItems Then
                    'Do not clear this grid
                Else
                    For Each ctrl In tb.Controls
                        If TypeOf ctrl Is C1.Win.C1FlexGrid.C1FlexGrid Then
                            flex = ctrl
                            With flex
                                .Clear()
                                ' Emptying Rows as well as the cells matters, because
                                ' FillTraceGrid skips any grid whose Rows.Count is above zero.
                                ' This reset is what lets each tab reload for the new trace.
                                .Cols.Count = 0
                                .Rows.Count = 0
                            End With
                        End If
                    Next
                End If
            Next

            If blnTraceOK Then
                ' Index 1 is whichever trace tab comes first after module tabs were removed.
                ' Setting it fires SelectedIndexChanged, which loads that grid. If it is already
                ' selected, the handler is called directly.
                If tbcTrace.SelectedIndex = 1 Then
                    tbcTrace_SelectedIndexChanged(tbcTrace, EventArgs.Empty)
                Else
                    tbcTrace.SelectedIndex = 1
                End If
            Else
                ' With nothing selected, the trace grids stay empty and the Finally block leaves
                ' the report and export buttons disabled.
                MessageBox.Show(myCaptions.ReadCaption("MSG_0024"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment btnTrace_Click", eErrorLevel.Normal, "", False)
        Finally
            ' Runs even after an error, so a failed trace leaves the report disabled;
            ' btnReport_EnabledChanged mirrors the state onto the export button.
            btnReport.Enabled = blnTraceOK
        End Try
    End Sub

    ''' <summary>
    ''' Maps the selected tab to its grid and stored procedure; tpgItems has no case, so nothing is
    ''' loaded for it. This runs on user clicks, from btnTrace_Click and from the export loop's tab
    ''' selection.
    ''' </summary>
    Private Sub tbcTrace_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbcTrace.SelectedIndexChanged
        Select Case tbcTrace.SelectedTab.Name
            Case "tpgAllocation"
                FillTraceGrid(flexHarvestAllocation, "QRY_Trace_ConsignmentAllocation")

            Case "tpgFieldDetails"
                FillTraceGrid(flexFieldDetails, "QRY_Trace_ConsignmentFieldDetails")

            Case "tpgFieldHistory"
                FillTraceGrid(flexFieldHistory, "QRY_Trace_ConsignmentApplications")

            Case "tpgIntake"
                FillTraceGrid(flexIntake, "QRY_Trace_ConsignmentIntake")

            Case "tpgArrivalQA"
                FillTraceGrid(flexArrivalQA, "QRY_Trace_ConsignmentArrivalQA")

            Case "tpgQA"
                FillTraceGrid(flexQAActions, "QRY_Trace_ConsignmentQAActions")

            Case "tpgAdjustments"
                FillTraceGrid(flexAdjustments, "QRY_Trace_ConsignmentAdjustments")

            Case "tpgProductionIn"
                FillTraceGrid(flexProductionIn, "QRY_Trace_ConsignmentProductionIn")

            Case "tpgProductionOut"
                FillTraceGrid(flexProductionOut, "QRY_Trace_ConsignmentProductionOut")

            Case "tpgDispatch"
                FillTraceGrid(flexDispatch, "QRY_Trace_ConsignmentDispatch")

        End Select

    End Sub

    ''' <summary>
    ''' Handles both buttons: the sender's name decides whether every data row's Select cell is set
    ''' True or False. Any sender not named btnSelectAll clears the ticks, and header row 0 is
    ''' skipped.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click, btnClearAll.Click
        Dim Row As Row
        Dim Name As Object

        With flexSelect
            For Each Row In .Rows
                If Row.Index > 0 Then
                    Name = sender.name
                    If Name = "btnSelectAll" Then
                        Row("Select") = True
                    Else
                        Row("Select") = False
                    End If
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Fills one trace grid from a stored procedure that takes the current user ID, using the
    ''' header-row-then-data layout of FillSelectItemsGrid but without a checkbox column.
    ''' </summary>
    Private Sub FillTraceGrid(ByVal flex As C1FlexGrid, _
                              ByVal pCommand As String)
        Dim cmdData As SqlCommand
        Dim rdrData As SqlDataReader = Nothing
        Dim ct As Integer
        Dim dc As Integer
        Dim Row As Row

        Try
            Hourglass(True)
            FormatGrid(flex, False, False, True)

            ' Without a successful trace there is nothing to show, so the grid is left formatted
            ' but empty.
            If Not blnTraceOK Then
                Exit Sub
            End If

            ' Once loaded, even with only a header row, the grid is kept until btnTrace_Click
            ' empties it, so switching tabs does not rerun the procedure.
            If flex.Rows.Count > 0 Then
                ' Do not refresh after grid has been loaded once
                Exit Sub
            End If

            cmdData = New SqlCommand

            With cmdData
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = pCommand
                .Parameters.AddWithValue("@UserID", gUserID)
            End With


            rdrData = cmdData.ExecuteReader()
            With flex
                .Redraw = False
                ' There is no checkbox column here, so field n maps directly to column n (ct =
                ' dc).
                .Cols.Count = rdrData.FieldCount
                Row = .Rows.Add
                For dc = 0 To rdrData.FieldCount - 1
                    ct = dc
                    Row.Item(ct) = myCaptions.ReadDBCaption(rdrData.GetName(dc))
                Next

                .Rows.Fixed = 1

                If rdrData.HasRows Then
                    While rdrData.Read()
                        Row = .Rows.Add
                        For dc = 0 To rdrData.FieldCount - 1
                            ct = dc
                            ' Column types come from the first data row only (index 1, just below
                            ' the header). A DateTime value there gives the column a DateTime type
                            ' and the application's date-time format; a column whose first value
                            ' is DBNull gets no date format.
                            If Row.Index = 1 Then
                                If rdrData(dc).GetType Is GetType(System.DateTime) Then
                                    .Cols(dc).DataType = GetType(System.DateTime)
                                    .Cols(dc).Format = DateTimeFormat()
                                End If
                            End If
                            Row.Item(ct) = rdrData(dc)
                        Next
                    End While
                End If

                ' Sizes every column over all rows, header included, with two extra units of space
                ' and ignoring merged cells.
                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, AutoSizeFlags.IgnoreMerged)
            End With
            rdrData.Close()

        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment FillTraceGrid SqlException", eErrorLevel.Serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment FillTraceGrid", eErrorLevel.Normal, "", False)
        Finally
            If Not rdrData Is Nothing Then
                If Not rdrData.IsClosed Then
                    rdrData.Close()
                End If
            End If
            flex.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the RPT_Trace_Consignment command with the user ID and hands it, unexecuted, to the
    ''' report viewer along with the rptTraceConsignment definition from TraceReports.xml. The
    ''' button can only be pressed after a trace that stored items.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReport.Click
        Dim cmd As SqlCommand
        Dim tblData As System.Data.DataTable

        Try
            cmd = New SqlCommand
            With cmd
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "RPT_Trace_Consignment"
                .Parameters.AddWithValue("@UserID", gUserID)
            End With

            ' In debug mode the result's schema is first written to an XSD file. Errors in that
            ' step are logged inside their own Try, so the report still opens.
            If SystemGlobals.blnDebug Then
                Try
                    tblData = SystemFunctions.OpenDataTable(cmd)
                    tblData.WriteXmlSchema("C:\Work Files\Development\Produce Manager\Trace\Reports\TraceConsignmentReport.xsd")
                    tblData.Dispose()
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmTraceConsignment btnReport_Click", eErrorLevel.Normal, "", True)
                End Try
            End If

            With New clsReports()
                .LoadReportFile("Lanvalor.TT.Trace", "TraceReports.xml")
                .ViewReport(cmd, "rptTraceConsignment", Me, False, Nothing, Nothing, Nothing, Nothing)
            End With


        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment btnReport_Click SqlException", eErrorLevel.Serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceConsignment btnReport_Click", eErrorLevel.Serious, "", False)
        End Try
        Hourglass(False)
    End Sub

    ''' <summary>
    ''' Highlights the focused combo in yellow; ctrl_LostFocus restores the normal window colour.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConsignment.GotFocus, cboSupplier.GotFocus
        Dim ctrl As Control = sender
        ctrl.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' Changing supplier rebuilds the consignment list, which FillConsignmentCombo clears first.
    ''' </summary>
    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged
        FillConsignmentCombo()
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConsignment.LostFocus, cboSupplier.LostFocus
        Dim ctrl As Control = sender

        ctrl.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Picking a consignment returns to the items tab and empties the item grid. If nothing is
    ''' selected (index -1), the grid stays empty.
    ''' </summary>
    Private Sub cboConsignment_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboConsignment.SelectedIndexChanged
        tbcTrace.SelectedTab = tpgItems
        flexSelect.Rows.Count = 0
        If Not cboConsignment.SelectedIndex = -1 Then
            FillSelectItemsGrid()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the export button enabled exactly when the report button is.
    ''' </summary>
    Private Sub btnReport_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReport.EnabledChanged
        btnExportTrace.Enabled = btnReport.Enabled
    End Sub

    ''' <summary>
    ''' Exports every tab's grid into one .xls file, each grid on a sheet named after its tab's
    ''' text. The default file name is the form title plus the consignment text, with "/" replaced
    ''' by "-" because slashes are not allowed in file names.
    ''' </summary>
    Private Sub btnExportTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportTrace.Click
        Dim dlg As SaveFileDialog
        Dim strFile As String
        Dim tb As TabPage
        Dim ctrl As Control
        Dim flex As C1FlexGrid

        Try
            dlg = New SaveFileDialog
            strFile = ""
            With dlg
                .DefaultExt = ".xls"
                .FileName = Me.Text & " (" & Replace(cboConsignment.Text, "/", "-") & ")"
                .Filter = "Excel workbook|*.xls"
                .FilterIndex = 1
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    strFile = .FileName
                End If
            End With
            ' An empty name means the dialog was cancelled, so nothing is written.
            If strFile = "" Then
                Exit Sub
            End If

            For Each tb In tbcTrace.TabPages
                ' Selecting each tab raises SelectedIndexChanged, which loads a trace grid not
                ' viewed yet. Without this, unvisited tabs would be exported empty.
                tbcTrace.SelectedTab = tb
                For Each ctrl In tb.Controls
                    If TypeOf ctrl Is C1.Win.C1FlexGrid.C1FlexGrid Then
                        flex = ctrl
                        ' IncludeFixedCells writes the header row, and AsDisplayed writes values
                        ' as formatted on screen, so dates keep the grid's date format.
                        flex.SaveExcel(strFile, tb.Text, FileFlags.IncludeFixedCells Or FileFlags.AsDisplayed)
                    End If
                Next
            Next
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceBarcode btnExportTrace_Click", eErrorLevel.Serious, "", False)
        End Try
    End Sub
End Class
