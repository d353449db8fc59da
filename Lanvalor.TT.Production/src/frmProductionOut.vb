' Records what a production line has produced. The operator picks a location and line, the form
' loads the line's current job, the operator weighs or counts the finished units, and each output
' is written as a row in PM_ProductionJobOutput with a barcode and, when stock control is
' installed, a stock batch. Choosing a location fills the line and store lists, and choosing a
' line runs GetCurrentJob, which sets the job buttons, the quantity mode, the unit type and the
' sales order and stock code lists. The unit and pallet weight fields feed
' AutoCalculateGrossWeight and UpdateNetWeight, which call each other through the text boxes'
' change events. The job's production line record ID is kept in txtJobInfo.Tag, and every status
' update, quantity check and job-dependent list query uses it as its key.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.StockControl
Public Class frmProductionOut

    ''' <summary>
    ''' Read once at load from the application config and passed to clsBarcode each time an output
    ''' is accepted.
    ''' </summary>
    Private BarcodeEngine As eBarcodeEngine
    ''' <summary>
    ''' DefaultWeight of the selected unit type, or 0 when nothing is selected. UpdateNetWeight
    ''' subtracts it once per unit, and the gross weight formulas add it once per unit.
    ''' </summary>
    Private sngUnitWeight As Single = 0
    ''' <summary>
    ''' DefaultWeight of the selected pallet type, or 0 when nothing is selected. Each weight
    ''' formula counts it once per output, not once per unit.
    ''' </summary>
    Private sngPalletWeight As Single = 0
    ''' <summary>
    ''' ID of the line's current job, or 0 when GetCurrentJob found none. It is written into every
    ''' output row, and btnAccept is only enabled by GetCurrentJob when the job is in the started
    ''' status.
    ''' </summary>
    Private ProductionJobID As Integer = 0
    ''' <summary>
    ''' 2 means items-per-unit mode, which shows the item count box. GetCurrentJob and
    ''' cboStockCode_SelectedIndexChanged turn a 0 read from the database into 1, so the field stays
    ''' 0 only until the first job or stock code is read. It selects the formula in
    ''' AutoCalculateGrossWeight and decides whether ValidateData rejects zero weights.
    ''' </summary>
    Private intQuantityType As Integer
    ''' <summary>
    ''' Set only after a push-style scale port has been configured by the gross weight link.
    ''' COMScales_DataReceived ignores incoming data while this is False and clears the flag after
    ''' the first positive reading.
    ''' </summary>
    Private blnMonitorCOMPort As Boolean = False
    ''' <summary>
    ''' Scale type cached at load. COMScales_DataReceived branches on this cached value, while the
    ''' link handler rereads the ScalesType setting on every click.
    ''' </summary>
    Private iScales As Integer

    Private Sub frmProductionOut_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Dim lngQuantity As Integer

            SystemFunctions.Hourglass(True)
            AppGlobals.InitialiseModule()

            ' A missing setting becomes 0. That matches no case in lnkGrossWeight_LinkClicked, so
            ' clicking the link simply writes 0 into the gross weight box.
            iScales = SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ScalesType"), 0)

            ' Assigned into the settings object, so later reads of ScalesCOMPort by the
            ' synchronous scale readers get COM1 instead of Nothing.
            If SystemGlobals.mySettings.OptionValue("ScalesCOMPort") = Nothing Then
                SystemGlobals.mySettings.OptionValue("ScalesCOMPort") = "COM1"
            End If

            BarcodeEngine = AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.BarcodeEngine)

            GridFunctions.FormatGrid(flexInfo, False, False, True)
            ' Must run before FillLocationCombo. Selecting a location leads into GetCurrentJob,
            ' which searches cboUnitType.Items for the job's unit type, so that list has to be
            ' filled already.
            FillUnitCombos()
            ' Selecting the saved location inside FillLocationCombo raises
            ' cboLocation.SelectedIndexChanged, which fills the line and store lists and loads the
            ' current job before Load continues.
            FillLocationCombo()

            ' This runs after the location change above may have set Accept from the job status,
            ' and also requires the screen add permission.
            btnAccept.Enabled = btnAccept.Enabled AndAlso UserGlobals.blnScreenAdd

            ' A value of 1 allows only return outputs. Final is disabled, and checking Return
            ' shows the stock code list through rad_CheckedChanged. GetCurrentJob only re-checks
            ' Final while it is enabled, so this choice persists.
            lngQuantity = AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.ProductionOutputQuantityType)
            If lngQuantity = 1 Then
                radFinal.Enabled = False
                radReturn.Checked = True
            End If
        Catch ex As Exception
            ' Errors are only logged, and the form still opens with whatever lists were filled
            ' before the failure.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut_Load")
        Finally
            SystemFunctions.Hourglass(False)
        End Try

    End Sub
    ''' <summary>
    ''' Lists every location by name and preselects the one stored in the ProductionLocationID
    ''' setting, which FillLineCombo writes back on each location change, so the form reopens on the
    ''' last used location. With no match nothing is selected, and the line and store lists stay
    ''' empty until the user picks one.
    ''' </summary>
    Private Sub FillLocationCombo()
        'populate the Location combo
        Dim strSQL As String = "SELECT LocationID, LocationName FROM VW_Location ORDER BY LocationName"
        Dim sdrLocation As SqlClient.SqlDataReader = Nothing

        Try
            Dim cmdLocation As New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
            sdrLocation = cmdLocation.ExecuteReader
            Dim myItem As RentaRio.FlatComboBoxItem
            Dim setItem As RentaRio.FlatComboBoxItem = Nothing
            Dim lngLocationID As Integer = SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ProductionLocationID"), 0)

            With cboLocation
                .BeginUpdate()
                .Items.Clear()

                While sdrLocation.Read
                    ' Column 1 is the display name and column 0 the location ID carried as the
                    ' item's ID.
                    myItem = New RentaRio.FlatComboBoxItem(sdrLocation(1), , , , sdrLocation(0))
                    .Items.Add(myItem)
                    If lngLocationID = myItem.ID Then setItem = myItem
                End While
                ' The reader is closed before the selection is made because the selection handler
                ' runs further commands on the same connection, and a SqlConnection without
                ' multiple active result sets allows only one open reader.
                sdrLocation.Close()

                If Not setItem Is Nothing Then .SelectedItem = setItem
                .EndUpdate()
            End With

        Catch ex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillLocationCombo SqlException")
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillLocationCombo")
        Finally
            If Not sdrLocation Is Nothing Then
                If Not sdrLocation.IsClosed Then sdrLocation.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the chosen location, then lists the production lines belonging to it, and finally
    ''' makes sure the current job panel is refreshed for the result.
    ''' </summary>
    Private Sub FillLineCombo()
        'populate the Production Line combo
        Dim sdrLine As SqlClient.SqlDataReader = Nothing

        Try
            ' Persists the choice so FillLocationCombo reselects it the next time the form opens.
            If Not cboLocation.SelectedIndex = -1 Then
                SystemGlobals.mySettings.OptionValue("ProductionLocationID") = cboLocation.ID
            End If

            ' Picks rows flagged ProductionLine = 1 that are either direct children of the
            ' location or have it as their top-level location. AND binds tighter than OR, so these
            ' are two separate alternatives.
            Dim strSQL = "SELECT * FROM VW_Location INNER JOIN " & _
                        "FNC_GetTopLocationID() FNC_GetTopLocationID ON " & _
                        "VW_Location.LocationID = FNC_GetTopLocationID.LocationID WHERE " & _
                        "(VW_Location.ProductionLine = 1) AND (VW_Location.ParentLocationID = @LocationID) OR " & _
                        "(VW_Location.ProductionLine = 1) AND (FNC_GetTopLocationID.TopLocationID = @LocationID) " & _
                        "ORDER BY LocationName"
            Dim cmdLine As New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
            ' One parameter value serves both @LocationID references in the query.
            cmdLine.Parameters.AddWithValue("@LocationID", cboLocation.ID)
            sdrLine = cmdLine.ExecuteReader
            SystemFunctions.ClearCombo(cboLine, True)
            Dim myItem As RentaRio.FlatComboBoxItem
            With cboLine
                .BeginUpdate()

                Do While sdrLine.Read
                    myItem = New RentaRio.FlatComboBoxItem(sdrLine("LocationName"), , , , sdrLine("LocationID"))
                    .Items.Add(myItem)
                Loop
                ' Closed before selecting an item, because the selection runs GetCurrentJob, which
                ' opens its own reader on the same connection.
                sdrLine.Close()

                ' With exactly one line, selecting it raises cboLine.SelectedIndexChanged, which
                ' loads the job. With zero or several lines nothing is selected, so GetCurrentJob
                ' is called directly to reset the job panel instead of leaving the previous line's
                ' job on screen.
                If .Items.Count = 1 Then .SelectedIndex = 0 Else GetCurrentJob()
                .EndUpdate()
            End With

        Catch ex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillLineCombo SqlException")
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillLineCombo")
        Finally
            If Not sdrLine Is Nothing Then
                If Not sdrLine.IsClosed Then sdrLine.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' The store list also depends on the location, so it is rebuilt after the lines and the job.
    ''' </summary>
    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        FillLineCombo()
        FillStoreCombo()
    End Sub
    Private Sub ctrl_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        cboLocation.GotFocus, _
        cboLine.GotFocus, _
        cboUnitType.GotFocus, _
        cboStore.GotFocus, _
        cboSalesOrder.GotFocus, _
        cboStockCode.GotFocus, _
        cboPalletType.GotFocus, _
        txtQuantity.GotFocus, _
        txtItemCount.GotFocus, _
        txtGrossWeight.GotFocus, _
        txtNetWeight.GotFocus, _
        txtItemRef.GotFocus
        ' The sender is used late-bound, so any control listed in Handles must expose BackColor.
        ' Text boxes also get their contents selected so a new value overwrites the old one.
        sender.BackColor = Color.Yellow
        If TypeOf sender Is TextBox Then
            With CType(sender, TextBox)
                .SelectAll()
            End With
        End If
    End Sub
    Private Sub ctrl_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        cboLocation.LostFocus, _
        cboLine.LostFocus, _
        cboUnitType.LostFocus, _
        cboStore.LostFocus, _
        cboSalesOrder.LostFocus, _
        cboStockCode.LostFocus, _
        cboPalletType.LostFocus, _
        txtQuantity.LostFocus, _
        txtItemCount.LostFocus, _
        txtGrossWeight.LostFocus, _
        txtNetWeight.LostFocus, _
        txtItemRef.LostFocus
        ' Undoes the yellow highlight applied in ctrl_GotFocus.
        sender.BackColor = SystemColors.Window
    End Sub
    Private Sub cboLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLine.SelectedIndexChanged
        GetCurrentJob()
    End Sub
    ''' <summary>
    ''' Loads the current job for the selected line and sets up the screen from it: the job text and
    ''' colour, the Start/Pause/Stop/Accept buttons, the quantity mode, the unit type, the info
    ''' grid, the gross weight and, in Finally, the sales order and stock code lists.
    ''' </summary>
    Private Sub GetCurrentJob()

        Dim sdrJob As SqlClient.SqlDataReader = Nothing
        Dim str As String
        Dim myItem As RentaRio.FlatComboBoxItem = Nothing

        Try
            ' Resetting first means a failure or a line with no job leaves the form with no job ID
            ' and Accept disabled.
            txtJobInfo.Tag = 0
            ProductionJobID = 0
            btnAccept.Enabled = False

            Dim cmdJob As New SqlClient.SqlCommand
            With cmdJob
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ProductionJob_LineCurrent"
                .Parameters.AddWithValue("@ProductionLine", cboLine.ID)

                sdrJob = .ExecuteReader
            End With

            ' Only the first row returned by the procedure is used.
            If sdrJob.Read Then

                ' This production line record ID, not the location ID, is the key that Start,
                ' Pause, Stop, the quantity checks and the info, sales order and stock code
                ' queries all use.
                txtJobInfo.Tag = sdrJob("ProductionLineID")
                ProductionJobID = sdrJob("ProductionJobID")
                ' Shared global that becomes the stock code of Final outputs and drives the weight
                ' lookup in AutoCalculateGrossWeight.
                SystemGlobals.gStockCodeID = sdrJob("StockCodeID")

                txtJobInfo.Text = sdrJob("JobRef") & " - " & sdrJob("Description") & _
                    " (" & SystemGlobals.myCaptions.ReadCaption(sdrJob("ResourceID")) & ")"

                ' A status other than 2, 3 or 4 leaves Start, Pause and Stop as they were. Accept
                ' stays disabled because it was turned off above.
                Select Case sdrJob("ProductionStatusID")
                    Case 2
                        'job started
                        btnStart.Enabled = False
                        btnPause.Enabled = True
                        btnStop.Enabled = True
                        btnAccept.Enabled = True
                    Case 3, 4
                        'job paused, pallets complete or line blocked
                        btnStart.Enabled = True
                        btnPause.Enabled = False
                        btnStop.Enabled = True
                End Select

                ' The status is shifted down by one before the colour lookup. For example, status
                ' 2 uses colour index 1.
                txtJobInfo.BackColor = SystemFunctions.QAScoreColour(sdrJob("ProductionStatusID") - 1)

                intQuantityType = SystemFunctions.NullToZero(sdrJob("QuantityType"), 0)
                Select Case intQuantityType
                    Case 2
                        ' nr of items per unit
                        txtItemCount.Tag = sdrJob("QuantityPerUnit")
                        ' Tag holds the job's default items per unit. The text is only overwritten
                        ' when that default is positive, so a count the operator typed survives
                        ' when the job has none.
                        If SystemFunctions.NullToZero(txtItemCount.Tag, 0) > 0 Then txtItemCount.Text = txtItemCount.Tag
                        txtItemCount.Visible = True
                        lblItemCount.Visible = True
                    Case Else
                        'no extra fields
                        If intQuantityType = 0 Then intQuantityType = 1
                        txtItemCount.Tag = Nothing
                        txtItemCount.Visible = False
                        lblItemCount.Visible = False
                End Select

                ' Only the matching entry is remembered here. It is selected after the reader is
                ' closed, because that selection runs the unit type handler, which issues its own
                ' lookups.
                If Not SystemFunctions.IsNull(sdrJob("UnitStockCodeID")) Then
                    For Each unitItem As RentaRio.FlatComboBoxItem In cboUnitType.Items
                        If unitItem.ID = sdrJob("UnitStockCodeID") Then
                            myItem = unitItem
                            Exit For
                        End If
                    Next
                End If
            Else
                ' No job on the line. Start stays enabled so the operator can open the job
                ' selection dialog.
                txtJobInfo.BackColor = SystemColors.Control
                If cboLine.ID = 0 Then
                    ' The branch relies on cboLine.ID being 0 when the location has no lines.
                    txtJobInfo.Text = SystemGlobals.myCaptions.ReadCaption(149) 'no lines at this location
                Else
                    txtJobInfo.Text = SystemGlobals.myCaptions.ReadCaption(150) 'no job available
                End If
                btnStart.Enabled = True
                btnPause.Enabled = False
                btnStop.Enabled = False
            End If

            sdrJob.Close()

            FillInfoGrid()
            ' Selecting the job's unit type sets sngUnitWeight and the default quantity through
            ' cboUnitType_SelectedIndexChanged before the gross weight is recalculated below.
            If Not myItem Is Nothing Then cboUnitType.SelectedItem = myItem

            ' Recomputes gross weight from the job's stock code, but only when the
            ' ProductionAutoCalcWeight setting is on.
            AutoCalculateGrossWeight(True)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut GetCurrentJob", eErrorLevel.Medium)
        Finally
            If Not sdrJob Is Nothing Then
                If Not sdrJob.IsClosed Then sdrJob.Close()
            End If

            ' Placed in Finally so it runs even after an error. The form returns to Final whenever
            ' Final is allowed, which also hides the stock code list through rad_CheckedChanged.
            If radFinal.Enabled = True Then radFinal.Checked = True

            ' Both lists are keyed on the line record in Tag. With 0 they are cleared and not
            ' queried.
            FillSalesOrderCombo(SystemFunctions.NullToZero(txtJobInfo.Tag, 0))
            FillStockCodeCombo(SystemFunctions.NullToZero(txtJobInfo.Tag, 0))
        End Try
    End Sub

    ''' <summary>
    ''' With no current job, opens the job selection dialog for the line. Otherwise it restarts the
    ''' current job in place. Either way the screen is then reloaded through GetCurrentJob.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        ' Tag is 0 whenever GetCurrentJob found no job, and a new job is only picked up after the
        ' dialog returns OK.
        If txtJobInfo.Tag = 0 Then
            Dim frmSelectJob As New frmProductionJobSelect
            frmSelectJob.ProductionLineID = cboLine.ID
            If frmSelectJob.ShowDialog = Windows.Forms.DialogResult.OK Then
                GetCurrentJob()
            End If
        Else
            ' update job statuses and get current job for the line
            Dim cols As Lanvalor.TT.Common.clsColumnList = New Lanvalor.TT.Common.clsColumnList("PM_ProductionJobLine")
            With cols
                ' Clearing FinishTime and setting status 2 puts the job line back into the state
                ' GetCurrentJob treats as started, which re-enables Pause, Stop and Accept.
                .AddFieldValue("FinishTime", System.DBNull.Value)
                .AddFieldValue("Status", 2)
                .ExecuteUpdate(SystemGlobals.PMdb.cnn, "ProductionLineID = " & SystemFunctions.NullToZero(txtJobInfo.Tag, 0), True)
            End With

            GetCurrentJob()
        End If
    End Sub
    ''' <summary>
    ''' Sets the line's status to 3 with FinishTime set to now, then reloads so the buttons match
    ''' the paused state.
    ''' </summary>
    Private Sub btnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPause.Click
        If Not UserGlobals.HasPermission(ePermissionType.Production, True) Then Exit Sub
        Try
            'pause the current job
            Dim cols As New Lanvalor.TT.Common.clsColumnList("PM_ProductionJobLine")
            With cols
                .AddFieldValue("FinishTime", Now)
                .AddFieldValue("Status", 3)
                .ExecuteUpdate(SystemGlobals.PMdb.cnn, "ProductionLineID = " & SystemFunctions.NullToZero(txtJobInfo.Tag, 0), True)
            End With

            GetCurrentJob()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut btnPause_Click", eErrorLevel.Medium)
        End Try
    End Sub
    ''' <summary>
    ''' Stops the current job. Confirming MSG_0053 writes status 5, but only after the batch
    ''' quantity checks pass. Declining writes status 4 with no checks. Either way FinishTime is set
    ''' to now and the close procedure runs.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        If Not UserGlobals.HasPermission(ePermissionType.Production, True) Then Exit Sub
        Try

            Dim cols As New Lanvalor.TT.Common.clsColumnList("PM_ProductionJobLine")
            With cols
                .AddFieldValue("FinishTime", Now)
                If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0053"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                    Dim blnBatch As Boolean = False
                    ' Batch rules apply when either the location or the line itself is flagged
                    ' BatchProduction.
                    If SystemGlobals.PMdb.DLookup("BatchProduction", "PM_Location", "LocationID=" & cboLocation.ID) Then
                        blnBatch = True
                    Else
                        If SystemGlobals.PMdb.DLookup("BatchProduction", "PM_Location", "LocationID=" & cboLine.ID) Then
                            blnBatch = True
                        End If
                    End If

                    Dim blnVisible As Boolean = False
                    ' When OutputFinalClosesLine is 1, the missing-quantity checks below become
                    ' Yes/No prompts that default to No, instead of hard stops.
                    If SystemFunctions.NullToZero(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.OutputFinalClosesLine), 0) = 1 Then blnVisible = True

                    If blnBatch Then
                        ' Dont close until return and final quantities are present (unless location dictates otherwise )
                        Dim cmdJob As New SqlClient.SqlCommand

                        With cmdJob
                            .Connection = SystemGlobals.PMdb.cnn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "QRY_ProductionJob_Quantity"
                            .Parameters.AddWithValue("@ProductionLineID", SystemFunctions.NullToZero(txtJobInfo.Tag, 0))
                        End With

                        Dim dt As DataTable = SystemFunctions.OpenDataTable(cmdJob)
                        ' Row 0 is read directly. An empty result throws, the Catch logs it, and
                        ' no status is written.
                        Dim dr As DataRow = dt.Rows(0)

                        ' No input quantity recorded for the job line yet.
                        If SystemFunctions.NullToZero(dr("QuantityIn"), 0) = 0 Then
                            If Not blnVisible Then
                                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0066"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                                ' Leaving here exits before ExecuteUpdate, so the job's status and
                                ' FinishTime stay unchanged.
                                Exit Sub
                            Else
                                If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0137"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub
                            End If
                        End If

                        ' No output quantity recorded on the line yet.
                        If SystemFunctions.NullToZero(dr("QuantityOutLine"), 0) = 0 Then
                            If Not blnVisible Then
                                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0070"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                                Exit Sub
                            Else
                                If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0138"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Sub
                            End If
                        End If

                    End If
                    .AddFieldValue("Status", 5)
                Else
                    .AddFieldValue("Status", 4)
                End If
                ' Writes FinishTime and whichever status was chosen above to the line's
                ' PM_ProductionJobLine row.
                .ExecuteUpdate(SystemGlobals.PMdb.cnn, "ProductionLineID = " & SystemFunctions.NullToZero(txtJobInfo.Tag, 0), True)
            End With

            Dim cmdClose As New SqlClient.SqlCommand
            With cmdClose
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' Runs with no parameters after every stop, whichever status was written.
                .CommandText = "UP_ProductionJobStatusClosed"
                .ExecuteNonQuery()
            End With


            GetCurrentJob()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut btnStop_Click", eErrorLevel.Medium)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the unit type list (stock type 10) and the pallet type list (stock type 11) from
    ''' VW_StockCode. Each list starts with a default entry and preselects the row flagged
    ''' IntakeDefault.
    ''' </summary>
    Private Sub FillUnitCombos()
        'populate the Unit Type combo
        Dim strSQL As String
        Dim sdrStock As SqlClient.SqlDataReader = Nothing

        Try
            SystemFunctions.Hourglass(True)
            strSQL = "SELECT * FROM VW_StockCode WHERE (StockTypeID = 10) ORDER BY DisplayText"
            Dim cmdStock As New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
            sdrStock = cmdStock.ExecuteReader
            Dim myItem As RentaRio.FlatComboBoxItem
            Dim setItem As RentaRio.FlatComboBoxItem = Nothing

            With cboUnitType
                .BeginUpdate()
                .Items.Clear()
                ' Placeholder entry with ID 0 at index 0. btnAccept only stores a unit or pallet
                ' when SelectedIndex > 0, so the placeholder is never written.
                .Items.Add(New RentaRio.FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(CStr(eCaptionList.Default)), , , , 0))

                While sdrStock.Read
                    myItem = New RentaRio.FlatComboBoxItem(sdrStock("DisplayText"), , , , sdrStock("StockCodeID"))
                    .Items.Add(myItem)
                    ' If several rows are flagged IntakeDefault, the last one read wins.
                    If sdrStock("IntakeDefault") = True Then setItem = myItem
                End While
                sdrStock.Close()

                If Not setItem Is Nothing Then
                    ' Selecting an entry raises the combo's SelectedIndexChanged, which loads
                    ' sngUnitWeight and resets the quantity box from the stock code's defaults.
                    .SelectedItem = setItem
                Else
                    .SelectedIndex = 0
                End If
                .EndUpdate()

            End With


            strSQL = "SELECT * FROM VW_StockCode WHERE (StockTypeID = 11) ORDER BY DisplayText"
            Dim cmdPallet As New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
            ' The same reader variable is reused once the first reader is closed, so Finally
            ' closes whichever reader is still open.
            sdrStock = cmdPallet.ExecuteReader
            ' Cleared so the unit list's default cannot be applied to the pallet list.
            setItem = Nothing

            With cboPalletType
                .BeginUpdate()
                .Items.Clear()
                .Items.Add(New RentaRio.FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(CStr(eCaptionList.Default)), , , , 0))

                While sdrStock.Read
                    myItem = New RentaRio.FlatComboBoxItem(sdrStock("StockCode") & " - " & sdrStock("Description"), , , , sdrStock("StockCodeID"))
                    .Items.Add(myItem)
                    If sdrStock("IntakeDefault") = True Then setItem = myItem
                End While
                sdrStock.Close()

                If Not setItem Is Nothing Then
                    ' As with units, this selection sets sngPalletWeight through
                    ' cboPalletType_SelectedIndexChanged.
                    .SelectedItem = setItem
                Else
                    .SelectedIndex = 0
                End If
                .EndUpdate()

            End With

        Catch ex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillUnitCombos SqlException")
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillUnitCombos")
        Finally
            If Not sdrStock Is Nothing Then
                If Not sdrStock.IsClosed Then sdrStock.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try
    End Sub
    Private Sub txtGrossWeight_StyleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtGrossWeight.StyleChanged
    End Sub
    ''' <summary>
    ''' Recalculates net weight whenever gross weight, quantity or item count changes, and is also
    ''' called directly by the unit and pallet handlers.
    ''' </summary>
    Private Sub UpdateNetWeight(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtGrossWeight.TextChanged, txtQuantity.TextChanged, txtItemCount.TextChanged

        Try
            ' Changing the gross box re-enters this handler with txtGrossWeight as sender, which
            ' skips this line. That is what stops the recalculation from looping.
            If sender IsNot txtGrossWeight Then AutoCalculateGrossWeight(True)

            Dim lngUnits As Integer = SystemFunctions.NullToZero(txtQuantity.Text, 0)
            Dim sngTotalWeight As Single = SystemFunctions.NullToZero(txtGrossWeight.Text, 0)
            Dim sngNetWeight As Single = 0

            If sngTotalWeight > 0 Then
                ' Example: gross 1000, 10 units of 2 kg each and a 25 kg pallet give 1000 - 20 -
                ' 25 = 955.
                sngNetWeight = sngTotalWeight - (lngUnits * sngUnitWeight) - sngPalletWeight
                ' Tare larger than the gross is clamped to 0. A gross weight of 0 or less also
                ' leaves net at 0.
                If sngNetWeight < 0 Then sngNetWeight = 0
            End If

            txtNetWeight.Text = sngNetWeight
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut UpdateNetWeight")
        End Try
    End Sub
    ''' <summary>
    ''' Takes the unit weight and default unit count from PM_StockCode for the chosen unit type.
    ''' With no selection only the weight is reset. Net and gross weights are then recomputed.
    ''' </summary>
    Private Sub cboUnitType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnitType.SelectedIndexChanged
        With cboUnitType
            If Not .SelectedIndex = -1 Then
                sngUnitWeight = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultWeight", "PM_StockCode", "StockCodeID = " & .ID()), 0)
                Dim intCount As Integer = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultCount", "PM_StockCode", "StockCodeID = " & .ID()), 0)
                ' Overwrites any quantity the operator typed. That text change runs
                ' UpdateNetWeight once more on its own.
                txtQuantity.Text = FormatNumber(intCount, 0)
            Else
                sngUnitWeight = 0
            End If
        End With
        UpdateNetWeight(sender, e)
    End Sub
    ''' <summary>
    ''' Takes the chosen pallet type's DefaultWeight, or 0 with no selection, and recomputes the
    ''' weights.
    ''' </summary>
    Private Sub cboPalletType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPalletType.SelectedIndexChanged
        With cboPalletType
            If Not .SelectedIndex = -1 Then
                sngPalletWeight = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultWeight", "PM_StockCode", "StockCodeID = " & .ID()), 0)
            Else
                sngPalletWeight = 0
            End If
        End With
        UpdateNetWeight(sender, e)
    End Sub
    ''' <summary>
    ''' Runs each rule in order and stops at the first failure, showing its caption and focusing the
    ''' control at fault. The batch rules may instead ask for confirmation. Returns True only when
    ''' every rule passes. Any exception is logged and returns False.
    ''' </summary>
    Private Function ValidateData() As Boolean
        ValidateData = False
        Dim blnBatch As Boolean
        Try
            'rule 1 - location must be selected
            If cboLocation.SelectedIndex = -1 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                cboLocation.Focus()
                Exit Function
            End If

            ' Checked before the line rule, and again for the line below. Either flag turns on the
            ' batch checks at the end.
            If SystemGlobals.PMdb.DLookup("BatchProduction", "PM_Location", "LocationID=" & cboLocation.ID) Then blnBatch = True

            'Rule 2 - Line must be selected
            If cboLine.SelectedIndex = -1 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                cboLine.Focus()
                Exit Function
            End If

            If SystemGlobals.PMdb.DLookup("BatchProduction", "PM_Location", "LocationID=" & cboLine.ID) Then blnBatch = True

            'Rule 3 - Stock Code Must be selected
            If radReturn.Checked = True Then
                If cboStockCode.SelectedIndex = -1 Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                    cboStockCode.Focus()
                    Exit Function
                End If
            End If

            'Rule 4 - Valid location for stock control modules
            If cboStore.ID() <= 0 And SystemGlobals.myModules.ModuleInstalled(eModule.StockControl) Then
                If SystemGlobals.PMdb.DLookup("StockLocation", "PM_Location", "LocationID=" & cboLocation.ID) = "False" Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0095"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                    cboLocation.Focus()
                    Exit Function
                End If
            End If

            'Rule 5 - something must be entered in the Quantity
            If SystemFunctions.NullToZero(txtQuantity.Text, 0) = 0 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                txtQuantity.Focus()
                Exit Function
            End If

            'Rule 6 - Check if Quantity per unit is correctly entered
            If txtItemCount.Visible Then
                If SystemFunctions.NullToZero(txtItemCount.Text, 0) = 0 Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                    txtItemCount.Focus()
                    Exit Function
                End If
            End If

            ' Tries one automatic gross weight before rejecting, ignoring the
            ' ProductionAutoCalcWeight setting because the argument is False.
            If SystemFunctions.NullToZero(txtGrossWeight.Text, 0) <= 0 Then AutoCalculateGrossWeight(False)

            ' Rule 7 - Weights must not be zero unless setting says otherwise
            If Not IsNumeric(txtGrossWeight.Text) Or (SystemFunctions.NullToZero(txtGrossWeight.Text, 0) <= 0 And Me.intQuantityType = 1) Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                txtGrossWeight.Focus()
                Exit Function
            End If

            If Not IsNumeric(txtNetWeight.Text) Or (SystemFunctions.NullToZero(txtNetWeight.Text, 0) <= 0 And Me.intQuantityType = 1) Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                txtNetWeight.Focus()
                Exit Function
            End If

            ' Compares this output with the job line's totals from QRY_ProductionJob_Quantity.
            ' Nothing entered so far is stored if a check fails or the operator answers No.
            If blnBatch Then
                ' Check for input quantities
                Dim cmdJob As New SqlClient.SqlCommand

                With cmdJob
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_ProductionJob_Quantity"
                    .Parameters.AddWithValue("@ProductionLineID", SystemFunctions.NullToZero(txtJobInfo.Tag, 0))
                End With

                Dim dt As DataTable = SystemFunctions.OpenDataTable(cmdJob)
                ' Row 0 is read directly. An empty result throws, which ends up as a False return.
                Dim dr As DataRow = dt.Rows(0)

                If SystemFunctions.NullToZero(dr("QuantityIn"), 0) = 0 Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0066"), MsgBoxStyle.Critical, AppGlobals.MyApp)
                    Exit Function
                End If

                If SystemFunctions.NullToZero(dr("QuantityInStockCode"), 0) = 0 Then
                    MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0131"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    Exit Function
                End If

                Dim decWeight As Single = 0
                ' When the net weight box is visible, decWeight starts as this output's net weight
                ' and is checked against the inputs.
                If txtNetWeight.Visible = True Then
                    'Check max capacity against weight
                    decWeight = SystemFunctions.NullToZero(txtNetWeight.Text, 0)
                    ' Example: 800 kg already output against 1000 kg of input stock code, plus 250
                    ' kg net, gives 1050 > 1000. The operator is asked to continue, with No as the
                    ' default.
                    If SystemFunctions.NullToZero(dr("TotalWeightOutLine"), 0) + decWeight > SystemFunctions.NullToZero(dr("QuantityInStockCode"), 0) Then
                        If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0132") & vbCrLf &
                                           "IN = " & FormatNumber(dr("QuantityInStockCode"), 0) & " Kgs / " &
                                           "OUT = " & FormatNumber(SystemFunctions.NullToZero(dr("TotalWeightOutLine"), 0), 0) & " Kgs", AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Function
                    End If
                    ' The same check against the job's total input, using the job's output so far.
                    If SystemFunctions.NullToZero(dr("QuantityOutJob"), 0) + decWeight > SystemFunctions.NullToZero(dr("QuantityIn"), 0) Then
                        If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0068") & vbCrLf &
                                           "IN = " & FormatNumber(dr("QuantityIn"), 0) & " Kgs / " &
                                           "OUT = " & FormatNumber(dr("QuantityOutJob"), 0) & " Kgs", AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxDefaultButton.Button2) = DialogResult.No Then Exit Function
                    End If

                End If

                ' In items-per-unit mode decWeight is replaced by the item total, e.g. 12 items ×
                ' 10 units = 120. Otherwise the net weight from above is kept and compared with
                ' the required quantity.
                If txtItemCount.Visible Then decWeight = SystemFunctions.NullToZero(txtItemCount.Text, 0) * SystemFunctions.NullToZero(txtQuantity.Text, 0)
                ' Example: 900 already output against 1000 required, plus 120, gives 1020 > 1000,
                ' so the operator must confirm.
                If SystemFunctions.NullToZero(dr("QuantityOutLine"), 0) + decWeight > SystemFunctions.NullToZero(dr("QuantityRequired"), 0) Then
                    If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0067"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Exit Function
                End If

            End If

            ValidateData = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut ValidateData")
        End Try

    End Function
    ''' <summary>
    ''' Reloads the job, which reapplies the job's unit type and recalculates the gross weight, then
    ''' zeroes both weights.
    ''' </summary>
    Private Sub ClearDetails()
        GetCurrentJob()
        ' This change runs UpdateNetWeight with txtGrossWeight as sender, so gross is not
        ' recalculated and net becomes 0.
        txtGrossWeight.Text = "0"
        txtNetWeight.Text = "0"
    End Sub
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ClearDetails()
        ' Runs after ClearDetails, so the unit and pallet selections return to their IntakeDefault
        ' entries, replacing the job's unit type.
        FillUnitCombos()
    End Sub
    ''' <summary>
    ''' Validates the entry, appends an output row, writes its barcode, books stock when stock
    ''' control is installed, shows the accept dialog and then clears the form. A validation failure
    ''' jumps straight to the hourglass reset.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        If Not UserGlobals.HasPermission(ePermissionType.ProductionOutput, True) Then Exit Sub
        Try
            SystemFunctions.Hourglass(True)
            If Not ValidateData() Then GoTo Exit_cmdAccept_Click
            Dim cols As New Lanvalor.TT.Common.clsColumnList("PM_ProductionJobOutput")
            Dim OutputID As Integer = 0

            With cols
                .AddFieldValue("ProductionJobID", ProductionJobID)

                ' The store only replaces the location when the store list is shown and a store is
                ' chosen.
                If Me.cboStore.Visible() And cboStore.ID() > 0 Then
                    .AddFieldValue("LocationID", cboStore.ID)
                Else
                    .AddFieldValue("LocationID", cboLocation.ID)
                End If

                .AddFieldValue("SourceLocationID", cboLine.ID)

                ' Return outputs book the stock code picked in the list as type 2. Final outputs
                ' book the job's stock code as type 1.
                If radReturn.Checked Then
                    .AddFieldValue("StockCodeID", cboStockCode.ID)
                    .AddFieldValue("OutputType", 2) ' Return
                Else
                    .AddFieldValue("StockCodeID", SystemGlobals.gStockCodeID)
                    .AddFieldValue("OutputType", 1) ' Final
                End If

                ' Stored as typed. ValidateData has already rejected a zero or non-numeric
                ' quantity.
                .AddFieldValue("UnitQuantity", txtQuantity.Text)

                If cboUnitType.SelectedIndex > 0 Then .AddFieldValue("UnitStockCodeID", cboUnitType.ID)

                ' In items-per-unit mode ItemCount holds the total items, e.g. 12 per unit × 10
                ' units = 120. Otherwise it holds the net weight.
                If txtItemCount.Visible Then
                    ' Number of items per unit
                    .AddFieldValue("ItemCount", SystemFunctions.NullToZero(txtItemCount.Text, 0) * SystemFunctions.NullToZero(txtQuantity.Text, 0))
                Else
                    ' Net weight only
                    .AddFieldValue("ItemCount", SystemFunctions.NullToZero(txtNetWeight.Text, 0))
                End If


                If cboPalletType.SelectedIndex > 0 Then .AddFieldValue("PalletStockCodeID", cboPalletType.ID)

                .AddFieldValue("GrossWeight", SystemFunctions.NullToZero(txtGrossWeight.Text, 0))
                .AddFieldValue("NetWeight", SystemFunctions.NullToZero(txtNetWeight.Text, 0))
                .AddFieldValue("ItemRef", SystemFunctions.ZeroLenToNull(txtItemRef.Text))
                .AddFieldValue("UserID", UserGlobals.gUserID)
                ' Inserts the row and returns its new ProductionOutputID. Everything below only
                ' runs when that ID is positive.
                OutputID = .ExecuteAppend(SystemGlobals.PMdb.cnn, "ProductionOutputID")

            End With

            If OutputID > 0 Then

                Dim barcodeNumber As String
                Dim colsBarcode = New clsColumnList("PM_ProductionJobOutput")
                Dim barcode As New clsBarcode(BarcodeEngine)

                ' The barcode is derived from the new output ID and written back to the same row.
                barcodeNumber = barcode.GenerateBarcode(eBarcodeType.LOGIZTIKO_JOB, OutputID)

                colsBarcode.AddFieldValue("Barcode", barcodeNumber, True)
                colsBarcode.ExecuteUpdate(SystemGlobals.PMdb.cnn, "ProductionOutputID=" & OutputID)
                colsBarcode = Nothing

                ' Without the stock control module the output is only recorded and its barcode
                ' set.
                If SystemGlobals.myModules.ModuleInstalled(eModule.StockControl) Then

                    Dim mBatch As New clsStockBatch
                    Dim mItem As clsStockItem

                    ' A new barcode creates a production batch from the output. An existing batch
                    ' instead gets the chosen unit and pallet stock codes added if they are
                    ' missing, and then a PR movement for every item.
                    If Not mBatch.BatchExists(barcodeNumber) Then
                        mBatch.CreateBatchProduction(OutputID)
                    Else
                        If cboUnitType.SelectedIndex > 0 Then
                            If Not mBatch.ItemExists(cboUnitType.ID) Then
                                mItem = New clsStockItem(mBatch.StockBatchID, cboUnitType.ID, 0)
                                mBatch.StockItems.Add(mItem)
                            End If
                        End If

                        If cboPalletType.SelectedIndex > 0 Then
                            If Not mBatch.ItemExists(cboPalletType.ID) Then
                                mItem = New clsStockItem(mBatch.StockBatchID, cboPalletType.ID, 0)
                                mBatch.StockItems.Add(mItem)
                            End If
                        End If

                        For Each mItem In mBatch.StockItems
                            mItem.AddMovement(eMovementSource.PR, OutputID)
                        Next

                    End If

                    ' Add Material data to the Output Batch
                    mBatch.AddSourceProductionData(OutputID)

                    ' The combo is hidden unless the line has open orders, and rad_CheckedChanged
                    ' hides it whenever Return is checked.
                    If Me.cboSalesOrder.Visible Then
                        ' Allocate to order
                        If (cboSalesOrder.ID > 0) And (radReturn.Checked = False) Then
                            'Sales Order has been selected and return combo is filled only
                            'when output process has ben chosen in outtake method
                            'therefore it should never be allocated
                            mBatch.PrimaryItem.AllocateToOrder(cboSalesOrder.ID, -1)
                        End If
                    End If
                End If


                ' Modal dialog for the new output ID. It is disposed once closed, before the form
                ' is cleared for the next entry.
                Dim frmAccept As New frmProductionAccept
                With frmAccept
                    .OutputID = OutputID
                    frmAccept.ShowDialog()
                End With
                frmAccept.Dispose()

                ClearDetails()

            End If


        Catch ex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut btnAccept_Click SqlException", eErrorLevel.High)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut btnAccept_Click", eErrorLevel.High)
        End Try

' Reached both by the GoTo on failed validation and by normal completion, so the hourglass is
' always turned off.
Exit_cmdAccept_Click:

        SystemFunctions.Hourglass(False)

    End Sub
    ''' <summary>
    ''' Opens the previous-output dialog for the selected location.
    ''' </summary>
    Private Sub btnReprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReprint.Click
        Dim frmPrevious As New frmPreviousOutput
        frmPrevious.CurrentLocationID = cboLocation.ID
        frmPrevious.ShowDialog()
    End Sub
    ''' <summary>
    ''' Shows the current line's information as a two-column grid: one row per column returned by
    ''' QRY_ProductionLineInfo, with its caption on the left and the first row's value on the right.
    ''' </summary>
    Private Sub FillInfoGrid()
        Dim sdrInfo As SqlClient.SqlDataReader = Nothing

        Try
            SystemFunctions.Hourglass(True)

            Dim cmdInfo As New SqlClient.SqlCommand

            With cmdInfo
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ProductionLineInfo"
                .Parameters.AddWithValue("@ProductionLineID", SystemFunctions.NullToZero(txtJobInfo.Tag, 0))
            End With

            sdrInfo = cmdInfo.ExecuteReader
            Dim i As Integer
            Dim myRow As C1.Win.C1FlexGrid.Row

            With flexInfo
                .Redraw = False
                .Clear()
                ' The grid gets one row per returned field, not per returned record.
                .Rows.Count = sdrInfo.FieldCount
                .Cols.Count = 2

                ' Captions are taken from the result's field names, so they are filled even when
                ' no rows come back.
                For i = 0 To sdrInfo.FieldCount - 1
                    myRow = .Rows(i)
                    myRow.Item(0) = SystemGlobals.myCaptions.ReadDBCaption(sdrInfo.GetName(i))
                Next

                ' With no rows the whole information group is hidden, and the value column stays
                ' empty.
                grpInfo.Visible = sdrInfo.HasRows

                If sdrInfo.HasRows Then
                    sdrInfo.Read()
                    For i = 0 To sdrInfo.FieldCount - 1
                        myRow = .Rows(i)
                        myRow.Item(1) = sdrInfo(i)
                    Next
                End If

                .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                ' Column 0 is made fixed so it acts as the row header.
                .Cols.Fixed = 1
                .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                ' Autosizing both columns comes last, after the text and alignment are set.
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With
            sdrInfo.Close()
        Catch ex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillInfoGrid SqlException", eErrorLevel.Medium)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillInfoGrid")
        Finally
            If Not sdrInfo Is Nothing Then
                If Not sdrInfo.IsClosed Then sdrInfo.Close()
            End If

            ' Redraw is turned back on in Finally, so an error cannot leave the grid frozen.
            flexInfo.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try

    End Sub
    ''' <summary>
    ''' Lists the sales orders available for the line and shows the combo only when there is at
    ''' least one. With no line ID it just clears and hides the combo.
    ''' </summary>
    Private Sub FillSalesOrderCombo(ByVal pProductionLineID As Integer)
        Dim sdrOrder As SqlClient.SqlDataReader = Nothing

        Try
            'Output does allow an order on the run
            cboSalesOrder.Items.Clear()
            cboSalesOrder.Text = ""
            ' Hidden before the query. Through cboSalesOrder_VisibleChanged this also hides the
            ' label.
            cboSalesOrder.Visible = False

            If pProductionLineID > 0 Then

                Dim cmdInfo As New SqlClient.SqlCommand

                With cmdInfo
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_ProductionAvailableOrders"
                    .Parameters.AddWithValue("@ProductionLineID", pProductionLineID)
                End With

                sdrOrder = cmdInfo.ExecuteReader

                With cboSalesOrder

                    .BeginUpdate()

                    If sdrOrder.HasRows Then
                        .Visible = True
                        Dim myItem As RentaRio.FlatComboBoxItem

                        Do While sdrOrder.Read
                            ' The item text joins customer, order reference and order date. The
                            ' order ID comes from the first result column.
                            myItem = New RentaRio.FlatComboBoxItem(sdrOrder("CustomerText") & ": " & sdrOrder("OrderRef") & " " & sdrOrder("OrderDate"), , , , sdrOrder(0))
                            .Items.Add(myItem)
                        Loop

                    End If
                    .EndUpdate()

                End With

                sdrOrder.Close()
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillSalesOrderCombo")
        Finally
            If Not sdrOrder Is Nothing Then
                If Not sdrOrder.IsClosed Then sdrOrder.Close()
            End If
        End Try
    End Sub

    Private Sub cboSalesOrder_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSalesOrder.VisibleChanged
        ' Keeps the label in step with every visibility change of the combo, wherever that change
        ' is made.
        lblOrder.Visible = cboSalesOrder.Visible
    End Sub
    ''' <summary>
    ''' Lists every stock location under the same top-level location as the selected location, and
    ''' preselects the selected location itself if it is one of them.
    ''' </summary>
    Private Sub FillStoreCombo()
        'populate the Store combo based on Selected - Job Line Location
        Dim strSQL As String
        Dim sdrStore As SqlClient.SqlDataReader = Nothing

        Try
            SystemFunctions.ClearCombo(cboStore, True)

            ' The first function instance finds the selected location's top-level location. The
            ' second joins every location sharing that top-level location, which is then filtered
            ' to StockLocation = 1.
            strSQL = "SELECT VW_Location.LocationID, " & _
                    "VW_Location.LocationName FROM " & _
                    "FNC_GetTopLocationID() FNC_GetTopLocationID_1 " & _
                    "INNER JOIN FNC_GetTopLocationID() FNC_GetTopLocationID " & _
                    "ON FNC_GetTopLocationID_1.TopLocationID = FNC_GetTopLocationID.TopLocationID " & _
                    "INNER JOIN VW_Location ON FNC_GetTopLocationID.LocationID = VW_Location.LocationID WHERE " & _
                    "(FNC_GetTopLocationID_1.LocationID = " & Me.cboLocation.ID & ") AND (VW_Location.StockLocation = 1) " & _
                    "ORDER BY VW_Location.LocationName"

            Dim cmdStore As New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
            sdrStore = cmdStore.ExecuteReader
            Dim myItem As RentaRio.FlatComboBoxItem

            With cboStore
                .BeginUpdate()

                While sdrStore.Read
                    myItem = New RentaRio.FlatComboBoxItem(sdrStore(1), , , , sdrStore(0))
                    .Items.Add(myItem)
                    ' Preselects only when the selected location is itself a stock location.
                    ' Otherwise no store is chosen, and btnAccept books to the location.
                    If myItem.ID = cboLocation.ID Then .SelectedItem = myItem
                End While

                ' A single store gives no real choice, so the combo and its label are shown only
                ' when there are two or more stores.
                If .Items.Count > 1 Then
                    .Visible = True
                    lblStore.Visible = True
                Else
                    .Visible = False
                    lblStore.Visible = False
                End If
                .EndUpdate()
                sdrStore.Close()
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillStoreCombo")
        Finally
            If Not sdrStore Is Nothing Then
                If Not sdrStore.IsClosed Then sdrStore.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both radio buttons. The checked one is shown in red, and the stock code list is
    ''' visible only for Return.
    ''' </summary>
    Private Sub rad_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radReturn.CheckedChanged, radFinal.CheckedChanged
        Dim myRad As RadioButton = CType(sender, RadioButton)
        If myRad.Checked Then
            myRad.ForeColor = Color.Red
        Else
            myRad.ForeColor = SystemColors.ControlText
        End If

        lblStockCode.Visible = radReturn.Checked
        cboStockCode.Visible = radReturn.Checked
        ' Return outputs are never allocated to an order, so the order list is hidden. Checking
        ' Final does not show it again until FillSalesOrderCombo runs.
        If radReturn.Checked Then cboSalesOrder.Visible = False
    End Sub

    ''' <summary>
    ''' Lists the source stock codes for the line from QRY_ProductionSourceStockCodes. These are the
    ''' codes a return can be booked against.
    ''' </summary>
    Private Sub FillStockCodeCombo(ByVal pProductionLineID As Integer)

        Dim sdrStockCode As SqlClient.SqlDataReader = Nothing

        Try

            SystemFunctions.ClearCombo(cboStockCode, True)

            ' A line ID of 0 leaves the list empty, which makes a return fail validation.
            If pProductionLineID > 0 Then

                Dim cmdInfo As New SqlClient.SqlCommand

                With cmdInfo
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_ProductionSourceStockCodes"
                    .Parameters.AddWithValue("@ProductionLineID", pProductionLineID)
                End With

                sdrStockCode = cmdInfo.ExecuteReader

                With cboStockCode

                    .BeginUpdate()

                    If sdrStockCode.HasRows Then
                        Dim myItem As RentaRio.FlatComboBoxItem

                        Do While sdrStockCode.Read
                            myItem = New RentaRio.FlatComboBoxItem(sdrStockCode("DisplayText"), , , , sdrStockCode("StockCodeID"))
                            .Items.Add(myItem)
                        Loop

                    End If
                    .EndUpdate()

                End With

                sdrStockCode.Close()
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut FillStockCodeCombo")
        Finally
            If Not sdrStockCode Is Nothing Then
                If Not sdrStockCode.IsClosed Then sdrStockCode.Close()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Fills txtGrossWeight from stock code defaults. With blnCheckConfig True it does nothing
    ''' unless ProductionAutoCalcWeight is on. ValidateData passes False to force the calculation.
    ''' </summary>
    Private Sub AutoCalculateGrossWeight(ByVal blnCheckConfig As Boolean)
        Try

            If blnCheckConfig Then
                If AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.ProductionAutoCalcWeight) = 0 Then Exit Sub
            End If

            Dim sngWeight As Single
            Dim intStockCodeID As Integer

            ' Uses the same stock code the output would book: the picked code for a return, the
            ' job's code for final output.
            If radReturn.Checked Then
                intStockCodeID = cboStockCode.ID
            Else
                intStockCodeID = SystemGlobals.gStockCodeID
            End If

            Select Case intQuantityType
                Case 0 'ignore
                    ' Type 0 only occurs before any job or stock code has been read. It exits
                    ' before the fallback below.
                    Exit Sub
                Case 1 ' All weights
                    sngWeight = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("QuantityPerUnit", "VW_StockCode", "StockCodeID = " & intStockCodeID), 0)
                    ' Example: QuantityPerUnit 20, unit weight 0.5, 10 units and a 25 kg pallet
                    ' give (20 + 0.5) × 10 + 25 = 230.
                    If sngWeight > 0 Then txtGrossWeight.Text = (sngWeight + sngUnitWeight) * SystemFunctions.NullToZero(txtQuantity.Text, 0) + sngPalletWeight
                Case 2 'nr of items per unit
                    sngWeight = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultWeight", "VW_StockCode", "StockCodeID = " & intStockCodeID), 0)
                    ' Example: item weight 0.2, 12 items, 10 units, unit weight 0.5 and a 25 kg
                    ' pallet give 0.2 × 12 × 10 + 0.5 × 10 + 25 = 54.
                    If sngWeight > 0 Then txtGrossWeight.Text = sngWeight * SystemFunctions.NullToZero(txtItemCount.Text, 0) * SystemFunctions.NullToZero(txtQuantity.Text, 0) + (sngUnitWeight * SystemFunctions.NullToZero(txtQuantity.Text, 0)) + sngPalletWeight
            End Select

            ' When the stock code has no weight, or the type matched no case, the unit type's
            ' DefaultGrossWeight per unit plus the pallet is used instead, e.g. 15 × 10 + 25 =
            ' 175.
            If sngWeight = 0 Then

                sngWeight = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultGrossWeight", "VW_StockCode", "StockCodeID = " & cboUnitType.ID), 0)
                If sngWeight > 0 Then txtGrossWeight.Text = sngWeight * SystemFunctions.NullToZero(txtQuantity.Text, 0) + sngPalletWeight

            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut AutoCalculateGrossWeight")
        End Try
    End Sub

    ''' <summary>
    ''' Picking a return stock code replaces the job's quantity mode with that code's own, showing
    ''' or hiding the item count box as GetCurrentJob does. Weights are not recalculated here.
    ''' </summary>
    Private Sub cboStockCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockCode.SelectedIndexChanged
        Dim sdr As SqlClient.SqlDataReader = Nothing
        Try

            Dim strsql As String = "SELECT * FROM VW_StockCode WHERE (StockCodeID = @StockCodeID)"

            Dim cmd As New SqlClient.SqlCommand(strsql, SystemGlobals.PMdb.cnn)
            cmd.Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
            sdr = cmd.ExecuteReader
            If sdr.Read Then
                intQuantityType = SystemFunctions.NullToZero(sdr("QuantityType"), 0)
                Select Case intQuantityType
                    Case 2
                        ' nr of items per unit
                        txtItemCount.Tag = sdr("QuantityPerUnit")
                        ' As in GetCurrentJob, a typed count is kept when the code has no positive
                        ' default.
                        If SystemFunctions.NullToZero(txtItemCount.Tag, 0) > 0 Then txtItemCount.Text = txtItemCount.Tag
                        txtItemCount.Visible = True
                        lblItemCount.Visible = True
                    Case Else
                        'no extra fields
                        If intQuantityType = 0 Then intQuantityType = 1
                        txtItemCount.Tag = Nothing
                        txtItemCount.Visible = False
                        lblItemCount.Visible = False
                End Select
            End If
            sdr.Close()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut cboStockCode_SelectedIndexChanged", eErrorLevel.Medium)
        Finally
            If Not sdr Is Nothing Then
                If Not sdr.IsClosed Then sdr.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads the gross weight from the configured scale. Synchronous types return a weight at once.
    ''' Port-driven types open COMScales and leave the reading to COMScales_DataReceived.
    ''' </summary>
    Private Sub lnkGrossWeight_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkGrossWeight.LinkClicked
        Try

            SystemFunctions.Hourglass(True)
            ' Read fresh on every click, while COMScales_DataReceived uses iScales from load.
            Dim iScale As Integer = SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ScalesType"), 0)
            Dim output As Single = 0

            Select Case iScale
                ' Type 1 - STC BX-70-T Scales
                Case 1
                    output = SystemFunctions.GetWeightFromScales(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                    ' Type 2 - Jadever Scales
                Case 2
                    output = SystemFunctions.GetWeightFromScalesJadever(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                    ' Type 3 - Avery WT - 2000
                Case 3
                    output = SystemFunctions.GetWeightFromScalesAveryWT(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                    ' Type 4 - BSE Scales
                Case 4
                    ' Types 4, 7 and 8 clear the box and, once the port is set up, exit with
                    ' monitoring on. If the setup returns False they fall through, and the box
                    ' gets the initial 0.
                    txtGrossWeight.Text = ""
                    If SystemFunctions.SetScaleSettings(COMScales, 1) Then
                        blnMonitorCOMPort = True
                        Exit Sub
                    End If
                    ' Type 5 - Delmer CAS-C-12001A Scales
                Case 5
                    output = SystemFunctions.GetWeightFromScalesDelmerCASC12001A(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                    ' Type 6 - Endel Scales
                Case 6
                    output = SystemFunctions.GetWeightFromScalesEndel(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                    ' Type 7 - AveryTRONIX SCS Scales
                Case 7
                    txtGrossWeight.Text = ""
                    If SystemFunctions.SetScaleAveryTronixSettings(COMScales, 1) Then
                        blnMonitorCOMPort = True
                        Exit Sub
                    End If
                    ' Type 8 - Delmer ZëTronics II Scales
                Case 8
                    txtGrossWeight.Text = ""
                    If SystemFunctions.SetScaleSettingsDelmerZ2(COMScales, 1) Then
                        blnMonitorCOMPort = True
                        Exit Sub
                    End If
                    ' Type 9 - EPELSA BC-060
                Case 9
                    output = SystemFunctions.GetWeightFromScalesEPELSA_BC060(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
            End Select

            ' Any type without a case here also ends with 0 in the box.
            txtGrossWeight.Text = output

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut lnkGrossWeight_LinkClicked", eErrorLevel.Medium)
        Finally
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Runs for each batch of serial data while monitoring is on. It parses a weight, shows it, and
    ''' stops monitoring at the first positive reading.
    ''' </summary>
    Private Sub COMScales_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles COMScales.DataReceived

        Try
            Dim intWaitTime As Integer = 0
            Dim intWaitCount As Integer = 0
            Dim strInstring As String
            Dim sngWeight As Single
            Dim strCurrentDecimalSeparatorandSign As String

            ' Data that arrives while no reading is requested is ignored and left unread.
            If blnMonitorCOMPort = False Then Exit Sub

            strCurrentDecimalSeparatorandSign = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator()

            ' Type 8 reads up to a line ending. The other types take whatever is already buffered,
            ' which may be part of a message.
            If iScales = 8 Then
                strInstring = COMScales.ReadLine()
            Else
                strInstring = COMScales.ReadExisting()
            End If

            If strInstring <> "" Then

                If iScales = 7 Then
                    ' Type 7 keeps only digits, minus signs and dots before Val, which always uses
                    ' a dot as the decimal separator whatever the culture.
                    strInstring = System.Text.RegularExpressions.Regex.Replace(strInstring, "[^-.0-9]", "")
                    Try
                        sngWeight = Val(strInstring)
                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try
                Else
                    sngWeight = SystemFunctions.GetWeightFromText(strInstring)
                End If

                ' SerialPort raises this event on a secondary thread, so the box is set through
                ' the helper rather than by assigning Text here.
                SystemFunctions.SetTextFromPort(txtGrossWeight, sngWeight.ToString)

                ' Zero or negative readings keep the port open and monitoring on, waiting for a
                ' usable weight.
                If sngWeight > 0 Then
                    COMScales.Close()
                    blnMonitorCOMPort = False
                End If
            Else
                SystemFunctions.SetTextFromPort(txtGrossWeight, "")
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionOut COMScales_DataReceived", eErrorLevel.Medium)
            ' Any error closes the port, but blnMonitorCOMPort is left as it was.
            COMScales.Close()
        End Try

    End Sub


End Class
