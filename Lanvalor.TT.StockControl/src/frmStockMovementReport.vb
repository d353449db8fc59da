' Builds a stock movement or stock transfer report from the user's choices. On load, the date
' range defaults to the past seven days and FillList fills the checklist, which switches between
' movement types and stock locations as the radio buttons change. Preview stores the checked IDs
' in TEMP_Selected under the current user, runs a stored procedure with the user, dates, location
' and report type, and hands that command to clsReports for display. A configuration setting can
' name another procedure instead, in which case the closed-stocks option is hidden and not sent.
Imports Lanvalor.TT.Common

Public Class frmStockMovementReport

    Private Sub frmStockMovementReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Initialise module objects
        Call InitialiseModule()

        ' The default range runs from seven days ago up to today, and the To date is passed
        ' through EndOfDate when the report runs.
        dtpFrom.Value = Date.Today.AddDays(-7)
        dtpTo.Value = Date.Today

        Dim rdr As SqlClient.SqlDataReader = Nothing

        Try
            ' Set the cursor to an hourglass
            Call Hourglass(True)

            ' Any value other than "0" names an alternate procedure, which btnPreview_Click calls
            ' without @ShowClosedStocks, so the checkbox is hidden to match.
            If CStr(myConfig.GetSetting(clsConfig.eOptionID.StockMovementAlternateReport)) <> "0" Then
                chkShowClosedStocks.Visible = False
            End If

            Call FillList()

            ' Fill the location combo
            FillComboSQL(cboLocation, "SELECT LocationID, LocationName FROM VW_Location WHERE (StockLocation = 1)", True, 0)

        Catch
        End Try

    End Sub

    Private Sub FillList()

        Dim rdr As SqlClient.SqlDataReader = Nothing

        Try
            ' Set the cursor to an hourglass
            Call Hourglass(True)

            Dim strSql As String
            ' The movement report lists movement types below 100, and the transfer report lists
            ' stock locations; both queries alias their columns to ID and Text so the loop below
            ' reads either one.
            If rdoStockMovementReport.Checked Then
                strSql = "SELECT MovementTypeID as ID, Movement as Text FROM APP_MovementSources   WHERE MovementTypeID < 100"
            Else
                strSql = "SELECT LocationID as ID, LocationName as Text  FROM VW_Location WHERE (StockLocation = 1)"
            End If

            Dim cmd As New SqlClient.SqlCommand(strSql, PMdb.cnn)
            rdr = cmd.ExecuteReader
            With lstStockCodes
                .Items.Clear()
                ' The list is cleared even when the query returns no rows, so switching to an
                ' empty source leaves no stale entries.
                If rdr.HasRows Then
                    Dim li As SystemClasses.ListViewItemID
                    .BeginUpdate()
                    While rdr.Read
                        li = New SystemClasses.ListViewItemID
                        li.Text = rdr.Item("Text")
                        li.ID = rdr.Item("ID")
                        .Items.Add(li, False)
                    End While
                    .EndUpdate()
                End If
            End With
            rdr.Close()

            ' Fill the location combo
            FillComboSQL(cboLocation, "SELECT LocationID, LocationName FROM VW_Location WHERE (StockLocation = 1)", True, 0)
        Catch
        Finally
            ' Resets both the cursor set here and the one set by the Load handler.
            Hourglass(False)
        End Try

    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click

        Hourglass(True)
        Try

            Dim cmd As SqlClient.SqlCommand
            Dim strSql As String

            ' Only this user's earlier selection is removed, so rows from a previous preview do
            ' not carry over and other users' rows stay in place.
            strSql = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            cmd = New SqlClient.SqlCommand(strSql, PMdb.cnn)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()

            strSql = "INSERT INTO TEMP_Selected (SelectedID, UserID) VALUES (@SelectedID,@UserID)"
            ' Each checked item becomes one row, holding a movement type ID or a location ID
            ' depending on the radio choice; with nothing checked, this user has no rows.
            For Each li As SystemClasses.ListViewItemID In lstStockCodes.CheckedItems
                cmd = New SqlClient.SqlCommand(strSql, PMdb.cnn)
                With cmd
                    .Parameters.AddWithValue("@SelectedID", li.ID)
                    .Parameters.AddWithValue("@UserID", gUserID)
                    .ExecuteNonQuery()
                End With
            Next

            cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' When the setting is not "0", its value is used as the procedure name.
                If CStr(myConfig.GetSetting(clsConfig.eOptionID.StockMovementAlternateReport)) <> "0" Then
                    .CommandText = myConfig.GetSetting(clsConfig.eOptionID.StockMovementAlternateReport)
                Else
                    .CommandText = "RPT_StockMovementReport"
                    .Parameters.AddWithValue("@ShowClosedStocks", chkShowClosedStocks.Checked)
                End If
                ' The same @UserID used for the TEMP_Selected rows is passed, tying the procedure
                ' call to the selection just stored.
                .Parameters.AddWithValue("@UserID", gUserID)
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
                .Parameters.AddWithValue("@Location", cboLocation.ID)
                .Parameters.AddWithValue("@StockTransferReport", rdoStockTransferReport.Checked)
                ' Raises the timeout to at least 300 seconds while keeping any larger value.
                If .CommandTimeout < 300 Then .CommandTimeout = 300
            End With

            ' In debug mode the command runs once here to write the result schema and again in
            ' ViewReport; any error in this step is ignored.
            If blnDebug Then
                Try
                    Dim dt As DataTable = OpenDataTable(cmd)
                    dt.WriteXmlSchema("C:\Development\Produce Manager\ProduceManagerKiosk\StockControl\Reports\StockMovementReport.xsd")
                    dt.Dispose()
                Catch ex As Exception
                End Try
            End If

            Dim mpt As New clsReports
            With mpt
                ' For development purposes
                If blnDebug Then
                    Dim xd As New Xml.XmlDocument
                    xd.Load("C:\Development\LanvalorTT\ProduceManager\Addins\ZALVOZO\rptStockMovementReport.xml")
                    .ReportXml = xd
                    .ReportSize = New clsCustomReportSize
                Else
                    ' Outside debug mode, the layout comes from StockReports.xml in the
                    ' StockControl report set.
                    .LoadReportFile("Lanvalor.TT.StockControl", "StockReports.xml")
                End If
                .ViewReport(cmd, "rptStockMovementReport", Me, False, Nothing, Nothing, Nothing, Nothing)
            End With

        Catch sexcp As SqlClient.SqlException
            ErrLog.WriteToErrLog(sexcp, "frmStockMovementReport btnPreview_Click SqlException", eErrorLevel.Err, "", False)
        Catch excp As Exception
            ErrLog.WriteToErrLog(excp, "frmStockMovementReport btnPreview_Click", eErrorLevel.Err, "", False)
        End Try
        ' Placed after the Try so the cursor is reset whether or not an exception was logged.
        Hourglass(False)

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves both buttons and checks the sender's name: btnSelectAll ticks every item,
    ''' and any other sender clears them.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click, btnSelectAll.Click

        Dim intLoop As Integer
        For intLoop = 0 To lstStockCodes.Items.Count - 1
            If sender.name = "btnSelectAll" Then
                lstStockCodes.SetItemChecked(intLoop, True)
            Else
                lstStockCodes.SetItemChecked(intLoop, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Wired to both radio buttons, so one switch raises CheckedChanged twice and reloads the list
    ''' twice, and checked items are lost on reload.
    ''' </summary>
    Private Sub rdoStockTransferReport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoStockMovementReport.CheckedChanged, rdoStockTransferReport.CheckedChanged
        Call FillList()
    End Sub
End Class
