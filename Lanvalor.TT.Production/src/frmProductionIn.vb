' Books stock from a stock batch into production. The user picks a source location, a production
' job and a line, then picks a batch from a list or scans its barcode. The batch's items are
' listed in flexUnits, where the quantities can be edited. Logging writes one
' PM_ProductionJobInput row, plus a stock movement, for each item with a positive quantity. The
' shared fields intStockBatchID and batch hold the current selection, and blnBatchProduction, set
' from the chosen location, decides whether the job and line lists get a leading ID-0 entry. The
' flexInfo grid lists earlier intake for the location and job, and its rows can be deleted or
' returned to stock.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemFunctions

Imports Lanvalor.TT.Production.AppGlobals
Imports Lanvalor.TT.StockControl
Imports RentaRio


''' <summary>
''' Changes ripple in a fixed order: location change refills lines and jobs, job change refills
''' lines, stock list and the previous-intake grid, and stock selection or a scan loads the batch
''' grid.
''' </summary>
Public Class frmProductionIn

    ''' <summary>
    ''' Read from configuration at load and passed to every clsBarcode built when a scan is
    ''' processed.
    ''' </summary>
    Private BarcodeEngine As eBarcodeEngine
    ''' <summary>
    ''' The selected stock batch, 0 meaning none. It is set by the stock list or by a scan, and it
    ''' is reset to 0 whenever GetStockBatchDetails rejects the batch. ValidatePallet refuses to log
    ''' while it is 0.
    ''' </summary>
    Private intStockBatchID As Integer
    ''' <summary>
    ''' The loaded batch whose StockItems fill flexUnits and are booked by btnLogProduction_Click.
    ''' It is Nothing whenever no accepted batch is loaded.
    ''' </summary>
    Private batch As clsStockBatch
    ''' <summary>
    ''' Recomputed from PM_Location.BatchProduction on every location change. When False, the job
    ''' and line lists each get a leading entry with ID 0, and that entry is preselected.
    ''' </summary>
    Private blnBatchProduction As Boolean = True

#Region "Form"

    ''' <summary>
    ''' Restores the saved options before the location list is filled, so that the barcode and
    ''' auto-calc checkboxes are already set when the selection chain starts.
    ''' </summary>
    Private Sub frmProductionIn_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            Hourglass(True)

            InitialiseModule()

            'Barcode engine
            BarcodeEngine = myConfig.GetSetting(clsConfig.eOptionID.Barcode_BarcodeEngine)

            'Initialise options
            If mySettings.OptionValue("ProductionBarcoded") = Nothing Then
                ' With no stored value, the option is seeded as False and the checkbox keeps its
                ' design-time state.
                mySettings.OptionValue("ProductionBarcoded") = False
            Else
                ' If this changes the check state, chkBarcoded_CheckedChanged runs and swaps the
                ' barcode and stock-item panels.
                chkBarcoded.Checked = mySettings.OptionValue("ProductionBarcoded") 'Use a barcode.
            End If

            If mySettings.OptionValue("AutoCalcStock") = Nothing Then
                mySettings.OptionValue("AutoCalcStock") = True
            End If
            ' If the state changes, chkAutoCalcStock_CheckedChanged writes the same value straight
            ' back to the settings.
            chkAutoCalcStock.Checked = mySettings.OptionValue("AutoCalcStock")

            GridFunctions.FormatGrid(flexUnits, True, False, True)
            GridFunctions.FormatGrid(flexInfo, False, False, True)

            'Fill combos
            FillLocationCombo()

            ' Logging is only possible when blnScreenAdd is set, whatever else is selected.
            btnLogProduction.Enabled = blnScreenAdd

        Catch ex As Exception
            ' A failure during load is logged and the form still opens, possibly with an empty
            ' location list.
            ErrLog.WriteToErrLog(ex, "frmProductionIn_Load", eErrorLevel.low, "", False)
        Finally
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Resets only the batch selection: the batch ID, the loaded batch, the stock list, the barcode
    ''' text and the unit grid. Location, job and line stay as they are. Emptying txtBarcode runs
    ''' txtBarcode_TextChanged, which resets the scan status label.
    ''' </summary>
    Private Sub ClearDetails()
        intStockBatchID = 0
        batch = Nothing
        ClearCombo(cboStockItem, True)
        txtBarcode.Text = ""
        flexUnits.Rows.Count = 0
    End Sub

#End Region

#Region "Header"

    ''' <summary>
    ''' Loads every location by name, with LocationName as the text and LocationID as the item ID.
    ''' It then reselects the location saved under ProductionLocationID, which FillLineCombo stores.
    ''' If the saved ID matches no item, nothing is selected.
    ''' </summary>
    Private Sub FillLocationCombo()

        Dim strSQL As String = "SELECT LocationID, LocationName FROM VW_Location ORDER BY LocationName"
        Dim dr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim item As FlatComboBoxItem
        Dim SelItem As FlatComboBoxItem = Nothing
        Dim mySetting As Integer

        Try
            cmd = New SqlCommand(strSQL, PMdb.cnn)
            dr = cmd.ExecuteReader

            ' A missing setting becomes 0, which matches only a location whose ID is 0.
            mySetting = NullToZero(mySettings.OptionValue("ProductionLocationID"))

            With Me.cboLocation
                .BeginUpdate()
                .Items.Clear()
                While dr.Read
                    ' dr(1) is the displayed name and dr(0) is the ID, following the column order
                    ' of the SELECT.
                    item = New FlatComboBoxItem(dr(1), , , , dr(0))
                    .Items.Add(item)
                    If mySetting = item.ID Then SelItem = item
                End While
                ' The reader is closed before an item is selected. Selecting can lead to further
                ' commands on the same PMdb.cnn connection, and a connection allows only one open
                ' reader unless multiple active result sets are enabled.
                dr.Close()
                If SelItem Is Nothing = False Then .SelectedItem = SelItem

                .EndUpdate()
            End With

        Catch SQLex As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionIn FillLocationCombo SqlException", eErrorLevel.low, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn FillLocationCombo", eErrorLevel.low, "", False)
        Finally
            ' Closes the reader here if an exception left it open.
            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Lists the current jobs for the selected location through QRY_ProductionJob_Current. Each
    ''' item shows DisplayAs and Description and carries ProductionJobID as its ID.
    ''' </summary>
    Private Sub FillJobCombo()

        Dim dr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim item As FlatComboBoxItem

        Try
            ClearCombo(cboProductionJob, True)

            ' With no location selected the list stays empty after ClearCombo.
            If cboLocation.SelectedIndex <> -1 Then

                cmd = New SqlCommand
                With cmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_ProductionJob_Current"
                    .Parameters.Add(New SqlParameter("@LocationID", cboLocation.ID))
                End With
                dr = cmd.ExecuteReader

                With Me.cboProductionJob
                    .BeginUpdate()
                    .ColumnNum = 2
                    ' Splits the width 75/25 between the two columns, so a width of 400 gives
                    ' "300;100". cboProductionJob_Resize replaces this with its own three-column
                    ' layout whenever it runs.
                    .ColumnWidth = (.Width * 0.75) & ";" & (.Width * 0.25)

                    If blnBatchProduction = False Then
                        ' Elsewhere an ID of 0 means no job. FillStockItemCombo then uses
                        ' location-wide stock, FillLineCombo passes 0, logging leaves
                        ' ProductionJobID unset and FillPreviousGrid omits the job parameter.
                        .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption(CStr(eCaptionList.Default)), "", "", "", 0))
                    End If

                    While dr.Read
                        item = New FlatComboBoxItem(dr("DisplayAs"), ConvString(dr("Description")), "", "", dr("ProductionJobID"))
                        .Items.Add(item)
                    End While
                    dr.Close()
                    'Set default as None if nothing selected by this point:
                    If blnBatchProduction = False Then .SelectedIndex = 0 'None

                    .EndUpdate()
                End With

            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn FillJobCombo", eErrorLevel.low, "", False)
        Finally
            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Highlights the focused input. Text boxes also select all their text, so a new scan replaces
    ''' the previous barcode rather than appending to it.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProductionJob.GotFocus, txtBarcode.GotFocus, cboLine.GotFocus, cboStockItem.GotFocus, cboLocation.GotFocus
        sender.BackColor = Color.Yellow
        If TypeOf sender Is TextBox Then
            Dim txt As TextBox = sender
            txt.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Restores the normal background that ctrl_GotFocus replaced.
    ''' </summary>
    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProductionJob.LostFocus, txtBarcode.LostFocus, cboLine.LostFocus, cboStockItem.LostFocus, cboLocation.LostFocus
        sender.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' The batch flag must be set before the two refills below, because both of them read it to
    ''' decide whether to add their leading ID-0 entry.
    ''' </summary>
    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        ' Reads BatchProduction for the chosen location. Any value that converts to False switches
        ' the form to non-batch mode.
        If CType(PMdb.DLookup("BatchProduction", "PM_Location", "LocationID=" & cboLocation.ID), Boolean) = False Then
            blnBatchProduction = False
        Else
            blnBatchProduction = True
        End If
        ' Lines are refilled before jobs. FillLineCombo also saves this location as the one to
        ' restore on the next load.
        FillLineCombo()
        FillJobCombo()
    End Sub

    ''' <summary>
    ''' Lays the job list out as three columns split 50/25/25 and makes the drop-down as wide as the
    ''' box. A width of 400 gives "200;100;100".
    ''' </summary>
    Private Sub cboProductionJob_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProductionJob.Resize
        With Me.cboProductionJob
            .ColumnNum = 3
            ' Skips the layout while the width is 0, for example before the form is laid out.
            If .Width > 0 Then
                .ColumnWidth = (.Width * 0.5) & ";" & (.Width * 0.25) & ";" & (.Width * 0.25)
                .DropDownWidth = .Width
            End If
        End With
    End Sub

    ''' <summary>
    ''' Swaps between scanning and list selection. The chosen mode is saved at once, so the form
    ''' reopens in the same mode.
    ''' </summary>
    Private Sub chkBarcoded_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkBarcoded.CheckedChanged
        If chkBarcoded.Checked Then
            chkBarcoded.ForeColor = Color.Red
        Else
            ' Returning to list mode reloads the stock list from the current location and job,
            ' because it may be stale or empty after scanning.
            FillStockItemCombo()
            chkBarcoded.ForeColor = SystemColors.ControlText
        End If
        mySettings.OptionValue("ProductionBarcoded") = chkBarcoded.Checked
        grpBarcode.Visible = chkBarcoded.Checked
        grpStockItem.Visible = Not chkBarcoded.Checked
    End Sub

#End Region

#Region "Options/Barcode"

    ''' <summary>
    ''' grpBarcode and grpStockItem share one place and only one is visible at a time, so the
    ''' barcode panel follows the stock panel's position and width. The text box is kept 5 pixels
    ''' narrower than the panel.
    ''' </summary>
    Private Sub grpStockItem_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpStockItem.Resize
        grpBarcode.Left = grpStockItem.Left
        grpBarcode.Width = grpStockItem.Width
        txtBarcode.Width = grpBarcode.Width - 5
    End Sub

#End Region

#Region "Stock Selection"

    ''' <summary>
    ''' Picks the stored procedure from the job and the radio buttons. With no job, stock is listed
    ''' by location. With a job that has a certificate row, the certificate procedure is used
    ''' whatever the radios say. Otherwise radAllStock picks all stock for the job and radAllocated
    ''' picks allocated stock.
    ''' </summary>
    Private Sub FillStockItemCombo()

        Dim dr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim item As FlatComboBoxItem

        Try
            Hourglass(True)
            'Write stock batches in location and job to combo
            cmd = New SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' ID 0 covers both the default job entry and a job list where no job is loaded.
                If cboProductionJob.ID = 0 Then
                    .CommandText = "QRY_Production_AvailableStock"
                    .Parameters.AddWithValue("@LocationID", cboLocation.ID)
                Else
                    ' A missing certificate row comes back as 0 through NullToZero, so the
                    ' radio-button choice decides instead.
                    If NullToZero(PMdb.DLookup("ProductionJobCertificateID", "PM_ProductionJobCertificate", "ProductionJobID=" & cboProductionJob.ID), 0) > 0 Then
                        .CommandText = "QRY_ProductionJob_AvailableStockWitchCertificate"
                    ElseIf radAllStock.Checked Then
                        .CommandText = "QRY_ProductionJob_AvailableStock"
                    Else
                        .CommandText = "QRY_ProductionJob_AvailableAllocated"
                    End If
                    .Parameters.AddWithValue("@ProductionJobID", cboProductionJob.ID)
                End If
            End With
            dr = cmd.ExecuteReader()

            ' The list is cleared only after the query has run, so a failed query leaves the
            ' previous items in place.
            ClearCombo(cboStockItem, True)
            With cboStockItem
                .BeginUpdate()
                While dr.Read
                    ' Item text is built as barcode, (pallet), description, supplier, harvest
                    ' date, then (quantity unit). For example, B1, pallet 7, Apples, S, harvest
                    ' date d, 20 and kg give "B1 (7) Apples S, d (20 kg)".
                    item = New FlatComboBoxItem(dr("Barcode") & " (" & dr("PalletNo") & ") " & dr("Description") & " " & dr("SupplierName") & ", " & dr("HarvestDate") & " (" & dr("TotalQuantity") & " " & dr("UnitName") & ")", "", "", "", dr("StockBatchID"))
                    .Items.Add(item)
                End While
                dr.Close()
                ' A single result is selected automatically. That runs
                ' cboStockItem_SelectedIndexChanged and loads the batch without a further click.
                If .Items.Count = 1 Then .SelectedIndex = 0
                .EndUpdate()
            End With

        Catch SQLex As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionIn FillStockItemCombo SqlException", eErrorLevel.high, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn FillStockItemCombo", eErrorLevel.high, "", False)
        Finally
            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' On a job change, lines are refilled because they depend on the job. The batch selection is
    ''' cleared, the allocation mode is chosen, the stock list is reloaded if needed and the
    ''' previous-intake grid is refreshed.
    ''' </summary>
    Private Sub cboProductionJob_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboProductionJob.SelectedIndexChanged
        FillLineCombo()
        Call ClearDetails()
        If cboProductionJob.SelectedIndex <> -1 Then
            If Not chkBarcoded.Checked Then
                ' With no job there is nothing allocated, so only all-stock mode is allowed.
                If cboProductionJob.ID = 0 Then
                    radAllStock.Checked = True
                    radAllocated.Enabled = False
                Else
                    radAllocated.Enabled = True
                    Dim intCount As Integer
                    ' The allocated view is preferred when the job has job-field rows or stock
                    ' allocations with RecordStatus below 201. Only if both counts are 0 does the
                    ' form fall back to all stock.
                    intCount = PMdb.DLookup("Count(ProductionJobFieldID)", "PM_ProductionJobField", "ProductionJobID=" & cboProductionJob.ID & " AND RecordStatus < 201")
                    If intCount > 0 Then
                        radAllocated.Checked = True
                    Else
                        intCount = PMdb.DLookup("Count(StockAllocationID)", "PM_StockBatchAllocation", "ProductionJobID=" & cboProductionJob.ID & " AND RecordStatus < 201")
                        If intCount > 0 Then
                            radAllocated.Checked = True
                        Else
                            radAllStock.Checked = True
                        End If
                    End If
                End If
                ' Setting a radio button runs rad_CheckedChanged, which already fills the list.
                ' This call covers the case where the radio state did not change, so the list left
                ' empty by ClearDetails is still filled.
                If cboStockItem.Items.Count = 0 Then Me.FillStockItemCombo()
            End If
            ' Runs in barcoded mode as well, because the previous-intake grid depends only on
            ' location and job.
            Me.FillPreviousGrid()
        End If
    End Sub

#End Region

#Region "Barcode"

    ''' <summary>
    ''' Processes the barcode on Enter, or as soon as the trimmed text reaches the configured static
    ''' barcode length. With a length of 12, processing starts on the key-up of the 12th character
    ''' without Enter.
    ''' </summary>
    Private Sub txtBarcode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyUp
        Dim blnProcessBarcode As Boolean = False
        If e.KeyCode = Keys.Enter Then
            blnProcessBarcode = True
        ElseIf NullToZero(myConfig.GetSetting(clsConfig.eOptionID.Barcode_LengthStaticBarcode), 0) > 0 Then
            If txtBarcode.Text.Trim.Length >= CInt(myConfig.GetSetting(clsConfig.eOptionID.Barcode_LengthStaticBarcode)) Then
                blnProcessBarcode = True
            End If
        End If

        If blnProcessBarcode Then
            If Me.cboProductionJob.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MyApp)
                Me.cboProductionJob.Focus()
            Else

                Me.lblScanStatus.Text = myCaptions.ReadCaption(CStr(102))
                Dim myBarcode As New clsBarcode(BarcodeEngine)
                ' InterpretBarcode returns the stock batch ID, and any value of 0 or less is
                ' treated as a failed scan.
                intStockBatchID = myBarcode.InterpretBarcode(eBarcodeType.StockBatch, txtBarcode.Text.Trim)

                If intStockBatchID > 0 Then
                    lblScanStatus.Text = myCaptions.ReadCaption(CStr(103))
                    lblScanStatus.ForeColor = QAScoreColour(eQAScore.Pass)
                    ' Upper-casing raises txtBarcode_TextChanged, but the text is not empty, so
                    ' the success status stays.
                    txtBarcode.Text = UCase(txtBarcode.Text.Trim)
                Else
                    lblScanStatus.Text = myCaptions.ReadCaption(CStr(104))
                    lblScanStatus.ForeColor = QAScoreColour(eQAScore.Fail)
                End If

                ' Called for both outcomes. When the ID is not positive, GetStockBatchDetails
                ' clears the batch and the unit grid.
                Call GetStockBatchDetails()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Resets the scan status only when the box is emptied, for example by ClearDetails.
    ''' </summary>
    Private Sub txtBarcode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged
        If txtBarcode.Text = "" Then
            lblScanStatus.Text = myCaptions.ReadCaption(CStr(101))
            lblScanStatus.ForeColor = SystemColors.ControlText
        End If
    End Sub

    ''' <summary>
    ''' Loads the batch for intStockBatchID and rejects it if its QA status is not Passed, if it is
    ''' closed, or, when a job is chosen, if the job checks fail. Every rejection sets the ID to 0
    ''' and the batch to Nothing, so ValidatePallet blocks logging. An accepted batch is laid out in
    ''' flexUnits.
    ''' </summary>
    Private Sub GetStockBatchDetails()
        Try
            Hourglass(True)

            If intStockBatchID > 0 Then

                batch = New clsStockBatch
                ' The batch is looked up by its barcode. The checks below read QAStatus, Closed
                ' and StockItems from the batch after this call.
                batch.BatchExists(PMdb.DLookup("Barcode", "PM_StockBatch", "StockBatchID = " & intStockBatchID))
                ' The checks run in order and the first failure shows its message, so a batch that
                ' fails QA is never checked against the job.
                If batch.QAStatus <> eQAResult.Passed Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0037"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    intStockBatchID = 0
                    batch = Nothing
                ElseIf batch.Closed Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0072"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    intStockBatchID = 0
                    batch = Nothing
                ElseIf cboProductionJob.ID > 0 Then
                    Dim cmd As New System.Data.SqlClient.SqlCommand
                    With cmd
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_ProductionJob_CheckStockBatch"
                        .Parameters.AddWithValue("@ProductionJobID", cboProductionJob.ID)
                        .Parameters.AddWithValue("@StockBatchID", intStockBatchID)
                    End With
                    Dim dr As System.Data.SqlClient.SqlDataReader = cmd.ExecuteReader
                    ' Only the presence of rows matters here; the returned rows are never read.
                    If dr.HasRows = False Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0069"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        intStockBatchID = 0
                        batch = Nothing
                    End If
                    If dr.IsClosed = False Then dr.Close()

                    ' The certificate check runs only if the batch survived the first job check
                    ' and the job has a certificate row.
                    If intStockBatchID > 0 AndAlso NullToZero(PMdb.DLookup("ProductionJobCertificateID", "PM_ProductionJobCertificate", "ProductionJobID=" & cboProductionJob.ID), 0) > 0 Then
                        cmd = New System.Data.SqlClient.SqlCommand
                        With cmd
                            .Connection = PMdb.cnn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "QRY_ProductionJob_CheckStockBatchCertificate"
                            .Parameters.AddWithValue("@ProductionJobID", cboProductionJob.ID)
                            .Parameters.AddWithValue("@StockBatchID", intStockBatchID)
                        End With
                        dr = cmd.ExecuteReader
                        If dr.HasRows = False Then
                            MessageBox.Show("The supplier doesn't have the correct certification for this job!", MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            intStockBatchID = 0
                            batch = Nothing
                        End If
                        If dr.IsClosed = False Then dr.Close()
                    End If
                End If
                ' Column layout: 0 holds the StockItemID and is hidden, 1 holds the stock type and
                ' is hidden, 2 holds the unit text, 3 holds the editable quantity and 4 holds the
                ' hidden original quantity. Column 4 is the upper limit in flexUnits_ValidateEdit
                ' and the divisor in flexUnits_AfterEdit.
                If batch Is Nothing = False Then
                    With Me.flexUnits
                        .Rows.Count = 0
                        .Cols.Count = 5
                        Dim row As C1.Win.C1FlexGrid.Row = .Rows.Add
                        ' Set after the first row is added, so that row becomes the header.
                        .Rows.Fixed = 1
                        row(0) = "StockItemID"
                        row(1) = "StockCodeID"
                        row(2) = SystemGlobals.myCaptions.ReadDBCaption("UnitID")
                        .Cols(3).Caption = myCaptions.ReadDBCaption("QuantityPicked")
                        row(4) = "StockQuantity"

                        Dim TotalWeight As Single = 0
                        ' Row 1 is the gross-weight total row. Its columns 0 and 1 stay empty,
                        ' which flexUnits_AfterEdit uses to recognise it.
                        row = .Rows.Add
                        row(2) = SystemGlobals.myCaptions.ReadDBCaption("GrossWeight")
                        For Each item As clsStockItem In batch.StockItems
                            If item.Quantity > 0 Then
                                row = .Rows.Add
                                row(0) = item.StockItemID
                                row(1) = item.StockTypeID
                                ' Unit and mixed-pallet items add DefaultWeight × Quantity, and
                                ' other types add their NetWeight. For example, 10 units at 12.5
                                ' plus a kg item of 300.456 give 425.456, which is shown as
                                ' 425.46.
                                Select Case item.StockTypeID
                                    Case clsStockItem.eStockType.Units, clsStockItem.eStockType.MixedPallet
                                        row(2) = item.StockCodeText
                                        TotalWeight += item.DefaultWeight * item.Quantity
                                    Case Else
                                        row(2) = item.StockCodeText & " (" & item.UnitText & ")"
                                        TotalWeight += item.NetWeight
                                End Select
                                row(3) = item.Quantity
                                row(4) = item.Quantity
                            End If
                        Next
                        row = .Rows(1)
                        row(3) = Math.Round(TotalWeight, 2)
                        row(4) = Math.Round(TotalWeight, 2)

                        .Cols(0).Visible = False
                        .Cols(1).Visible = False
                        .Cols(2).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                        ' Fixing the first three columns leaves column 3 as the only visible
                        ' editable one.
                        .Cols.Fixed = 3
                        .Cols(3).DataType = GetType(Single)
                        .Cols(4).DataType = GetType(Single)
                        ' The original quantity stays in the hidden column 4 so that edits can be
                        ' checked and scaled against it.
                        .Cols(4).Visible = False
                        .Cols.MaxSize = .Width * 0.5
                        .AutoSizeCols()

                        ' In allocated mode, each KgOnly row is cut down to the job's allocated
                        ' net weight when that weight is smaller than the stock. The cut is then
                        ' applied as if the user had typed it.
                        If radAllocated.Checked Then
                            Dim kgValue As Double
                            For RowID As Integer = 1 To flexUnits.Rows.Count - 1
                                row = flexUnits.Rows(RowID)
                                Select Case row(1)
                                    Case clsStockItem.eStockType.KgOnly

                                        kgValue = NullToZero(PMdb.DLookup("NetWeight", "PM_StockBatchAllocation", "ProductionJobID=" & cboProductionJob.ID & " AND StockItemID=" & flexUnits.GetData(RowID, 0)), 0)
                                        ' For example, with 500 kg in stock and 200 allocated,
                                        ' column 3 becomes 200 and flexUnits_AfterEdit scales with
                                        ' a ratio of 0.4. A missing allocation reads as 0, which
                                        ' gives a ratio of 0, so no other row is changed.
                                        If kgValue < row(4) Then
                                            row(3) = kgValue
                                            Dim Args As New C1.Win.C1FlexGrid.RowColEventArgs(RowID, 3)
                                            flexUnits_AfterEdit(Me, Args)
                                        End If
                                End Select
                            Next
                        End If
                    End With
                End If

            Else
                ' No batch chosen: the batch and the grid are cleared so that nothing stale can be
                ' logged.
                batch = Nothing
                flexUnits.Rows.Count = 0

            End If

        Catch ex As Exception
            ' Any failure drops the selection, so a partly loaded batch can never be booked.
            ErrLog.WriteToErrLog(ex, "frmProductionIn GetStockBatchDetails", eErrorLevel.med, "", False)
            intStockBatchID = 0
            batch = Nothing

        Finally
            Hourglass(False)

        End Try

    End Sub

#End Region

#Region "Pallet"

    ''' <summary>
    ''' Clears only the batch selection; location, job and line stay as they are.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ClearDetails()
    End Sub

    ''' <summary>
    ''' This is how a batch is chosen in list mode. The list item's ID is the StockBatchID, and no
    ''' selection means 0, which clears the grid.
    ''' </summary>
    Private Sub cboStockItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockItem.SelectedIndexChanged
        If cboStockItem.SelectedIndex = -1 Then
            intStockBatchID = 0
        Else
            intStockBatchID = cboStockItem.ID
        End If
        GetStockBatchDetails()
    End Sub

    ''' <summary>
    ''' Saves the choice at once. flexUnits_AfterEdit reads it for item rows, and ReturnProduct
    ''' passes it to the return dialog.
    ''' </summary>
    Private Sub chkAutoCalcStock_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoCalcStock.CheckedChanged
        If chkAutoCalcStock.Checked Then
            chkAutoCalcStock.ForeColor = Color.Red
        Else
            chkAutoCalcStock.ForeColor = SystemColors.ControlText
        End If
        mySettings.OptionValue("AutoCalcStock") = chkAutoCalcStock.Checked
    End Sub

    ''' <summary>
    ''' Lists the input lines for the location and job through QRY_ProductionJob_InputLines. Lines
    ''' are locations, with LocationName as the text and LocationID as the ID.
    ''' </summary>
    Private Sub FillLineCombo()

        Dim dr As SqlDataReader = Nothing
        Dim cmd As SqlCommand
        Dim item As FlatComboBoxItem

        Try
            If Me.cboLocation.SelectedIndex <> -1 Then
                ' The location is saved here, not in the location handler, and FillLocationCombo
                ' restores it on the next load.
                mySettings.OptionValue("ProductionLocationID") = Me.cboLocation.ID
            End If
            cmd = New SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ProductionJob_InputLines"
                .Parameters.AddWithValue("@LocationID", cboLocation.ID)
                ' With no job, 0 is passed instead of leaving the parameter out.
                If Me.cboProductionJob.ID > 0 Then
                    .Parameters.AddWithValue("ProductionJobID", cboProductionJob.ID)
                Else
                    .Parameters.AddWithValue("ProductionJobID", 0)
                End If
            End With
            dr = cmd.ExecuteReader()

            ClearCombo(cboLine, True)
            With cboLine
                .BeginUpdate()

                ' In non-batch mode a leading entry with ID 0 is added, so logging can leave
                ' LocationID unset.
                If blnBatchProduction = False Then
                    item = New FlatComboBoxItem(myCaptions.ReadCaption(CStr(31)), , , , 0)
                    .Items.Add(item)
                End If

                While dr.Read
                    item = New FlatComboBoxItem(dr("LocationName"), , , , dr("LocationID"))
                    .Items.Add(item)
                End While
                dr.Close()
                ' With one item, that item is selected. For example, a non-batch location with no
                ' lines gets only the leading entry, and it is selected here.
                If .Items.Count = 1 Then
                    'Select the only item available.
                    .SelectedIndex = 0
                ' In non-batch mode with several items, the leading ID-0 entry is preselected. In
                ' batch mode with several lines nothing is selected, and ValidatePallet makes the
                ' user choose.
                ElseIf .Items.Count > 1 And blnBatchProduction = False Then
                    'Select the 'none' item.
                    .SelectedIndex = 0
                End If
                .EndUpdate()
            End With

        Catch SQLex As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionIn FillLineCombo SqlException", eErrorLevel.low, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn FillLineCombo", eErrorLevel.low, "", False)
        Finally
            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Checks location, job, line and batch in that order. The first missing item shows a message,
    ''' takes the focus and returns False, and an exception also gives False.
    ''' </summary>
    Private Function ValidatePallet() As Boolean

        Dim blnResult As Boolean = False

        Try

            If Me.cboLocation.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MyApp)
                Me.cboLocation.Focus()
                Exit Function
            End If

            If Me.cboProductionJob.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MyApp)
                Me.cboProductionJob.Focus()
                Exit Function
            End If

            If Me.cboLine.SelectedIndex = -1 Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MyApp)
                Me.cboLine.Focus()
                Exit Function
            End If

            ' The message for a missing batch depends on the mode: list mode sends the user to the
            ' stock list, and barcode mode reuses the failed-scan caption and focuses the barcode
            ' box.
            If intStockBatchID = 0 Then
                If chkBarcoded.Checked = False Then
                    MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MyApp)
                    Me.cboStockItem.Focus()
                    Exit Function
                Else
                    MsgBox(myCaptions.ReadCaption(CStr(104)), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MyApp)
                    Me.txtBarcode.Focus()
                    Exit Function
                End If
            End If

            blnResult = True

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn ValidatePallet", eErrorLevel.low, "", False)
        End Try

        ' Only reaches True when all four checks passed without an exception.
        Return blnResult

    End Function

    ''' <summary>
    ''' Books each grid row with a positive quantity as a PM_ProductionJobInput row for the matching
    ''' batch item. A movement is added for each written row, and the batch is closed if any
    ''' eligible item was taken in full.
    ''' </summary>
    Private Sub btnLogProduction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogProduction.Click

        Try
            If Me.ValidatePallet = False Then Exit Sub
            Hourglass(True)

            Dim intProductionInputID As Integer
            Dim PalletCount As Integer = 0
            Dim blnCloseBatch As Boolean = False

            With flexUnits
                ' Starts at row 1, skipping the header. The gross-weight row has no stock item ID
                ' in column 0, so it is not booked as an item.
                For IntakeRowID As Integer = 1 To .Rows.Count - 1
                    Dim dblQuantity As Single = NullToZero(.GetData(IntakeRowID, 3), 0)
                    If dblQuantity > 0 Then
                        For Each item As clsStockItem In batch.StockItems
                            If item.StockItemID = .GetData(IntakeRowID, 0) Then
                                'Write movement for stock item
                                Dim cl As New clsColumnList("PM_ProductionJobInput")
                                ' The job and line IDs are written only when positive, so the ID-0
                                ' default entries leave those columns unset.
                                If cboProductionJob.ID > 0 Then
                                    cl.AddFieldValue("ProductionJobID", cboProductionJob.ID, False)
                                End If
                                If cboLine.ID > 0 Then
                                    cl.AddFieldValue("LocationID", cboLine.ID, False)
                                End If
                                cl.AddFieldValue("SourceLocationID", cboLocation.ID, False)
                                cl.AddFieldValue("StockItemID", item.StockItemID, False)
                                cl.AddFieldValue("Quantity", dblQuantity, False)
                                ' Net weight is booked in proportion to the quantity taken. For
                                ' example, 10 boxes taken of 40 with 400 kg net give 100 kg.
                                If item.NetWeight > 0 Then
                                    cl.AddFieldValue("NetWeight", dblQuantity / item.Quantity * item.NetWeight, False)
                                End If
                                ' Stock types up to MixedBox, and Units, count as fully consumed
                                ' when the whole quantity is booked. For example, booking 40 of 40
                                ' sets the flag.
                                Select Case item.StockTypeID
                                    Case Is <= clsStockItem.eStockType.MixedBox, clsStockItem.eStockType.Units
                                        If dblQuantity = item.Quantity Then blnCloseBatch = True
                                End Select
                                cl.AddFieldValue("UserID", gUserID, False)
                                cl.AddFieldValue("DateIn", Now, False)
                                intProductionInputID = cl.ExecuteAppend(PMdb.cnn, "ProductionInputID")

                                If intProductionInputID > 0 Then
                                    item.AddMovement(eMovementSource.JobInput, intProductionInputID, Nothing, "", "")
                                End If
                                ' Each grid row maps to one item, so the search stops at the first
                                ' match.
                                Exit For
                            End If
                        Next
                    End If
                Next
            End With
            ' One fully consumed item closes the whole batch, once, after every row has been
            ' written.
            If blnCloseBatch = True Then batch.CloseBatch()

            ' intProductionInputID keeps the ID of the last insert. When no row had a positive
            ' quantity it is still 0, and the form keeps the current batch and grid.
            If intProductionInputID > 0 Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0052"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ClearDetails()
                If chkBarcoded.Checked = False Then FillStockItemCombo()
                FillPreviousGrid()
            End If

        Catch SQLex As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionIn btnLogDispatch_Click SqlException", eErrorLevel.high, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn btnLogDispatch_Click", eErrorLevel.high, "", False)
        End Try

        ' Outside the Try so that it also runs after a logged exception.
        Hourglass(False)

    End Sub

#End Region

#Region "Unit Storage"

    ''' <summary>
    ''' Returns stock from the batch of the selected previous-intake row. The amounts come from
    ''' frmReturnDialog, a return movement is written for each item, and a new label is printed.
    ''' </summary>
    Private Sub ReturnProduct()
        Try
            ' This uses its own batch, so the batch that btnLogProduction_Click books from stays
            ' loaded. flexUnits is not reloaded here.
            Dim batch As New clsStockBatch
            ' The barcode is read from the flexInfo column named after the query field, as
            ' FillPreviousGrid names its columns.
            If batch.BatchExists(flexInfo.Rows(flexInfo.RowSel)("barcode").ToString) Then
                Dim myDialog As New frmReturnDialog
                myDialog.AutoCalc = chkAutoCalcStock.Checked
                myDialog.Barcode = batch.Barcode

                If myDialog.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                    Exit Sub
                End If

                ' StockItems is used one-based here, from 1 to Count.
                For i As Integer = 1 To batch.StockItems.Count
                    Dim item As clsStockItem = batch.StockItems(i)
                    ' Each stock type takes its own amount from the dialog: KgOnly uses
                    ' ReturnQuantity, Units uses CratesQuantity and MixedPallet uses
                    ' PaletteQuantity. A 0 skips the item, and other stock types are never
                    ' returned.
                    If item.StockTypeID = clsStockItem.eStockType.KgOnly Then
                        If myDialog.ReturnQuantity = 0 Then
                            Continue For
                        End If
                        ReturnItemQuantity(item, myDialog.ReturnQuantity)

                    ElseIf item.StockTypeID = clsStockItem.eStockType.Units Then
                        If myDialog.CratesQuantity = 0 Then
                            Continue For
                        End If
                        ReturnItemQuantity(item, myDialog.CratesQuantity)

                    ElseIf item.StockTypeID = clsStockItem.eStockType.MixedPallet Then
                        If myDialog.PaletteQuantity = 0 Then
                            Continue For
                        End If
                        ReturnItemQuantity(item, myDialog.PaletteQuantity)
                    End If
                Next

                batch.PrintLabel(0, True)

            End If

        Catch SQLex As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionIn ReturnProduct SqlException", eErrorLevel.high, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn ReturnProduct", eErrorLevel.high, "", False)
        End Try

        Hourglass(False)
    End Sub

    ''' <summary>
    ''' Inserts a return movement stamped with the server's current time and the current user, then
    ''' sets the item's batch back to not closed. It returns 0 on success. Only SqlException is
    ''' caught here, so other errors reach ReturnProduct's handler.
    ''' </summary>
    Public Function ReturnItemQuantity(ByVal item As clsStockItem, ByVal quantity As String) As Integer
        Dim strSQL As String = "INSERT INTO PM_StockBatchMovements (MovementSource, MovementDate, StockItemID, Quantity, NetWeight, UserID) " & _
                "VALUES (14, GETDATE(), @StockItemID, @Quantity, @NetWeight, @UserID)"
        Try
            Dim cmd As New SqlCommand(strSQL, PMdb.cnn)
            With cmd
                .Parameters.AddWithValue("@StockItemID", item.StockItemID)
                .Parameters.AddWithValue("@Quantity", CDbl(quantity))
                ' Types below Units are weighed stock, so the returned quantity is also their net
                ' weight. For example, "12.5" gives a Quantity and a NetWeight of 12.5. Other
                ' types get a null NetWeight.
                If item.StockTypeID < clsStockItem.eStockType.Units Then
                    .Parameters.AddWithValue("@NetWeight", CDbl(quantity))

                Else
                    .Parameters.AddWithValue("@NetWeight", DBNull.Value)
                End If
                .Parameters.AddWithValue("@UserID", gUserID)
                .ExecuteNonQuery()
            End With

            ' Reopening the batch lets it be picked and booked into production again after the
            ' return.
            strSQL = "UPDATE PM_StockBatch SET Closed = 0 WHERE (StockBatchID = @StockBatchID)"
            cmd = New SqlCommand(strSQL, PMdb.cnn)
            cmd.Parameters.AddWithValue("@StockBatchID", item.StockBatchID)
            cmd.ExecuteNonQuery()
            ' The return value is always 0 when both commands succeed.
            Return 0

        Catch SQLex As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionIn ReturnItemQuantity SqlException", eErrorLevel.high, "", False)
        End Try
    End Function
#End Region

#Region "FlexUnits"
    ''' <summary>
    ''' Scales the other rows to match an edit. The ratio is the new value divided by the row's
    ''' original quantity in the next column. It is also called directly by GetStockBatchDetails for
    ''' allocated kg rows.
    ''' </summary>
    Private Sub flexUnits_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexUnits.AfterEdit
        Try
            With Me.flexUnits
                Dim blnAutoCalc As Boolean = False
                ' For example, editing a 40-box row to 10 gives a ratio of 0.25.
                Dim PopulateValue As Single = Val(.GetData(e.Row, e.Col)) / Val(.GetData(e.Row, e.Col + 1))

                'Auto populate kilos or boxes
                If IsNull(.GetData(e.Row, 0)) Then
                    ' A row without a stock item ID, such as the gross-weight row, always scales
                    ' the others. Item rows scale the others only when auto-calc is checked.
                    blnAutoCalc = True
                Else
                    blnAutoCalc = chkAutoCalcStock.Checked
                End If
                ' A ratio of 0 or less, for example from entering 0, leaves the other rows
                ' untouched.
                If PopulateValue > 0 And blnAutoCalc Then
                    For RowID As Integer = 1 To .Rows.Count - 1
                        If RowID <> e.Row Then
                            ' The edited row itself is never rewritten.
                            Select Case .GetData(RowID, 1) 'Stock type
                                Case Is <= clsStockItem.eStockType.MixedBox
                                    ' Weighed types keep two decimals. With a ratio of 0.25, a 500
                                    ' kg row becomes 125.00.
                                    .SetData(RowID, e.Col, Math.Round(.GetData(RowID, e.Col + 1) * PopulateValue, 2))
                                Case Is = Nothing
                                Case Else
                                    ' Counted types are rounded up to whole units. With a ratio of
                                    ' 0.25, 7 units become Ceiling(1.75) = 2.
                                    .SetData(RowID, e.Col, Math.Ceiling(.GetData(RowID, e.Col + 1) * PopulateValue))
                            End Select
                        End If
                    Next
                End If

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn flexUnits_AfterEdit", eErrorLevel.med, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects input that is not numeric or exceeds the original quantity held in the next column.
    ''' With an original of 40, entering 45 is refused and 40 is accepted.
    ''' </summary>
    Private Sub flexUnits_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexUnits.ValidateEdit
        Try
            With Me.flexUnits
                If IsNumeric(.Editor.Text) = False Then
                    MsgBox(myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MyApp)
                    e.Cancel = True
                ElseIf CDbl(.Editor.Text) > .GetData(e.Row, e.Col + 1) Then
                    MsgBox(myCaptions.ReadCaption("MSG_0039"), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, MyApp)
                    e.Cancel = True
                End If
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn flexUnits_ValidateEdit", eErrorLevel.med, "", False)
        End Try
    End Sub
#End Region

#Region "PreviousGrid"

    ''' <summary>
    ''' Rebuilds flexInfo from QRY_Production_PreviousIntake. Columns are named after the returned
    ''' fields, with captions from ReadDBCaption, and the code expects fields named StockBatchID,
    ''' StockItemID and Barcode.
    ''' </summary>
    Private Sub FillPreviousGrid()

        Dim dr As SqlDataReader = Nothing
        btnDelete.Enabled = False
        btnReturnProduct.Enabled = False
        Try
            Hourglass(True)

            Dim cmd As New SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Production_PreviousIntake"
                .Parameters.AddWithValue("@LocationID", cboLocation.ID)
                ' The job parameter is passed only for a real job, so the ID-0 entry lists intake
                ' for the location alone.
                If cboProductionJob.ID > 0 Then
                    .Parameters.AddWithValue("@ProductionJobID", cboProductionJob.ID)
                End If
            End With
            dr = cmd.ExecuteReader

            With Me.flexInfo
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The column count follows the result set, so extra query fields appear as extra
                ' columns.
                .Cols.Count = dr.FieldCount
                Dim row As C1.Win.C1FlexGrid.Row = .Rows.Add
                For ColID As Integer = 0 To dr.FieldCount - 1
                    row(ColID) = SystemGlobals.myCaptions.ReadDBCaption(dr.GetName(ColID))
                    ' Naming the columns lets the hiding below, ReturnProduct and btnDelete_Click
                    ' find fields by name.
                    .Cols(ColID).Name = dr.GetName(ColID)
                Next
                .Cols("StockBatchID").Visible = False
                .Cols("StockItemID").Visible = False
                .Rows.Fixed = 1
                ' Column 0 holds the production input ID, which btnDelete_Click reads from the
                ' selected row.
                .Cols(0).Visible = False
                If dr.HasRows Then
                    Do While dr.Read
                        row = .Rows.Add
                        For ColID As Integer = 0 To dr.FieldCount - 1
                            row(ColID) = dr(ColID)
                        Next
                    Loop
                End If
                ' Sizes every column to its content, with 2 extra pixels of space.
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With


        Catch SQLex As System.Data.SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionIn FillPreviousGrid SqlException", eErrorLevel.med, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn FillPreviousGrid", eErrorLevel.low, "", False)
        Finally
            If dr Is Nothing = False Then
                If dr.IsClosed = False Then dr.Close()
            End If
            flexInfo.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Delete and return are allowed only while a data row below the header is current.
    ''' </summary>
    Private Sub flexInfo_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles flexInfo.SelChange
        btnDelete.Enabled = flexInfo.Row > 0
        btnReturnProduct.Enabled = flexInfo.Row > 0
    End Sub

    ''' <summary>
    ''' Removes the selected intake through UP_RemoveIntoProduction after a Yes/No confirmation that
    ''' defaults to No. The local intStockBatchID hides the form field, so the current batch
    ''' selection is left unchanged.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim intStockBatchID As Integer
        Dim intProductionInputID As Integer
        Dim cmd As SqlCommand

        ' The delete permission is checked before anything else, and a refusal returns without
        ' touching the grid.
        If Not HasPermission(ePermissionType.AllowDelete_Production, True) Then Exit Sub

        Try
            With flexInfo
                If .Row > 0 Then
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' Looks the batch up by the row's barcode. Appending "" turns an empty
                        ' cell into an empty string, and single quotes are doubled for the N''
                        ' literal, so O'B becomes O''B.
                        intStockBatchID = PMdb.DLookup("StockBatchID", "PM_StockBatch", "Barcode=N'" & Replace(.Cols("Barcode")(.Row) & "", "'", "''") & "'")
                        ' The production input ID comes from the hidden column 0.
                        intProductionInputID = .GetData(.Row, 0)

                        cmd = New SqlCommand
                        With cmd
                            .Connection = PMdb.cnn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "UP_RemoveIntoProduction"
                            .Parameters.AddWithValue("@StockBatchID", intStockBatchID)
                            .Parameters.AddWithValue("@ProductionInputID", intProductionInputID)
                            .ExecuteNonQuery()
                        End With

                        Call FillPreviousGrid()
                    End If
                End If
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionIn btnDelete_Click", eErrorLevel.med, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returning product requires the same permission as deleting intake.
    ''' </summary>
    Private Sub btnReturnProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReturnProduct.Click
        If HasPermission(ePermissionType.AllowDelete_Production, True) Then
            ReturnProduct()
        End If
    End Sub


#End Region

#Region "Allocation 'All stock rad checked' "
    ''' <summary>
    ''' Handles both radio buttons, so each switch runs once for the button being unchecked and once
    ''' for the one being checked. A checked button turns red, and the stock list is reloaded for
    ''' the new mode.
    ''' </summary>
    Private Sub rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radAllocated.CheckedChanged, radAllStock.CheckedChanged
        Dim rad As RadioButton = sender
        If rad.Checked Then
            rad.ForeColor = Color.Red
        Else
            rad.ForeColor = SystemColors.ControlText
        End If
        FillStockItemCombo()
    End Sub
#End Region

End Class
