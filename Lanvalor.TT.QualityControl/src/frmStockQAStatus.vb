' Lets a user list stock batches on QA hold, filtered by location, QA status and stock type, tick
' batches in a grid and record a QA action against each ticked batch. Load fills the filter and
' action combos, and every filter change reruns FillStocks. FillStocks first writes the chosen
' location or locations into TEMP_Selected for the current user, then loads the QRY_Stocks_QAHold
' result into the grid. A grid click counts the ticked rows into intRowsSelected and shows the
' action panel, and an action whose Col2 is 3 exposes a quantity box when one row is ticked.
' Update appends an action row per ticked batch, moves or re-flags the stock, sends messages
' through NotifyUsers and then reloads the grid.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.StockControl

Public Class frmStockQAStatus

    ''' <summary>
    ''' Count of ticked grid rows, recomputed only in flexStock_Click.
    ''' cboAction_SelectedIndexChanged and btnUpdateStock_Click both rely on it, so it reflects the
    ''' tick state as of the last grid click.
    ''' </summary>
    Private intRowsSelected As Integer

    Private Sub frmStockQAStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' Runs before the config lookup below, which reads AppGlobals.myConfig.
            AppGlobals.InitialiseModule()

            'Only allow the preview button to be visible if it has been turned on in the config
            If CStr(AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.opt_Link_To_PB)) <> "0" Then
                btnPreviewQAReport.Visible = True
            Else
                btnPreviewQAReport.Visible = False
            End If

            ' The stock type entries carry IDs 0 to 4, and the selected ID goes unchanged to
            ' QRY_Stocks_QAHold as @StockType.
            With cboStockType

                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("C_0031"), _
                                            "", "", "", 0))

                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("ST_01"), _
                                            "", "", "", 1))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("ST_04"), _
                                            "", "", "", 2))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("ST_02"), _
                                            "", "", "", 3))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("ST_03"), _
                                            "", "", "", 4))
                ' Setting the index here, and the selections the combo fill routines make below,
                ' raise SelectedIndexChanged handlers that call FillStocks. The grid can therefore
                ' load several times during start-up, including before every filter combo is
                ' filled.
                .SelectedIndex = 0
            End With

            FormatGrid(flexStock, False, False, True)
            ' Editing is switched on for the whole grid, but flexStock_BeforeEdit cancels edits
            ' outside column 0, so only the tick column can change.
            flexStock.AllowEditing = True

            FillQAActionCombo()
            FillLocationCombo()
            FillQAStatusCombo()

            ' Update is only available when blnScreenEdit is set; the grid and filters stay usable
            ' either way.
            btnUpdateStock.Enabled = blnScreenEdit

        Catch ex As Exception
            ' A failure anywhere in setup is logged and the form still opens with whatever had
            ' been filled by then.
            ErrLog.WriteToErrLog(ex, "frmStockQAStatus_Load", eErrorLevel.serious, "", False)
        End Try

    End Sub


    ''' <summary>
    ''' Fills the QA status filter with a leading blank entry (ID 0), followed by the APP_QAStatus
    ''' rows in ListIndex order. It then calls SelectComboItem with 4 to set the starting selection.
    ''' </summary>
    Private Sub FillQAStatusCombo()

        Dim mySQL As String
        Dim sdrRow As SqlClient.SqlDataReader = Nothing
        Dim cboItem As RentaRio.FlatComboBoxItem

        Try
            'Fill the StockQA Reasons combobox
            SystemFunctions.Hourglass(True)
            mySQL = "SELECT QAStatusID, " & _
                    "QAStatus " & _
                    "FROM APP_QAStatus " & _
                    "ORDER BY ListIndex " & _
                    "ASC"
            sdrRow = PMdb.OpenDataReader(mySQL)

            With cboQAStatus

                .BeginUpdate()
                .Items.Clear()

                'Add a blank line
                cboItem = New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(31), _
                                                        "", "", "", 0)
                .Items.Add(cboItem)

                'now add everything else
                Do While sdrRow.Read

                    ' The status row's ID becomes the item ID, which FillStocks passes as
                    ' @QAStatusId.
                    cboItem = New RentaRio.FlatComboBoxItem(CStr(sdrRow("QAStatus")), _
                                                        "", "", "", CInt(sdrRow("QAStatusID")))
                    .Items.Add(cboItem)

                Loop

                .EndUpdate()

            End With

            sdrRow.Close()

            SelectComboItem(cboQAStatus, 4, True)

        Catch odbcEx As SqlClient.SqlException
            ErrLog.WriteToErrLog(odbcEx, "frmStockQAStatus FillQAStatusCombo SqlException", eErrorLevel.medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockQAStatus FillQAStatusCombo", eErrorLevel.medium, "", False)
        Finally
            If Not sdrRow Is Nothing Then
                If Not sdrRow.IsClosed Then
                    sdrRow.Close()
                End If
            End If
            ' If SelectComboItem left nothing selected, or the fill failed before reaching it, the
            ' blank first entry becomes the selection so cboQAStatus.ID has a value for
            ' FillStocks.
            If cboQAStatus.SelectedIndex = -1 Then
                cboQAStatus.SelectedIndex = 0
            End If
            SystemFunctions.Hourglass(False)
        End Try

    End Sub


    ''' <summary>
    ''' Lists only actions with a non-null ListIndex, each captioned through its ResourceID, with
    ''' the action ID as the item ID and the action's QAStatusID also stored in the item. No blank
    ''' entry is added and no selection is set, so SelectedIndex stays -1 until the user picks an
    ''' action.
    ''' </summary>
    Private Sub FillQAActionCombo()

        Dim mySQL As String
        Dim sdrRow As SqlClient.SqlDataReader = Nothing
        Dim cboItem As RentaRio.FlatComboBoxItem

        Try
            SystemFunctions.Hourglass(True)

            'Fill the action combobox
            mySQL = "SELECT * FROM APP_QAAction " & _
                    "WHERE (ListIndex IS NOT NULL) " & _
                    "ORDER BY ListIndex"
            sdrRow = PMdb.OpenDataReader(mySQL)

            With cboAction
                .BeginUpdate()
                .Items.Clear()

                Do While sdrRow.Read
                    ' The update and quantity code compare this item's Col2 with 3 and write Col2
                    ' to the batch's QAStatus.
                    cboItem = New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(CStr(sdrRow("ResourceID"))), _
                                                                CStr(sdrRow("QAStatusID")), _
                                                                "", "", CInt(sdrRow("QAActionID")))
                    .Items.Add(cboItem)
                Loop

                .EndUpdate()
            End With

            sdrRow.Close()

        Catch odbcEx As SqlClient.SqlException
            ErrLog.WriteToErrLog(odbcEx, "frmStockQAStatus FillQAActionCombo SqlException", eErrorLevel.medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockQAStatus FillQAActionCombo", eErrorLevel.medium, "", False)
        Finally
            If Not sdrRow Is Nothing Then
                If Not sdrRow.IsClosed Then
                    sdrRow.Close()
                End If
            End If
            SystemFunctions.Hourglass(False)
        End Try

    End Sub


    ''' <summary>
    ''' Lists only stock locations (StockLocation = 1), after a blank entry with ID 0. FillStocks
    ''' treats that blank entry as every stock location.
    ''' </summary>
    Private Sub FillLocationCombo()

        Dim mySQL As String
        Dim sdrRow As SqlClient.SqlDataReader = Nothing
        Dim cboItem As RentaRio.FlatComboBoxItem

        Try

            SystemFunctions.Hourglass(True)

            'Fill the location combobox
            mySQL = "SELECT * FROM VW_Location " & _
                    "WHERE (StockLocation = 1)"
            sdrRow = PMdb.OpenDataReader(mySQL)

            With cboLocation

                .BeginUpdate()
                .Items.Clear()

                'Deliberately no All option as creating a rejection involves moving the stock


                'Add a blank line
                cboItem = New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(31), _
                                                        "", "", "", 0)
                .Items.Add(cboItem)

                Do While sdrRow.Read
                    cboItem = New RentaRio.FlatComboBoxItem(CStr(sdrRow("LocationName")), _
                                                                "", "", "", CInt(sdrRow("LocationID")))
                    .Items.Add(cboItem)

                Loop

                .EndUpdate()

            End With

            sdrRow.Close()

        Catch odbcEx As SqlClient.SqlException
            ErrLog.WriteToErrLog(odbcEx, "frmStockQAStatus FillLocationCombo SqlException", eErrorLevel.medium, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockQAStatus FillLocationCombo", eErrorLevel.medium, "", False)
        Finally
            If Not sdrRow Is Nothing Then
                If Not sdrRow.IsClosed Then
                    sdrRow.Close()
                End If
            End If
            ' Forcing index 0 selects the blank entry, so the first grid load covers every stock
            ' location.
            cboLocation.SelectedIndex = 0
            SystemFunctions.Hourglass(False)
        End Try

    End Sub


    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Works in two phases. It first replaces this user's TEMP_Selected rows with the location
    ''' filter, then runs QRY_Stocks_QAHold with the user, QA status and stock type and rebuilds the
    ''' grid from the result. Location is not passed as a parameter, so the TEMP_Selected rows keyed
    ''' by gUserID are the only location input prepared here. Errors in the first phase are logged,
    ''' and the query still runs afterwards.
    ''' </summary>
    Private Sub FillStocks()

        Dim sdrRow As SqlClient.SqlDataReader
        Dim cmnd As SqlClient.SqlCommand
        Dim cmndStock As SqlClient.SqlCommand
        Dim mySQL As String
        Dim fldRow As C1.Win.C1FlexGrid.Row
        Dim myField As String
        Dim intCount As Integer
        Dim intTotalQuantityCol As Integer
        Dim intTotalWeightCol As Integer

        Try
            'Ensure left over records are removed first

            mySQL = "DELETE FROM TEMP_Selected WHERE (UserID = " & CStr(gUserID) & ")"
            cmnd = New SqlClient.SqlCommand(mySQL, PMdb.cnn)

            ' Clearing first keeps rows from an earlier call out of the filter, since both
            ' branches below only insert.
            cmnd.ExecuteNonQuery()

            'Now add those currently selected
            With cboLocation
                ' Index 0 (the blank entry) or no selection writes every stock location. Otherwise
                ' one row is written for the chosen location, with its displayed name passed as
                ' @SelectedText.
                If .SelectedIndex <= 0 Then
                    mySQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                                "SELECT LocationID, LocationName, " & CStr(gUserID) & " AS UserID " & _
                                "FROM VW_Location " & _
                                "WHERE (StockLocation = 1)"
                Else
                    mySQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                            "SELECT " & cboLocation.ID & " AS ID, " & _
                            "@SelectedText AS Text, " & _
                            CStr(gUserID) & " AS UserID"
                    cmnd.Parameters.AddWithValue("@SelectedText", .Text)
                End If
            End With

            ' The same command object is reused, so it keeps its connection and carries the
            ' @SelectedText parameter only in the single-location case.
            cmnd.CommandText = mySQL
            cmnd.ExecuteNonQuery()

        Catch odbcEx As SqlClient.SqlException
            ErrLog.WriteToErrLog(odbcEx, "frmStockQAStatus FillStocks SelectData SqlException", eErrorLevel.serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockQAStatus FillStocks SelectData", eErrorLevel.serious, "", False)
        End Try
        'Now do the data selection based on the above settings
        flexStock.Rows.Count = 0
        sdrRow = Nothing
        Try

            ' Reloading drops every tick, so the action panel is hidden until flexStock_Click sees
            ' a data row again.
            grpAction.Visible = False
            cmndStock = New SqlClient.SqlCommand
            With cmndStock

                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_Stocks_QAHold"
                .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
                .Parameters.Add(New SqlClient.SqlParameter("@QAStatusId", cboQAStatus.ID))
                .Parameters.Add(New SqlClient.SqlParameter("@StockType", cboStockType.ID))

            End With
            SystemFunctions.Hourglass(True)

            sdrRow = cmndStock.ExecuteReader

            With flexStock
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Column 0 is the tick column, and reader field i goes to grid column i + 1. The
                ' first query field therefore lands in column 1, which is hidden; for example, a
                ' 6-field result gives 7 grid columns.
                .Cols.Count = sdrRow.FieldCount + 1
                .Cols(1).Visible = False

                'insert column header text
                fldRow = .Rows.Add()
                ' Row 0 becomes the header row, holding the captions for every column.
                fldRow.Item(0) = myCaptions.ReadCaption(141)  'Selected

                ' A Boolean column 0 lets the grid show and toggle a tick per row, which the
                ' click, update and notify code read with CBool.
                .Cols(0).DataType = GetType(System.Boolean)

                'Populate the rows
                For intCount = 0 To sdrRow.FieldCount - 1
                    fldRow.Item(intCount + 1) = myCaptions.ReadDBCaption(sdrRow.GetName(intCount))

                    ' Columns take the query field names, which lets later code read cells by name
                    ' (StockBatchID, Barcode, TotalQuantity, RecordStatus). Those fields must stay
                    ' in the query result for the update, notification and preview code to work.
                    .Cols(intCount + 1).Name = sdrRow.GetName(intCount)
                    myField = .Cols(intCount + 1).Name
                    If myField = "TotalQuantity" Then
                        intTotalQuantityCol = intCount
                        .Cols(intCount + 1).DataType = GetType(System.Single)
                        ' Typing TotalQuantity as Single makes the grid sort and format it as a
                        ' number rather than as text.
                        .Cols(intCount + 1).Format = NumberFormat(1)
                    ElseIf myField = "TotalWeight" Then
                        intTotalWeightCol = intCount
                        .Cols(intCount + 1).DataType = GetType(System.Single)
                        .Cols(intCount + 1).Format = NumberFormat(2)
                    ElseIf myField = "DateAdded" OrElse myField = "LastMovement" OrElse myField = "UseByDate" Then
                        .Cols(intCount + 1).DataType = GetType(System.DateTime)
                        .Cols(intCount + 1).Format = DateTimeFormat()
                    ElseIf myField = "RecordStatus" Then
                        ' RecordStatus is hidden but still read by name when a non-fail action is
                        ' applied.
                        .Cols(intCount + 1).Visible = False
                    End If

                Next intCount

                'Freeze title line
                .Rows.Fixed = 1

                ' With no rows the grid keeps only its header row, and the tick count stays zero
                ' until the next click.
                If sdrRow.HasRows Then

                    Do While sdrRow.Read

                        fldRow = .Rows.Add()

                        'Populate the rows
                        For intCount = 0 To sdrRow.FieldCount - 1

                            ' Row cells are copied by position, matching the header loop's i + 1
                            ' offset; column 0 stays empty and reads as unticked.
                            fldRow.Item(intCount + 1) = sdrRow.Item(intCount)

                        Next intCount

                    Loop

                End If

                ' Columns are sized only after all rows are in, so their widths fit the data as
                ' well as the captions.
                .AutoSizeCols()

            End With

            sdrRow.Close()


        Catch odbcEx As SqlClient.SqlException
            ErrLog.WriteToErrLog(odbcEx, "frmStockQAStatus FillStocks SqlException", eErrorLevel.serious, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockQAStatus FillStocks", eErrorLevel.medium, "", False)
        Finally
            If Not sdrRow Is Nothing Then
                If Not sdrRow.IsClosed Then
                    sdrRow.Close()
                End If
            End If
            ' The finally block turns redraw back on even when the load fails, so the grid does
            ' not stay frozen.
            flexStock.Redraw = True
            SystemFunctions.Hourglass(False)
        End Try

    End Sub

    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        ' Changing location reloads the grid, and the reload clears any ticks.
        FillStocks()
    End Sub

    ''' <summary>
    ''' Recounts the ticks in column 0 over the data rows only, since row 0 is the header. When the
    ''' current row is a data row, it resets the action, comment and quantity and shows the action
    ''' panel; a click on the header updates the count but leaves the panel as it is.
    ''' </summary>
    Private Sub flexStock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexStock.Click

        Dim intCount As Integer

        With flexStock

            intRowsSelected = 0

            For intCount = 1 To .Rows.Count - 1
                If CBool(.Rows(intCount).Item(0)) Then
                    intRowsSelected = intRowsSelected + 1
                End If
            Next

            If .Row > 0 Then
                ClearCombo(cboAction, False)
                txtComments.Text = ""
                txtQuantity.Text = ""
                grpAction.Visible = True
            End If
        End With

    End Sub

    ''' <summary>
    ''' Checks the tick count, action and comment, checks the quantity when the fail-only quantity
    ''' box is visible, then processes each ticked row in grid order. Actions whose Col2 is 3 record
    ''' a StockQuantity and StockPercentage and add a QA_Failure movement to each item of the batch.
    ''' For a full quantity, or when several rows are ticked, they also set the batch QAStatus and
    ''' close the batch. Other actions record the action and set QAStatus directly.
    ''' </summary>
    Private Sub btnUpdateStock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdateStock.Click

        Dim intCount As Integer
        Dim objActionType As RentaRio.FlatComboBoxItem
        Dim objColList As clsColumnList
        Dim intStockActionID As Integer
        Dim intSelectedRow As Integer
        Dim sngStockPercentage As Single
        Dim objStockBatch As clsStockBatch
        Dim objStock As clsStockItem
        Dim objBatchColList As clsColumnList
        Dim objItemColList As clsColumnList
        Dim sdcERROR As SqlClient.SqlException
        Dim exERROR As Exception

        ' The same MSG_0022 message covers both having no ticked rows and having no action chosen.
        If intRowsSelected < 1 Then
            MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.MyApp)
            flexStock.Focus()
        ElseIf cboAction.SelectedIndex = -1 Then
            MsgBox(myCaptions.ReadCaption("MSG_0022"), MsgBoxStyle.Critical, AppGlobals.MyApp)
            cboAction.Focus()
        ElseIf txtComments.Text.Trim = vbNullString Then
            MsgBox(myCaptions.ReadCaption("MSG_0047"), MsgBoxStyle.Critical, AppGlobals.MyApp)
            txtComments.Focus()
        Else
            ' The quantity box is only visible for a fail action with exactly one ticked row. Its
            ' value is checked against TotalQuantity of the ticked row.
            If txtQuantity.Visible Then
                ' Starts from the current grid row and is overwritten by each ticked row. With the
                ' single tick that makes the box visible, it ends on that row.
                intSelectedRow = flexStock.Row
                For intCount = 1 To flexStock.Rows.Count - 1
                    If CBool(flexStock.Rows(intCount).Item(0)) Then intSelectedRow = intCount
                Next
                'If single row only is selected then check for logic validation
                'for number to replace else ignore
                If NullToZero(txtQuantity.Text, 0) = 0 Then
                    'If txt = 0 then for a single line selected it is not valid
                    If NullToZero(NullToZero(flexStock.Item(intSelectedRow, "TotalQuantity"), 0), 0) > 0 Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0014"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        txtQuantity.Focus()
                        Exit Sub
                    End If
                Else
                    'txt must be less than total quantity to be valid
                    If NullToZero(txtQuantity.Text, 0) > NullToZero(flexStock.Item(intSelectedRow, "TotalQuantity"), 0) Then
                        ' A quantity equal to TotalQuantity is accepted. With 40 in stock, 50
                        ' fails here with MSG_0039, while 40 passes and later counts as a full
                        ' rejection.
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0039"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        txtQuantity.Focus()
                        Exit Sub
                    End If

                End If
            End If
            SystemFunctions.Hourglass(True)
            ' An exception stops the loop at the failing row. Rows before it keep their writes,
            ' and the notification and reload below are skipped.
            Try
                'Loop through selected lines and make the changes

                For intCount = 1 To flexStock.Rows.Count - 1

                    If CBool(flexStock.Rows(intCount).Item(0)) Then

                        'Write the stock action record
                        objActionType = CType(cboAction.SelectedItem, RentaRio.FlatComboBoxItem)
                        ' One PM_StockBatchQAAction row is built for each ticked batch, with the
                        ' same action, comment, time and user on all of them.
                        objColList = New clsColumnList("PM_StockBatchQAAction")

                        objColList.AddFieldValue("StockBatchID", flexStock.Rows(intCount).Item("StockBatchID"), False)
                        objColList.AddFieldValue("QAActionID", objActionType.ID, False)
                        objColList.AddFieldValue("ActionDate", Now(), False)
                        objColList.AddFieldValue("Comments", txtComments.Text.Trim(), False)
                        objColList.AddFieldValue("UserID", gUserID, False)
                        objActionType = CType(cboAction.SelectedItem, RentaRio.FlatComboBoxItem)
                        ' Col2 is the QA status this action writes to the batch, and 3 selects the
                        ' fail path, which is also what shows the quantity box.
                        If objActionType.Col2 = 3 Then

                            'Do items only if action = fail
                            If intRowsSelected = 1 Then
                                ' A single ticked row records the typed quantity; with several
                                ' rows each batch records its whole TotalQuantity.
                                objColList.AddFieldValue("StockQuantity", NullToZero(txtQuantity.Text, 0), False)
                            Else
                                objColList.AddFieldValue("StockQuantity", flexStock.Rows(intCount).Item("TotalQuantity"), False)

                            End If

                            'Need to add a new item to reflect the failed state
                            'Change the stockitemid of stockbatchid selected to point to
                            ' a secondary item which has the fail status
                            sngStockPercentage = 0
                            ' For example, one row with TotalQuantity 40 and 10 entered gives 10 /
                            ' 40 * 100 = 25, while with several rows every batch records 100. A
                            ' TotalQuantity of 0 leaves the value at 0 instead of dividing by it.
                            If intRowsSelected = 1 Then
                                If NullToZero(flexStock.Rows(intCount).Item("TotalQuantity"), 0) > 0 Then
                                    sngStockPercentage = NullToZero(txtQuantity.Text, 0) / NullToZero(flexStock.Rows(intCount).Item("TotalQuantity"), 0) * 100
                                End If
                            Else
                                sngStockPercentage = 100
                            End If

                            objColList.AddFieldValue("StockPercentage", sngStockPercentage, False)

                            ' ExecuteAppend returns the new StockQAActionID; a result of 0 or less
                            ' skips the movement and status steps for this row.
                            intStockActionID = objColList.ExecuteAppend(PMdb.cnn, "StockQAActionID")

                            If intStockActionID > 0 Then
                                objStockBatch = New clsStockBatch
                                ' Movements are added only when the row's Barcode matches a batch.
                                ' Each stock item of that batch gets a QA_Failure movement linked
                                ' to the new action ID.
                                If objStockBatch.BatchExists(CStr(flexStock.Rows(intCount).Item("Barcode"))) Then
                                    'StockBatch with barcode exists
                                    'Add an extra item at this location and update quantity
                                    For Each objStock In objStockBatch.StockItems
                                        objStock.AddMovement(eMovementSource.QA_Failure, intStockActionID, Nothing, "", txtComments.Text.Trim())
                                    Next
                                End If
                                ' A partial quantity on a single row leaves the batch status
                                ' unchanged. A full quantity, or any multi-row fail, sets QAStatus
                                ' to Col2 and closes the batch; for example, with 40 in stock,
                                ' entering 40 changes the status and entering 10 does not.
                                If NullToZero(txtQuantity.Text, 0) = NullToZero(flexStock.Rows(intCount).Item("TotalQuantity"), 0) Or intRowsSelected > 1 Then
                                    'txt = total quantity - so need to change the stockstatus
                                    objBatchColList = New clsColumnList("PM_StockBatch")
                                    objBatchColList.AddFieldValue("QAStatus", objActionType.Col2, False)
                                    objBatchColList.ExecuteUpdate(PMdb.cnn, "StockBatchID=" & flexStock.Rows(intCount).Item("StockBatchID"), True)
                                    objStockBatch.CloseBatch()
                                End If
                            End If

                        Else

                            'Do items for non-fail activities
                            If objColList.ExecuteAppend(PMdb.cnn, "StockQAActionID") > 0 Then
                                ' Non-fail actions store no quantity or percentage. Once the
                                ' action row is appended, the batch QAStatus takes the action's
                                ' Col2.
                                objItemColList = New clsColumnList("PM_StockBatch")

                                objItemColList.AddFieldValue("QAStatus", objActionType.Col2, False)
                                ' A RecordStatus above 20 is lowered to 20 in the same update, so
                                ' 30 becomes 20 while 10 or 20 stays as it is.
                                If flexStock.Rows(intCount).Item("RecordStatus") > 20 Then
                                    objItemColList.AddFieldValue("RecordStatus", 20, False)
                                End If
                                objItemColList.ExecuteUpdate(PMdb.cnn, "StockBatchID=" & flexStock.Rows(intCount).Item("StockBatchID"), True)
                            End If

                        End If
                    End If
                Next
                'Now do a notification based on the change of status
                NotifyUsers()

                MessageBox.Show(myCaptions.ReadCaption("MSG_0019"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

                ' Reloading clears the grid and its ticks, which is why NotifyUsers, which reads
                ' those ticks, runs before it.
                FillStocks()

            Catch sdcERROR
                ErrLog.WriteToErrLog(sdcERROR, "frmStockQAStatus btnUpdateStock_Click", eErrorLevel.serious, "", False)
            Catch exERROR
                ErrLog.WriteToErrLog(exERROR, "frmStockQAStatus btnUpdateStock_Click", eErrorLevel.serious, "", False)
            End Try
            ' The hourglass is cleared after the Try whether the update succeeded or not.
            SystemFunctions.Hourglass(False)

        End If


    End Sub

    ''' <summary>
    ''' Highlights whichever listed control takes focus and, for text boxes, selects the whole text
    ''' so typing replaces it. sender is late-bound, so BackColor is set without a cast.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles txtQuantity.GotFocus, txtComments.GotFocus, cboLocation.GotFocus, cboAction.GotFocus, _
                        cboQAStatus.GotFocus, cboStockType.GotFocus

        sender.BackColor = Color.Yellow
        'Select all the text if a not a combobox
        If TypeOf (sender) Is TextBox Then
            With CType(sender, TextBox)
                .SelectAll()
            End With
        End If
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles txtQuantity.LostFocus, txtComments.LostFocus, cboAction.LostFocus, cboQAStatus.LostFocus, _
                    cboStockType.LostFocus, cboLocation.LostFocus
        ' Restores the standard window colour that GotFocus replaced.
        sender.BackColor = SystemColors.Window
    End Sub

    ''' <summary>
    ''' Hides the quantity input first, then shows it only for an action whose Col2 is 3 while
    ''' exactly one row is counted as ticked, filling the box with that row's TotalQuantity. With
    ''' several ticked rows the box stays hidden and the update uses each row's full TotalQuantity
    ''' instead.
    ''' </summary>
    Private Sub cboAction_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAction.SelectedIndexChanged
        Try

            Dim objActionType As RentaRio.FlatComboBoxItem
            Dim intCount As Integer

            'Reject status needs to take a quantity
            lblQuantity.Visible = False
            txtQuantity.Visible = False
            If cboAction.SelectedIndex <> -1 Then
                objActionType = CType(cboAction.SelectedItem, RentaRio.FlatComboBoxItem)
                If objActionType.Col2 = 3 Then
                    'Only show quantity when one batch is selected
                    If intRowsSelected = 1 Then
                        lblQuantity.Visible = True
                        txtQuantity.Visible = True
                        'default it to the quantity in the grid
                        For intCount = 1 To flexStock.Rows.Count - 1
                            ' Each ticked row overwrites the text, so with a single tick the box
                            ' holds that row's quantity.
                            If CBool(flexStock.Rows(intCount).Item(0)) Then
                                txtQuantity.Text = flexStock.Rows(intCount).Item("TotalQuantity")
                            End If
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockQAStatus cboAction_SelectedIndexChanged", eErrorLevel.serious, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The QA status and stock type filters share this handler, so changing either one reloads the
    ''' grid.
    ''' </summary>
    Private Sub cboQAStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboQAStatus.SelectedIndexChanged, cboStockType.SelectedIndexChanged
        FillStocks()
    End Sub

    ''' <summary>
    ''' Only actions 1, 2, 3 and 6 send anything, with recipient lists taken from
    ''' dbo.FNC_NotificationUsers. Actions 3 and 6 fetch the supplier list and action 3 also fetches
    ''' the binning list, while actions 1 and 2 each fetch their own list. All ticked batches whose
    ''' barcode is found go into one message body, which is sent once per recipient list.
    ''' </summary>
    Private Sub NotifyUsers()

        'This routine sends out email notification to downstream users
        'depending on the change of status of a barcoded item within the warehouse
        Dim cmnd As SqlClient.SqlCommand
        Dim BinUsers As String
        Dim EmailUsers As String
        Dim SupplierUsers As String
        Dim objBatch As clsStockBatch
        Dim intCount As Integer
        Dim blnFoundSelectedBatch As Boolean
        Dim objMessageBody As System.Text.StringBuilder


        'Get related users from the notification menu

        Select Case cboAction.ID
            Case 1, 2, 3, 6
                Try
                    BinUsers = ""
                    'Only do something if some settings have been made by the user

                    If cboAction.ID = 3 Then
                        cmnd = New SqlClient.SqlCommand("SELECT dbo.FNC_NotificationUsers(2)", _
                                PMdb.cnn)
                        BinUsers = ConvString(cmnd.ExecuteScalar)
                    End If

                    SupplierUsers = ""
                    If cboAction.ID = 3 Or cboAction.ID = 6 Then

                        cmnd = New SqlClient.SqlCommand("SELECT dbo.FNC_NotificationUsers(6)", _
                                    PMdb.cnn)
                        SupplierUsers = ConvString(cmnd.ExecuteScalar)

                        ' Exit Select leaves the whole Case, so no message is built and nothing is
                        ' sent.
                        If IsNull(BinUsers) And IsNull(SupplierUsers) Then
                            'Exit early if there is no setting for both events
                            Exit Select
                        End If

                    End If

                    'Changes are on a stockbatch basis
                    'So change to a stockbatch object instead of item object
                    '18-08-08 Changed so the comments are included in the message

                    EmailUsers = ""
                    If cboAction.ID = 1 Then
                        cmnd = New SqlClient.SqlCommand("SELECT dbo.FNC_NotificationUsers(11)", _
                        PMdb.cnn)
                        EmailUsers = ConvString(cmnd.ExecuteScalar)

                        If IsNull(EmailUsers) Then
                            Exit Select
                        End If
                    End If
                    If cboAction.ID = 2 Then
                        cmnd = New SqlClient.SqlCommand("SELECT dbo.FNC_NotificationUsers(12)", _
                        PMdb.cnn)
                        EmailUsers = ConvString(cmnd.ExecuteScalar)

                        If IsNull(EmailUsers) Then
                            Exit Select
                        End If
                    End If

                    ' One clsStockBatch object is reused for every row, and the details read after
                    ' a successful BatchExists are used as that row's details. Rows whose barcode
                    ' is not found add nothing to the message.
                    objBatch = New clsStockBatch
                    blnFoundSelectedBatch = False

                    'Get the changed items and send a custom message
                    objMessageBody = New System.Text.StringBuilder

                    For intCount = 1 To flexStock.Rows.Count - 1

                        If CBool(flexStock.Rows(intCount).Item(0)) Then
                            '22-10-09 changed to a single email to all concerned
                            If objBatch.BatchExists(CStr(flexStock.Rows(intCount).Item("Barcode"))) Then
                                With objMessageBody
                                    ' The separator line goes only between batches, never before
                                    ' the first one.
                                    If blnFoundSelectedBatch Then .AppendLine("******************************************************************")

                                    ' Location, supplier and consignment names are looked up one
                                    ' query at a time per batch. The supplier line is left out
                                    ' when the primary item has no supplier ID above 0.
                                    .AppendLine("Location   : " & PMdb.DLookup("LocationName", "PM_Location", "LocationID=" & CStr(objBatch.LocationID)))
                                    .AppendLine("Barcode    : " & objBatch.Barcode)
                                    If objBatch.PrimaryItem.SupplierID > 0 Then
                                        .AppendLine("Supplier   : " & PMdb.DLookup("SupplierName", "PM_Supplier", "SupplierID=" & CStr(objBatch.PrimaryItem.SupplierID)))
                                    End If
                                    .AppendLine("Consignment: " & PMdb.DLookup("ConsignmentNo", "VW_StockBatch", "StockBatchID=" & CStr(objBatch.StockBatchID)))
                                    .AppendLine("Stock code : " & objBatch.PrimaryItem.StockCodeText)
                                    .AppendLine("Comments   : " & txtComments.Text)

                                End With
                                blnFoundSelectedBatch = True
                            End If
                        End If
                    Next

                    ' If no ticked row's barcode was found, nothing is sent.
                    If blnFoundSelectedBatch Then
                        With objBatch

                            ' Binning and supplier notices go out with separate subjects but the
                            ' same body.
                            If cboAction.ID = 3 Or cboAction.ID = 6 Then
                                If Not IsNull(BinUsers) Then
                                    AddNotification("", BinUsers, "Stock Binning Notice", objMessageBody.ToString, Nothing)
                                End If
                                If Not IsNull(SupplierUsers) Then
                                    AddNotification("", SupplierUsers, "Supplier Rejection Notice", objMessageBody.ToString, Nothing)
                                End If
                            End If
                            If cboAction.ID = 1 Then
                                'eventid 11 is for a notice that the batch has been rejected
                                AddNotification("", EmailUsers, "Stock Reject Override Notice", objMessageBody.ToString, Nothing)
                            End If
                            If cboAction.ID = 2 Then
                                AddNotification("", EmailUsers, "Re-grade Stock Notice", objMessageBody.ToString, Nothing)
                            End If
                        End With
                    End If

                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmStockQAStatus NotifyUsers", eErrorLevel.serious, "", False)
                End Try
        End Select

    End Sub

    Private Sub flexStock_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexStock.BeforeEdit

        ' Only the tick column can be edited; every other column is read-only in the grid.
        Select Case e.Col
            Case 0
                e.Cancel = False
            Case Else
                e.Cancel = True
        End Select

    End Sub

    ''' <summary>
    ''' Reads the opt_Link_To_PB setting as semicolon-separated parts: target, class, routine and an
    ''' optional comma-separated list of argument names, all handed to RunModuleCode. A setting with
    ''' fewer than three parts does nothing.
    ''' </summary>
    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreviewQAReport.Click

        Dim strOption As String
        Dim arrStr As String()
        Dim arrPm() As Object
        Dim intPCount As Integer
        Dim arrParam() As Object
        Dim p As Object
        Dim strParam As String

        Try

            strOption = AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.opt_Link_To_PB).ToString
            arrStr = strOption.Split(CChar(";"))

            If arrStr.Length >= 3 Then 'string is preview target, class name, subroutine, arguments
                If arrStr.Length > 3 Then
                    ' Each name fills the same position in arrParam. Only the name Barcode gets a
                    ' value, taken from the current grid row, and any other name leaves its slot
                    ' Nothing; for example, a fourth part of Barcode,Mode gives arrParam(0) as the
                    ' row's barcode and arrParam(1) as Nothing.
                    arrPm = arrStr(3).Split(CChar(","))
                    ReDim arrParam(arrPm.Length - 1)
                    intPCount = -1
                    For Each p In arrPm
                        intPCount = intPCount + 1
                        strParam = p.ToString

                        If strParam = "Barcode" Then arrParam.SetValue(Me.flexStock.Rows(Me.flexStock.Row).Item("Barcode"), intPCount)
                    Next p

                    RunModuleCode(arrStr(0), arrStr(1), arrStr(2), arrParam)

                Else
                    RunModuleCode(arrStr(0), arrStr(1), arrStr(2), Nothing)
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmStockQAStatus btnPreview_Click", eErrorLevel.serious, "", False)
        End Try

    End Sub


End Class
