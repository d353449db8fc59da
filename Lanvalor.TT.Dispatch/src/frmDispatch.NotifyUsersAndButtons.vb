' Event handlers and a notification routine for the dispatch form. They print a label for the
' lorry grid's selected row, open status and stock popups for the chosen sales order, soft-delete
' a dispatch that has no live items, save the barcode auto-scan option, and read or set up a
' weighing scale. NotifyUsers builds two notifications once the lorry is marked complete. Each one
' clears and refills the current user's TEMP_Selected rows, renders a report to a temporary PDF
' under AppPath, reruns the report command for a text summary, passes both to AddNotification,
' then deletes the PDF. The handlers share form state such as intDispatchID, intDispatchItemID and
' gUserID rather than taking parameters.
Imports System.Math
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common

Partial Public Class frmDispatch
    Inherits System.Windows.Forms.Form

#Region "Member variables"
#End Region

    Private Sub btnDispatchLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDispatchLabel.Click

        Try
            Dim oStockBatch As New Lanvalor.TT.StockControl.clsStockBatch

            ' The barcode comes from the Barcode column of the lorry grid's current row and is
            ' only used to check that the batch exists. The label itself is printed for the form's
            ' intDispatchItemID.
            Dim strBarcode As String = CType(flexLorry(flexLorry.Row, "Barcode"), String)

            If oStockBatch.BatchExists(strBarcode) Then
                oStockBatch.PrintLabel(intDispatchItemID, True)
            Else
                ' When no batch matches the barcode, caption 104 is shown and focus goes back to
                ' the grid so the user can pick another row.
                MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                flexLorry.Focus()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatch btnDispatchLabel_Click", Lanvalor.TT.Common.eErrorLevel.Normal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing unless the lorry is marked complete. The two notifications sit in separate Try
    ''' blocks, so a failure building the first is logged and the second is still attempted.
    ''' </summary>
    Private Sub NotifyUsers()
        '------------------------------------------
        ' Send notifications to interested parties
        '------------------------------------------

        If me.chkLorryComplete.Checked = False then return

' Notification 5 - Dispatch Note
        Try
            ' The scalar function returns the recipients for notification 5 as one value. A null
            ' result means nobody is subscribed, and the whole block is skipped.
            Dim oCmd As New SqlCommand("SELECT dbo.FNC_NotificationUsers(5)", PMdb.cnn)
            Dim oUsers As Object = oCmd.ExecuteScalar

            If IsNull(oUsers) = False Then

                ' Any earlier selection rows for this user are removed first, so the INSERT below
                ' leaves exactly one row for the current dispatch. The report commands afterwards
                ' are given only the user ID.
                Dim strSQL As String = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
                oCmd = New SqlCommand(strSQL, PMdb.cnn)
                oCmd.Parameters.AddWithValue("@UserID", gUserID)
                oCmd.ExecuteNonQuery()

                oCmd = New SqlCommand("INSERT INTO TEMP_Selected (UserID, SelectedID) VALUES (@UserID, @DispatchID)", PMdb.cnn)
                oCmd.Parameters.AddWithValue("@UserID", gUserID)
                oCmd.Parameters.AddWithValue("@DispatchID", intDispatchID)
                oCmd.ExecuteNonQuery()

                ' Dispatch
                oCmd = New SqlCommand
                With oCmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "RPT_Dispatch"
                    .Parameters.AddWithValue("@UserID", gUserID)
                End With

                ' Dispatch packaging
                Dim oSubCmd As New SqlCommand
                With oSubCmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "RPT_Dispatch_Packaging"
                    .Parameters.AddWithValue("@UserID", gUserID)
                End With

                ' The file name is built from the dispatch ID. For example, intDispatchID 42 gives
                ' AppPath & "DispatchNote_42.pdf".
                Dim strPDFFile = AppPath & "DispatchNote_" & intDispatchID & ".pdf"
                Dim oReports As New clsReports
                With oReports
                    .LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")
                    .SaveReportToPDF(oCmd, "rptDispatchNote", strPDFFile, "rptDispatchNoteSub", oSubCmd)
                    
                    ' A failed save only produces a warning. The notification is still sent below
                    ' with the same file path.
                    If System.IO.File.Exists(strPDFFile) = False Then
                        MsgBox("Failed to save dispatch report to disc (" & strPDFFile & "). This will be missing from the notification", MsgBoxStyle.Critical, MyApp)
                    End If

                End With

                ' The same RPT_Dispatch command is run again to fill a DataTable. Only its first
                ' row is used for the summary text, and an empty result sends no notification.
                Dim dt As DataTable = OpenDataTable(oCmd)

                If dt.Rows.Count > 0 Then
                    Dim dr As DataRow = dt.Rows(0)

                    Dim sb As New System.Text.StringBuilder

                    With sb
                        .AppendLine("Dispatch number    : " & dr("GDN"))
                        .AppendLine("Dispatched from    : " & dr("DispatchLocation"))
                        .AppendLine("Customer           : " & dr("CustomerName"))
                        .AppendLine("Depot              : " & dr("DepotName"))
                        .AppendLine("Date dispatched    : " & dr("DispatchDate"))
                        .AppendLine("Required by          : " & dr("DateRequired"))
                        .AppendLine()
                        .AppendLine("Please see attached report for more details")
                    End With

                    AddNotification("", oUsers.ToString, "Dispatch Note", sb.ToString, strPDFFile)
                End If

                ' The temporary PDF is deleted after AddNotification returns, or straight away
                ' when the report returned no rows.
                If System.IO.File.Exists(strPDFFile) Then System.IO.File.Delete(strPDFFile)

            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatch NotifyUsers Dispatch Note", Lanvalor.TT.Common.eErrorLevel.High, "", False)
        End Try

        '------------------------------------------
        ' Notification 14 - Dispatch QA Summary
        Try
            ' Same pattern as the dispatch note, but for notification 14.
            Dim oCmd As New SqlCommand("SELECT dbo.FNC_NotificationUsers(14)", PMdb.cnn)
            Dim oUsers As Object = oCmd.ExecuteScalar

            If IsNull(oUsers) = False Then

                Dim strSQL As String = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
                oCmd = New SqlCommand(strSQL, PMdb.cnn)
                oCmd.Parameters.AddWithValue("@UserID", gUserID)
                oCmd.ExecuteNonQuery()

                ' The INSERT reuses the DELETE command object, so the @UserID parameter added
                ' above is still attached. Only @DispatchID and @SelectedText are added here.
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                         "SELECT @DispatchID AS ID, @SelectedText AS Text, @UserID AS UserID"

                oCmd.CommandText = strSQL
                oCmd.Parameters.AddWithValue("@DispatchID", intDispatchID)
                oCmd.Parameters.AddWithValue("@SelectedText", cboDispatch.SelectedText)
                oCmd.ExecuteNonQuery()

                Dim strREPORTNAME As String = "DispatchNoteReport"

                oCmd = New SqlCommand
                With oCmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure

                    ' A configured SP_Dispatch setting other than "0" replaces the default
                    ' procedure name. With "0", RPT_DispatchQASummary is used. Unlike the dispatch
                    ' note, this procedure receives @DispatchID directly.
                    If myConfig.GetSetting(clsConfig.eOptionID.SP_Dispatch) <> "0" Then
                        .CommandText = myConfig.GetSetting(clsConfig.eOptionID.SP_Dispatch)
                    Else
                    .CommandText = "RPT_DispatchQASummary"
                    End If

                    .Parameters.AddWithValue("@DispatchID", intDispatchID)

                    strREPORTNAME = "DispatchQAReport"
                End With

                Dim strPDFFile = AppPath & "QASummaryReport_" & intDispatchID & ".pdf"

                Dim oReports As New clsReports
                With oReports
                    .LoadReportFile("Lanvalor.TT.Dispatch", "DispatchReports.xml")

                    ' No sub-report command is passed for the QA summary, so both sub-report
                    ' arguments are Nothing.
                    .SaveReportToPDF(oCmd, "rptDispatchQASummary", strPDFFile, Nothing, Nothing)

                    ' The command is run a second time so the first row's fields (GDN, location,
                    ' customer, depot, dates, ETA) can be written into the notification text.
                    Dim dt As DataTable = OpenDataTable(oCmd)

                    If dt.Rows.Count > 0 Then
                        Dim dr As DataRow = dt.Rows(0)

                        Dim sb As New System.Text.StringBuilder

                        With sb
                            .AppendLine("Dispatch number    : " & dr("GDN"))
                            .AppendLine("Dispatched from    : " & dr("DispatchLocation"))
                            .AppendLine("Customer           : " & dr("CustomerName"))
                            .AppendLine("Depot              : " & dr("DepotName"))
                            .AppendLine("Date dispatched    : " & dr("DispatchDate"))
                            .AppendLine("ETA                : " & dr("ETA"))
                            .AppendLine()
                            .AppendLine("Please see attached report for more details")
                        End With
                        AddNotification("", oUsers.ToString, "QA Summary Report", sb.ToString, strPDFFile)
                    End If
                End With
                If System.IO.File.Exists(strPDFFile) Then System.IO.File.Delete(strPDFFile)
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatch NotifyUsers: Dispatch QA Summary", Lanvalor.TT.Common.eErrorLevel.High, "", False)
        End Try
    End Sub

    Private Sub btnViewStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewStatus.Click
        'Show the order status
        Dim dlg As frmDispatchPopup

        ' An ID of 0 or less means no sales order is selected, and the click does nothing.
        If Me.cboSalesOrder.ID > 0 Then
            dlg = New frmDispatchPopup
            dlg.ViewMode = eViewMode.SalesStatus
            dlg.SalesOrderID = Me.cboSalesOrder.ID
            dlg.ShowDialog()
            ' If the popup reports that the order was closed, the sales order combo is refilled so
            ' the list matches the popup's result.
            If dlg.ClosedOrder = True Then FillSalesOrderCombo()
        End If

    End Sub

    Private Sub btnViewStocks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewStocks.Click
        'Show the stock view
        Dim dlg As frmDispatchPopup

        If Me.cboSalesOrder.ID > 0 Then
            dlg = New frmDispatchPopup
            dlg.ViewMode = eViewMode.StockView
            dlg.SalesOrderID = Me.cboSalesOrder.ID
            ' The stock view also needs the selected location, which the status view does not use.
            dlg.LocationID = Me.cboLocation.ID
            dlg.ShowDialog()
        End If

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        'Delete a dispatch record

        Dim cmdQuery As SqlCommand
        Dim strSQL As String
        Dim intItemCount As Integer

        ' The user must hold the dispatch-delete permission before anything else is checked.
        If HasPermission(ePermissionType.WDDispatchDelete, True) = False Then Exit Sub

        ' intDispatchID 0 means no dispatch is loaded. Caption MSG_0022 is shown and focus moves
        ' to the dispatch combo.
        If Me.intDispatchID = 0 Then
            MsgBox(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, MyApp)
            Me.cboDispatch.Focus()
            Exit Sub
        End If

        Try
            ' The confirmation defaults to No (Button2), so pressing Enter does not delete.
            If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0113"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                'Check there is no stock associated with this dispatch

                strSQL = "SELECT COUNT(DispatchItemID) FROM PM_DispatchItems WHERE (DispatchID = @DispatchID) AND (RecordStatus < 201)"
                cmdQuery = New SqlCommand(strSQL, PMdb.cnn)
                cmdQuery.Parameters.AddWithValue("@DispatchID", intDispatchID)

                intItemCount = NullToZero(cmdQuery.ExecuteScalar, 0F)

                ' Any live item cancels the delete with caption MSG_0114.
                If intItemCount > 0 Then
                    MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0114"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                'Mark stock item as deleted. To actually delete the record would probably cause havoc all over the place.

                strSQL = "UPDATE PM_Dispatch SET RecordStatus = 201, Updated = GETDATE() WHERE (DispatchID = @DispatchID)"
                cmdQuery = New SqlCommand(strSQL, PMdb.cnn)
                cmdQuery.Parameters.AddWithValue("@DispatchID", intDispatchID)
                cmdQuery.ExecuteNonQuery()

                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0115"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The dispatch combo is refilled after the status change.
                FillDispatchCombo()
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDispatch btnDelete_Click", Lanvalor.TT.Common.eErrorLevel.High, "", False)
        End Try

    End Sub

    Private Sub chkBarcodeAutoScan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBarcodeAutoScan.CheckedChanged
        'Save the setting to define if the barcode field is to auto post
        If Me.chkBarcodeAutoScan.Checked Then
            ' Red text marks auto-scan as on, and the normal control text colour marks it as off.
            Me.chkBarcodeAutoScan.ForeColor = Color.Red
        Else
            Me.chkBarcodeAutoScan.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
        End If
        ' The checked state is stored under the option name "DispatchBarcodeAutoScan".
        mySettings.OptionValue("DispatchBarcodeAutoScan") = Me.chkBarcodeAutoScan.Checked
    End Sub

    Private Sub btnGetWeights_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetWeights.Click

        Try
            Hourglass(True)
            ' Port monitoring is switched off before any scale is read. Only the scale types that
            ' arm the COM port (4, 5, 7 and 8) switch it back on.
            blnMonitorCOMPort = False
            'Get the weight from the set scale assuming we have the correct definition
            Dim intScalesType As Integer = NullToZero(mySettings.OptionValue("ScalesType"), 0F)
            Dim dblWeight As Single = 0F

            Select Case intScalesType
                Case 1
                    'Legacy Scales PAP4 Type
                    dblWeight = GetWeightFromScales(mySettings.OptionValue("ScalesCOMPort"))
                Case 2
                    'Jadever JT
                    dblWeight = GetWeightFromScalesJadever(mySettings.OptionValue("ScalesCOMPort"))
                Case 3
                    'Avery WT 60
                    dblWeight = GetWeightFromScalesAveryWT(mySettings.OptionValue("ScalesCOMPort"))
                ' For types 4, 5, 7 and 8, the weight cell (row 1, column 3) is cleared and
                ' AfterEdit is run. COMScales is then configured instead of read directly. If
                ' configuration fails, the handler exits before writing, and Finally still clears
                ' the hourglass.
                Case 4
                    ' Avery BC680 (calibrated)
                    flexUnits.SetData(1, 3, "")
                    AfterEdit(3, 1)
                    If SetScaleSettings(Me.COMScales, eEditMode.ActiveComboEntry) Then
                        blnMonitorCOMPort = True
                    Else
                        Exit Sub
                    End If
                Case 5
                    'Delmer Z2
                    flexUnits.SetData(1, 3, "")
                    AfterEdit(3, 1)
                    If SetScaleSettingsDelmerZ2(Me.COMScales, eEditMode.ActiveComboEntry) Then
                        blnMonitorCOMPort = True
                    Else
                        Exit Sub
                    End If
                Case 6
                    'Endel FSIS (Data stream)
                    dblWeight = GetWeightFromScalesEndel(mySettings.OptionValue("ScalesCOMPort"))
                Case 7
                    ' Avery Tronix 
                    flexUnits.SetData(1, 3, "")
                    AfterEdit(3, 1)
                    If SetScaleAveryTronixSettings(Me.COMScales, eEditMode.ActiveComboEntry) Then
                        blnMonitorCOMPort = True
                    Else
                        Exit Sub
                    End If
                Case 8
                    'Delmer Z2 TarePlus
                    flexUnits.SetData(1, 3, "")
                    AfterEdit(3, 1)
                    ' TarePlus (type 8) uses the same Delmer Z2 setup routine as type 5.
                    If SetScaleSettingsDelmerZ2(Me.COMScales, eEditMode.ActiveComboEntry) Then
                        blnMonitorCOMPort = True
                    Else
                        Exit Sub
                    End If
                Case 9
                    'EPELSA BC060
                    dblWeight = GetWeightFromScalesEPELSA_BC060(mySettings.OptionValue("ScalesCOMPort"))
                Case Else
                    'No scales or bespoke situation
            End Select
            ' This runs for every type that did not exit. Types that arm the port or fall to Case
            ' Else write the initial 0, while the read types write the value returned from the
            ' configured COM port. AfterEdit(3, 1) is then applied to the cell.
            flexUnits.SetData(1, 3, dblWeight)
            AfterEdit(3, 1)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmGoodsIntake lnkGrossWeight_LinkClicked", Lanvalor.TT.Common.eErrorLevel.High, "", False)
        Finally
            Hourglass(False)
        End Try
    End Sub

    Private Sub cboDepartureAirport_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDepartureAirport.SelectedIndexChanged

    End Sub

End Class
