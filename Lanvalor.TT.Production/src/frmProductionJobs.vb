' Maintains production jobs and their lines on one Windows Forms screen. The flexPrevious grid
' lists jobs filtered by start-date range and status. Picking a row sets the shared gProductionID,
' and BindOrder then fills the header controls in grpOrder from PM_ProductionJob, using each
' control's Tag as the column name. BindOrder ends by calling FillItemsGrid, which loads that
' job's lines into flexItems. Header changes are written only by SaveOrder, which checks the input
' and then builds an insert or update from the same Tags. Line edits are written at once in
' flexItems_AfterEdit, and the bIsLoading, blnBinding and blnFilling flags stop event handlers
' from refilling grids part-way through a load.
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.clsConfig.eOptionID
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports RentaRio

Public Class frmProductionJobs
    ''' <summary>
    ''' Stays True until the Load handler has finished setting up. FillPreviousGrid returns at once
    ''' while it is set, so the date and status assignments made during Load do not each run the job
    ''' query.
    ''' </summary>
    Private bIsLoading As Boolean = True
    ''' <summary>
    ''' Set while BindOrder clears and fills the header controls. FillItemsGrid returns at once
    ''' while it is set, so combo and checkbox change events fired by that clearing do not each
    ''' reload the lines. BindOrder reloads them once at its end.
    ''' </summary>
    Private blnBinding As Boolean = False
    ''' <summary>
    ''' Set while flexPrevious is being rebuilt, so that flexPrevious_RowColChange ignores the
    ''' selection changes caused by clearing and adding rows.
    ''' </summary>
    Private blnFilling As Boolean = False
    ''' <summary>
    ''' True only on the copy-from-sales path. SaveOrder then skips the location, job reference and
    ''' line checks, writes RecordStatus 201 and shows no success message. The toolbar Save sets it
    ''' back to False.
    ''' </summary>
    Private bCopyFromSales As Boolean = False
    ''' <summary>
    ''' Width of the allowed date window in days, backwards and forwards from now, for job and line
    ''' start and finish times. Both values are read from configuration in the Load handler.
    ''' </summary>
    Private iDaysFrom As Integer, iDaysTo As Integer

    Private Sub frmProductionJobs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' The order of steps matters. The day limits must be read before BindOrder, which uses
            ' iDaysFrom to lock old jobs. FillCombos must run before BindOrder and before the
            ' status index below, because those select items by position.
            InitialiseModule()
            FormatGrid(flexPrevious, False, False, True)
            dtpStart.CustomFormat = DateTimeFormat()
            dtpFinish.CustomFormat = DateTimeFormat()

            ' The list opens on a window from one week back to one week ahead. These assignments
            ' raise dtp_ValueChanged, but FillPreviousGrid returns at once because bIsLoading is
            ' still True.
            dtpTo.Value = Date.Today.AddDays(7)
            dtpFrom.Value = Date.Today.AddDays(-7)

            FormatGrid(flexItems, blnScreenEdit, False, True)

            ' A configured value of zero is replaced by 1000 days. For example, a setting of 30
            ' makes dates older than 30 days before now invalid, while 0 allows roughly 1000 days
            ' back. The To limit below treats zero the same way.
            If CStr(myConfig.GetSetting(clsConfig.eOptionID.intMaxProductionDaysFrom)) = "0" Then
                iDaysFrom = 1000
            Else
                iDaysFrom = CInt(myConfig.GetSetting(clsConfig.eOptionID.intMaxProductionDaysFrom))
            End If

            If CInt(myConfig.GetSetting(clsConfig.eOptionID.intMaxProductionDaysTo)) = 0 Then
                iDaysTo = 1000
            Else
                iDaysTo = CInt(myConfig.GetSetting(clsConfig.eOptionID.intMaxProductionDaysTo))
            End If

            FillCombos()

            ' Zero means a new, unsaved job. BindOrder then shows blank controls with default
            ' values.
            gProductionID = 0
            BindOrder()
            ' Index 0 is the entry that FillCombos adds with ID 0, which means no status filter.
            cboShowStatus.SelectedIndex = 0
            ' The flag is cleared before the explicit refill, because FillPreviousGrid returns
            ' immediately while it is True.
            bIsLoading = False
            FillPreviousGrid()

            ' The toolbar buttons follow the screen permission flags. Editing an existing job
            ' relies on tbtnSave being disabled when edit permission is missing, because SaveOrder
            ' checks permission only for new jobs.
            tbtnNew.Enabled = blnScreenAdd
            tbtnSave.Enabled = blnScreenEdit
            tbtnDelete.Enabled = blnScreenDelete

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs_Load", eErrorLevel.err_Application, "", False)
        End Try
    End Sub

    Private Sub tbtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnClose.Click
        Me.Close()
    End Sub

    Private Sub NewToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnNew.Click
        ' Resetting the shared id to 0 makes BindOrder show a blank job with default values
        ' instead of reloading the current one.
        gProductionID = 0
        BindOrder()
    End Sub

    ''' <summary>
    ''' Shows the job in gProductionID in the header controls. It clears them and sets default
    ''' dates, then reads PM_ProductionJob when the id is above zero, and locks the group for jobs
    ''' entirely outside the allowed past window. Finally it reloads the lines. flexItems is hidden
    ''' here and made visible again in the Finally block of FillItemsGrid.
    ''' </summary>
    Private Sub BindOrder()

        blnBinding = True
        flexItems.Visible = False

        Dim ctrl As Control
        Dim cbo As RentaRio.FlatComboBox
        Dim dtp As DateTimePicker
        Dim txt As TextBox

        ' Only text boxes and flat combos are cleared in this loop. Date pickers get their
        ' defaults from the explicit assignments below.
        For Each ctrl In grpOrder.Controls
            If TypeOf ctrl Is TextBox Then
                txt = CType(ctrl, TextBox)
                txt.Text = ""
            ElseIf TypeOf ctrl Is RentaRio.FlatComboBox Then
                cbo = CType(ctrl, RentaRio.FlatComboBox)
                ClearCombo(cbo, False)
            End If
        Next

        dtpStart.Value = Date.Today
        dtpFinish.Value = Date.Today

        ' These defaults put the depot date one day after today and DUDate two days after.
        ' FormatNewRow copies dtpDUDate into every new line.
        dtpDepotDate.Value = Date.Today.AddDays(1)
        dtpDUDate.Value = Date.Today.AddDays(2)

        Dim iOrderStatus As Integer

        If gProductionID = 0 Then
            ' For a new job the number label shows a caption in red instead of a job number.
            lblNo.Text = myCaptions.ReadCaption(110)
            lblNo.ForeColor = Color.Red
            ' If the configured default status is zero, status 1 is used instead.
            iOrderStatus = myConfig.GetSetting(intDefaultProductionJobStatus)
            If iOrderStatus = 0 Then iOrderStatus = 1
            ' The status value is used as a one-based position in cboStatus. A value of 1 selects
            ' the first item, and 3 selects the third.
            cboStatus.SelectedIndex = iOrderStatus - 1
            cboPriority.SelectedIndex = 0
        Else
            ' The id is padded to six digits, so 42 is shown as 000042.
            lblNo.Text = Strings.Format(gProductionID, "000000")
            lblNo.ForeColor = Color.MidnightBlue

            ' Now get the rest of the data
            Dim dr As SqlClient.SqlDataReader = Nothing
            Try
                Dim cmdQuery As SqlClient.SqlCommand
                Dim strSQL As String
                strSQL = "SELECT * FROM PM_ProductionJob" & _
                            " WHERE (ProductionJobID = " & gProductionID & ")"
                cmdQuery = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                dr = cmdQuery.ExecuteReader
                If dr.HasRows Then
                    dr.Read()
                    ' Each control with a Tag reads the column of the same name. A Tag that is not
                    ' a column of the result makes dr.Item throw. The loop then ends in the Catch
                    ' below, and later controls keep their cleared values.
                    For Each ctrl In grpOrder.Controls
                        If ctrl.Tag <> "" Then
                            If TypeOf ctrl Is TextBox Then
                                txt = CType(ctrl, TextBox)
                                ' Prefixing an empty string turns a DBNull column into empty text
                                ' instead of failing the assignment.
                                txt.Text = "" & dr.Item(txt.Tag)
                            ElseIf TypeOf ctrl Is RentaRio.FlatComboBox Then
                                cbo = CType(ctrl, RentaRio.FlatComboBox)
                                ' A null key clears the selection. Otherwise SelectComboItem picks
                                ' the item whose ID matches the stored key.
                                If IsNull(dr.Item(cbo.Tag)) Then
                                    cbo.Text = ""
                                    cbo.SelectedIndex = -1
                                Else
                                    SelectComboItem(cbo, dr.Item(cbo.Tag), True)
                                End If
                            ElseIf TypeOf ctrl Is DateTimePicker Then
                                dtp = CType(ctrl, DateTimePicker)
                                ' A null date only unchecks pickers that show a checkbox. Pickers
                                ' without one keep today's default set above. SaveOrder reads an
                                ' unchecked picker back as NULL.
                                If IsDate(dr.Item(dtp.Tag)) Then
                                    dtp.Value = dr.Item(dtp.Tag)
                                Else
                                    If IsNull(dr.Item(dtp.Tag)) Then
                                        If dtp.ShowCheckBox Then
                                            dtp.Checked = False
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                End If
                dr.Close()
            Catch SQLex As SqlClient.SqlException
                ErrLog.WriteToErrLog(SQLex, "frmProductionJobs BindOrder SqlException", eErrorLevel.err_SQL, "", False)
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmProductionJobs BindOrder", eErrorLevel.err_Application, "", False)
            Finally
                ' The reader is closed even after an error, because later commands reuse the same
                ' connection, PMdb.cnn.
                If Not dr Is Nothing Then
                    If Not dr.IsClosed Then dr.Close()
                End If
            End Try
        End If

        ' The header is locked only when both dates fall before now minus iDaysFrom. With
        ' iDaysFrom at 30, a start 40 days ago and a finish 35 days ago lock it. A finish 10 days
        ' ago keeps it editable. FillItemsGrid applies the same rule to the lines grid.
        If dtpStart.Value < DateAdd(DateInterval.Day, 0 - iDaysFrom, Now) And dtpFinish.Value < DateAdd(DateInterval.Day, 0 - iDaysFrom, Now) Then
            grpOrder.Enabled = False
        Else
            grpOrder.Enabled = True
        End If

        ' The flag must be cleared before FillItemsGrid, which returns immediately while it is
        ' set.
        blnBinding = False

        FillItemsGrid()

    End Sub

    Private Sub SaveToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnSave.Click
        ' A toolbar save is always a normal user save with full checks, even if an earlier copy
        ' from sales left the flag set.
        bCopyFromSales = False
        SaveOrder()
    End Sub

    ''' <summary>
    ''' Works in two phases. The first phase checks the input, and any failure shows a message and
    ''' exits before anything is written. The second phase inserts or updates the header, runs the
    ''' trace-code procedure, writes the grid and refreshes the list.
    ''' </summary>
    Private Sub SaveOrder()
        Try
            If gProductionID = 0 Then
                If Not HasPermission(ePermissionType.intadd, True) Then Exit Sub
            End If

            ' Location and job reference are required only for user saves. A copy from a sales
            ' order may save without them.
            If cboLocation.SelectedIndex = -1 And bCopyFromSales = False Then
                MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Exclamation, MyApp)
                cboLocation.Focus()
                Exit Sub
            End If

            If txtJobRef.Text.Trim = "" And bCopyFromSales = False Then
                MsgBox(myCaptions.ReadCaption("MSG_0064"), MsgBoxStyle.Exclamation, MyApp)
                txtJobRef.Focus()
                Exit Sub
            End If

            ' Both dates must lie strictly after now minus iDaysFrom and strictly before now plus
            ' iDaysTo. With iDaysTo at 14, a finish exactly 14 days from now is rejected. These
            ' date checks also apply when copying from sales.
            If dtpStart.Value <= DateAdd(DateInterval.Day, 0 - iDaysFrom, Now) Then
                MsgBox(myCaptions.ReadCaption("MSG_0165"), MsgBoxStyle.Exclamation, MyApp)
                dtpStart.Focus()
                Exit Sub
            End If
            If dtpFinish.Value <= DateAdd(DateInterval.Day, 0 - iDaysFrom, Now) Then
                MsgBox(myCaptions.ReadCaption("MSG_0165"), MsgBoxStyle.Exclamation, MyApp)
                dtpFinish.Focus()
                Exit Sub
            End If

            If dtpStart.Value >= DateAdd(DateInterval.Day, iDaysTo, Now) Then
                MsgBox(myCaptions.ReadCaption("MSG_0166"), MsgBoxStyle.Exclamation, MyApp)
                dtpStart.Focus()
                Exit Sub
            End If
            If dtpFinish.Value >= DateAdd(DateInterval.Day, iDaysTo, Now) Then
                MsgBox(myCaptions.ReadCaption("MSG_0166"), MsgBoxStyle.Exclamation, MyApp)
                dtpFinish.Focus()
                Exit Sub
            End If

            ' The job reference must be unique among other jobs, ignoring jobs with RecordStatus
            ' 201. Excluding the current id lets an existing job keep its own reference when saved
            ' again. Single quotes are doubled so the reference stays inside the SQL string
            ' literal.
            Dim strRef As String = PMdb.DLookup("JobRef", "PM_ProductionJob", "JobRef='" & txtJobRef.Text.Replace("'", "''") & "' AND ProductionJobID <> " & gProductionID.ToString & " AND RecordStatus <> 201")
            If strRef <> "" Then
                MsgBox(myCaptions.ReadCaption("MSG_0073"), MsgBoxStyle.Critical, MyApp)
                txtJobRef.Focus()
                Exit Sub
            End If

            Dim blnOK As Boolean = False
            Dim i As Integer
            ' Looks for a line with no production line in column 1. Because And binds tighter than
            ' Or, a DBNull location is always flagged. An unset (Nothing) location is flagged only
            ' when the row also has a stock code or quantity, so the blank entry row at the end
            ' passes.
            For i = 1 To flexItems.Rows.Count - 1
                If flexItems.Cols("ProductionLine").Visible Then
                    If flexItems(i, 1) Is DBNull.Value Or flexItems(i, 1) Is Nothing And Not (flexItems(i, "StockCodeID") Is Nothing And flexItems(i, "Quantity") Is Nothing) Then
                        flexItems.Focus()
                        ' The offending cell is focused and selected, so the user sees which line
                        ' is missing its production line when the message appears.
                        flexItems.Select(i, 1)
                        blnOK = True
                        Exit For
                    End If
                End If
            Next

            If blnOK And bCopyFromSales = False Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0164"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
            ' Errors in the checks are logged and the save is abandoned before any write.
            ErrLog.WriteToErrLog(ex, "frmProductionJobs SaveOrder", eErrorLevel.err_SQL, "", False)
            Exit Sub
        End Try

        Try
            ' Builds the column values from every Tagged control in grpOrder, using the same
            ' Tag-to-column mapping as BindOrder.
            Dim colList As New clsColumnList("PM_ProductionJob")
            Dim ctrl As Control
            Dim dtp As DateTimePicker
            Dim cbo As RentaRio.FlatComboBox
            Dim txt As TextBox
            Dim strTag As String

            For Each ctrl In grpOrder.Controls
                If ctrl.Tag <> "" Then
                    strTag = ctrl.Tag
                    If TypeOf ctrl Is TextBox Then
                        txt = CType(ctrl, TextBox)
                        ' Text that is empty or only whitespace is stored as NULL. JobRef is the
                        ' only field passed with True as the third argument.
                        If Trim(txt.Text) = "" Then
                            colList.AddFieldValue(strTag, DBNull.Value, False)
                        Else
                            Select Case txt.Tag
                                Case "JobRef"
                                    colList.AddFieldValue(strTag, txt.Text, True)
                                Case Else
                                    colList.AddFieldValue(strTag, txt.Text, False)
                            End Select
                        End If
                    ElseIf TypeOf ctrl Is DateTimePicker Then
                        dtp = CType(ctrl, DateTimePicker)
                        ' A picker whose checkbox is shown but unchecked is stored as NULL. All
                        ' other pickers store their value.
                        If dtp.ShowCheckBox And Not dtp.Checked Then
                            colList.AddFieldValue(strTag, DBNull.Value, False)
                        Else
                            colList.AddFieldValue(strTag, dtp.Value, False)
                        End If
                    ElseIf TypeOf ctrl Is RentaRio.FlatComboBox Then
                        cbo = CType(ctrl, RentaRio.FlatComboBox)
                        If Not cbo.SelectedIndex = -1 Then
                            ' Combos store the selected item's ID, the key, not its display text.
                            ' A combo with no selection stores NULL.
                            colList.AddFieldValue(strTag, cbo.SelectedItem.ID, False)
                        Else
                            ' Just null the value
                            colList.AddFieldValue(strTag, DBNull.Value, False)
                        End If
                    End If
                End If
            Next

            ' UserID and RecordStatus are added after the Tag loop, so they are written on both
            ' insert and update.
            colList.AddFieldValue("UserID", gUserID, False)
            'Copy from sales order
            If bCopyFromSales Then
                colList.AddFieldValue("RecordStatus", 201, False)
            Else
                colList.AddFieldValue("RecordStatus", 2, False)
            End If
            ' On insert, the new key is stored in gProductionID. CopyFromSalesOrder relies on this
            ' to attach lines, and the list refresh below uses it to reselect the job.
            If gProductionID = 0 Then
                gProductionID = colList.ExecuteAppend(PMdb.cnn, "ProductionJobID")
            Else
                Dim strSQL As String
                Dim cmdUpdate As SqlClient.SqlCommand
                ' The update is limited to the current job by its ProductionJobID.
                strSQL = colList.BuildUpdateCommand("ProductionJobID = " & gProductionID, True)
                cmdUpdate = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                cmdUpdate.ExecuteNonQuery()
            End If

            ' Runs only after the header write has succeeded. An SQL error in the header write
            ' skips this procedure and the grid write.
            Dim sqlCmd As New SqlClient.SqlCommand()
            With sqlCmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_FillTraceDateCodes"
                .Parameters.AddWithValue("@FillProduction", 1)
                .ExecuteNonQuery()
            End With

            ' Writes the lines grid with the line table name and its key column.
            UpdateDBGrid(flexItems, "PM_ProductionJobLine", "ProductionLineID")

            ' Because gProductionID is now above zero, the refresh finds and selects the saved job
            ' and calls BindOrder again. The form therefore shows what was actually stored.
            FillPreviousGrid()
            If Not bCopyFromSales Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0052"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        Catch SQLex As SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionJobs SaveOrder SqlException", eErrorLevel.err_Critical, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs SaveOrder", eErrorLevel.err_SQL, "", False)
        End Try
    End Sub

    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJobRef.GotFocus, cboLocation.GotFocus, cboStockCode.GotFocus, txtQuantity.GotFocus, txtPackout.GotFocus, txtComments.GotFocus, cboTeam.GotFocus, cboCustomer.GotFocus, cboPriority.GotFocus, cboStatus.GotFocus
        ' The focused input is highlighted in yellow through late binding on sender. Text boxes
        ' also select all their text so typing replaces the value. ctrl_LostFocus restores the
        ' normal window colour.
        sender.BackColor = Color.Yellow
        If TypeOf sender Is TextBox Then
            sender.SelectAll()
        End If
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJobRef.LostFocus, cboLocation.LostFocus, cboStockCode.LostFocus, txtQuantity.LostFocus, txtPackout.LostFocus, txtComments.LostFocus, cboTeam.LostFocus, cboCustomer.LostFocus, cboPriority.LostFocus, cboStatus.LostFocus
        sender.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Rebuilds the job list from VW_ProductionJob using the date range and the optional status
    ''' filter. Header captions come from the column names, and column 0 holds the hidden job id.
    ''' Afterwards it reselects and rebinds the current job if that job is in the list.
    ''' </summary>
    Private Sub FillPreviousGrid()

        ' Skipped during form load. The Load handler calls it once at the end instead.
        If bIsLoading Then Exit Sub
        blnFilling = True

        flexPrevious.Rows.Count = 0
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try
            Dim strSQL As String = ""
            ' EndOfDate stretches the To date to the end of that day. A job starting late in the
            ' afternoon of the To day is therefore still listed.
            Dim strWhere As String = "(StartTime BETWEEN " & SQLDate(dtpFrom.Value, True) & " AND " & SQLDate(EndOfDate(dtpTo.Value), True) & ")"
            ' The "all" entry has ID 0 and adds no status condition.
            If cboShowStatus.ID > 0 Then
                strWhere = strWhere & " AND (JobStatus = " & cboShowStatus.ID & ")"
            End If
            strSQL = "SELECT ProductionJobID, LocationName, JobRef, ProductionNo, StartTime, FinishTime, " & _
                    "Description AS StockCode, GroupName " & _
                    "FROM VW_ProductionJob WHERE " & _
                    strWhere & " ORDER BY StartTime DESC"
            Hourglass(True)
            Dim cmdQuery As SqlClient.SqlCommand
            cmdQuery = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
            dr = cmdQuery.ExecuteReader
            With flexPrevious
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = dr.FieldCount
                ' Column 0 is ProductionJobID. It is hidden, but flexPrevious_RowColChange reads
                ' it to find which job was picked.
                .Cols(0).Visible = False
                Dim r As Row
                r = .Rows.Add()
                Dim i As Integer
                For i = 0 To dr.FieldCount - 1
                    r.Item(i) = myCaptions.ReadDBCaption(dr.GetName(i))
                Next
                ' Row 0 holds the captions and is fixed, so data rows start at index 1.
                .Rows.Fixed = 1

                If dr.HasRows Then
                    Do Until Not dr.Read()
                        r = .Rows.Add()
                        For i = 0 To dr.FieldCount - 1
                            r(i) = dr.Item(i)
                        Next
                    Loop
                End If

                .AutoSizeCols()
            End With
            dr.Close()
            ' Only a saved job is looked for. The Select calls happen while blnFilling is still
            ' True, so RowColChange ignores them and BindOrder is called directly. If the job is
            ' not in the filtered list, nothing is selected and the header keeps its current
            ' contents.
            If gProductionID > 0 Then
                For Each r As Row In flexPrevious.Rows
                    If r.Index = 0 Then
                    ElseIf gProductionID = 0 Then
                        flexPrevious.Select(r.Index, 1)
                        BindOrder()
                        Exit For
                    ElseIf r.Item(0) = gProductionID Then
                        flexPrevious.Select(r.Index, 1)
                        BindOrder()
                        Exit For
                    End If
                Next
            End If

        Catch SQLex As SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionJobs FillPreviousGrid SqlException", eErrorLevel.err_SQL, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs FillPreviousGrid", eErrorLevel.err_Application, "", False)
        Finally
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If

            ' Drawing, the flag and the cursor are restored even if the query failed.
            flexPrevious.Redraw = True
            blnFilling = False
            Hourglass(False)
        End Try

    End Sub

    Private Sub dtp_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFrom.ValueChanged, dtpTo.ValueChanged
        ' Changing either end of the date range refreshes the list at once.
        FillPreviousGrid()
    End Sub

    Private Sub flexPrevious_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexPrevious.RowColChange
        With flexPrevious
            ' Selection changes caused by rebuilding the grid are ignored.
            If blnFilling Then Exit Sub
            If .Row > 0 Then
                ' Row 0 is the caption row. Picking the job that is already loaded does not rebind
                ' it, which keeps unsaved header edits.
                If .GetData(.Row, 0) <> gProductionID Then
                    gProductionID = .GetData(.Row, 0)
                    BindOrder()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Loads the lines of the current job into flexItems. It first builds lookup maps: line
    ''' locations, production stock codes, unit stock codes and line statuses. Some maps depend on
    ''' the header's location, stock code, customer and customer-specific checkbox, which is why
    ''' changing those controls calls this method again.
    ''' </summary>
    Private Sub FillItemsGrid()
        ' BindOrder calls this method itself once the header is filled.
        If blnBinding Then Exit Sub
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try
            Hourglass(True)
            Dim lookupStatus As New Specialized.ListDictionary
            ' The stock code list changes with the header stock code, customer and
            ' customer-specific flag, through FillStockCodeCombo.
            Dim lkpStockLayouts As Specialized.ListDictionary = FillStockCodeCombo()
            Dim cboSC As Specialized.ListDictionary = PMdb.FillGridCombo( _
                "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 10) ORDER BY DisplayText", 0)

            ' Lists locations flagged as production lines that share a top location with the
            ' header's selected location. The function FNC_GetTopLocationID is joined twice: once
            ' for each line location and once for the selected location.
            Dim lkpLocation As Specialized.ListDictionary = PMdb.FillGridCombo( _
                "SELECT DISTINCT VW_Location.LocationID, VW_Location.LocationName " & _
                "FROM VW_Location INNER JOIN " & _
                "dbo.FNC_GetTopLocationID() AS FNC_GetTopLocationID_1 ON VW_Location.LocationID = FNC_GetTopLocationID_1.LocationID INNER JOIN " & _
                "dbo.FNC_GetTopLocationID() AS FNC_GetTopLocationID_2 ON " & _
                                "FNC_GetTopLocationID_1.TopLocationID = FNC_GetTopLocationID_2.TopLocationID" & _
                " WHERE (VW_Location.ProductionLine = 1) AND (FNC_GetTopLocationID_2.LocationID = " & _
                                cboLocation.ID & ")" & _
                " ORDER BY VW_Location.LocationName", 0)

            Dim sSQL As String = "SELECT * FROM APP_ProductionStatus ORDER BY ListIndex"
            Dim sqlCmd As New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            dr = sqlCmd.ExecuteReader
            Do Until Not dr.Read
                ' Line statuses are keyed by ProductionStatusID, with captions looked up by
                ' resource id.
                lookupStatus.Add(dr.Item("ProductionStatusID"), myCaptions.ReadCaption(dr.Item("ResourceID")))
            Loop
            ' The reader is closed before the connection is used for the line query.
            dr.Close()

            ' Lines with RecordStatus 201 or higher are left out, so lines marked by the Delete
            ' key disappear on reload. LocationID is aliased to ProductionLine so the column
            ' matches the name that SaveOrder checks.
            sSQL = "SELECT ProductionLineID, LocationID As ProductionLine, StockCodeID, ItemRef, Quantity, UnitStockCodeID, UnitQuantity, Packout, DUDate, StartTime, FinishTime, Comments, Status" & _
                            " FROM PM_ProductionJobLine WHERE (RecordStatus < 201 AND ProductionJobID = " & gProductionID & ")"
            sqlCmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            dr = sqlCmd.ExecuteReader
            With flexItems

                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = dr.FieldCount
                ' For an unsaved job the grid gets columns but no rows or names. Lines can be
                ' entered only after the header has been saved.
                If gProductionID > 0 Then
                    Dim r As Row = .Rows.Add()
                    Dim i As Integer
                    For i = 0 To dr.FieldCount - 1
                        r.Item(i) = Lanvalor.TT.Common.SystemGlobals.myCaptions.ReadDBCaption(dr.GetName(i))
                        .Cols(i).Name = dr.GetName(i)
                        ' Name is what the code uses to look up grid columns. UserData is the
                        ' database column that AfterEdit writes and that FormatNewRow matches, so
                        ' for ProductionLine it is changed to LocationID below.
                        .Cols(i).UserData = dr.GetName(i)
                        ' Data maps make the key columns show their captions while the cells keep
                        ' the key values.
                        Select Case .Cols(i).UserData
                            Case "ProductionLineID"
                                .Cols(i).Visible = False
                            Case "ProductionLine"
                                .Cols(i).DataMap = lkpLocation
                                .Cols(i).UserData = "LocationID"
                            Case "StockCodeID"
                                .Cols(i).DataMap = lkpStockLayouts
                            Case "StartTime", "FinishTime"
                                .Cols(i).DataType = GetType(DateTime)
                                .Cols(i).EditMask = DateTimeMask()
                                .Cols(i).Format = DateTimeFormat()
                            Case "DUDate"
                                .Cols(i).DataType = GetType(DateTime)
                            Case "Status"
                                .Cols(i).DataMap = lookupStatus
                            Case "UnitStockCodeID"
                                .Cols(i).DataMap = cboSC
                            Case "Quantity", "Packout", "UnitQuantity"
                                .Cols(i).DataType = GetType(Single)
                        End Select
                    Next

                    .Rows.Fixed = 1

                    If dr.HasRows Then
                        Do Until Not dr.Read()
                            r = .Rows.Add()
                            For i = 0 To dr.FieldCount - 1
                                r(i) = dr.Item(i)
                            Next
                        Loop
                    End If
                    ' With add permission, a blank entry row is appended and given the header's
                    ' defaults.
                    If blnScreenAdd Then
                        r = .Rows.Add()
                        FormatNewRow(r.Index)
                    End If
                    .AutoSizeCols(0, .Cols.Count - 1, 2)

                End If
            End With

            ' Uses the same lock rule as the header in BindOrder. Lines become read-only only when
            ' both header dates are older than the allowed window.
            If dtpStart.Value < DateAdd(DateInterval.Day, 0 - iDaysFrom, Now) And dtpFinish.Value < DateAdd(DateInterval.Day, 0 - iDaysFrom, Now) Then
                flexItems.Enabled = False
            Else
                flexItems.Enabled = True
            End If

        Catch SQLex As SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionJobs FillItemsGrid SqlException", eErrorLevel.err_SQL, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs FillItemsGrid", eErrorLevel.err_Application, "", False)
        Finally
            ' The grid is made visible again even after an error, undoing the hiding done at the
            ' start of BindOrder.
            If Not dr Is Nothing Then If Not dr.IsClosed Then dr.Close()
            flexItems.Redraw = True
            flexItems.Visible = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills a blank line with defaults from the header: start and finish times, DUDate, and status
    ''' 1. Columns are matched by their UserData. Column 0 is skipped because the line id stays
    ''' empty until the line is inserted.
    ''' </summary>
    Private Sub FormatNewRow(ByVal iRow As Integer)

        With flexItems
            Dim r As Row = .Rows(iRow)
            Dim i As Integer = 0
            For i = 1 To .Cols.Count - 1
                Select Case .Cols(i).UserData
                    Case "StartTime"
                        r(i) = dtpStart.Value
                    Case "FinishTime"
                        r(i) = dtpFinish.Value
                    Case "Status"
                        r(i) = 1
                    Case "DUDate"
                        r(i) = dtpDUDate.Value
                End Select
            Next
        End With

    End Sub

    ''' <summary>
    ''' Runs after a cell edit. It first fills cells that depend on the edited one, then saves the
    ''' row straight away. A row with an id in column 0 is updated. A row without an id is inserted
    ''' once its production line in column 1 is set.
    ''' </summary>
    Private Sub flexItems_AfterEdit(ByVal sender As Object, ByVal e As RowColEventArgs) Handles flexItems.AfterEdit

        Try
            With flexItems
                .AutoSizeCol(e.Col, 2)
                ' If master info (e.g. stock code or setup is changed Then also update children
                Dim colList As New clsColumnList("PM_ProductionJobLine")
                Dim sDefaultUnit As String, sDefaultQuantity As String, sUnitQuantity As String
                Dim cmdUpdateChildren As SqlClient.SqlCommand
                Dim i As Integer
                Select Case .Cols(e.Col).Name
                    Case "StockCodeID"
                        ' Choosing a stock code copies that stock code's default unit code and
                        ' packout into the line. The unit code is applied only when the lookup
                        ' returns a number.
                        If Not IsNull(.Item(e.Row, "StockCodeID")) Then
                            sDefaultUnit = PMdb.DLookup("UnitStockCodeID", "PM_StockCode", "StockCodeID = " & .Item(e.Row, "StockCodeID"))
                            If IsNumeric(sDefaultUnit) Then
                                .Item(e.Row, "UnitStockCodeID") = CInt(sDefaultUnit)
                            End If
                            .Item(e.Row, "Packout") = GetDefaultPackout(.Item(e.Row, "StockCodeID"))
                        End If
                    ' Unit quantity is the quantity divided by QuantityPerUnit, rounded by CInt.
                    ' For example, 100 at 12 per unit gives 8.33, which becomes 8, and 6 at 4 per
                    ' unit gives 1.5, which becomes 2. No division happens when QuantityPerUnit is
                    ' zero or missing.
                    Case "Quantity"
                        If Not IsNull(.Item(e.Row, "StockCodeID")) And NullToZero(.Item(e.Row, "Quantity"), 0) > 0 Then
                            sDefaultQuantity = PMdb.DLookup("QuantityPerUnit", "PM_StockCode", "StockCodeID = " & .Item(e.Row, "StockCodeID"))
                            If NullToZero(sDefaultQuantity, 0) > 0 Then
                                .Item(e.Row, "UnitQuantity") = CInt(Val(.Item(e.Row, "Quantity")) / Val(sDefaultQuantity))
                            End If
                        End If
                    ' This is the reverse calculation, with no rounding: 8 units at 12 per unit
                    ' sets Quantity to 96. Editing the quantity and then the unit quantity can
                    ' therefore change the quantity that was first entered.
                    Case "UnitQuantity"
                        If Not IsNull(.Item(e.Row, "StockCodeID")) And NullToZero(.Item(e.Row, "UnitQuantity"), 0) > 0 Then
                            sUnitQuantity = PMdb.DLookup("QuantityPerUnit", "PM_StockCode", "StockCodeID = " & .Item(e.Row, "StockCodeID"))
                            If NullToZero(sUnitQuantity, 0) > 0 Then
                                .Item(e.Row, "Quantity") = (Val(.Item(e.Row, "UnitQuantity")) * Val(sUnitQuantity))
                            End If
                        End If
                End Select

                ' Update an existing line
                If NullToZero(.Item(e.Row, 0), 0) > 0 Then
                    For i = 1 To .Cols.Count - 1
                        If .Cols(i).Visible Then
                            If i = e.Col Then
                                colList.AddFieldValue(.Cols(e.Col).UserData, .Item(e.Row, e.Col), False)
                            ElseIf Not .Item(e.Row, i) Is Nothing Then
                                colList.AddFieldValue(.Cols(i).UserData, .Item(e.Row, i), False)
                            End If
                        End If
                    Next

                    Dim strSQL As String = colList.BuildUpdateCommand("ProductionLineID = " & .Item(e.Row, 0), True)
                    cmdUpdateChildren = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                    cmdUpdateChildren.ExecuteNonQuery()
                Else

                    ' Now add the row
                    If Not IsNull(.Item(e.Row, 1)) Then
                        colList.AddFieldValue("ProductionJobID", gProductionID, False)
                        colList.AddFieldValue("LocationID", .Item(e.Row, 1), False)
                        colList.AddFieldValue("UserID", gUserID, False)
                        For i = 2 To .Cols.Count - 1
                            If .Cols(i).Visible Then
                                If i = e.Col Then
                                    colList.AddFieldValue(.Cols(e.Col).UserData, .Item(e.Row, e.Col), False)
                                ElseIf Not .Item(e.Row, i) Is Nothing Then
                                    colList.AddFieldValue(.Cols(i).UserData, .Item(e.Row, i), False)
                                End If
                            End If
                        Next
                        ' The new key is stored in column 0, so later edits to this row become
                        ' updates. A fresh blank row is then added and given the header defaults.
                        .Item(e.Row, 0) = colList.ExecuteAppend(PMdb.cnn, "ProductionLineID")
                        .Rows.Add()
                        FormatNewRow(.Rows.Count - 1)
                    End If
                End If

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs flexItems_AfterEdit", eErrorLevel.err_Critical, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the header combos. These are top-level locations, customers, stock codes with a type
    ''' up to 3 shown in procurement, teams of group type 2, the two status lists, and priorities.
    ''' The Hourglass call in Finally resets the cursor.
    ''' </summary>
    Public Sub FillCombos()
        Dim sSQL As String
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim cmdQuery As SqlClient.SqlCommand
        Try
            sSQL = "SELECT LocationID, LocationName FROM VW_Location WHERE (LocationLevel = 1) ORDER BY LocationName"
            FillComboSQL(cboLocation, sSQL, False, 0)

            FillCustomerCombo(cboCustomer, False, False)
            sSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID <= 3) AND (ShowInProcurement = 1) ORDER BY DisplayText"
            FillComboSQL(cboStockCode, sSQL, False, 0)

            sSQL = "SELECT UserGroupID, DisplayText FROM VW_UserGroup WHERE (GroupTypeID = 2) ORDER BY DisplayText"
            FillComboSQL(cboTeam, sSQL, False, 0)

            sSQL = "SELECT OrderStatusID, ResourceID FROM APP_OrderStatus ORDER BY ListIndex"
            cmdQuery = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
            dr = cmdQuery.ExecuteReader

            Dim anItem As FlatComboBoxItem
            With cboStatus
                .BeginUpdate()
                .Items.Clear()
            End With
            With cboShowStatus
                .BeginUpdate()
                .Items.Clear()
                ' cboShowStatus starts with an "all" entry whose ID is 0. Its indexes are
                ' therefore one higher than the matching indexes in cboStatus, which the
                ' status-filter handler relies on.
                .Items.Add(New FlatComboBoxItem(myCaptions.ReadCaption("C_0031"), "", "", "", 0))
            End With
            Do Until Not dr.Read
                ' The same item object is added to both status combos, in order of ListIndex.
                anItem = New FlatComboBoxItem(myCaptions.ReadCaption(dr.Item(1)), "", "", "", dr.Item(0))
                cboStatus.Items.Add(anItem)
                cboShowStatus.Items.Add(anItem)
            Loop
            cboStatus.EndUpdate()
            cboShowStatus.EndUpdate()
            dr.Close()

            ClearCombo(cboPriority, True)
            Dim i As Integer
            ' Priorities run from 1 to 30. BindOrder selects index 0, which is priority 1, for a
            ' new job.
            For i = 1 To 30
                cboPriority.Items.Add(New FlatComboBoxItem(i.ToString, "", "", "", i))
            Next

        Catch SQLex As SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionJobs FillCombos SqlException", eErrorLevel.err_Application, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs FillCombos", eErrorLevel.err_Application, "", False)
        Finally
            If Not dr Is Nothing Then If Not dr.IsClosed Then dr.Close()
            Hourglass(False)
        End Try

    End Sub

    Private Sub DeleteToolstripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnDelete.Click
        ' Deletes only a saved job, after a confirmation whose default answer is No. The job is
        ' refused if any of its lines has a status other than 1. Otherwise the job is marked with
        ' RecordStatus 201, and its lines are left unchanged.
        If gProductionID > 0 Then
            If MessageBox.Show(myCaptions.ReadCaption("MSG_0046"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                Dim strCount As String = PMdb.DLookup("COUNT(Status)", "PM_productionjobline", "status <> 1 AND ProductionjobId = " & gProductionID)
                ' COUNT always returns a number, so the text can be parsed directly.
                If Int32.Parse(strCount) > 0 Then
                    MessageBox.Show(myCaptions.ReadCaption("MSG_0081"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    Dim sSQL As String, colList As New clsColumnList("PM_ProductionJob")
                    colList.AddFieldValue("RecordStatus", 201, False)
                    Dim cmdUpdate As SqlClient.SqlCommand
                    sSQL = colList.BuildUpdateCommand("ProductionJobID = " & gProductionID, True)
                    cmdUpdate = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                    cmdUpdate.ExecuteNonQuery()
                    ' The id is reset before the refresh so that the list does not try to reselect
                    ' the job just marked. BindOrder then shows a blank new job.
                    gProductionID = 0
                    FillPreviousGrid()
                    BindOrder()
                End If
            End If
        End If
    End Sub

    Private Sub flexItems_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexItems.KeyUp
        ' The Delete key removes only saved lines, which have an id in column 0. It needs delete
        ' permission and confirmation. A line is refused unless its stored Status is 1. Otherwise
        ' it is marked with RecordStatus 201 and the grid is reloaded without it.
        If e.KeyCode = Keys.Delete Then
            With flexItems
                If .Row > 0 And NullToZero(.Item(.Row, 0), 0) > 0 Then
                    If Not HasPermission(ePermissionType.intdelete, True) Then Exit Sub
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        'Checked Status of Children
                        Dim strStatus As String = PMdb.DLookup("Status", "PM_productionjobline", "ProductionlineId = " & .Item(.Row, 0))
                        If strStatus <> "1" Then
                            MessageBox.Show(myCaptions.ReadCaption("MSG_0080"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        Dim sSQL As String, colList As New clsColumnList("PM_ProductionJobLine")
                        colList.AddFieldValue("RecordStatus", 201, False)
                        Dim cmdUpdate As SqlClient.SqlCommand
                        sSQL = colList.BuildUpdateCommand("ProductionLineID = " & .Item(.Row, 0), True)
                        cmdUpdate = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                        cmdUpdate.ExecuteNonQuery()
                        FillItemsGrid()
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub PrintToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnPrint.Click
        ' Opens the output print form by name from the production assembly.
        Forms.Show("frmPrintProductionOutput", True, "Lanvalor.TT.Production", "")
    End Sub

    Private Sub btnActualStockCodeSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnActualStockCodeSetup.Click
        Try
            ' Opens the stock mix admin form as a modal dialog. It is given the selected line's
            ' stock code, when a data row is selected, together with the header customer and start
            ' date.
            Dim stockMixAdmin As New StockControl.frmStockCodeMixAdmin()
            If flexItems.Row > 0 Then
                stockMixAdmin.FinalStockCodeID = flexItems.Item(flexItems.Row, "StockCodeID")
            End If
            stockMixAdmin.CustomerID = cboCustomer.ID
            stockMixAdmin.CurrentDate = dtpStart.Value
            stockMixAdmin.ShowDialog()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs btnActualStockCodeSetup_Click", eErrorLevel.err_SQL, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the stock code's default packout, or zero when the column is null. If the lookup
    ''' throws, the error is logged and the function returns the default Single value, 0.
    ''' </summary>
    Private Function GetDefaultPackout(ByVal pStockCodeID As Integer) As Single
        Try
            Return NullToZero(PMdb.DLookup("Packout", "PM_StockCode", "StockCodeID = " & pStockCodeID), 0)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs GetDefaultPackout", eErrorLevel.err_Application, "", False)
        End Try
    End Function

    Private Sub cboStockCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStockCode.SelectedIndexChanged
        ' This handler does nothing while BindOrder is filling controls, so a stored packout is
        ' not overwritten by the default when a job is loaded.
        If cboStockCode.ID > 0 And Not blnBinding Then
            txtPackout.Text = GetDefaultPackout(cboStockCode.ID)
        End If
    End Sub

    ''' <summary>
    ''' Builds the stock code map for the line grid from QRY_ProductionStockCodes. The stock code
    ''' and customer parameters are passed only when those combos have a selection. The
    ''' customer-specific flag is always passed. Keys come from the first result column and captions
    ''' from the second.
    ''' </summary>
    Private Function FillStockCodeCombo() As Specialized.ListDictionary
        Dim dict As New Specialized.ListDictionary
        Try

            Dim cmdQuery As New SqlClient.SqlCommand
            With cmdQuery
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_ProductionStockCodes"
                If cboStockCode.ID > 0 Then .Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
                If cboCustomer.ID > 0 Then .Parameters.AddWithValue("@CustomerID", cboCustomer.ID)
                .Parameters.AddWithValue("@ShowOnlyCustomerSpecific", chkCustomerSpecific.Checked)
            End With

            Dim dt As DataTable = OpenDataTable(cmdQuery)
            If Not (dt Is Nothing) Then
                For Each r As DataRow In dt.Rows
                    ' ListDictionary.Add throws on a duplicate key. The exception is caught below,
                    ' and the entries added so far are still returned.
                    dict.Add(r(0), r(1))
                Next
                dt.Dispose()
            End If
        Catch SQLex As SqlClient.SqlException
            ErrLog.WriteToErrLog(SQLex, "frmProductionJobs FillStockCodeCombo SqlException", eErrorLevel.err_Application, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs FillStockCodeCombo", eErrorLevel.err_Application, "", False)
        End Try
        Return dict
    End Function

    Private Sub tbtnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbtnCopy.Click
        ' Copying needs a saved job, add permission and a confirmation whose default answer is
        ' Yes.
        If gProductionID = 0 Then Exit Sub
        If Not HasPermission(ePermissionType.intadd, True) Then Exit Sub
        If MessageBox.Show(myCaptions.ReadCaption("MSG_0110"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        Dim nNewJob As Integer
        Dim cmd As SqlClient.SqlCommand
        Try

            cmd = New SqlClient.SqlCommand
            nNewJob = 0
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_CopyProductionJob"
                .Parameters.AddWithValue("@UserID", gUserID)
                .Parameters.AddWithValue("@ProductionJobID", gProductionID)
                ' ExecuteNonQuery returns the number of rows affected, so any value above zero is
                ' taken to mean the copy happened.
                nNewJob = .ExecuteNonQuery()
            End With
            If nNewJob > 0 Then
                ' The copy is identified as the job with the highest ProductionJobID once the
                ' procedure has run.
                Dim sSQL As String = "SELECT MAX(ProductionJobID) FROM PM_ProductionJob"
                cmd = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                nNewJob = cmd.ExecuteScalar
                If MessageBox.Show(myCaptions.ReadCaption("MSG_0041"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    ' The copy is opened only if the user agrees. Setting the id before the
                    ' refresh makes the list select the copy.
                    gProductionID = nNewJob
                    FillPreviousGrid()
                    BindOrder()
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs tbtnCopy_Click", eErrorLevel.err_SQL, "", False)
        End Try
    End Sub

    Private Sub cboShowStatus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboShowStatus.SelectedIndexChanged
        ' Changing the filter refreshes the list. For a new job it also sets cboStatus to the same
        ' status, one index lower because of the "all" entry. For example, index 2 in the filter
        ' selects index 1 in cboStatus.
        FillPreviousGrid()
        If cboShowStatus.ID > 0 And gProductionID = 0 Then
            cboStatus.SelectedIndex = cboShowStatus.SelectedIndex - 1
        End If
    End Sub

    Private Sub btnCopyFromSales_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyFromSales.Click
        ' The flag is set before BindOrder and the dialog, so that SaveOrder in CopyFromSalesOrder
        ' runs in copy mode. The form starts from a blank new job.
        bCopyFromSales = True
        gProductionID = 0
        BindOrder()
        Using frmCopy As New frmCopyJobFromSales
            frmCopy.ShowDialog()
            If frmCopy.DialogResult = Windows.Forms.DialogResult.OK Then
                CopyFromSalesOrder(frmCopy.cboSalesOrder.ID())
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds a new job from a sales order. The header is filled from the first row of
    ''' VW_SalesOrders and saved in copy mode. Then one job line is added for each row of the order.
    ''' The lines get no production location.
    ''' </summary>
    Private Sub CopyFromSalesOrder(ByVal SalesOrderID As Integer)
        Dim cmdQuery As New SqlClient.SqlCommand
        With cmdQuery
            .Connection = PMdb.cnn
            .CommandType = CommandType.Text
            .CommandText = "SELECT * " & _
                            " FROM VW_SalesOrders" & _
                            " WHERE SalesOrderID= " & SalesOrderID
        End With

        Dim dt As DataTable = OpenDataTable(cmdQuery)
        If dt Is Nothing Then Exit Sub

        If dt.Rows.Count > 0 Then
            Dim dr As DataRow
            dr = dt.Rows(0)

            SelectComboItem(cboCustomer, dr("CustomerID"), True)
            txtJobRef.Text = NullToEmptyString(dr("OrderRef"), "")
            ' The long date string drops the time, so both header times become midnight today.
            dtpStart.Value = Now.ToLongDateString
            dtpFinish.Value = Now.ToLongDateString
            ' An order status of 1 selects the first job status, and any other value selects the
            ' second.
            cboStatus.SelectedIndex = IIf(dr("OrderStatus") = 1, 0, 1)
            SaveOrder()

            ' Now get items
            If gProductionID > 0 Then
                For Each dr In dt.Rows
                    Dim colList As New clsColumnList("PM_ProductionJobLine")
                    colList.AddFieldValue("ProductionJobID", gProductionID, False)
                    colList.AddFieldValue("UserID", gUserID, False)
                    colList.AddFieldValue("StockCodeID", dr("StockCodeID"), False)
                    colList.AddFieldValue("ItemRef", dr("ItemRef"), False)
                    colList.AddFieldValue("Quantity", dr("QuantityOrdered"), False)
                    colList.AddFieldValue("UnitStockCodeID", dr("UnitStockCodeID"), False)
                    colList.AddFieldValue("UnitQuantity", dr("UnitQuantity"), False)
                    colList.AddFieldValue("StartTime", Now.ToLongDateString, False)
                    colList.AddFieldValue("FinishTime", Now.ToLongDateString, False)
                    ' Line times are midnight today, and DUDate is two days from now with the time
                    ' dropped.
                    colList.AddFieldValue("DUDate", DateAdd(DateInterval.Day, 2, Now).ToLongDateString, False)
                    colList.ExecuteAppend(PMdb.cnn, "ProductionLineID")

                Next
                dt.Dispose()
            End If
            ' Reloads the lines so that the copied rows appear in the grid.
            FillItemsGrid()
        End If

    End Sub

    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        ' The line location lookup depends on the header location, so the lines are reloaded.
        FillItemsGrid()
    End Sub

    Private Sub chkCustomerSpecific_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustomerSpecific.CheckedChanged
        ' The stock code lookup depends on the customer-specific flag, so the lines are reloaded.
        FillItemsGrid()
    End Sub

    Private Sub dtpStart_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStart.LostFocus

    End Sub

    Private Sub dtpStart_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStart.TextChanged
    End Sub

    Private Sub dtpStart_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpStart.Validated
        If dtpStart.Value < DateAdd(DateInterval.Day, 0 - 2, Now) Then

        End If
    End Sub

    Private Sub dtpStart_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtpStart.Validating
        If dtpStart.Value < DateAdd(DateInterval.Day, 0 - 2, Now) Then

        End If
    End Sub

    Private Sub dtpStart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStart.ValueChanged

    End Sub

    ''' <summary>
    ''' Checks the text typed into a line's start or finish cell against the same window that
    ''' SaveOrder uses. A date outside the window cancels the edit and puts back the stored value.
    ''' The check runs only when the cell already holds a value and the typed text is a valid date.
    ''' </summary>
    Private Sub flexItems_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexItems.ValidateEdit
        Try
            With flexItems
                Dim strEditText As String
                .AutoSizeCol(e.Col, 2)
                Select Case .Cols(e.Col).Name
                    Case "FinishTime"
                        If Not IsNull(.Item(e.Row, "FinishTime")) Then
                            strEditText = .Editor.Text
                            If IsDate(strEditText) Then
                                ' Rejects a finish time on or after now plus iDaysTo. With iDaysTo
                                ' at 14, a date exactly 14 days ahead is refused.
                                If CDate(strEditText) >= DateAdd(DateInterval.Day, iDaysTo, Now) Then
                                    MsgBox(myCaptions.ReadCaption("MSG_0166"), MsgBoxStyle.Exclamation, MyApp)
                                    e.Cancel = True
                                    .Editor.Text = .Item(e.Row, "FinishTime")
                                End If
                                If CDate(strEditText) <= DateAdd(DateInterval.Day, 0 - iDaysFrom, Now) Then
                                    MsgBox(myCaptions.ReadCaption("MSG_0165"), MsgBoxStyle.Exclamation, MyApp)
                                    e.Cancel = True
                                    .Editor.Text = .Item(e.Row, "FinishTime")
                                End If
                            End If
                        End If
                    Case "StartTime"
                        If Not IsNull(.Item(e.Row, "StartTime")) Then
                            strEditText = .Editor.Text
                            If IsDate(strEditText) Then

                                ' Rejects a start time on or before now minus iDaysFrom, matching
                                ' the first date check in SaveOrder.
                                If CDate(strEditText) <= DateAdd(DateInterval.Day, 0 - iDaysFrom, Now) Then
                                    MsgBox(myCaptions.ReadCaption("MSG_0165"), MsgBoxStyle.Exclamation, MyApp)
                                    e.Cancel = True
                                    .Editor.Text = .Item(e.Row, "StartTime")
                                End If
                                If CDate(strEditText) >= DateAdd(DateInterval.Day, iDaysTo, Now) Then
                                    MsgBox(myCaptions.ReadCaption("MSG_0166"), MsgBoxStyle.Exclamation, MyApp)
                                    e.Cancel = True
                                    .Editor.Text = .Item(e.Row, "StartTime")
                                End If
                            End If
                        End If
                End Select
            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmProductionJobs flexItems_ValidateEdit", eErrorLevel.err_Critical, "", False)
        End Try
    End Sub

End Class
