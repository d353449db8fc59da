' Records a reject check against a delivered consignment item and writes it to the QA tables. The
' user reaches the item through chained combo boxes: location, then delivery note (GRN), then
' supplier, then consignment item, then field. A scanned barcode can fill that chain instead,
' using data from a stored procedure. Gross weight is typed in or read from serial scales, and the
' reject weight is recalculated whenever quantity, gross weight, unit type or pallet type changes.
' Saving checks the new weight against the totals from QRY_RejectWeightCheck, then inserts a check
' header, its stock line and one row per defect. When the barcode belongs to a stock batch, it
' also logs a QA action and may quarantine the batch.
Imports System.ComponentModel
Imports System.IO.Ports
Imports System.Text.RegularExpressions

Imports RentaRio
Imports Lanvalor.TT.StockControl
Imports Lanvalor.TT.Common

Public Class frmRejectCheck

    ''' <summary>
    ''' Maps defect IDs to defect names and becomes the DataMap of the defect column, so grid cells
    ''' store IDs but show names. It must be loaded before SetupRejectsGrid runs, which is why Load
    ''' fills it first.
    ''' </summary>
    Private cboDefect As New System.Collections.Specialized.ListDictionary
    ''' <summary>
    ''' Default weight of one unit of the selected unit type, or 0 when none is selected.
    ''' UpdateRejectWeight multiplies it by the quantity.
    ''' </summary>
    Private sngUnitWeight As Single = 0
    ''' <summary>
    ''' Default weight of the selected pallet type. It is 0 when "(None)" is selected, so no pallet
    ''' weight is deducted.
    ''' </summary>
    Private sngPalletWeight As Single = 0
    ''' <summary>
    ''' Stock batch ID returned by the last barcode interpretation. When it is above 0, Save uses
    ''' the typed barcode; otherwise Save looks the barcode up from the intake row. ClearDetails
    ''' resets it to 0.
    ''' </summary>
    Private intStockBatchID As Integer
    ''' <summary>
    ''' Gate for COMScales_DataReceived. Data arriving on the port is ignored unless a weigh request
    ''' has set this flag and no positive weight has been received yet.
    ''' </summary>
    Private blnMonitorCOMPort As Boolean = False
    ''' <summary>
    ''' Configured scales type. It is read at load and read again on every weigh click, and
    ''' DataReceived uses it to choose how to read and parse the port data.
    ''' </summary>
    Private iScales As Integer

    Private Sub frmRejectCheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            SystemFunctions.Hourglass(True)
            AppGlobals.InitialiseModule()

            ' Configured intake location, passed as the location to preselect. NullToZero turns a
            ' missing setting into 0.
            Dim intLocationID As Integer = SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("IntakeLocationID"))

            Dim strSQL As String = "SELECT LocationID, LocationName FROM VW_Location WHERE (IntakeLocation = 1) ORDER BY LocationName"
            SystemFunctions.FillComboSQL(cboLocation, strSQL, , intLocationID)

            GridFunctions.FormatGrid(flexRejects, True, False, True)
            strSQL = "SELECT ArrivalQADefectID, DefectName FROM PM_ArrivalQADefects WHERE (Hide = 0) AND (RecordStatus < 201) ORDER BY ListIndex, DefectName"
            ' Defects must exist before SetupRejectsGrid assigns this dictionary as the column
            ' DataMap further down.
            cboDefect = SystemGlobals.PMdb.FillGridCombo(strSQL, 0)

            strSQL = "SELECT StockCodeID, Description FROM VW_StockCode WHERE (StockTypeID = 10) ORDER BY DisplayText"
            SystemFunctions.FillComboSQL(cboUnitType, strSQL)

            Dim cmd As New SqlClient.SqlCommand
            Dim rdr As SqlClient.SqlDataReader = Nothing
            Dim cmbItem As FlatComboBoxItem = Nothing

            strSQL = "SELECT StockCodeID, Description FROM VW_StockCode WHERE (StockTypeID = 11) ORDER BY DisplayText"
            cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)

            ' The pallet list is filled by hand rather than through FillComboSQL so that a
            ' "(None)" item with ID 0 sits first. Selecting that item makes cboPalletType.ID 0,
            ' and the change handler then zeroes the pallet weight.
            With cboPalletType
                SystemFunctions.ClearCombo(cboPalletType, True)
                .BeginUpdate()
                '** intercept for "None" option. 
                .Items.Add(New FlatComboBoxItem("(None)", , , , 0))

                rdr = cmd.ExecuteReader
                Do While rdr.Read
                    ' A one-column result would give text-only items. This query returns two
                    ' columns, so each item carries the description as text and the StockCodeID as
                    ' its ID.
                    If rdr.FieldCount = 1 Then
                        cmbItem = New FlatComboBoxItem(SystemFunctions.ConvString(rdr(0)))
                    Else
                        cmbItem = New FlatComboBoxItem(SystemFunctions.ConvString(rdr(1)), , , , CInt(rdr(0)))
                    End If
                    .Items.Add(cmbItem)
                Loop

                .EndUpdate()
                rdr.Close()

                .EndUpdate()
                rdr.Close()

                ' Selecting index 0 picks "(None)" and raises cboPalletType_SelectedIndexChanged,
                ' which starts sngPalletWeight at 0.
                If .Items.Count > 0 Then .SelectedIndex = 0
            End With

            SetupRejectsGrid()

            GridFunctions.FormatGrid(flexInfo, False, False, True)

            iScales = SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ScalesType"))
            ' For admin users the gross and reject weight boxes are enabled for direct typing; for
            ' other users their enabled state is left as it is.
            If UserGlobals.blnAdmin Then
                txtGrossWeight.Enabled = True
                txtWeight.Enabled = True
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck_Load", eErrorLevel.Serious)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the defect grid from nothing: two columns (defect and count), a caption row fixed
    ''' as the header, and one blank editable row. It runs at load and from ClearDetails, so any
    ''' defects already entered are discarded.
    ''' </summary>
    Private Sub SetupRejectsGrid()
        Try
            With flexRejects
                .Redraw = False

                .Rows.Count = 0
                .Cols.Count = 0

                .Cols.Count = 2

                .Cols(0).Name = "ArrivalQADefectID"
                .Cols("ArrivalQADefectID").DataMap = cboDefect

                .Cols(1).Name = "DefectCount"

                ' The first row added carries the column captions; it becomes the fixed header
                ' once Rows.Fixed is set to 1.
                Dim row As C1.Win.C1FlexGrid.Row = .Rows.Add
                row("ArrivalQADefectID") = SystemGlobals.myCaptions.ReadDBCaption("ArrivalQADefectID")
                row("DefectCount") = SystemGlobals.myCaptions.ReadCaption(140)
                ' Typing the count column as Integer makes the grid edit and store counts as
                ' numbers, which Save later reads back through NullToZero.
                .Cols("DefectCount").DataType = GetType(Integer)

                'make fixed, add blank row
                .Rows.Fixed = 1
                row = .Rows.Add

                .AutoSizeCols()
                .Redraw = True
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck SetupRejectsGrid", eErrorLevel.ExceptionError)

        Finally
            ' Redraw is restored in Finally so the grid keeps painting even if an exception
            ' stopped the setup partway.
            flexRejects.Redraw = True
        End Try
    End Sub

    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.GotFocus, cboDeliveryNote.GotFocus, cboSupplier.GotFocus, cboStockCode.GotFocus, txtQuantity.GotFocus, txtWeight.GotFocus, cboField.GotFocus, txtGrossWeight.GotFocus, cboUnitType.GotFocus, txtBarcode.GotFocus, txtSupplierRef.GotFocus
        ' Marks the focused entry control yellow; ctrl_LostFocus puts back the normal window
        ' colour.
        Dim ctrl As Control = CType(sender, Control)
        ctrl.BackColor = Color.Yellow
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.LostFocus, cboDeliveryNote.LostFocus, cboSupplier.LostFocus, cboStockCode.LostFocus, txtQuantity.LostFocus, txtWeight.LostFocus, cboField.LostFocus, txtGrossWeight.LostFocus, cboUnitType.LostFocus, txtBarcode.LostFocus, txtSupplierRef.LostFocus
        Dim ctrl As Control = CType(sender, Control)
        ctrl.BackColor = SystemColors.Window
    End Sub

    ' ----------------------------------------------------------------------------------------
    ' COMBOBOX EVENTS
    '
    ' ----------------------------------------------------------------------------------------
    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged

        ' ... if there is only a single Delivery for the Location, auto-select it in the cboDeliveryNote ComboBox
        '
        Try
            ' Emptying the delivery note list here means a changed or cleared location never keeps
            ' GRNs from the previous location.
            SystemFunctions.ClearCombo(cboDeliveryNote, True)

            ' With no location selected, the GRN list stays empty and the enabled state of the
            ' chain is left untouched.
            If cboLocation.ID > 0 Then
                Dim cmd As SqlClient.SqlCommand
                Dim strSQL As String

                If SystemGlobals.blnDebug Then
                    ' Lists GRNs delivered to this location in the last 28 days whose RecordStatus
                    ' is below 80.
                    strSQL = "SELECT DISTINCT GRN FROM PM_Delivery WHERE (DateArrived > DATEADD(dd, - 28, GETDATE())) AND (LocationID = @LocationID) and RecordStatus<80 ORDER BY GRN"
                Else
                    strSQL = "SELECT DISTINCT GRN FROM PM_Delivery WHERE (DateArrived > DATEADD(dd, - 28, GETDATE())) AND (LocationID = @LocationID) and RecordStatus<80 ORDER BY GRN"
                End If

                cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                cmd.Parameters.AddWithValue("@LocationID", cboLocation.ID)

                SystemFunctions.FillComboCmd(cboDeliveryNote, cmd)

                ' Auto-selecting a single GRN raises cboDeliveryNote_SelectedIndexChanged, which
                ' carries the chain on to the supplier combo.
                If cboDeliveryNote.Items.Count = 1 Then cboDeliveryNote.SelectedIndex = 0

                ' Once a barcode has filled the chain and GRNs exist, the four chain combos are
                ' locked so the scanned item cannot be changed by hand. Otherwise they are
                ' unlocked for manual picking.
                If cboDeliveryNote.Items.Count > 0 And txtBarcode.Text <> "" Then
                    cboLocation.Enabled = False
                    cboDeliveryNote.Enabled = False
                    cboSupplier.Enabled = False
                    cboStockCode.Enabled = False
                Else
                    cboLocation.Enabled = True
                    cboDeliveryNote.Enabled = True
                    cboSupplier.Enabled = True
                    cboStockCode.Enabled = True
                End If
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck cboLocation_SelectedIndexChanged", eErrorLevel.ExceptionError)
        End Try
    End Sub

    Private Sub cboDeliveryNote_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDeliveryNote.SelectedIndexChanged

        ' ... if there is only a single Supplier for the GRN auto-select it in the cboSupplier ComboBox
        '
        Try
            SystemFunctions.ClearCombo(cboSupplier, True)
            ' The GRN is matched by its text, because the GRN combo holds GRN values rather than
            ' IDs.
            If cboDeliveryNote.Text <> "" Then
                Dim cmd As SqlClient.SqlCommand
                Dim strSQL As String

                ' Lists only suppliers that have live intake rows (RecordStatus below 201) on this
                ' GRN.
                strSQL = "SELECT DISTINCT VW_Supplier.SupplierID, VW_Supplier.DisplayText " _
                         & "FROM PM_Delivery INNER JOIN PM_GoodsIntake ON PM_Delivery.DeliveryID = PM_GoodsIntake.DeliveryID INNER JOIN VW_Supplier ON PM_GoodsIntake.SupplierID = VW_Supplier.SupplierID " _
                         & "WHERE (PM_Delivery.GRN = @GRN) AND (PM_GoodsIntake.RecordStatus < 201) " _
                         & "ORDER BY VW_Supplier.DisplayText"

                cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                cmd.Parameters.AddWithValue("@GRN", cboDeliveryNote.Text)

                SystemFunctions.FillComboCmd(cboSupplier, cmd)

                ' A single supplier is auto-selected, which in turn fills the consignment item
                ' combo.
                If cboSupplier.Items.Count = 1 Then cboSupplier.SelectedIndex = 0

            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck cboDeliveryNote_SelectedIndexChanged", eErrorLevel.ExceptionError)
        End Try
    End Sub
    Private Sub lnkDeliveryNote_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDeliveryNote.LinkClicked
        ' Re-runs the location handler to reload the GRN list for the current location, for
        ' example to pick up deliveries added since the last load.
        cboLocation_SelectedIndexChanged(sender, Nothing)
    End Sub

    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged
        ' ... if there is only a single StockCode for the GRN + Supplier auto-select it in the cboStockCode ComboBox
        '
        Try
            SystemFunctions.ClearCombo(cboStockCode, True)

            If cboSupplier.ID > 0 Then
                Dim cmd As SqlClient.SqlCommand
                Dim strSQL As String

                ' Items in this combo carry ConsignmentItemID rather than StockCodeID. As a
                ' result, cboStockCode.ID is a consignment item ID wherever it is used later, in
                ' the field query, the weight check, the detail grid and Save.
                strSQL = "SELECT DISTINCT PM_ConsignmentItems.ConsignmentItemID, VW_StockCode.DisplayText " _
                         & "FROM PM_Delivery INNER JOIN PM_GoodsIntake ON PM_Delivery.DeliveryID = PM_GoodsIntake.DeliveryID INNER JOIN PM_ConsignmentItems ON PM_GoodsIntake.ConsignmentItemID = PM_ConsignmentItems.ConsignmentItemID INNER JOIN VW_StockCode ON PM_ConsignmentItems.StockCodeID = VW_StockCode.StockCodeID " _
                         & "WHERE (PM_Delivery.GRN = @GRN) AND (PM_GoodsIntake.RecordStatus < 201) AND (PM_ConsignmentItems.RecordStatus < 201) AND (PM_GoodsIntake.SupplierID = @SupplierID) " _
                         & "ORDER BY VW_StockCode.DisplayText"

                cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                cmd.Parameters.AddWithValue("@GRN", cboDeliveryNote.Text)
                cmd.Parameters.AddWithValue("@SupplierID", cboSupplier.ID)

                SystemFunctions.FillComboCmd(cboStockCode, cmd)

                ' A single consignment item is auto-selected, which fills the field combo, the
                ' unit type and the detail grid.
                If cboStockCode.Items.Count = 1 Then cboStockCode.SelectedIndex = 0
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck cboSupplier_SelectedIndexChanged", eErrorLevel.ExceptionError)
        End Try
    End Sub

    Private Sub cboStockCode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockCode.SelectedIndexChanged
        Try
            SystemFunctions.ClearCombo(cboField, True)

            ' When no consignment item is selected, the field list stays empty, but quantity is
            ' still cleared and the detail grid is still refreshed below.
            If cboStockCode.ID > 0 Then
                Dim cmd As SqlClient.SqlCommand
                Dim strSQL As String

                strSQL = "SELECT DISTINCT VW_CW_FieldCropping.PMFieldCroppingID, VW_CW_FieldCropping.FieldDisplayText " _
                         & "FROM PM_GoodsIntake INNER JOIN PM_Delivery ON PM_Delivery.DeliveryID = PM_GoodsIntake.DeliveryID " _
                         & "INNER JOIN VW_CW_FieldCropping ON PM_GoodsIntake.PMFieldCroppingGUID = VW_CW_FieldCropping.PMFieldCroppingGUID " _
                         & "WHERE (PM_GoodsIntake.RecordStatus < 201) AND (PM_Delivery.GRN = @GRN) AND (PM_GoodsIntake.ConsignmentItemID = @ConsignmentItemID) " _
                         & "ORDER BY VW_CW_FieldCropping.FieldDisplayText"

                cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                cmd.Parameters.AddWithValue("@GRN", cboDeliveryNote.Text)
                cmd.Parameters.AddWithValue("@ConsignmentItemID", cboStockCode.ID)

                ' Fills the field combo with the field croppings of the intake rows for this GRN
                ' and consignment item.
                SystemFunctions.FillComboCmd(cboField, cmd, True)

                If cboField.Items.Count = 1 Then cboField.SelectedIndex = 0

                'Preselect UnitStockCodeID on the Crate unit 
                strSQL = "SELECT UnitStockCodeID FROM PM_GoodsIntake " _
                         & "INNER JOIN PM_Delivery ON PM_Delivery.DeliveryID = PM_GoodsIntake.DeliveryID " _
                         & "WHERE (PM_GoodsIntake.RecordStatus < 201) AND (PM_Delivery.GRN = @GRN) " _
                         & "AND (ConsignmentItemID = @ConsignmentItemID) AND (UnitStockCodeID IS NOT NULL)"
                ' Reusing the same command keeps the @GRN and @ConsignmentItemID parameters that
                ' were added for the field query.
                cmd.CommandText = strSQL
                Dim objResult As Object = cmd.ExecuteScalar()
                ' ExecuteScalar returns the unit stock code from the first intake row that has
                ' one. With no such row it returns Nothing, IsNumeric is False, and the current
                ' unit type is left as it is.
                If IsNumeric(objResult) Then SystemFunctions.SelectComboItem(cboUnitType, CInt(objResult), True)

            End If

            ' Clearing the quantity raises UpdateRejectWeight, so the reject weight is
            ' recalculated for the new item.
            txtQuantity.Text = ""
            FillInfoGrid()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck cboStockCode_SelectedIndexChanged", eErrorLevel.ExceptionError)
        End Try
    End Sub
    ' ----------------------------------------------------------------------------------------
    ' GRID EVENTS
    '
    ' ----------------------------------------------------------------------------------------
    Private Sub flexRejects_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexRejects.AfterEdit
        With flexRejects
            ' Keeps a spare blank row at the bottom. When a defect is chosen in the last row, a
            ' new row is added; editing only the count in that row adds nothing.
            If e.Row = .Rows.Count - 1 Then
                If Not SystemFunctions.IsNull(.Item(e.Row, "ArrivalQADefectID")) Then .Rows.Add()
            End If

            .AutoSizeCol(e.Col)
        End With
    End Sub

    ''' <summary>
    ''' Returns True only when every check passes. Any failed check shows a message and returns
    ''' False, and any exception is logged and also returns False, so Save stops in every one of
    ''' those cases.
    ''' </summary>
    Private Function ValidateData() As Boolean
        Dim blnOK As Boolean = False
        Dim cmd As SqlClient.SqlCommand
        Dim ctrl As Control
        Dim rdr As SqlClient.SqlDataReader
        Try
            ' Only the form's direct child controls are checked. Every flat combo among them must
            ' have a selection, and every text box except barcode and supplier reference must hold
            ' a non-zero number, such as quantity, gross weight and reject weight.
            For Each ctrl In Me.Controls
                If TypeOf (ctrl) Is RentaRio.FlatComboBox Then
                    Dim cbo As RentaRio.FlatComboBox = CType(ctrl, RentaRio.FlatComboBox)
                    If cbo.SelectedIndex = -1 Then
                        MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        cbo.Focus()
                        Exit Function
                    End If
                ElseIf TypeOf (ctrl) Is TextBox Then
                    Dim txt As TextBox = CType(ctrl, TextBox)
                    If txt IsNot txtBarcode And txt IsNot txtSupplierRef Then
                        If SystemFunctions.NullToZero(txt.Text) = 0 Then
                            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0014"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            txt.Focus()
                            Exit Function
                        End If
                    End If
                End If
            Next
            ' The stored procedure returns the weight totals already recorded for this GRN,
            ' supplier and consignment item. If it returns no row, all four totals stay 0.
            cmd = New SqlClient.SqlCommand
            Dim recCmd As SqlClient.SqlCommand = cmd
            With recCmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_RejectWeightCheck"
                .Parameters.AddWithValue("@ConsignmentItemID", cboStockCode.ID)
                .Parameters.AddWithValue("@SupplierID", cboSupplier.ID)
                .Parameters.AddWithValue("@GRN", cboDeliveryNote.Text)
            End With

            Dim sngIntakeWeight, sngProdInWeight, sngRejectWeight, sngProdRejectWeight As Single
            rdr = cmd.ExecuteReader
            If rdr.Read Then
                sngIntakeWeight = SystemFunctions.NullToZero(rdr("TotalIntakeWeight"), 0)
                sngRejectWeight = SystemFunctions.NullToZero(rdr("TotalRejectWeight"), 0)
                sngProdRejectWeight = SystemFunctions.NullToZero(rdr("TotalProdRejectWeight"), 0)
                sngProdInWeight = SystemFunctions.NullToZero(rdr("QuantityIntoProduction"), 0)
            End If
            rdr.Close()

            ' Arrival rejects are checked against intake weight. For example, with 500 kg intake,
            ' 480 kg already rejected and 30 kg now entered, 510 is greater than 500, so the save
            ' is refused. Production rejects are checked the same way against the weight that went
            ' into production.
            If rdoArrivalReject.Checked Then
                'arrival check
                If CType(txtWeight.Text, Single) + sngRejectWeight > sngIntakeWeight Then
                    MessageBox.Show("Reject weight cannot be larger than Intake weight (" & sngIntakeWeight & " Kgs) - Already rejected (" & sngRejectWeight & " Kgs) ", AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                End If
            Else
                ' Production check
                If CType(txtWeight.Text, Single) + sngProdRejectWeight > sngProdInWeight Then
                    MessageBox.Show("Reject weight cannot be larger than Production in weight (" & sngProdInWeight & " Kgs) - Already rejected (" & sngProdRejectWeight & " Kgs) ", AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                End If
            End If

            blnOK = True
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck ValidateData", eErrorLevel.Serious)
        End Try

        Return blnOK
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Nothing is written unless validation passed.
        If Not ValidateData() Then Exit Sub

        Try
            SystemFunctions.Hourglass(True)

            Dim intArrivalQAID, intRow As Integer
            Dim strBarcode As String
            Dim cls As clsColumnList

            ' A scanned batch uses the barcode as typed. Otherwise the barcode is taken from the
            ' live intake row matching the supplier, consignment item and location; the values
            ' built into that filter are integer IDs from the combos.
            If Me.intStockBatchID > 0 Then
                strBarcode = txtBarcode.Text
            Else
                strBarcode = SystemGlobals.PMdb.DLookup("Barcode", "PM_GoodsIntake", "SupplierID=" & cboSupplier.ID() & _
                    " AND ConsignmentItemID = " & cboStockCode.ID() & " AND LocationID = " & cboLocation.ID & " AND RecordStatus < 201")

            End If

            intArrivalQAID = 0
            ' Header row: quantity is stored as SampleCount, gross weight as UsableSize and reject
            ' weight as SampleSize. ExecuteAppend returns the new ArrivalQAID, and all later
            ' inserts depend on it being above 0.
            cls = New clsColumnList("PM_ArrivalQACheck")
            With cls
                .AddFieldValue("LocationID", cboLocation.ID, False)
                .AddFieldValue("SampleCount", SystemFunctions.NullToZero(txtQuantity.Text), False)
                .AddFieldValue("UsableSize", SystemFunctions.NullToZero(Me.txtGrossWeight.Text), False)
                .AddFieldValue("SampleSize", SystemFunctions.NullToZero(txtWeight.Text), False)
                ' RejectType is 1 for an arrival reject and 2 for a production reject.
                .AddFieldValue("RejectType", IIf(Me.rdoArrivalReject.Checked, 1, 2), False)
                .AddFieldValue("QAFlag", eStockItemQAStatus.Quarantine, False)
                .AddFieldValue("UserID", UserGlobals.gUserID, False)
                .AddFieldValue("DateEntered", Date.Now, False)
                intArrivalQAID = .ExecuteAppend(SystemGlobals.PMdb.cnn, "ArrivalQAID")
            End With

            If intArrivalQAID > 0 Then
                cls = New clsColumnList("PM_ArrivalQACheckStock")
                With cls
                    .AddFieldValue("ArrivalQAID", intArrivalQAID, False)
                    .AddFieldValue("GRN", cboDeliveryNote.Text, True)
                    .AddFieldValue("SupplierID", cboSupplier.ID(), False)
                    .AddFieldValue("ConsignmentItemID", cboStockCode.ID(), False)
                    ' Barcode and PalletNo are added only when present. PalletNo takes the field
                    ' cropping ID chosen in cboField.
                    If strBarcode <> "" Then .AddFieldValue("Barcode", strBarcode, False)
                    If cboField.ID > 0 Then .AddFieldValue("PalletNo", cboField.ID, False)
                    .AddFieldValue("SupplierRef", txtSupplierRef.Text, True)
                    .ExecuteAppend(SystemGlobals.PMdb.cnn, "ArrivalQAStockID")
                End With

                ' Builds the comment for the QA action from the defects. Counts of 3 and 0 give
                ' "DefectA (3%), DefectB": a count of 0 shows the name alone.
                Dim strCmt As String = ""
                With flexRejects
                    ' Starts at row 1 to skip the header. Rows without a numeric defect ID, such
                    ' as the spare blank row, are skipped.
                    For intRow = 1 To .Rows.Count - 1
                        If IsNumeric(.Item(intRow, "ArrivalQADefectID")) Then
                            Dim cls2 As New clsColumnList("PM_ArrivalQACheckVariable")
                            With cls2
                                .AddFieldValue("ArrivalQAID", intArrivalQAID, False)
                                .AddFieldValue("ArrivalQADefectID", flexRejects.GetData(intRow, "ArrivalQADefectID"), False)
                                .AddFieldValue("DefectCount", SystemFunctions.NullToZero(flexRejects.GetData(intRow, "DefectCount")), False)
                                .ExecuteAppend(SystemGlobals.PMdb.cnn, "ArrivalQAVariableID")
                            End With
                            If strCmt <> "" Then strCmt &= ", "
                            strCmt += .GetDataDisplay(intRow, "ArrivalQADefectID") & IIf(SystemFunctions.NullToZero(.GetData(intRow, "DefectCount")) = 0, "", " (" & .GetData(intRow, "DefectCount") & "%)")
                        End If
                    Next
                End With

                Dim objBatch As New clsStockBatch
                ' Batch steps run only when the barcode is recognised as a stock batch. The code
                ' then uses the batch's StockBatchID, PrimaryItem net weight and StockItems.
                If objBatch.BatchExists(strBarcode) Then
                    'add a QAAction to indicate the no of rejects
                    cls = New clsColumnList("PM_StockBatchQAAction")
                    cls.AddFieldValue("StockBatchID", objBatch.StockBatchID)
                    cls.AddFieldValue("QAActionID", eQAAction.RejectUpdate)
                    cls.AddFieldValue("ActionDate", Date.Now)
                    cls.AddFieldValue("QAFlag", eStockItemQAStatus.Quarantine)
                    cls.AddFieldValue("StockQuantity", SystemFunctions.NullToZero(txtWeight.Text))
                    ' Reject weight as a percentage of the batch's primary item net weight. For
                    ' example, 30 kg out of 120 kg gives 25; 150 kg out of 120 kg gives 125, which
                    ' is capped to 100.
                    Dim sngPerc As Single = SystemFunctions.NullToZero(txtWeight.Text) / objBatch.PrimaryItem.NetWeight * 100
                    If sngPerc > 100 Then sngPerc = 100
                    cls.AddFieldValue("StockPercentage", sngPerc)
                    If strCmt <> "" Then cls.AddFieldValue("Comments", strCmt)
                    cls.AddFieldValue("UserID", UserGlobals.gUserID)
                    cls.AddFieldValue("MachineName", My.Computer.Name)
                    Dim intQAActionID As Integer = cls.ExecuteAppend(SystemGlobals.PMdb.cnn, "StockQAActionID")

                    ' Only arrival rejects add a stock movement for each batch item and can
                    ' quarantine the whole batch. Production rejects stop after logging the QA
                    ' action.
                    If rdoArrivalReject.Checked Then
                        For Each StockItem As clsStockItem In objBatch.StockItems
                            StockItem.AddMovement(eMovementSource.ArrivalQA, intQAActionID)
                        Next

                        'check if stockbatch has been quarantined totally
                        If sngPerc = 100 Then
                            cls = New clsColumnList("PM_StockBatch")
                            cls.AddFieldValue("QAStatus", eStockItemQAStatus.Quarantine)
                            cls.ExecuteUpdate(SystemGlobals.PMdb.cnn, "StockBatchID=" & objBatch.StockBatchID)
                            objBatch.CloseBatch()
                        End If
                    End If

                End If

                MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0033"), MsgBoxStyle.Information, AppGlobals.MyApp)

                ' After a successful save the form is cleared (the location is kept) and focus
                ' returns to the barcode box ready for the next scan. If the header insert
                ' returned no ID, there is no message and nothing is cleared.
                ClearDetails()

                txtBarcode.Focus()
            End If


        Catch sqlex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlex, "frmRejectCheck btnSave_Click SqlException", eErrorLevel.Serious)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck btnSave_Click", eErrorLevel.Serious)
        End Try
    End Sub

    ' ----------------------------------------------------------------------------------------
    ' BUTTON EVENTS
    '
    ' ----------------------------------------------------------------------------------------
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ClearDetails()
    End Sub

    ''' <summary>
    ''' Resets the form for a new entry. Location is kept, unit type is cleared with a False flag,
    ''' other combos with True, text boxes are emptied (which triggers UpdateRejectWeight), arrival
    ''' is selected, the batch ID is reset and the grid is rebuilt.
    ''' </summary>
    Private Sub ClearDetails()
        ' ... clear form fields for new entry
        '
        For Each ctrl As Control In Me.Controls
            If TypeOf (ctrl) Is RentaRio.FlatComboBox Then
                Dim cbo As RentaRio.FlatComboBox = CType(ctrl, RentaRio.FlatComboBox)
                Select Case cbo.Name
                    Case Me.cboLocation.Name
                        'remain
                    Case Me.cboUnitType.Name
                        SystemFunctions.ClearCombo(cbo, False)
                    Case Else
                        SystemFunctions.ClearCombo(cbo, True)
                End Select
            ElseIf TypeOf (ctrl) Is TextBox Then
                Dim txt As TextBox = CType(ctrl, TextBox)
                txt.Text = ""
            End If
        Next
        rdoArrivalReject.Checked = True

        intStockBatchID = 0
        SetupRejectsGrid()

        ' Re-running the location handler reloads GRNs for the kept location. Because the barcode
        ' is now empty, the chain combos are unlocked again.
        cboLocation_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ' ----------------------------------------------------------------------------------------
    ' OTHER METHODS
    '
    ' ----------------------------------------------------------------------------------------

    Private Sub FillInfoGrid()
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Try
            SystemFunctions.Hourglass(True)

            Dim cmd As New SqlClient.SqlCommand
            Dim recCmd As SqlClient.SqlCommand = cmd
            With recCmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ConsignmentItemDetail"
                .Parameters.AddWithValue("@ConsignmentItemID", cboStockCode.ID)
            End With

            rdr = cmd.ExecuteReader

            With flexInfo
                .Redraw = False
                .Clear()

                '** figure out the no of rows
                .Rows.Count = rdr.FieldCount
                .Cols.Count = 2

                Dim row As C1.Win.C1FlexGrid.Row
                For i As Integer = 0 To rdr.FieldCount - 1
                    row = .Rows(i)

                    row(0) = SystemGlobals.myCaptions.ReadDBCaption(rdr.GetName(i))
                Next

                If rdr.HasRows Then
                    rdr.Read()
                    For i As Integer = 0 To rdr.FieldCount - 1
                        row = .Rows(i)

                        row(1) = rdr(i)
                    Next
                End If
                .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                ' Column 0 becomes a fixed, right-aligned label column beside the left-aligned
                ' values.
                .Cols.Fixed = 1
                .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

                .AutoSizeCols()
            End With

            rdr.Close()

        Catch sqlex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlex, "frmRejectCheck FillInfoGrid SqlException", eErrorLevel.MinorError)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck FillInfoGrid", eErrorLevel.ExceptionError)

        Finally
            ' The reader is closed here if an exception left it open. A SqlConnection allows only
            ' one open reader without MARS, so this keeps the shared connection usable for later
            ' commands.
            If rdr IsNot Nothing Then If Not rdr.IsClosed Then rdr.Close()
            flexInfo.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the gross weight in one of two ways, depending on the scales type. Some types return a
    ''' weight at once from a helper that reads the configured COM port. Scale1, AveryTronix and
    ''' DelmerZ2 only set up COMScales and raise the monitoring flag; COMScales_DataReceived then
    ''' fills the box later, and until then it shows the 0 written at the end here.
    ''' </summary>
    Private Sub lnkGrossWeight_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkGrossWeight.LinkClicked
        Try
            SystemFunctions.Hourglass(True)

            Dim sngWeight As Single
            ' The flag is lowered first so data from an earlier weigh request is ignored while the
            ' port is set up again.
            blnMonitorCOMPort = False

            ' The setting is read again on each click, so a changed scales type applies without
            ' reopening the form.
            iScales = SystemFunctions.NullToZero(SystemGlobals.mySettings.OptionValue("ScalesType"))

            sngWeight = 0
            Select Case iScales
                Case eScalesType.WIC_ACE40E
                    sngWeight = SystemFunctions.GetWeightFromScales(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                Case eScalesType.Jadever
                    sngWeight = SystemFunctions.GetWeightFromScalesJadever(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                Case eScalesType.WaterTech_ITAS11
                    sngWeight = SystemFunctions.GetWeightFromScalesAveryWT(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))
                Case eScalesType.Scale1
                    txtGrossWeight.Text = ""
                    ' first set the scales
                    ' COMScales_DataReceived event handles the reading of the weight
                    If SystemFunctions.SetScaleSettings(COMScales) Then
                        ' will monitor the COMPort until the weight comes in or the form is closed
                        blnMonitorCOMPort = True
                    Else
                        ' If the port setup fails, the sub exits; Finally still restores the
                        ' cursor, and the gross weight box is left empty.
                        Exit Sub
                    End If
                Case eScalesType.CASC12001A
                    sngWeight = SystemFunctions.GetWeightFromScalesDelmerCASC12001A(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))

                Case eScalesType.Endel
                    sngWeight = SystemFunctions.GetWeightFromScalesEndel(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))

                Case eScalesType.AveryTronix
                    txtGrossWeight.Text = ""
                    ' first set the scales
                    ' COMScales_DataReceived event handles the reading of the weight
                    If SystemFunctions.SetScaleAveryTronixSettings(COMScales) Then
                        ' will monitor the COMPort until the weight comes in or the form is closed
                        blnMonitorCOMPort = True
                    Else
                        Exit Sub
                    End If

                Case eScalesType.DelmerZ2
                    txtGrossWeight.Text = ""
                    ' first set the scales
                    ' COMScales_DataReceived event handles the reading of the weight
                    If SystemFunctions.SetScaleSettingsDelmerZ2(COMScales) Then
                        ' will monitor the COMPort until the weight comes in or the form is closed
                        blnMonitorCOMPort = True
                    Else
                        Exit Sub
                    End If

                Case eScalesType.EPELSA_BC060
                    sngWeight = SystemFunctions.GetWeightFromScalesEPELSA_BC060(SystemGlobals.mySettings.OptionValue("ScalesCOMPort"))

            End Select

            ' An unmatched scales type leaves sngWeight at 0, so 0 is written.
            txtGrossWeight.Text = sngWeight

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck lnkGrossWeight_LinkClicked", eErrorLevel.MinorError)
        Finally
            SystemFunctions.Hourglass(False)
        End Try
    End Sub

    Private Sub cboUnitType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUnitType.SelectedIndexChanged
        ' Looks up the default weight of the chosen unit type; with no unit type selected it uses
        ' 0. The reject weight is recalculated in both cases.
        If cboUnitType.ID > 0 Then
            Try
                Dim cmd As SqlClient.SqlCommand
                Dim strSQL As String

                strSQL = "SELECT DefaultWeight FROM VW_StockCode WHERE (StockCodeID = @StockCodeID)"

                cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                cmd.Parameters.AddWithValue("@StockCodeID", cboUnitType.ID)
                sngUnitWeight = SystemFunctions.NullToZero(cmd.ExecuteScalar)

            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck cboUnitType_SelectedIndexChanged", eErrorLevel.ExceptionError)
            End Try
        Else
            sngUnitWeight = 0
        End If

        UpdateRejectWeight(sender, e)

    End Sub

    ''' <summary>
    ''' Reject weight = gross − (quantity × unit weight + pallet weight). For example, gross 100,
    ''' quantity 10, unit 2.5 and pallet 20 give 100 − (25 + 20) = 55. A result below 0 is clipped
    ''' to 0, and a gross of 0 or blank gives 0. Writing txtWeight does not re-enter this handler,
    ''' because txtWeight is not one of the events it handles.
    ''' </summary>
    Private Sub UpdateRejectWeight(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtQuantity.TextChanged, txtGrossWeight.TextChanged
        Try
            Dim intUnit As Integer = SystemFunctions.NullToZero(txtQuantity.Text)
            Dim sngGross As Single = SystemFunctions.NullToZero(txtGrossWeight.Text)
            Dim sngReject As Single = 0
            If sngGross > 0 Then
                '** calculate reject weight
                sngReject = sngGross - ((intUnit * sngUnitWeight) + sngPalletWeight)
                If sngReject < 0 Then sngReject = 0
            End If
            txtWeight.Text = sngReject
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck UpdateRejectWeight", eErrorLevel.ExceptionError)
        End Try
    End Sub

    Private Sub txtBarcode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyUp
        Dim blnGo As Boolean = False
        ' Processing starts on Enter, or on any key once the trimmed text reaches the configured
        ' minimum length (when that setting is above 0). For example, with a minimum of 10 it
        ' fires on the 10th character and again on every key after that.
        If e.KeyCode = Keys.Enter Then
            blnGo = True
        Else
            If SystemFunctions.NullToZero(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.txtBarcodeMinChars)) > 0 Then
                If txtBarcode.Text.Trim.Length >= CInt(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.txtBarcodeMinChars)) Then
                    blnGo = True
                End If
            End If
        End If

        If blnGo Then
            Dim objBarcode As New clsBarcode(eBarcodeEngine.Regular)
            ' The returned batch ID is stored even when it is not positive, so a failed scan
            ' switches Save to the barcode lookup path.
            intStockBatchID = objBarcode.InterpretBarcode(eBarcodeType.ArrivalQA, txtBarcode.Text.Trim)

            If intStockBatchID > 0 Then
                txtBarcode.Text = UCase(txtBarcode.Text.Trim)
                SystemFunctions.Hourglass(True)
                Try
                    Dim cmd As New SqlClient.SqlCommand

                    With cmd
                        .Connection = SystemGlobals.PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_GetRejectBarcodeDetails"
                        .Parameters.AddWithValue("@Barcode", txtBarcode.Text)
                        ' Timeout is raised to at least 120 seconds for this procedure.
                        If .CommandTimeout < 120 Then .CommandTimeout = 120
                    End With

                    Dim tbl As DataTable
                    tbl = SystemFunctions.OpenDataTable(cmd)

                    If tbl.Rows.Count > 0 Then
                        Dim row As DataRow
                        row = tbl.Rows(0)
                        ' The chain is selected in order (location, GRN, supplier, item). Each
                        ' selection raises the handler that fills the next combo, so the next
                        ' value is already listed when it is selected. With the barcode present,
                        ' the location handler also locks these combos.
                        SystemFunctions.SelectComboItem(cboLocation, CType(row("LocationID"), Integer), True)
                        SystemFunctions.SelectComboItemFromText(cboDeliveryNote, CType(row("GRN"), String), True)
                        SystemFunctions.SelectComboItem(cboSupplier, CType(row("SupplierID"), Integer), True)
                        SystemFunctions.SelectComboItem(cboStockCode, CType(row("ConsignmentItemID"), Integer), True)
                        ' NullToZero turns a missing unit type into 0.
                        SystemFunctions.SelectComboItem(cboUnitType, CInt(SystemFunctions.NullToZero(row("UnitStockCodeID"))), True)
                    End If
                    tbl.Dispose()

                Catch ex As Exception
                    SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck txtBarcode_KeyUp", eErrorLevel.MinorError)
                End Try
                SystemFunctions.Hourglass(False)
            Else
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption(104), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If
        Else
            ' A key that does not start processing clears the location selection and sets the lock
            ' state of the chain from the current barcode text.
            SystemFunctions.SelectComboItem(cboLocation, -1, True)
            'make sure Location gets enabled
            If cboDeliveryNote.Items.Count > 0 And txtBarcode.Text <> "" Then
                cboLocation.Enabled = False
                cboDeliveryNote.Enabled = False
                cboSupplier.Enabled = False
                cboStockCode.Enabled = False
            Else
                cboLocation.Enabled = True
                cboDeliveryNote.Enabled = True
                cboSupplier.Enabled = True
                cboStockCode.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' SerialPort raises DataReceived on a secondary thread, so the result is written through
    ''' SetTextFromPort rather than set on the text box directly.
    ''' </summary>
    Private Sub COMScales_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles COMScales.DataReceived
        ' get the weighing scale reading

        '   - EXAMPLES: the actual value should be 39.65
        ' S,72.50Kg  ( gave 72.50 )
        ' S,22.75  ( gave 72.50 )
        ' S,40.6Kg  ( gave 40.60 )
        ' ST, GS,+       39.95kg

        Dim strCurrency As String
        Dim intPreCount As Integer
        Dim intPostCount As Integer
        Dim sngGrossWeight As Single
        Dim strReceived As String

        Try
            If blnMonitorCOMPort = False Then Exit Sub

            intPreCount = 0
            intPostCount = 0

            strCurrency = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator

            ' DelmerZ2 is read one full line at a time; the other types read whatever is buffered.
            If iScales = SystemFunctions.eScalesType.DelmerZ2 Then
                strReceived = COMScales.ReadLine
            Else
                strReceived = COMScales.ReadExisting
            End If

            If strReceived <> "" Then
                If iScales = SystemFunctions.eScalesType.AveryTronix Then
                    ' AveryTronix data keeps only digits, minus signs and dots before Val parses
                    ' it. For example, "ST, GS,+       39.95kg" becomes "39.95", which parses to
                    ' 39.95.
                    strReceived = Regex.Replace(strReceived, "[^-.0-9]", "")
                    Try
                        sngGrossWeight = Val(strReceived)
                    Catch ex As Exception
                        MessageBox.Show(ex.ToString)
                    End Try
                Else
                    sngGrossWeight = SystemFunctions.GetWeightFromText(strReceived)
                End If

                SystemFunctions.SetTextFromPort(txtGrossWeight, sngGrossWeight.ToString)
                ' The first positive reading closes the port and stops monitoring. A zero reading
                ' keeps the port open for the next data.
                If sngGrossWeight > 0 Then
                    COMScales.Close()
                    blnMonitorCOMPort = False
                End If
            Else
                SystemFunctions.SetTextFromPort(txtGrossWeight, "")
            End If


        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck COMScales_DataReceived", eErrorLevel.MinorError)
            ' After a read or parse error the port is closed, so no further readings arrive for
            ' this weigh request.
            COMScales.Close()
        End Try
    End Sub


    Private Sub txtBarcode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged

    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub

    Private Sub cboPalletType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPalletType.SelectedIndexChanged
        ' Looks up the pallet type's default weight. "(None)" has ID 0 and gives 0. The reject
        ' weight is then recalculated.
        If cboPalletType.ID > 0 Then
            Try
                Dim cmd As SqlClient.SqlCommand
                Dim strSQL As String

                strSQL = "SELECT DefaultWeight FROM VW_StockCode WHERE (StockCodeID = @StockCodeID)"

                cmd = New SqlClient.SqlCommand(strSQL, SystemGlobals.PMdb.cnn)
                cmd.Parameters.AddWithValue("@StockCodeID", cboPalletType.ID)
                sngPalletWeight = SystemFunctions.NullToZero(cmd.ExecuteScalar)

            Catch ex As Exception
                SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectCheck cboPalletType_SelectedIndexChanged", eErrorLevel.ExceptionError)
            End Try
        Else
            sngPalletWeight = 0
        End If

        UpdateRejectWeight(sender, e)

    End Sub
End Class
