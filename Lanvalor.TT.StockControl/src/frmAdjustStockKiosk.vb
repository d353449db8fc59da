' Kiosk form for adjusting the stock items of a scanned batch barcode. Pressing Enter in the
' barcode box runs GetBarcodeDetails, which looks up the batch through clsStockBatch and, for an
' open batch, fills flexLabel with the label fields and flexAdjust with one editable row per stock
' item. The grid edit events keep each row's original, total and adjust figures consistent, let
' the user pick a replacement stock code of the same stock type, and mark edited rows through row
' UserData. btnAdjust_Click then writes the marked rows as adjustments on the matching items of
' the shared sBatch, may close the batch, and reloads the grids.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals

Public Class frmAdjustStockKiosk

    ''' <summary>
    ''' Batch for the barcode currently shown; GetBarcodeDetails sets it only when the batch exists
    ''' and is open, and sets it to Nothing in every other case, so the print and adjust buttons
    ''' test it before doing anything.
    ''' </summary>
    Private sBatch As clsStockBatch
    ''' <summary>
    ''' Full list of stock codes, built once at load and used as the DataMap of the
    ''' AdjustStockCodeID column so a stored ID shows as its display text; the per-row editor in
    ''' flexAdjust_BeforeEdit is a separate, filtered list.
    ''' </summary>
    Private cboStockCode As Collections.Specialized.ListDictionary

    ''' <summary>
    ''' Load failures are logged at critical level and swallowed, so the form still opens with
    ''' whatever setup finished before the error.
    ''' </summary>
    Private Sub frmAdjustStockKiosk_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mySQL As String
        Dim myStyle As C1.Win.C1FlexGrid.CellStyle

        Try
            InitialiseModule()

            FormatGrid(flexLabel, False, False, True)
            FormatGrid(flexAdjust, True, False, True)

            ' The "Adjust" style is applied by FillAdjustGrid to the AdjustQuantity and
            ' AdjustWeight cells so the editable figures stand out in yellow.
            With flexAdjust
                myStyle = .Styles.Add("Adjust")
                myStyle.BackColor = Color.Yellow
            End With

            mySQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode ORDER BY DisplayText"
            cboStockCode = PMdb.FillGridCombo(mySQL, 0)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStockKiosk_Load", eErrorLevel.critical, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both text boxes; BackColor is set through the late-bound sender, and the text is
    ''' selected so a new scan or entry replaces the old value.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtReason.GotFocus, txtBarcode.GotFocus
        Dim txt As TextBox

        ' Highlight the text as we enter the field
        sender.BackColor = System.Drawing.Color.Yellow
        If TypeOf sender Is TextBox Then
            txt = sender
            txt.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Enter acts as the end of a scan: the status caption is changed before the lookup runs, and
    ''' GetBarcodeDetails then overwrites it with the found or not-found caption.
    ''' </summary>
    Private Sub txtBarcode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyUp
        If e.KeyCode = Keys.Enter Then
            lblScanStatus.Text = myCaptions.ReadCaption(102)
            GetBarcodeDetails()
        End If
    End Sub

    ''' <summary>
    ''' Resets the reason and both grids first, so a failed or empty lookup never leaves rows from
    ''' the previous batch that btnAdjust_Click could act on.
    ''' </summary>
    Private Sub GetBarcodeDetails()
        txtReason.Text = ""
        flexLabel.Rows.Count = 0
        flexAdjust.Rows.Count = 0

        ' A blank or whitespace-only barcode is treated the same as an unknown one: not-found
        ' caption, no batch, focus back to the barcode box.
        If txtBarcode.Text.Trim = "" Then
            lblScanStatus.Text = myCaptions.ReadCaption(104)
            sBatch = Nothing
            txtBarcode.Focus()
        Else
            Try
                Hourglass(True)
                sBatch = New clsStockBatch
                If sBatch.BatchExists(txtBarcode.Text.Trim) Then
                    ' Normalising the text to trimmed upper case fires txtBarcode_TextChanged, but
                    ' the text is not empty there, so sBatch is kept.
                    txtBarcode.Text = txtBarcode.Text.Trim.ToUpper
                    lblScanStatus.Text = myCaptions.ReadCaption(103)
                    ' A closed batch is reported and dropped without filling the grids, so it
                    ' cannot be adjusted or printed from this form.
                    If sBatch.Closed Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0072"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        sBatch = Nothing
                        txtBarcode.Focus()
                    Else
                        ' The label grid is filled before the adjust grid; both read the barcode
                        ' from txtBarcode, which was already upper-cased above.
                        FillLabelGrid()
                        FillAdjustGrid()
                    End If
                Else
                    lblScanStatus.Text = myCaptions.ReadCaption(104)
                    sBatch = Nothing
                    txtBarcode.Focus()
                End If
            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmAdjustStockKiosk GetBarcodeDetails", eErrorLevel.errorMsg, "", False)
            Finally
                Hourglass(False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Undoes the yellow highlight set in ctrl_GotFocus for the same two text boxes.
    ''' </summary>
    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles txtReason.LostFocus, txtBarcode.LostFocus
        ' Set the background back to white once the field loses focus
        sender.BackColor = System.Drawing.SystemColors.Window
    End Sub

    ''' <summary>
    ''' Clearing the box, by the user or by btnAdjust_Click after closing a batch, drops the current
    ''' batch so later button clicks do nothing until a new scan.
    ''' </summary>
    Private Sub txtBarcode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBarcode.TextChanged
        If txtBarcode.Text = "" Then
            lblScanStatus.Text = myCaptions.ReadCaption(101)
            sBatch = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the first result row of the label query transposed: one grid row per returned column,
    ''' with the translated column name on the left and its value on the right.
    ''' </summary>
    Private Sub FillLabelGrid()
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim row As C1.Win.C1FlexGrid.Row
        Dim i As Integer

        Try
            ' Get any rows that need adjusting and add to the grid
            cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' A barcode starting with "PKC" (any case) is looked up through the package label
                ' procedure; every other barcode uses the ordinary label procedure.
                If txtBarcode.Text.Substring(0, 3).ToUpper = "PKC" Then
                    .CommandText = "QRY_Trace_BarcodeLabelPackage"
                Else
                    .CommandText = "QRY_Trace_BarcodeLabel"
                End If
                .Parameters.Add(New SqlClient.SqlParameter("@Barcode", txtBarcode.Text))
            End With
            dr = cmd.ExecuteReader

            With flexLabel
                .Redraw = False
                .Clear()
                ' Row count is the number of result columns, not result rows, because each field
                ' becomes its own grid row.
                .Rows.Count = dr.FieldCount
                .Cols.Count = 2

                ' Read the column name - translated
                For i = 0 To dr.FieldCount - 1
                    ' Captions are written even when the query returns no rows, so an unknown
                    ' barcode still shows the field names with empty values.
                    row = .Rows(i)
                    row(0) = myCaptions.ReadDBCaption(dr.GetName(i))
                Next

                ' Only the first record is read; any further records returned by the procedure are
                ' ignored.
                If dr.HasRows Then
                    dr.Read()
                    For i = 0 To dr.FieldCount - 1
                        row = .Rows(i)
                        row(1) = dr(i)
                    Next
                End If

                .Cols(0).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                ' Fixing the caption column leaves only the value column selectable.
                .Cols.Fixed = 1

                .Cols(1).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With

        Catch sqlex As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlex, "frmAdjustStockKiosk FillLabelGrid SqlException", eErrorLevel.critical, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStockKiosk FillLabelGrid", eErrorLevel.exclamation, "", False)
        Finally
            ' The reader is closed here rather than in the Try block so the shared connection is
            ' freed even when reading or captioning fails.
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            flexLabel.Redraw = True
        End Try
    End Sub

    ''' <summary>
    ''' Prints with the arguments 0 and True for the loaded batch; does nothing until an open batch
    ''' has been scanned.
    ''' </summary>
    Private Sub btnPrintLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintLabel.Click
        If sBatch Is Nothing Then Exit Sub
        sBatch.PrintLabel(0, True)
    End Sub

    ''' <summary>
    ''' Builds the editable grid straight from the shape of QRY_StockBatch_Adjust: every result
    ''' column becomes a grid column named after the field, and each result row becomes one item
    ''' row.
    ''' </summary>
    Private Sub FillAdjustGrid()
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader = Nothing
        Dim row As C1.Win.C1FlexGrid.Row
        Dim i As Integer
        Dim col As String
        Dim j As Integer

        flexAdjust.Rows.Count = 0
        Try
            cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_StockBatch_Adjust"
                .Parameters.AddWithValue("@Barcode", txtBarcode.Text)
            End With

            Hourglass(True)

            dr = cmd.ExecuteReader()

            With flexAdjust
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The first result column is hidden but kept, so its value stays available by
                ' index without being shown.
                .Cols.Count = dr.FieldCount
                .Cols(0).Visible = False

                ' Add the column names
                row = .Rows.Add
                ' Row 0 holds the translated captions and becomes the fixed header row below, so
                ' data rows start at index 1.
                For i = 0 To dr.FieldCount - 1
                    .Cols(i).Name = dr.GetName(i)
                    row(i) = myCaptions.ReadDBCaption(dr.GetName(i))
                    col = dr.GetName(i)
                    Select Case col
                        ' Every column up to and including Description is frozen, so those item
                        ' details stay in view while scrolling to the adjustment columns.
                        Case "Description" : .Cols.Fixed = i + 1

                        ' These columns stay hidden but are still read by code: the Original
                        ' values by flexAdjust_AfterEdit, StockTypeID by flexAdjust_BeforeEdit.
                        Case "OriginalQuantity", "OriginalWeight", "StockTypeID" : .Cols(i).Visible = False

                        Case "TotalQuantity", "AdjustQuantity"
                            .Cols(i).DataType = GetType(Single)
                            .Cols(i).Format = NumberFormat(1)
                        Case "TotalWeight", "AdjustWeight"
                            .Cols(i).DataType = GetType(Single)
                            .Cols(i).Format = NumberFormat(2)

                        ' With the DataMap the cell keeps a stock code ID but displays the
                        ' matching text from the list loaded at form start.
                        Case "AdjustStockCodeID" : .Cols(i).DataMap = cboStockCode
                    End Select
                Next
                ' Looked up by name, so a result set without a DefaultUnitID column raises an
                ' error that the general handler below logs.
                .Cols("DefaultUnitID").Visible = False
                .Rows.Fixed = 1

                If dr.HasRows Then
                    While dr.Read
                        row = .Rows.Add
                        ' UserData 1 marks a row as loaded but untouched; flexAdjust_AfterEdit
                        ' raises it to 2 or 10, and btnAdjust_Click only processes rows above 1.
                        row.UserData = 1
                        For j = 0 To dr.FieldCount - 1
                            row(j) = dr(j)
                            Select Case dr.GetName(j)
                                Case "AdjustQuantity", "AdjustWeight"
                                    ' Only the two adjust cells get the yellow style, marking them
                                    ' as the values the user is expected to change.
                                    .SetCellStyle(row.Index, j, "Adjust")
                            End Select
                        Next
                    End While
                End If

                .AutoSizeCols()
            End With

            dr.Close()

        Catch sqlex As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlex, "frmAdjustStockKiosk FillAdjustGrid SqlException", eErrorLevel.critical, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStockKiosk FillAdjustGrid", eErrorLevel.exclamation, "", False)
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If
            flexAdjust.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the three figures of a row in step and flags the row as edited; it relies on the query
    ''' returning the Original, Total and Adjust columns next to each other in that order for both
    ''' quantity and weight.
    ''' </summary>
    Private Sub flexAdjust_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexAdjust.AfterEdit
        Dim row As C1.Win.C1FlexGrid.Row

        Try
            With flexAdjust
                row = .Rows(e.Row)
                ' Any completed edit marks the row as changed, including a stock code pick, so
                ' btnAdjust_Click will look at it.
                row.UserData = 2
                ' For example, with OriginalQuantity 10, typing AdjustQuantity -3 sets
                ' TotalQuantity to 7, and typing TotalQuantity 7 sets AdjustQuantity back to -3.
                Select Case .Cols(e.Col).Name
                    Case "AdjustQuantity", "AdjustWeight"
                        ' AdjustQuantity and AdjustWeight column chosen, so update related columns
                        row(e.Col - 1) = row(e.Col - 2) + row(e.Col)
                    Case "TotalQuantity", "TotalWeight"
                        ' TotalQuantity and TotalWeight column chosen, so update related columns
                        row(e.Col + 1) = row(e.Col) - row(e.Col - 1)
                End Select
                ' A row whose total quantity has reached zero is flagged 10 instead of 2;
                ' btnAdjust_Click closes the batch when such a row belongs to its primary item.
                If row("TotalQuantity") = 0 Then row.UserData = 10
                .AutoSizeCol(e.Col)
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStockKiosk flexAdjust_AfterEdit", eErrorLevel.exclamation, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh drop-down editor for the stock code cell each time it is edited, listing only
    ''' codes of the row's own stock type.
    ''' </summary>
    Private Sub flexAdjust_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexAdjust.BeforeEdit
        Dim mySQL As String
        Dim cmd As SqlClient.SqlCommand
        Dim dr As SqlClient.SqlDataReader
        Dim item As SystemClasses.ComboBoxItem
        Dim cboStockCode As ComboBox
        Dim ID As Integer
        Dim StockTypeID As Integer

        Try
            With flexAdjust
                ' Do we have a current row?
                If e.Row > 0 Then
                    ' Only the AdjustStockCodeID column gets a custom editor; other columns use
                    ' the grid's default editing.
                    Select Case e.Col
                        Case .Cols("AdjustStockCodeID").Index
                            ' AdjustStockCodeID column chosen, so fill the StockCode list
                            ID = NullToZero(.Item(e.Row, "AdjustStockCodeID"), 0)
                            ' StockTypeID comes from the hidden column filled by FillAdjustGrid;
                            ' the query below uses it as a parameter rather than building it into
                            ' the SQL text.
                            StockTypeID = CInt(.Item(e.Row, "StockTypeID"))

                            mySQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode " & _
                                    "WHERE (StockTypeID = @StockTypeID)" & _
                                    "ORDER BY DisplayText"
                            cmd = New SqlClient.SqlCommand(mySQL, PMdb.cnn)
                            cmd.Parameters.AddWithValue("@StockTypeID", StockTypeID)
                            dr = cmd.ExecuteReader

                            ' This local list shadows the form-level cboStockCode field, which
                            ' remains the DataMap used for display.
                            cboStockCode = New ComboBox
                            With cboStockCode
                                .BeginUpdate()
                                .DropDownStyle = ComboBoxStyle.DropDown
                                .Items.Clear()
                                Do While dr.Read()
                                    item = New SystemClasses.ComboBoxItem(dr(1), dr(0))
                                    .Items.Add(item)
                                    ' Preselects the row's current stock code so opening the list
                                    ' shows the existing choice; with no code yet the ID is 0 and
                                    ' nothing is preselected.
                                    If item.ID = ID Then .SelectedItem = item
                                Loop
                                .EndUpdate()
                            End With
                            dr.Close()

                            ' The editor is set on the whole column, replacing the one built for
                            ' the previously edited row.
                            .Cols(e.Col).Editor = cboStockCode
                    End Select
                End If
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStockKiosk flexAdjust_BeforeEdit", eErrorLevel.exclamation, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before an edit is committed: it rejects non-numeric figures and records which stock
    ''' code was picked from the drop-down.
    ''' </summary>
    Private Sub flexAdjust_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexAdjust.ValidateEdit
        Dim cbo As ComboBox
        Dim item As SystemClasses.ComboBoxItem

        Try
            ' Check that the editor contains a valid number
            With flexAdjust
                Select Case .Cols(e.Col).Name
                    Case "AdjustQuantity", "AdjustWeight", "TotalQuantity", "TotalWeight"
                        ' A cancelled edit keeps the editor open on the bad text, so
                        ' flexAdjust_AfterEdit never sees a non-numeric value for these columns.
                        If Not IsNumeric(.Editor.Text) Then
                            ' Invalid number, so cancel the edit process
                            e.Cancel = True
                        End If

                    Case "AdjustStockCodeID"
                        ' Is it a valid item?
                        .SetUserData(e.Row, e.Col, Nothing)
                        ' The picked ID is kept as cell UserData, cleared first so that typed text
                        ' not matching a list item leaves no ID; btnAdjust_Click treats an ID
                        ' above zero as a requested stock code change.
                        If TypeOf .Editor Is ComboBox Then
                            cbo = .Editor
                            If cbo.SelectedIndex <> -1 Then
                                item = cbo.SelectedItem
                                .SetUserData(e.Row, e.Col, item.ID)
                            End If
                        End If

                End Select
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStockKiosk flexAdjust_ValidateEdit", eErrorLevel.exclamation, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Saves every edited grid row against the matching stock item of the loaded batch, then
    ''' reloads the form from the database.
    ''' </summary>
    Private Sub btnAdjust_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdjust.Click
        Dim stockChanged As Boolean
        Dim cmd As SqlClient.SqlCommand

        ' Get permission to adjust stock
        If Not HasPermission(ePermissionType.StockAdjust, True) Then Exit Sub

        ' Checked after the permission prompt so an unauthorised user gets no further messages;
        ' without a loaded open batch there is nothing to match rows against.
        If sBatch Is Nothing Then
            MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtBarcode.Focus()
            Exit Sub
        End If
        ' A reason is required because it is stored with every adjustment and stock code change
        ' written below.
        If txtReason.Text.Trim = Nothing Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0047"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtReason.Focus()
            Exit Sub
        End If

        Try
            ' For each item in the batch, if we have an adjustment then save the adjustment
            ' Loop through the grid looking for adjusted rows
            stockChanged = False
            ' The header row has no UserData, so only rows changed through flexAdjust_AfterEdit
            ' pass the next test.
            For Each row As C1.Win.C1FlexGrid.Row In flexAdjust.Rows
                If row.UserData > 1 Then

                    ' Loop through the stock items (sBatch.StockItems) to find the matching stock item
                    For Each item As clsStockItem In sBatch.StockItems
                        ' Rows are matched to batch items by StockItemID; a row whose ID matches
                        ' no item in sBatch.StockItems is skipped without any message.
                        If item.StockItemID = row("StockItemID") Then
                            ' We have found the stock item, so see if we have an adjustment
                            If NullToZero(row("AdjustQuantity"), 0) <> 0 Or NullToZero(row("AdjustWeight"), 0) <> 0 Then
                                ' An adjustment is written only when at least one of the two
                                ' adjust figures is non-zero, using the reason text as entered.
                                item.AddAdjustment(row("AdjustQuantity"), row("AdjustWeight"), txtReason.Text,
                                                eMovementSource.StockAdjustment, 0, "")
                                ' Closing is deferred until every row has been processed, so
                                ' adjustments to the other items are still saved.
                                If row.UserData = 10 And sBatch.PrimaryItem Is item Then stockChanged = True
                            End If

                            ' Has the stock code been changed? We will need to update the FK_StockItem_StockCode field in 
                            ' the Stock_Item table itself, and record a movement entry.
                            If NullToZero(flexAdjust.GetUserData(row.Index, "AdjustStockCodeID"), 0) > 0 Then
                                ' The change is recorded as a zero-quantity adjustment whose text
                                ' names the old and new codes plus the reason, and it is added
                                ' only if the update reports affected rows.
                                Dim sSQL As String
                                cmd = New SqlClient.SqlCommand
                                With cmd
                                    .Connection = PMdb.cnn
                                    .CommandType = CommandType.StoredProcedure
                                    .CommandText = "UP_StockBatch_ItemCode"
                                    .Parameters.AddWithValue("@StockItemID", row("StockItemID"))
                                    .Parameters.AddWithValue("@AdjustStockCodeID", flexAdjust.GetUserData(row.Index, "AdjustStockCodeID"))
                                    If .ExecuteNonQuery > 0 Then
                                        ' Insert a movement record
                                        sSQL = "Stock code changed from " & row("Description") & " to " & _
                                                flexAdjust.GetDataDisplay(row.Index, "AdjustStockCodeID")
                                        sSQL = sSQL & " (Reason: " & txtReason.Text & ")"
                                        item.AddAdjustment(0, 0, sSQL, eMovementSource.StockAdjustment, 0, "")
                                    End If
                                End With
                            End If
                        End If
                    Next
                End If
            Next

            ' If we have a change to the main item, close the batch
            If stockChanged Then
                ' Clearing the barcode also runs txtBarcode_TextChanged, so the reload below finds
                ' an empty box and leaves both grids empty.
                sBatch.CloseBatch()
                txtBarcode.Text = ""
            End If

            ' Reloading replaces every row with fresh database values and UserData 1, so pressing
            ' the button again cannot save the same changes twice.
            GetBarcodeDetails()
            MessageBox.Show(myCaptions.ReadCaption("MSG_0054"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock btnAdjust_Click", eErrorLevel.exclamation, "", False)
        End Try
    End Sub

End Class
