' Builds and previews three production reports from a date range, a supplier, an optional field
' and an optional stock code. Changing the supplier refills the field list, and the report radio
' buttons show or hide the stock code filter. On preview the user's rows in TEMP_Selected are
' first deleted, then refilled with either goods intake IDs or field IDs, depending on the report
' and on which filters are set. A stored procedure is then built with the same user ID and date
' range and handed to clsReports for display. The delete must run before the insert, or rows from
' an earlier preview would stay in the selection.
#Region " Imports "

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.ErrorHandler
Imports Lanvalor.TT.Common.LoggerClass
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.DBCommon

Imports Lanvalor.TT.Common.CaptionClass
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.clsReports

#End Region


Public Class frmPrintFieldProduction

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the default range to the last seven days including today, then fills the supplier and
    ''' stock code lists. Any error here is logged at Fatal level rather than shown.
    ''' </summary>
    Private Sub frmPrintFieldProduction_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            InitialiseModule()
            dtpFrom.Value = Date.Today.AddDays(-7)      '7 days ago
            dtpTo.Value = Date.Today

            FillSupplierCombo(cboSupplier, True, 1)
            FillStockCodeCombo(cboStockCode, True, 1)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintFieldProduction_Load", eErrorLevel.Fatal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the rows for the chosen report in three steps. Clear this user's selection, insert the
    ''' new one, then run the report procedure. Field beats supplier, and supplier beats the
    ''' any-supplier case. For example, with both a supplier and a field chosen, only the field
    ''' filters the goods intakes. Every error is logged rather than shown.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Dim sSQL As String
        Dim cmdExecute As SqlClient.SqlCommand
        Dim cmdSub As SqlClient.SqlCommand
        Dim cmdFields As SqlClient.SqlCommand
        Dim rptReport As clsReports
        Dim dt As DataTable

        Try

            'Main supplier must be selected
            If cboSupplier.SelectedIndex = -1 Then
                ' Only a combo with nothing picked is stopped here. A picked entry whose ID is not
                ' positive goes on to the any-supplier queries below.
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, MyApp)
                cboSupplier.Focus()
                Exit Sub
            End If

            'Delete items from the TEMP_Selected table belonging to this user 
            sSQL = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            ' Scoped to the current user, so other users' selections in the same table are kept.
            cmdExecute = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            cmdExecute.Parameters.AddWithValue("@UserID", gUserID)
            cmdExecute.ExecuteNonQuery()

            ' Covers both the field production and field stock reports. Both fill TEMP_Selected
            ' with goods intake IDs filtered by the arrival date range.
            If radCroppingPackout.Checked = False Then      'Field Production Options

                ' A chosen field restricts intakes to those whose cropping belongs to that field.
                ' The supplier combo is then not used as a filter.
                If cboField.ID > 0 Then
                    'Get the goods intake directly against a field
                    'Put the list of goods intake codes into the TEMP_Selected table.
                    If cboStockCode.ID > 0 Then
                        cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) " & _
                            "SELECT DISTINCT @UserID AS UserID, VW_GoodsIntake.GoodsIntakeID " & _
                            "FROM VW_GoodsIntake INNER JOIN VW_CW_FieldCropping " & _
                            "ON VW_GoodsIntake.PMFieldCroppingGUID = VW_CW_FieldCropping.PMFieldCroppingGUID " & _
                            "WHERE (VW_CW_FieldCropping.PMFieldID = @PMFieldID) " & _
                            "AND (VW_GoodsIntake.StockCodeID = @StockCodeID) AND VW_GoodsIntake.DateArrived BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTo.Value), True), PMdb.cnn)
                        ' Added only in this branch because only this query text has a stock code
                        ' condition.
                        cmdFields.Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
                    Else
                        ' The date bounds are joined into the SQL text through SQLDate, while the
                        ' IDs go in as parameters. The upper bound goes through EndOfDate, the
                        ' same value later passed to the report procedure as @DateTo.
                        cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) " & _
                            "SELECT DISTINCT @UserID AS UserID, VW_GoodsIntake.GoodsIntakeID " & _
                            "FROM VW_GoodsIntake INNER JOIN VW_CW_FieldCropping " & _
                            "ON VW_GoodsIntake.PMFieldCroppingGUID = VW_CW_FieldCropping.PMFieldCroppingGUID " & _
                            "WHERE (VW_CW_FieldCropping.PMFieldID = @PMFieldID) AND VW_GoodsIntake.DateArrived BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTo.Value), True), PMdb.cnn)
                    End If
                    ' Added after the inner If because both field queries use @PMFieldID.
                    cmdFields.Parameters.AddWithValue("@PMFieldID", cboField.ID)

                Else
                    'Find goods intakes directly connected to the selected supplier,
                    'or to any supplier of type 1 when none is selected.
                    'Put the list of goods intake codes into the TEMP_Selected table.

                    If cboSupplier.ID > 0 Then
                        ' Supplier chosen: intakes are matched on the intake's own SupplierID,
                        ' with the stock code filter applied when a stock code is picked.
                        If cboStockCode.ID > 0 Then
                            cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) " & _
                                "SELECT DISTINCT @UserID AS UserID, GoodsIntakeID " & _
                                "FROM VW_GoodsIntake WHERE (SupplierID = @SupplierID) AND (StockCodeID = @StockCodeID) AND VW_GoodsIntake.DateArrived BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTo.Value), True), PMdb.cnn)
                            cmdFields.Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
                        Else
                            cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) " & _
                                "SELECT DISTINCT @UserID AS UserID, GoodsIntakeID " & _
                                "FROM VW_GoodsIntake WHERE (SupplierID = @SupplierID) AND VW_GoodsIntake.DateArrived BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTo.Value), True), PMdb.cnn)
                        End If
                        ' Both supplier queries above use @SupplierID, so it is bound once here.
                        cmdFields.Parameters.AddWithValue("@SupplierID", cboSupplier.ID)
                    Else
                        ' No supplier: the join to VW_Supplier limits intakes to suppliers whose
                        ' SupplierTypeID is 1.
                        If cboStockCode.ID > 0 Then
                            cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) " & _
                            "SELECT DISTINCT @UserID AS UserID, VW_GoodsIntake.GoodsIntakeID " & _
                            "FROM VW_Supplier INNER JOIN " & _
                            "VW_GoodsIntake ON VW_Supplier.SupplierID = VW_GoodsIntake.SupplierID " & _
                            "WHERE (VW_Supplier.SupplierTypeID = 1) AND (VW_GoodsIntake.StockCodeID = @StockCodeID) " & _
                            "AND VW_GoodsIntake.DateArrived BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTo.Value), True), PMdb.cnn)
                            cmdFields.Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
                        Else
                            cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) " & _
                            "SELECT DISTINCT @UserID AS UserID, VW_GoodsIntake.GoodsIntakeID " & _
                            "FROM VW_Supplier INNER JOIN " & _
                            "VW_GoodsIntake ON VW_Supplier.SupplierID = VW_GoodsIntake.SupplierID " & _
                            "WHERE (VW_Supplier.SupplierTypeID = 1) " & _
                            "AND VW_GoodsIntake.DateArrived BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTo.Value), True), PMdb.cnn)
                        End If
                    End If
                End If
                ' Every one of the six insert queries above refers to @UserID, so it is bound once
                ' after the branches. DISTINCT keeps each intake ID to one row per user.
                cmdFields.Parameters.AddWithValue("@UserID", gUserID)
                cmdFields.ExecuteNonQuery()

                ' If neither report button is checked, the selection is still written but no
                ' report is shown.
                If radFieldProduction.Checked = True Then
                    'Produce the Field Production Report

                    cmdExecute = New SqlClient.SqlCommand
                    With cmdExecute
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "RPT_FieldProduction_Intake"
                        ' Raises the timeout to at least 180 seconds, from the 30-second default
                        ' of a new SqlCommand. A larger value already set is left unchanged.
                        If .CommandTimeout < 180 Then .CommandTimeout = 180
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                        .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                    End With

                    ' The second procedure feeds the subreport. It takes the same user ID and date
                    ' range as the main one, so both read the same selection.
                    cmdSub = New SqlClient.SqlCommand
                    With cmdSub
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "RPT_FieldProduction_Output"
                        If .CommandTimeout < 180 Then .CommandTimeout = 180
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                        .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                    End With

                    ' In debug mode each procedure is run once more and its schema and data are
                    ' written to XML files. Any failure is ignored so the preview still goes
                    ' ahead.
                    If SystemGlobals.blnDebug Then
                        Try
                            dt = OpenDataTable(cmdExecute)
                            dt.WriteXmlSchema("C:\Development\Produce Manager\Production\Reports\FieldProductionReport.xsd")
                            dt.WriteXml("C:\Development\Produce Manager\Production\Reports\FieldProductionReportData.xml")
                            dt = OpenDataTable(cmdSub)
                            dt.WriteXmlSchema("C:\Development\Produce Manager\Production\Reports\FieldProductionReportSub.xsd")
                            dt.WriteXml("C:\Development\Produce Manager\Production\Reports\FieldProductionReportSubData.xml")
                            dt.Dispose()
                        Catch ex As Exception
                            ' swallow this error, we dont care
                        End Try
                    End If

                    rptReport = New clsReports

                    With rptReport
                        .LoadReportFile("Lanvalor.TT.Production", "ProductionReports.xml")
                        ' Passes the main command and report name, then the subreport name and its
                        ' command. The two unused subreport slots are left as Nothing.
                        .ViewReport(cmdExecute, "rptFieldProduction", Me, False, "rptFieldProductionSub", cmdSub, Nothing, Nothing)
                    End With

                ElseIf radFieldStock.Checked Then
                    'Produce the Field Stock Movements Report

                    cmdExecute = New SqlClient.SqlCommand
                    With cmdExecute
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        If .CommandTimeout < 300 Then .CommandTimeout = 300
                        .CommandText = "RPT_FieldStock"
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                        .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                    End With

                    If SystemGlobals.blnDebug Then
                        Try
                            dt = OpenDataTable(cmdExecute)
                            dt.WriteXmlSchema("C:\Development\Produce Manager\Production\Reports\FieldStockReport.xsd")
                            dt.Dispose()
                        Catch ex As Exception
                            ' swallow this error, we dont care
                        End Try
                    End If

                    rptReport = New clsReports

                    With rptReport
                        .LoadReportFile("Lanvalor.TT.Production", "ProductionReports.xml")
                        ' No subreport here, so every subreport argument is Nothing.
                        .ViewReport(cmdExecute, "rptFieldStock", Me, False, Nothing, Nothing, Nothing, Nothing)
                    End With
                End If
            Else
                'Dealing with the Cropping Packout Report
                If cboField.ID > 0 Then
                    ' A single chosen field is inserted directly as the only selected row.
                    cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES(@UserID, @PMFieldID)", PMdb.cnn)
                    cmdFields.Parameters.AddWithValue("@PMFieldID", cboField.ID)
                Else
                    ' Without a field, every field of a farm linked to the supplier is listed.
                    ' With no supplier either, every field that has farm info is listed.
                    If cboSupplier.ID > 0 Then
                        'Get the list of the supplier's fields and put into TEMP_Selected
                        cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) " & _
                        "SELECT DISTINCT @UserID AS UserID, VW_CW_Field.PMFieldID " & _
                        "FROM VW_CW_Field INNER JOIN VW_CW_FarmInfo ON VW_CW_Field.PMFarmerID = VW_CW_FarmInfo.PMFarmerID " & _
                        "WHERE (VW_CW_FarmInfo.SupplierID = @SupplierID)", PMdb.cnn)
                        cmdFields.Parameters.AddWithValue("@SupplierID", cboSupplier.ID)
                    Else
                        'Put every field with farm info in to TEMP_Selected
                        cmdFields = New SqlClient.SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) " & _
                        "SELECT DISTINCT @UserID AS UserID, VW_CW_Field.PMFieldID " & _
                        "FROM VW_CW_Field INNER JOIN VW_CW_FarmInfo ON VW_CW_Field.PMFarmerID = VW_CW_FarmInfo.PMFarmerID", PMdb.cnn)
                    End If
                End If

                ' All three packout insert queries use @UserID, so it is bound after the branches.
                cmdFields.Parameters.AddWithValue("@UserID", gUserID)
                cmdFields.ExecuteNonQuery()

                cmdExecute = New SqlClient.SqlCommand
                With cmdExecute
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    ' As with the other reports, the procedure gets the user ID and the same From
                    ' and EndOfDate(To) bounds used elsewhere.
                    .CommandText = "RPT_CroppingPackout"
                    If .CommandTimeout < 180 Then .CommandTimeout = 180
                    .Parameters.AddWithValue("@UserID", gUserID)
                    .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                    .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                End With

                ' Debug mode writes only the schema here, and any error is ignored.
                If SystemGlobals.blnDebug Then
                    Try
                        dt = OpenDataTable(cmdExecute)
                        dt.WriteXmlSchema("C:\Development\Produce Manager\Production\Reports\CroppingPackoutReport.xsd")
                        dt.Dispose()
                    Catch ex As Exception
                        ' swallow this error, we dont care
                    End Try
                End If

                rptReport = New clsReports

                With rptReport
                    .LoadReportFile("Lanvalor.TT.Production", "ProductionReports.xml")
                    .ViewReport(cmdExecute, "rptCroppingPackout", Me, False, Nothing, Nothing, Nothing, Nothing)
                End With
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintFieldProduction btnPreview_Click", eErrorLevel.Exception, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the field list consistent with the supplier, so a field from another supplier cannot
    ''' stay selected after the supplier changes.
    ''' </summary>
    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged
        FillFieldCombo()
    End Sub

    ''' <summary>
    ''' Clears the field combo and reloads it with PMFieldID and FieldName pairs sorted by name.
    ''' Fields without a name are skipped.
    ''' </summary>
    Private Sub FillFieldCombo()
        Dim sSQL As String
        'If a supplier is selected, list only the fields of that supplier's farms
        'Otherwise list the fields of all farms linked to a supplier
        Try
            Hourglass(True)

            'Fill in Field names 
            ClearCombo(cboField, True)
            ' Index 0 is treated as no specific supplier and lists fields of farms linked to any
            ' supplier. Preview instead checks the selected ID.
            If cboSupplier.SelectedIndex > 0 Then
                'A Supplier is selected, select the fields belonging to him only
                sSQL = "SELECT VW_CW_Field.PMFieldID, VW_CW_Field.FieldName " & _
                "FROM VW_CW_FarmInfo INNER JOIN " & _
                "VW_CW_Field ON VW_CW_FarmInfo.PMFarmerID = VW_CW_Field.PMFarmerID " & _
                "WHERE (VW_CW_FarmInfo.SupplierID = " & cboSupplier.ID & ") AND (VW_CW_Field.FieldName IS NOT NULL) " & _
                "ORDER BY VW_CW_Field.FieldName"
            Else
                'No supplier is selected, select fields of farms linked to any supplier
                sSQL = "SELECT VW_CW_Field.PMFieldID, VW_CW_Field.FieldName " & _
                "FROM VW_CW_FarmInfo INNER JOIN " & _
                "VW_CW_Field ON VW_CW_FarmInfo.PMFarmerID = VW_CW_Field.PMFarmerID " & _
                "WHERE (VW_CW_FarmInfo.SupplierID IS NOT NULL) AND (VW_CW_Field.FieldName IS NOT NULL) " & _
                "ORDER BY VW_CW_Field.FieldName"
            End If
            Call FillComboSQL(cboField, sSQL, True, 0)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmPrintFieldProduction FillFieldCombo", eErrorLevel.Exception, "", False)
        End Try
        ' Placed after the Try block so the cursor is restored even when loading fails and the
        ' error is logged.
        Hourglass(False)
    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons. Only the packout state matters here, because the
    ''' packout selection never filters by stock code.
    ''' </summary>
    Private Sub rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radFieldProduction.CheckedChanged, radCroppingPackout.CheckedChanged, radFieldStock.CheckedChanged
        lblStockCode.Visible = Not radCroppingPackout.Checked
        cboStockCode.Visible = Not radCroppingPackout.Checked
    End Sub

End Class
