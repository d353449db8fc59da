' Lets the user pick a harvest crew, a date range and one of three reports (harvest allocation,
' allocation summary or harvest barcodes), then preview or print it. Preview and Print share one
' handler. That handler first rewrites the current user's rows in TEMP_Selected with the chosen
' crew, or with all active crews, and then runs the report procedure with the same gUserID.
' Changing the crew, either date or the barcode option calls PopulateConsignments. It fills the
' consignment combo only while barcodes is selected. State is shared through globals such as
' gUserID, PMdb.cnn and mySettings.
Imports System
Imports System.Drawing.Printing
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common

Public Class frmPrintHarvestAllocation

#Region " Frm Load "

    ''' <summary>
    ''' InitialiseModule runs before any control is filled. Setting the dates may raise
    ''' ValueChanged, which calls PopulateConsignments; while barcodes is not selected, that only
    ''' disables the consignment combo.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitialiseModule()

        FillHarvestCrewCombo()
        dtpFrom.Value = Date.Today
        ' The default window runs from today to two days ahead.
        dtpTo.Value = Date.Today.AddDays(2)
        radHarvestAllocation.Checked = True

    End Sub

    ''' <summary>
    ''' Loads user groups of GroupTypeID 1 into the crew combo, passing gHarvestCrewID to
    ''' FillComboSQL. Errors are logged at medium level, and the Finally block always restores the
    ''' cursor.
    ''' </summary>
    Private Sub FillHarvestCrewCombo()

        Try

            Hourglass(True)


            Dim strSQL As String = "SELECT UserGroupID, DisplayText FROM VW_UserGroup WHERE (GroupTypeID = 1) ORDER BY GroupName"
            FillComboSQL(cboHarvestCrew, strSQL, True, gHarvestCrewID)

        Catch ex As Exception

            ErrLog.WriteToErrLog(ex, "frmPrintHarvestAllocation FillHarvestCrewCombo", eErrorLevel.medium)

        Finally

            Hourglass(False)

        End Try

    End Sub


#End Region

#Region " Button Code "

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' The form is taken out of the Forms collection before it closes.
        Forms.Remove(Me)
        Me.Close()

    End Sub
    ''' <summary>
    ''' Handles both buttons, and sender tells them apart. Phase one rebuilds TEMP_Selected, and any
    ''' failure there exits before a report runs. Phase two runs the report for the checked radio
    ''' button. The allocation report is always previewed, even when Print was pressed.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click, btnPrint.Click

        Hourglass(True)

        ' Set up cTmpsel table.
        Try

            ' Clears this user's earlier selection so rows from a previous run do not add to the
            ' new one.
            Dim cmdDelTmpSel As String = "DELETE FROM TEMP_Selected WHERE (UserID = " & gUserID & ")"
            Dim sqlCmd As New SqlClient.SqlCommand(cmdDelTmpSel, PMdb.cnn)
            sqlCmd.ExecuteNonQuery()

            Dim cmdPopTmpSel As String
            ' SelectedIndex 0 (the first entry) or -1 (nothing selected) selects every group with
            ' RecordStatus below 180. Otherwise a single row holds the chosen crew's ID and text.
            ' INSERT ... SELECT maps columns by position, so the SupplierID and SupplierName
            ' aliases have no effect.
            If cboHarvestCrew.SelectedIndex <= 0 Then
                cmdPopTmpSel = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                                "SELECT UserGroupID, GroupName, " & gUserID & " AS UserID " & _
                                "FROM PM_UserGroup WHERE (RecordStatus < 180)"
            Else
                cmdPopTmpSel = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                                "SELECT " & cboHarvestCrew.ID() & " AS SupplierID, @SupplierName AS SupplierName, " & gUserID & " AS UserID"
                ' The parameter is added to the command that already ran the delete. Only the new
                ' command text uses it.
                sqlCmd.Parameters.AddWithValue("@SupplierName", cboHarvestCrew.Text)
            End If

            sqlCmd.CommandText = cmdPopTmpSel
            sqlCmd.ExecuteNonQuery()

        Catch SqlExcp As SqlClient.SqlException
            ' The cursor is reset here because Exit Sub skips the reset at the end of the handler.
            ErrLog.WriteToErrLog(SqlExcp, "frmPrintConsignments btnPreview_Click SelectData SqlException", eErrorLevel.high)
            Hourglass(False)
            Exit Sub
        Catch Excp As Exception
            ErrLog.WriteToErrLog(Excp, "frmPrintConsignments btnPreview_Click SelectData", eErrorLevel.high)
            Hourglass(False)
            Exit Sub
        End Try

        If radHarvestAllocation.Checked Then

            Try

                Dim cmdRpt As New SqlClient.SqlCommand
                With cmdRpt
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    ' A new SqlCommand starts at the default 30 seconds, so this raises the
                    ' timeout to 180.
                    If .CommandTimeout < 180 Then .CommandTimeout = 180
                    .CommandText = "RPT_HarvestAllocation"

                    .Parameters.AddWithValue("@UserID", gUserID)
                    .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                    ' The end date goes through EndOfDate, as in PopulateConsignments, so the
                    ' reports and the consignment list use the same range.
                    .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                End With

                ' In debug mode the procedure runs one extra time only to write an XSD schema of
                ' its result.
                If blnDebug Then
                    With OpenDataTable(cmdRpt)
                        .WriteXmlSchema("C:\Development\LanvalorTT\ProduceManager\Procurement\Reports\HarvestAllocationReport.xsd")
                        .Dispose()
                    End With
                End If

                Dim clsRpt As New clsReports

                With clsRpt
                    If blnDebug Then
                        ' Both branches load the same report file.
                        .LoadReportFile("Lanvalor.TT.Procurement", "ProcurementReports.xml")
                    Else
                        .LoadReportFile("Lanvalor.TT.Procurement", "ProcurementReports.xml")
                    End If

                    .ViewReport(cmdRpt, "rptHarvestAllocation", Me)

                End With

            Catch SqlExcp As SqlClient.SqlException
                ErrLog.WriteToErrLog(SqlExcp, "frmPrintHarvestAllocation btnPreview_Click SqlException", eErrorLevel.high)
            Catch Excp As Exception
                ErrLog.WriteToErrLog(Excp, "frmPrintHarvestAllocation btnPreview_Click", eErrorLevel.high)
            End Try

        ElseIf radHarvestSummary.Checked Then

            Try

                Dim cmdRptSum As New SqlClient.SqlCommand
                With cmdRptSum
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    If .CommandTimeout < 180 Then .CommandTimeout = 180
                    .CommandText = "RPT_HarvestAllocationSummary"

                    .Parameters.AddWithValue("@UserID", gUserID)
                    .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                    .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                End With

                ' Errors while writing the debug schema are swallowed, so the report still runs.
                If blnDebug Then
                    Try
                        With OpenDataTable(cmdRptSum)
                            .WriteXmlSchema("C:\Work Files\Development\Produce Manager\Procurement\Reports\HarvestAllocationReportSummary.xsd")
                            .Dispose()
                        End With
                    Catch excp As Exception

                    End Try

                End If

                Dim clsRpt As New clsReports

                With clsRpt

                    ' In debug mode the report XML is read from a path relative to AppPath, and a
                    ' new clsCustomReportSize is assigned. Otherwise the file is loaded through
                    ' LoadReportFile.
                    If blnDebug Then

                        Dim xmlSource As New Xml.XmlDocument
                        xmlSource.Load(SystemGlobals.AppPath & "..\..\Procurement\Reports\ProcurementReports.xml")
                        .ReportXml = xmlSource
                        .ReportSize = New clsCustomReportSize

                    Else

                        .LoadReportFile("Lanvalor.TT.Procurement", "ProcurementReports.xml")

                    End If


                    If sender Is btnPreview Then

                        .ViewReport(cmdRptSum, "rptHarvestAllocationSummary", Me, True)

                    Else

                        With PrintDialog

                            ' The summary reuses the rptHarvestBarcode_Copies and
                            ' rptHarvestBarcode_Collate options. Copies and collate saved from
                            ' either report apply to both.
                            .Document = clsRpt.PrintReport(cmdRptSum, "rptHarvestAllocationSummary", Me, True)

                            If mySettings.OptionValue("rptHarvestBarcode_Copies") <> Nothing Then
                                .PrinterSettings.Copies = CType(mySettings.OptionValue("rptHarvestBarcode_Copies"), Short)
                            End If
                            If mySettings.OptionValue("rptHarvestBarcode_Collate") <> Nothing Then
                                .PrinterSettings.Collate = CType(mySettings.OptionValue("rptHarvestBarcode_Collate"), Boolean)
                            End If

                            ' The options are saved and the document printed only when the dialog
                            ' returns OK. Cancel leaves the stored values unchanged.
                            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                ' Save settings and print.
                                mySettings.OptionValue("rptHarvestBarcode_Copies") = .PrinterSettings.Copies
                                mySettings.OptionValue("rptHarvestBarcode_Collate") = .PrinterSettings.Collate
                                .Document.Print()
                            End If

                        End With

                    End If

                End With

            Catch SqlExcp As SqlClient.SqlException
                ErrLog.WriteToErrLog(SqlExcp, "frmPrintHarvestAllocation btnPreview_Click SqlException", eErrorLevel.high)
            Catch Excp As Exception
                ErrLog.WriteToErrLog(Excp, "frmPrintHarvestAllocation btnPreview_Click", eErrorLevel.high)
            End Try

        ElseIf radBarcodes.Checked Then

            Try

                Dim cmdRpt As New SqlClient.SqlCommand
                With cmdRpt
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    If .CommandTimeout < 180 Then .CommandTimeout = 180

                    ' The same command object runs twice. First it runs as
                    ' QRY_GenerateHarvestBarcodes with three parameters, then it is retargeted to
                    ' RPT_HarvestBarcodes. Because @ConsignmentID is added after the first run,
                    ' only the report receives it, along with the three earlier parameters.
                    .CommandText = "QRY_GenerateHarvestBarcodes"
                    .Parameters.AddWithValue("@UserID", gUserID)
                    .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                    .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                    .ExecuteNonQuery()

                    .CommandText = "RPT_HarvestBarcodes"
                    ' The leading entry added by PopulateConsignments has ID 0, so choosing it
                    ' sends DBNull. Any real consignment sends its ID, for example 57 sends 57.
                    .Parameters.AddWithValue("@ConsignmentID", IIf(cboConsignment.ID() > 0, cboConsignment.ID(), DBNull.Value))

                End With

                If blnDebug Then
                    Try
                        With OpenDataTable(cmdRpt)
                            .WriteXmlSchema("C:\Development\Produce Manager\Procurement\Reports\HarvestBarcode.xsd")
                            .Dispose()
                        End With
                    Catch excp As Exception
                        ' Debug schema failures are logged at medium level but do not stop the
                        ' report.
                        ErrLog.WriteToErrLog(excp, "frmPrintHarvestAllocation btnPreview_Click DEBUG", eErrorLevel.medium, , True)
                    End Try

                End If

                Dim clsRptBarcode As New clsReports

                clsRptBarcode.LoadReportFile("Lanvalor.TT.Procurement", "ProcurementReports.xml")

                If sender Is btnPreview Then

                    clsRptBarcode.ViewReport(cmdRpt, "rptHarvestBarcode", Me, True)

                Else

                    With PrintDialog

                        .Document = clsRptBarcode.PrintReport(cmdRpt, "rptHarvestBarcode", Me, True)

                        If mySettings.OptionValue("rptHarvestBarcode_Copies") <> Nothing Then
                            .PrinterSettings.Copies = CType(mySettings.OptionValue("rptHarvestBarcode_Copies"), Short)
                        End If
                        If mySettings.OptionValue("rptHarvestBarcode_Collate") <> Nothing Then
                            .PrinterSettings.Collate = CType(mySettings.OptionValue("rptHarvestBarcode_Collate"), Boolean)
                        End If

                        If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            ' Save settings and print.
                            mySettings.OptionValue("rptHarvestBarcode_Copies") = .PrinterSettings.Copies
                            mySettings.OptionValue("rptHarvestBarcode_Collate") = .PrinterSettings.Collate
                            .Document.Print()
                        End If

                    End With

                End If

            Catch SqlExcp As SqlClient.SqlException
                ErrLog.WriteToErrLog(SqlExcp, "frmPrintHarvestAllocation btnPreview_Click SqlException", eErrorLevel.high)
            Catch Excp As Exception
                ErrLog.WriteToErrLog(Excp, "frmPrintHarvestAllocation btnPreview_Click", eErrorLevel.high)
            End Try
        End If

        Hourglass(False)

    End Sub

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Refreshes or disables the consignment list, and enables Print only while barcodes is
    ''' checked.
    ''' </summary>
    Private Sub radBarcodes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radBarcodes.CheckedChanged
        PopulateConsignments()
        btnPrint.Enabled = radBarcodes.Checked
    End Sub

    Private Sub dtpFrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged
        PopulateConsignments()
    End Sub

    Private Sub dtpTo_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTo.ValueChanged
        PopulateConsignments()
    End Sub

    ''' <summary>
    ''' While barcodes is checked, this enables the consignment combo and lists each distinct
    ''' consignment that has a harvest allocation and an order date in range, newest number first.
    ''' The first entry is caption 31 with ID 0, followed by one entry per consignment. When
    ''' barcodes is not checked, the combo is only disabled and keeps its items.
    ''' </summary>
    Private Sub PopulateConsignments()

        Dim sqlRdr As SqlClient.SqlDataReader = Nothing

        Dim sqlCmd As New SqlClient.SqlCommand
        Dim cmbItem As FlatComboBoxItem

        Try

            If radBarcodes.Checked Then

                cboConsignment.Enabled = True

                With sqlCmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.Text
                    ' AND binds tighter than OR. A row therefore matches when its date is in range
                    ' and either its allocation belongs to @UserGroupID or @UserGroupID is null.
                    .CommandText = "SELECT DISTINCT VW_Consignments.ConsignmentID, VW_Consignments.ConsignmentNo, VW_Consignments.OrderDate " & _
                                    "FROM PM_ConsignmentItems INNER JOIN PM_HarvestAllocation ON PM_ConsignmentItems.ConsignmentItemID = PM_HarvestAllocation.ConsignmentItemID INNER JOIN VW_Consignments ON PM_ConsignmentItems.ConsignmentID = VW_Consignments.ConsignmentID " & _
                                    "WHERE (VW_Consignments.OrderDate BETWEEN @DateFrom AND @DateTo) AND (PM_HarvestAllocation.UserGroupID = @UserGroupID) " & _
                                    "OR (VW_Consignments.OrderDate BETWEEN @DateFrom AND @DateTo) AND (@UserGroupID IS NULL) " & _
                                    "ORDER BY VW_Consignments.ConsignmentNo DESC"

                    ' A crew ID of 0 or less sends NULL, which lists consignments for all crews.
                    If cboHarvestCrew.ID > 0 Then
                        .Parameters.AddWithValue("@UserGroupID", cboHarvestCrew.ID)
                    Else
                        .Parameters.AddWithValue("@UserGroupID", DBNull.Value)
                    End If

                    .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                    .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                    sqlRdr = .ExecuteReader
                End With

                If radBarcodes.Checked Then

                    ClearCombo(cboConsignment)
                    With cboConsignment
                        .BeginUpdate()
                        cmbItem = New FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(31), "", "", "", 0)
                        .Items.Add(cmbItem)
                        Do While sqlRdr.Read
                            ' Each entry shows ConsignmentNo followed by the order date in
                            ' parentheses, and it carries ConsignmentID as its ID for the barcode
                            ' report.
                            cmbItem = New FlatComboBoxItem(sqlRdr.Item("ConsignmentNo") & " (" & sqlRdr.Item("OrderDate") & ")", "", "", "", sqlRdr.Item("ConsignmentID"))
                            .Items.Add(cmbItem)
                        Loop
                        .SelectedIndex = 0
                        .EndUpdate()
                        sqlRdr.Close()
                    End With

                End If

            Else

                cboConsignment.Enabled = False

            End If

        Catch excp As Exception
            ErrLog.WriteToErrLog(excp, "frmPrintHarvestAllocation radBarcodes_CheckedChanged", eErrorLevel.high)
        End Try
    End Sub

    Private Sub cboHarvestCrew_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboHarvestCrew.SelectedIndexChanged
        PopulateConsignments()
    End Sub

    Private Sub radHarvestSummary_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radHarvestSummary.CheckedChanged
        ' Print follows the summary radio button here, as it follows barcodes in
        ' radBarcodes_CheckedChanged.
        btnPrint.Enabled = radHarvestSummary.Checked
    End Sub

#End Region

End Class
