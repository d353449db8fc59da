' Records production waste: the user picks a location, a production job and a line, a waste stock
' code, and optional unit and pallet containers, then enters a gross weight by hand or reads it
' from serial scales, and a net weight is derived from it. Selections cascade through
' SelectedIndexChanged handlers: the location fills the jobs, the job fills the lines and the info
' grid, and the line refreshes the info and previous-entries grids. The unit and pallet handlers
' load default weights into form fields, and UpdateNetWeight combines these with the quantity and
' the gross weight. Accept validates the entry and inserts a PM_ProductionJobOutput row; for stock
' items it also adds a barcode, stock batch data and an accept dialog, and the previous grid lists
' recorded entries and allows deleting them.
Option Explicit On
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports RentaRio
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.StockControl

Public Class frmProductionWaste

    ''' <summary>
    ''' Per-unit weight from the selected unit type's DefaultWeight; UpdateNetWeight multiplies it
    ''' by the quantity and subtracts the result from the gross weight. It is reset to 0 when no
    ''' unit row is selected.
    ''' </summary>
    Dim sngUnitWeight As Single = 0
    ''' <summary>
    ''' Weight of the selected pallet type (its DefaultWeight), subtracted once from the gross
    ''' weight in UpdateNetWeight.
    ''' </summary>
    Dim sngPalletWeight As Single = 0
    ''' <summary>
    ''' Default gross weight per unit from the unit type's DefaultGrossWeight; when no pallet is
    ''' chosen, UpdateNetWeight uses it to prefill the gross weight from the quantity.
    ''' </summary>
    Dim sngUnitDefaultGross As Single = 0
    ''' <summary>
    ''' Set only after one of the event-driven scale types (4, 7, 8) has opened COMScales;
    ''' DataReceived ignores incoming data while it is False and clears it after the first positive
    ''' reading.
    ''' </summary>
    Dim blnMonitorCOMPort As Boolean = False
    ''' <summary>
    ''' Scales type from the ScalesType setting; it is read again on each weigh-link click, and
    ''' DataReceived uses it to choose how to read and parse the port data.
    ''' </summary>
    Dim iScales As Integer

    Private Sub frmProductionWaste_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SystemFunctions.Hourglass(True)
            AppGlobals.InitialiseModule()

            ' A ScalesType of 0 means no scales are configured, so the weigh link stays disabled
            ' and weights can only be typed in.
            iScales = CInt(SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ScalesType"), 0))
            If SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ScalesType"), 0) = 0 Then
                lnkGrossWeight.Enabled = False
            Else
                lnkGrossWeight.Enabled = True
            End If

            ' Missing settings get defaults written back, so later reads of ScalesCOMPort and
            ' AutoWeigh always find a value.
            If SystemGlobals.mySettings.OptionValue("ScalesCOMPort") = Nothing Then SystemGlobals.mySettings.OptionValue("ScalesCOMPort") = "COM1"

            If SystemGlobals.mySettings.OptionValue("AutoWeigh") = Nothing Then
                SystemGlobals.mySettings.OptionValue("AutoWeigh") = CStr(False)
            Else
                ' Restoring the saved state raises chkWeigh_CheckedChanged when the value changes,
                ' which disables the manual weight boxes and writes the setting back again.
                chkWeigh.Checked = CBool(SystemGlobals.mySettings.OptionValue("AutoWeigh"))
            End If


            ' Order matters: the location fill can preselect a location and so start the job
            ' cascade, and FillUnitCombos selects the placeholder entries, which runs the unit and
            ' pallet handlers before the grids are formatted.
            FillLocationCombo()
            SystemFunctions.FillStockCodeCombo(cboStockCode, False, 99)
            FillUnitCombos()
            GridFunctions.FormatGrid(flexInfo, False, False, True)
            GridFunctions.FormatGrid(flexPrevious, False, False, True)

            ' TESTING ONLY
            If UserGlobals.blnAdmin Then
                ' These run after the AutoWeigh restore, so for admins they override the disabling
                ' done by chkWeigh_CheckedChanged.
                txtGrossWeight.Enabled = True
                txtNetWeight.Enabled = True
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste_Load", eErrorLevel.clsError, "", False)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' Loads every location from VW_Location into cboLocation, sorted by name, storing LocationID
    ''' as each item's ID.
    ''' </summary>
    Private Sub FillLocationCombo()

        Dim cmdCombo As SqlCommand
        Dim rdr As SqlDataReader
        Dim strCommand As String

        strCommand = "SELECT LocationID, LocationName FROM VW_Location " & _
            "ORDER BY LocationName"
        rdr = Nothing

        Try
            cmdCombo = New SqlCommand(strCommand, SystemGlobals.PMdb.cnn)
            rdr = cmdCombo.ExecuteReader
            Dim cboitem As FlatComboBoxItem
            Dim boxSelect As FlatComboBoxItem = Nothing
            ' FillJobCombo saves the last chosen location under ProductionLocationID, so the form
            ' reopens on it; if that ID is no longer in the list, nothing is preselected.
            Dim iSelectedLocation As Integer = CInt(SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ProductionLocationID"), 0))
            With cboLocation
                .BeginUpdate()
                .Items.Clear()

                Do While rdr.Read
                    cboitem = New FlatComboBoxItem(CStr(rdr(1)), "", "", "", CInt(rdr(0)))
                    .Items.Add(cboitem)
                    If iSelectedLocation = cboitem.ID Then boxSelect = cboitem
                Loop
                ' The reader is closed before selecting the saved item, so the job query started
                ' by the selection change can use the same connection.
                rdr.Close()

                If boxSelect IsNot Nothing Then
                    .SelectedItem = boxSelect
                End If
                .EndUpdate()

            End With
        Catch sqlX As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlX, "frmProductionWaste FillLocationCombo SqlException", eErrorLevel.clsError, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste FillLocationCombo", eErrorLevel.clsError, "", False)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try
    End Sub
    ''' <summary>
    ''' One handler for all entry controls highlights the focused one in yellow. sender is
    ''' late-bound here, and text boxes also get their content selected so typing replaces it.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocation.GotFocus, cboJob.GotFocus, cboLine.GotFocus, _
        cboStockCode.GotFocus, cboUnitType.GotFocus, cboPalletType.GotFocus, txtQuantity.GotFocus, txtGrossWeight.GotFocus, txtNetWeight.GotFocus
        sender.BackColor = Color.Yellow
        If TypeOf (sender) Is System.Windows.Forms.TextBox Then DirectCast(sender, System.Windows.Forms.TextBox).SelectAll()
    End Sub
    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        FillJobCombo()
    End Sub
    ''' <summary>
    ''' Rebuilds the job list for the selected location. The first entry is a placeholder caption
    ''' with ID 0, followed by the jobs with the newest ProductionNo first.
    ''' </summary>
    Private Sub FillJobCombo()

        Dim rdr As SqlDataReader = Nothing
        Dim strSQL As String
        Try

            SystemFunctions.ClearCombo(cboJob, True)
            If cboLocation.SelectedIndex <> -1 Then
                ' Remembers the chosen location for the next time the form loads.
                SystemGlobals.mySettings.OptionValue("ProductionLocationID") = CStr(cboLocation.ID)
                strSQL = "SELECT * FROM VW_ProductionJob WHERE (LocationID = " & CStr(cboLocation.ID) & ") " & _
                    "ORDER BY ProductionNo DESC"

                ' Fill the production job combo with the jobs of the location
                rdr = SystemGlobals.PMdb.OpenDataReader(strSQL)
                With cboJob
                    Dim cboitem As FlatComboBoxItem
                    .BeginUpdate()
                    .Items.Add(New FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(CStr(eCaptionList.Default)), "", "", "", 0))
                    Do While rdr.Read
                        Dim strReader As String = ""
                        If Not SystemFunctions.IsNull(rdr("JobRef")) Then strReader = Trim(CStr(rdr("JobRef")))
                        ' Display text is JobRef followed by the production number in brackets,
                        ' e.g. "A12 (1045)"; with a null JobRef the text is just " (1045)". The
                        ' item's second value is the job's stock code, shown in the second column
                        ' set up in the Paint handler.
                        strReader &= " (" & Trim(CStr(rdr("ProductionNo"))) & ")"
                        cboitem = New FlatComboBoxItem(strReader, SystemFunctions.ConvString(rdr("StockCode")), _
                            "", "", CInt(rdr("ProductionJobID")))
                        .Items.Add(cboitem)
                    Loop
                    rdr.Close()
                    .EndUpdate()
                End With

            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste FillJobCombo", eErrorLevel.clsError, "", False)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Restores the normal window colour set aside by ctrl_GotFocus.
    ''' </summary>
    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.LostFocus, cboJob.LostFocus, cboLine.LostFocus, _
        cboStockCode.LostFocus, cboUnitType.LostFocus, cboPalletType.LostFocus, txtQuantity.LostFocus, txtGrossWeight.LostFocus, txtNetWeight.LostFocus
        sender.BackColor = SystemColors.Window
    End Sub
    Private Sub cboJob_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboJob.SelectedIndexChanged
        FillLineCombo()
        FillInfoGrid()
    End Sub
    ''' <summary>
    ''' Line entries are locations (LocationID and LocationName) that appear on production job
    ''' lines. Their ID later serves as the line's LocationID in ValidateData and as
    ''' SourceLocationID on the saved output.
    ''' </summary>
    Private Sub FillLineCombo()
        ' Fill the production job line combo with matching lines
        Try
            SystemFunctions.ClearCombo(cboLine, True)
            If cboJob.SelectedIndex <> -1 Then
                Dim strCommand As String
                ' With the placeholder job (index 0), every location used on any job line is
                ' listed; a real job lists only its own lines with RecordStatus below 201.
                If cboJob.SelectedIndex = 0 Then
                    strCommand = "SELECT DISTINCT PM_Location.LocationID, PM_Location.LocationName " & _
                    "FROM PM_ProductionJobLine INNER JOIN " & _
                    "PM_Location ON PM_ProductionJobLine.LocationID = PM_Location.LocationID " & _
                    " " & _
                    "ORDER BY PM_Location.LocationName"
                    SystemFunctions.FillComboSQL(cboLine, strCommand, True, 0)
                Else
                    strCommand = "SELECT DISTINCT PM_Location.LocationID, PM_Location.LocationName " & _
                    "FROM PM_ProductionJobLine INNER JOIN " & _
                    "PM_Location ON PM_ProductionJobLine.LocationID = PM_Location.LocationID " & _
                    "WHERE (PM_ProductionJobLine.ProductionJobID = " & cboJob.ID & " AND " & _
                    "PM_ProductionJobLine.RecordStatus < 201) ORDER BY PM_Location.LocationName"
                    SystemFunctions.FillComboSQL(cboLine, strCommand, True, 0)
                End If
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste FillLineCombo", eErrorLevel.clsError, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' When auto-weigh is on, manual gross and net entry is locked, the caption turns red, and the
    ''' choice is saved so the next load restores it.
    ''' </summary>
    Private Sub chkWeigh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWeigh.CheckedChanged
        txtGrossWeight.Enabled = Not chkWeigh.Checked
        txtNetWeight.Enabled = Not chkWeigh.Checked
        If chkWeigh.Checked Then
            chkWeigh.ForeColor = Color.Red
        Else
            chkWeigh.ForeColor = SystemColors.ControlText
        End If
        SystemGlobals.mySettings.OptionValue("AutoWeigh") = CStr(chkWeigh.Checked)

    End Sub
    ''' <summary>
    ''' Reloading the jobs clears the job selection, and with it the line list and grids that follow
    ''' from it; ClearDetails then resets the item fields.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        FillJobCombo()
        ClearDetails()
    End Sub
    ''' <summary>
    ''' Resets the unit and pallet types to their placeholder entries and the gross weight to "0".
    ''' That text change runs UpdateNetWeight, which sets the net weight to 0 because the gross is
    ''' not above 0.
    ''' </summary>
    Private Sub ClearDetails()
        SystemFunctions.ClearCombo(cboStockCode, False)
        cboUnitType.SelectedIndex = 0
        cboPalletType.SelectedIndex = 0
        txtGrossWeight.Text = "0"
    End Sub

    ''' <summary>
    ''' Both lists read VW_StockCode and differ only in the StockTypeID filter and the display text;
    ''' each starts with a placeholder entry with ID 0 and selects it, so a real choice has index
    ''' above 0.
    ''' </summary>
    Private Sub FillUnitCombos()
        ' Fill the unit type and pallet type dropdowns with data

        Dim cmdCombo As SqlCommand
        Dim rdr As SqlDataReader = Nothing


        Try
            SystemFunctions.Hourglass(True)

            Dim strCommand As String = "SELECT * FROM VW_StockCode" & _
                " WHERE (StockTypeID = 10)" & _
                " ORDER BY DisplayText"
            cmdCombo = New SqlCommand(strCommand, SystemGlobals.PMdb.cnn)
            rdr = cmdCombo.ExecuteReader
            Dim cboitem As FlatComboBoxItem
            With cboUnitType
                .BeginUpdate()
                .Items.Clear()

                .Items.Add(New FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(CStr(eCaptionList.Default)), "", "", "", 0))

                Do While rdr.Read
                    cboitem = New FlatComboBoxItem(CStr(rdr("DisplayText")), "", "", "", CInt(rdr("StockCodeID")))
                    .Items.Add(cboitem)
                Loop
                ' The first reader must be closed before the second ExecuteReader on the same
                ' connection, since a connection allows only one open reader unless multiple
                ' active result sets are enabled.
                rdr.Close()

                .SelectedIndex = 0
                .EndUpdate()
            End With

            strCommand = "SELECT * FROM VW_StockCode" & _
                " WHERE (StockTypeID = 11)" & _
                " ORDER BY DisplayText"

            cmdCombo = New SqlCommand(strCommand, SystemGlobals.PMdb.cnn)
            rdr = cmdCombo.ExecuteReader
            With cboPalletType
                .BeginUpdate()
                .Items.Clear()

                .Items.Add(New FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(CStr(eCaptionList.Default)), "", "", "", 0))

                Do While rdr.Read
                    ' Pallet entries show "StockCode - Description", while unit entries show
                    ' DisplayText.
                    cboitem = New FlatComboBoxItem(CStr(rdr("StockCode") & " - " & rdr("Description")), "", "", "", CInt(rdr("StockCodeID")))
                    .Items.Add(cboitem)
                Loop
                rdr.Close()

                .SelectedIndex = 0
                .EndUpdate()
            End With

        Catch sqlX As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlX, "frmProductionWaste FillUnitCombos SqlException", eErrorLevel.clsError, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste FillUnitCombos", eErrorLevel.clsError, "", False)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen unit type's default weight, default gross weight and default count, then
    ''' recalculates the net weight. The quantity box is enabled only for a real unit (index above
    ''' 0).
    ''' </summary>
    Private Sub cboUnitType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboUnitType.SelectedIndexChanged
        Try
            With cboUnitType
                ' Enable / disable the quantity entry depending on whether a unit has been selected
                If .SelectedIndex <= 0 Then
                    txtQuantity.Enabled = False
                Else
                    txtQuantity.Enabled = True
                End If

                If Not .SelectedIndex = -1 Then
                    sngUnitWeight = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultWeight", "PM_StockCode", _
                    "StockCodeID = " & .ID.ToString), 0)
                    sngUnitDefaultGross = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultGrossWeight", "PM_StockCode", _
                    "StockCodeID = " & .ID.ToString), 0)
                    Dim iCount As Integer = CInt(SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultCount", "PM_StockCode", _
                    "StockCodeID = " & .ID.ToString), 0))
                    ' Writing the default count raises txtQuantity.TextChanged when the text
                    ' changes, so UpdateNetWeight runs once with txtQuantity as sender and may
                    ' prefill the gross weight.
                    txtQuantity.Text = FormatNumber(iCount, 0)
                Else
                    sngUnitWeight = 0
                End If
            End With

            ' Calculate the net weight
            UpdateNetWeight(sender, e)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles quantity and gross-weight edits and is also called by the unit and pallet handlers.
    ''' Net = gross - quantity x unit weight - pallet weight, clamped at 0. For example, gross 120,
    ''' quantity 10, unit weight 2 and pallet 15 give 120 - 20 - 15 = 85.
    ''' </summary>
    Private Sub UpdateNetWeight(ByVal sender As Object, ByVal e As EventArgs) Handles txtQuantity.TextChanged, _
    txtGrossWeight.TextChanged
        ' Calculate the net weight based on the quantity and unit weight
        Try
            Dim iQuantity As Integer = CInt(SystemFunctions.NullToZero(txtQuantity.Text, 0))

            ' A quantity edit with no pallet and a positive default gross sets the gross weight
            ' instead: quantity 10 x default 3.5 = 35. It exits because the gross text change runs
            ' this method again, with txtGrossWeight as sender, to compute the net weight.
            If sender Is Me.txtQuantity Then
                If iQuantity > 0 And cboPalletType.ID = 0 And sngUnitDefaultGross > 0 Then
                    txtGrossWeight.Text = CStr(iQuantity * sngUnitDefaultGross)
                    Exit Sub
                End If
            End If

            Dim sngGrossWeight As Single = SystemFunctions.NullToZero(txtGrossWeight.Text, 0)
            Dim sngNetWeight As Single = 0
            ' With no gross weight entered, the net weight stays 0 rather than going negative from
            ' the deductions.
            If sngGrossWeight > 0 Then
                sngNetWeight = sngGrossWeight - (iQuantity * sngUnitWeight) - sngPalletWeight
                If sngNetWeight < 0 Then sngNetWeight = 0
            End If
            txtNetWeight.Text = CStr(sngNetWeight)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste UpdateNetWeight", eErrorLevel.clsError, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the chosen pallet's DefaultWeight (0 when nothing is selected) and recalculates the
    ''' net weight.
    ''' </summary>
    Private Sub cboPalletType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboPalletType.SelectedIndexChanged
        ' Calculate the palletweight
        With cboPalletType
            If Not .SelectedIndex = -1 Then
                sngPalletWeight = SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("DefaultWeight", "PM_StockCode", "StockCodeID = " & .ID.ToString), 0)
            Else
                sngPalletWeight = 0
            End If
        End With
        UpdateNetWeight(sender, e)
    End Sub

    ''' <summary>
    ''' Returns True only when every check passes. Each failure shows a message, focuses the
    ''' offending control and uses Exit Try, which leaves blnResult False. Checks run in screen
    ''' order: location, job, line, stock code, quantity, then the weights.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim blnResult As Boolean = False

        Dim cmdCombo As SqlCommand
        Dim dt As DataTable
        Dim dr As DataRow

        Try
            Dim blnBatchProduction As Boolean = False
            If cboLocation.SelectedIndex = -1 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.myApp)
                cboLocation.Focus()
                Exit Try
            Else
                ' Batch-production rules apply if either the selected location or the line's
                ' location has BatchProduction set.
                If CBool(SystemGlobals.PMdb.DLookup("BatchProduction", "PM_Location", "LocationID=" & cboLocation.ID)) Then blnBatchProduction = True
            End If
            If cboJob.SelectedIndex = -1 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.myApp)
                cboJob.Focus()
                Exit Try
            End If
            If cboLine.SelectedIndex = -1 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.myApp)
                cboLine.Focus()
                Exit Try
            Else
                If cboLine.ID > 0 Then
                    If CBool(SystemGlobals.PMdb.DLookup("BatchProduction", "PM_Location", "LocationID=" & cboLine.ID)) Then blnBatchProduction = True
                End If
            End If
            If cboStockCode.SelectedIndex = -1 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.myApp)
                cboStockCode.Focus()
                Exit Try
            End If
            ' A quantity is required only when a real unit type is chosen; with the placeholder
            ' unit, a zero quantity is accepted.
            If cboUnitType.SelectedIndex > 0 And SystemFunctions.NullToZero(txtQuantity.Text, 0) = 0 Then
                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, AppGlobals.myApp)
                txtQuantity.Focus()
                Exit Try
            End If
            If txtGrossWeight.Text <> "" Then
                If Not IsNumeric(txtGrossWeight.Text) Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, AppGlobals.myApp)
                    txtGrossWeight.Focus()
                    Exit Try
                End If
            End If
            If txtNetWeight.Text <> "" Then
                If Not IsNumeric(txtNetWeight.Text) Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), MsgBoxStyle.Critical, AppGlobals.myApp)
                    txtNetWeight.Focus()
                    Exit Try
                End If
            End If
            ' For batch production, QRY_ProductionJob_Quantity is called with the line's
            ' ProductionLineID when a line is chosen, otherwise with the job ID, and only the
            ' first returned row is read.
            If blnBatchProduction Then
                ' Validate output
                cmdCombo = New SqlCommand()
                With cmdCombo
                    .Connection = SystemGlobals.PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_ProductionJob_Quantity"
                    If cboLine.ID > 0 Then
                        .Parameters.AddWithValue("@ProductionLineID", SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("ProductionLineID", "PM_ProductionJobLine", _
                           "ProductionJobID=" & cboJob.ID & " AND LocationID=" & cboLine.ID), 0))
                    Else
                        .Parameters.AddWithValue("@ProductionJobID", cboJob.ID)
                    End If

                End With
                dt = SystemFunctions.OpenDataTable(cmdCombo)
                dr = dt.Rows(0)
                ' Waste cannot be booked against a job or line with no recorded input.
                If SystemFunctions.NullToZero(dr("QuantityIn"), 0) = 0 Then
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0066"), MsgBoxStyle.Critical, AppGlobals.myApp)
                    Exit Try
                End If

                ' The net weight is the quantity compared against the input totals; it is also
                ' what btnAccept_Click stores as ItemCount.
                Dim sngQuantity As Single = SystemFunctions.NullToZero(txtNetWeight.Text, 0)

                ' Exceeding the input only warns, and the prompt defaults to No. For example,
                ' QuantityIn 500, QuantityOutJob 480 and net 30 give 510 > 500, so the user must
                ' confirm.
                If SystemFunctions.NullToZero(dr("QuantityOutJob"), 0) + sngQuantity > SystemFunctions.NullToZero(dr("QuantityIn"), 0) Then
                    If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0068"), AppGlobals.myApp, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, _
                      MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                        Exit Try
                    End If
                End If

                If cboLine.ID > 0 Then
                    ' For a specific line, the line's output plus this entry is also checked
                    ' against QuantityRequired, with the same confirm-or-abort prompt.
                    If SystemFunctions.NullToZero(dr("QuantityOutLine"), 0) + sngQuantity > SystemFunctions.NullToZero(dr("QuantityRequired"), 0) Then
                        If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0067"), AppGlobals.myApp, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, _
                          MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                            Exit Try
                        End If
                    End If
                End If
            End If

            blnResult = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste ValidateData", eErrorLevel.clsError, "", False)

        End Try
        Return blnResult

    End Function
    ''' <summary>
    ''' Saves one waste output row after a permission check and ValidateData. Stock items then get a
    ''' barcode, stock batch records and the accept dialog, while non-stock items get an information
    ''' message. Both paths clear the details and refresh the previous grid.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAccept.Click
        If Not UserGlobals.HasPermission(ePermissionType.WasteEntry, True) Then
            Exit Sub
        End If

        Try

            SystemFunctions.Hourglass(True)

            If Not ValidateData() Then Exit Try

            Dim cls As New clsColumnList("PM_ProductionJobOutput")
            Dim lngOutputID As Integer
            With cls
                ' The placeholder job (ID 0) is stored as NULL; the line, unit and pallet fields
                ' are written only when a real entry is chosen.
                .AddFieldValue("ProductionJobID", IIf(cboJob.ID > 0, cboJob.ID, DBNull.Value), False)
                .AddFieldValue("LocationID", cboLocation.ID, False)
                If cboLine.ID > 0 Then .AddFieldValue("SourceLocationID", cboLine.ID, False)
                .AddFieldValue("StockCodeID", cboStockCode.ID, False)
                .AddFieldValue("ItemCount", SystemFunctions.NullToZero(txtNetWeight.Text, 0), False)
                .AddFieldValue("UnitQuantity", txtQuantity.Text, False)
                If cboUnitType.SelectedIndex > 0 Then .AddFieldValue("UnitStockCodeID", cboUnitType.ID, False)
                If cboPalletType.SelectedIndex > 0 Then .AddFieldValue("PalletStockCodeID", cboPalletType.ID, False)
                .AddFieldValue("GrossWeight", SystemFunctions.NullToZero(txtGrossWeight.Text, 0), False)
                .AddFieldValue("NetWeight", SystemFunctions.NullToZero(txtNetWeight.Text, 0), False)
                .AddFieldValue("OutputType", 99, False)
                .AddFieldValue("UserID", UserGlobals.gUserID, False)
                ' ExecuteAppend returns the new ProductionOutputID; everything after this depends
                ' on it being positive.
                lngOutputID = .ExecuteAppend(SystemGlobals.PMdb.cnn, "ProductionOutputID")
            End With
            If lngOutputID > 0 Then
                ' 6. Barcodes should not be display/output if the non-stock item is identified as a waste product. 	They should be hidden.
                Dim strNonStock As String = SystemGlobals.PMdb.DLookup("NonStock", "PM_StockCode", "StockCodeID = " & cboStockCode.ID)
                ' NonStock may come back as "0" or "false" depending on how the value is
                ' stringified; either means a stock item.
                If strNonStock = "0" Or strNonStock.ToLower = "false" Then
                    Dim objconfig As New clsConfig
                    Dim barcodeEngine As eBarcodeEngine = CType(objconfig.GetSetting(clsConfig.eOptionID.ProductionOutputBarcodeEngine), eBarcodeEngine)
                    'CREATE BARCODE FOR OUTPUT
                    Dim clsO As Object = New clsColumnList("PM_ProductionJobOutput")
                    Dim objBarcode As New clsBarcode(barcodeEngine)
                    Dim strBarcode As String
                    With clsO
                        ' The barcode is generated from the new output ID and written back onto
                        ' the same row, then used below to look up an existing stock batch.
                        strBarcode = objBarcode.GenerateBarcode(eBarcodeType.TextOnly, lngOutputID)
                        .AddFieldValue("Barcode", strBarcode, True)
                        .ExecuteUpdate(SystemGlobals.PMdb.cnn, "ProductionOutputID=" & CStr(lngOutputID))
                    End With

                    'if module is installed
                    If SystemGlobals.myModules.ModuleInstalled(eModule.StockControl) Then
                        Dim objBatch As New StockControl.clsStockBatch
                        ' With no batch for this barcode, a batch is created from the output.
                        ' Otherwise the unit and pallet stock items are added if missing, and each
                        ' item in the batch gets a production movement for this output.
                        If objBatch.BatchExists(strBarcode) = False Then
                            objBatch.CreateBatchProduction(lngOutputID)
                        Else
                            If cboUnitType.SelectedIndex > 0 Then
                                If objBatch.ItemExists(cboUnitType.ID) = False Then
                                    Dim objItem As New StockControl.clsStockItem(objBatch.StockBatchID, cboUnitType.ID, 0)
                                    objBatch.StockItems.Add(objItem)
                                End If
                            End If
                            If cboPalletType.SelectedIndex > 0 Then
                                If objBatch.ItemExists(cboPalletType.ID) = False Then
                                    Dim objItem As New StockControl.clsStockItem(objBatch.StockBatchID, cboPalletType.ID, 0)
                                    objBatch.StockItems.Add(objItem)
                                End If
                            End If
                            For Each itm As StockControl.clsStockItem In objBatch.StockItems
                                itm.AddMovement(eMovementSource.Production, lngOutputID, CDate(Nothing), "", "")
                            Next
                        End If
                        objBatch.AddSourceProductionData(lngOutputID)
                    End If
                    ' The accept dialog is modal, so the details are cleared only after it closes.
                    Dim frm As New StockControl.frmProductionAccept
                    frm.OutputID = lngOutputID
                    frm.ShowDialog()
                    frm.Dispose()
                Else
                    MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0057"), MsgBoxStyle.Information, AppGlobals.myApp)
                End If

                ClearDetails()
                FillPreviousGrid()
            End If
        Catch sqlX As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlX, "frmProductionWaste btnAccept_Click SqlException", eErrorLevel.clsCriticalError, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste btnAccept_Click", eErrorLevel.clsCriticalError, "", False)
        End Try
        ' Outside the Try, so the hourglass is reset whether validation fails, the save succeeds
        ' or an exception is logged.
        SystemFunctions.Hourglass(False)

    End Sub
    ''' <summary>
    ''' Shows the job summary from QRY_ProductionJobInfo as a transposed two-column grid: one row
    ''' per result field, with the field's caption in column 0 (fixed) and the first result row's
    ''' value in column 1.
    ''' </summary>
    Private Sub FillInfoGrid()

        Dim rdr As SqlDataReader = Nothing
        Dim cmdCombo As SqlCommand
        Dim x As Integer

        Try

            SystemFunctions.Hourglass(True)

            'Set up the command object
            cmdCombo = New SqlCommand()
            With cmdCombo
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ProductionJobInfo"
                .Parameters.AddWithValue("@ProductionJobID", SystemFunctions.NullToZero(cboJob.ID, 0))
                ' @LineID is sent only for a real line, so the placeholder line gives job-level
                ' figures.
                If cboLine.ID > 0 Then .Parameters.AddWithValue("@LineID", cboLine.ID)
            End With

            rdr = cmdCombo.ExecuteReader()
            With flexInfo
                .Redraw = False
                Dim aRow As Row
                .Clear()
                .Rows.Count = rdr.FieldCount
                .Cols.Count = 2
                For x = 0 To rdr.FieldCount - 1
                    aRow = .Rows(x)
                    aRow(0) = SystemGlobals.myCaptions.ReadDBCaption(rdr.GetName(x))
                Next

                ' The group is hidden when the procedure returns no row, although the caption rows
                ' stay in the grid.
                grpInfo.Visible = rdr.HasRows

                If rdr.HasRows Then
                    rdr.Read()
                    For x = 0 To rdr.FieldCount - 1
                        aRow = .Rows(x)
                        aRow(1) = rdr(x)
                    Next
                End If

                .Cols(0).TextAlign = TextAlignEnum.RightCenter
                .Cols.Fixed = 1
                .Cols(1).TextAlign = TextAlignEnum.LeftCenter
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With
            rdr.Close()

        Catch sqlX As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlX, "frmProductionWaste FillInfoGrid SqlException", eErrorLevel.clsMinorError, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste FillInfoGrid", eErrorLevel.clsError, "", False)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            flexInfo.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try


    End Sub
    ''' <summary>
    ''' A line change affects both the job summary and the list of earlier waste entries.
    ''' </summary>
    Private Sub cboLine_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboLine.SelectedIndexChanged
        FillInfoGrid()
        FillPreviousGrid()
    End Sub
    ''' <summary>
    ''' Lays out the job drop-down as two columns split 75/25 of the combo width, matching the text
    ''' and stock code values set in FillJobCombo; a 400-pixel combo gives "300;100". It runs on
    ''' every paint.
    ''' </summary>
    Private Sub frmProductionWaste_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        With cboJob
            .ColumnNum = 2
            If .Width > 0 Then
                .ColumnWidth = CStr(.Width * 0.75) & ";" & CStr(.Width * 0.25)
                .DropDownWidth = .Width
            End If
        End With
    End Sub
    Private Sub frmProductionWaste_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
    End Sub
    ''' <summary>
    ''' Rebuilds the grid of recorded waste for the job, and for the line when one is chosen, from
    ''' QRY_ProductionJob_Waste. Row 0 is a fixed caption row, and column 0 is hidden but holds the
    ''' output ID used by btnDelete_Click.
    ''' </summary>
    Private Sub FillPreviousGrid()

        Dim rdr As SqlDataReader = Nothing
        Dim cmdCombo As SqlCommand
        Dim x As Integer

        ' Delete stays disabled after every refresh until flexPrevious_SelChange sees a data row
        ' selected.
        btnDelete.Enabled = False

        Try

            SystemFunctions.Hourglass(True)

            'Set up the command object
            cmdCombo = New SqlCommand()
            With cmdCombo
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ProductionJob_Waste"
                .Parameters.AddWithValue("@ProductionJobID", cboJob.ID)
                If cboLine.ID > 0 Then .Parameters.AddWithValue("@ProductionLineID", cboLine.ID)
            End With

            rdr = cmdCombo.ExecuteReader()


            With flexPrevious
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = rdr.FieldCount
                Dim r As Row = .Rows.Add()
                For x = 0 To rdr.FieldCount - 1
                    r(x) = SystemGlobals.myCaptions.ReadDBCaption(rdr.GetName(x))
                    ' Columns are named after the result fields, so they can be addressed by field
                    ' name as well as by position.
                    .Cols(x).Name = rdr.GetName(x)
                Next
                .Rows.Fixed = 1
                .Cols(0).Visible = False

                If rdr.HasRows Then
                    Do While rdr.Read
                        r = .Rows.Add()
                        For x = 0 To rdr.FieldCount - 1
                            r(x) = rdr(x)
                        Next
                    Loop
                End If

                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With

        Catch sqlX As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlX, "frmProductionWaste FillPreviousGrid SqlException", eErrorLevel.clsMinorError, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste FillPreviousGrid", eErrorLevel.clsError, "", False)
        Finally
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
            End If
            flexPrevious.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try


    End Sub
    ''' <summary>
    ''' Removes the selected waste entry through UP_RemoveFromProduction after a permission check
    ''' and a confirmation that defaults to No, then reloads the grid.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click

        If Not UserGlobals.HasPermission(ePermissionType.DeleteWaste, True) Then
            Exit Sub
        End If

        Try

            With flexPrevious

                ' Row 0 is the caption row, so only rows from 1 up are entries.
                If .Row > 0 Then
                    If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0006"), AppGlobals.myApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                      MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                        ' The output ID comes from the hidden first column filled in
                        ' FillPreviousGrid.
                        Dim lngOutputID As Integer = CInt(.GetData(.Row, 0))
                        Dim cmdCombo As New SqlCommand
                        With cmdCombo
                            .Connection = SystemGlobals.PMdb.cnn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "UP_RemoveFromProduction"
                            .Parameters.AddWithValue("@ProductionOutputID", lngOutputID)
                            .ExecuteNonQuery()
                        End With
                        FillPreviousGrid()
                    End If
                End If
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste btnDelete_Click", eErrorLevel.clsMinorError, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Enables Delete only when a data row below the caption row is current.
    ''' </summary>
    Private Sub flexPrevious_SelChange(ByVal sender As Object, ByVal e As EventArgs) Handles flexPrevious.SelChange
        With flexPrevious
            btnDelete.Enabled = (.Row > 0)
        End With
    End Sub
    ''' <summary>
    ''' Handles scale types that push data over COMScales (4, 7, 8), and only while
    ''' blnMonitorCOMPort is set. The event is raised on a secondary thread, and the gross weight
    ''' box is written through SetTextFromPort rather than directly.
    ''' </summary>
    Private Sub COMScales_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles COMScales.DataReceived
        Try
            If Not blnMonitorCOMPort Then Exit Try

            Dim f As Single
            Dim iData As Integer = 0
            Dim iCount As Integer = 0
            Dim data As String = ""
            Dim strDecimal As String

            strDecimal = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
            iCount = 0

            'Read the scales screen value
            If iScales = 8 Then
                data = COMScales.ReadLine
            Else
                data = COMScales.ReadExisting()
            End If
            If data <> "" Then
                If iScales = 7 Then
                    ' Type 7 keeps only digits, dots and minus signs before Val parses the text,
                    ' e.g. " 12.50 kg" becomes "12.50", giving 12.5.
                    data = System.Text.RegularExpressions.Regex.Replace(data, "[^-.0-9]", "")
                    Try
                        f = CSng(Val(data))
                    Catch exScale As Exception
                        MessageBox.Show(exScale.ToString())
                    End Try
                Else
                    f = SystemFunctions.GetWeightFromText(data)
                End If
                SystemFunctions.SetTextFromPort(txtGrossWeight, f.ToString())
                ' The first positive weight closes the port and stops monitoring; zero or negative
                ' readings keep listening and are still shown.
                If f > 0 Then
                    COMScales.Close()
                    blnMonitorCOMPort = False
                End If
            Else
                SystemFunctions.SetTextFromPort(txtGrossWeight, "")

            End If


        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste COMScales_DataReceived", eErrorLevel.clsMinorError, "", False)
            ' On any error the port is closed, although blnMonitorCOMPort is left as it was.
            COMScales.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Reads a weight according to the ScalesType setting. Types 1-3, 5, 6 and 9 return a weight
    ''' synchronously from the configured COM port, while 4, 7 and 8 open COMScales and leave the
    ''' reading to COMScales_DataReceived.
    ''' </summary>
    Private Sub lnkGrossWeight_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkGrossWeight.LinkClicked
        Try
            SystemFunctions.Hourglass(True)
            iScales = CInt(SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ScalesType"), 0))
            ' Monitoring is switched off first so that a port left open from an earlier click is
            ' not read while the new reading is set up.
            blnMonitorCOMPort = False
            Dim sngResult As Single = 0.0
            Select Case iScales
                Case 1
                    sngResult = SystemFunctions.GetWeightFromScales(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                Case 2
                    sngResult = SystemFunctions.GetWeightFromScalesJadever(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                Case 3
                    sngResult = SystemFunctions.GetWeightFromScalesAveryWT(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                Case 4
                    txtGrossWeight.Text = ""
                    If SystemFunctions.SetScaleSettings(COMScales, 1) Then
                        blnMonitorCOMPort = True
                        ' Exit Sub inside Try still runs Finally, so the hourglass is reset while
                        ' the weight arrives later through DataReceived.
                        Exit Sub
                    End If
                Case 5
                    sngResult = SystemFunctions.GetWeightFromScalesDelmerCASC12001A(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                Case 6
                    sngResult = SystemFunctions.GetWeightFromScalesEndel(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                Case 7
                    txtGrossWeight.Text = ""
                    If SystemFunctions.SetScaleAveryTronixSettings(COMScales, 1) Then
                        blnMonitorCOMPort = True
                        Exit Sub
                    End If
                Case 8
                    txtGrossWeight.Text = ""
                    If SystemFunctions.SetScaleSettingsDelmerZ2(COMScales, 1) Then
                        blnMonitorCOMPort = True
                        Exit Sub
                    End If
                Case 9
                    sngResult = SystemFunctions.GetWeightFromScalesEPELSA_BC060(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
            End Select
            ' Types not handled above, and event-driven types whose port setup fails, fall through
            ' here and write "0".
            txtGrossWeight.Text = CStr(sngResult)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmProductionWaste lnkGrossWeight_LinkClicked", eErrorLevel.clsMinorError, "", False)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

End Class
