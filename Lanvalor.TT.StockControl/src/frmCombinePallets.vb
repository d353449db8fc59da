' Builds combined pallets from scanned part-pallets in one of two modes, chosen with the radio
' buttons. In new mode, each accepted barcode is stored in the user's TEMP_Selected rows, and the
' grid lists them through QRY_CombinedPallet_NewList. Create then checks the pallet type, the part
' count and the locations before calling clsStockBatch.CreateBatchCombine. In update mode, a
' combined pallet is picked from cboCombinePallet, and each accepted barcode is linked to it at
' once in PM_StockBatchSource, with a stock adjustment; the grid lists the links through
' QRY_CombinedPallet_List. Every mode switch first deletes the user's TEMP_Selected rows,
' FillPalletGrid reruns after each add or delete, and btnCreate's caption tells btnCreate_Click
' which mode it is in.
Imports Lanvalor.TT.Common

Public Class frmCombinePallets

    ''' <summary>
    ''' The form is not closed directly here; it is only removed from the shared SystemGlobals.Forms
    ''' collection.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        SystemGlobals.Forms.Remove(Me)
    End Sub

    Private Sub frmCombinePallets_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' InitialiseModule runs before any query. The pallet type list holds the stock codes
            ' whose StockTypeID is 11, sorted by display text.
            AppGlobals.InitialiseModule()
            Dim sSQL As String

            'Fill combo
            sSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode " & _
              "WHERE (StockTypeID = 11) " & _
              "ORDER BY DisplayText"

            SystemFunctions.FillComboSQL(Me.cboPalletType, sSQL, False, 0)
            ' Each mode is enabled only with its own permission. Setting Checked raises
            ' radNewPallet_CheckedChanged, which clears the temp list and loads the grid or the
            ' combined pallet list. With neither permission, the update button is still checked
            ' while disabled.
            radNewPallet.Enabled = UserGlobals.HasPermission(ePermissionType.CombinePallets_New, True)
            radUpdatePallet.Enabled = UserGlobals.HasPermission(ePermissionType.CombinePallets_Update, True)
            If radNewPallet.Enabled Then
                radNewPallet.Checked = True
            Else
                radUpdatePallet.Checked = True
            End If


            ' This runs after the first grid fill, which the radio change above triggers.
            GridFunctions.FormatGrid(Me.flexPallets, False, False, True)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCombinePallets_Load", eErrorLevel.Fatal, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both radio buttons, so one switch runs it twice: once for the button losing its
    ''' check and once for the one gaining it. Each run reads the current Checked states, so both
    ''' runs give the same layout. The update branch leaves btnCreate.Enabled as it was.
    ''' </summary>
    Private Sub radNewPallet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radNewPallet.CheckedChanged, radUpdatePallet.CheckedChanged
        Me.lblPalletType.Visible = Me.radNewPallet.Checked
        Me.cboPalletType.Visible = Me.radNewPallet.Checked
        If Me.radNewPallet.Checked Then
            Me.btnCreate.Enabled = True
            Me.btnCreate.Text = "Create Combined Pallet"
        Else
            Me.btnCreate.Text = "Update Combined Pallet details"
        End If
        Me.btnPrint.Enabled = Me.radUpdatePallet.Checked
        Me.lblSelectBatch.Visible = Me.radUpdatePallet.Checked
        Me.cboCombinePallet.Visible = Me.radUpdatePallet.Checked
        Try
            Dim SQLCommand As SqlClient.SqlCommand
            Dim SQL As String
            Dim sSQL As String
            ' Clearing the user's TEMP_Selected rows on every switch drops any part-pallets
            ' scanned in new mode, so each new-mode session starts with an empty list.
            SQL = "DELETE FROM TEMP_Selected " & _
                "WHERE (UserID = @UserID)"
            SQLCommand = New SqlClient.SqlCommand(SQL, SystemGlobals.PMdb.cnn)
            SQLCommand.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
            SQLCommand.ExecuteNonQuery()
            If Me.radNewPallet.Checked Then
                FillPalletGrid()
            ElseIf Me.radUpdatePallet.Checked Then
                ' The list holds open combined pallets: RecordStatus below 201, BatchType 3 and
                ' not closed. Each is shown as reference, barcode and added date, with N/A in
                ' place of a null reference.
                SystemFunctions.ClearCombo(Me.cboCombinePallet, True)
                'Fill combo
                sSQL = "SELECT StockBatchID , ISNULL(batchRef,'N/A') + ' - ' + Barcode + ' - (' + convert(nvarchar(25),DateAdded) + ')' " & _
                  "FROM PM_StockBatch " & _
                  "WHERE (RecordStatus < 201) AND (BatchType = 3) AND (Closed = 0) " & _
                  "ORDER BY ISNULL(batchRef,'N/A') + ' - ' + Barcode + ' - ' + convert(nvarchar(25),DateAdded)"

                SystemFunctions.FillComboSQL(Me.cboCombinePallet, sSQL, False, 0)
            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCombinePallets radNewPallet_CheckedChanged", eErrorLevel.Critical, "", False)
        End Try

    End Sub

    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    txtBarcode.GotFocus, cboPalletType.GotFocus, cboCombinePallet.GotFocus
        ' sender is an Object and is used late-bound, so BackColor and SelectAll are resolved at
        ' run time. Only the text box gets its contents selected.
        sender.BackColor = Color.Yellow
        If TypeOf (sender) Is TextBox Then
            sender.SelectAll()
        End If
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    txtBarcode.LostFocus, cboPalletType.LostFocus, cboCombinePallet.LostFocus
        sender.BackColor = System.Drawing.SystemColors.Window
    End Sub

    Private Sub txtBarcode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyUp
        ' Enter in the barcode box does the same as the Go button.
        If e.KeyCode = Keys.Enter Then
            AddBarcode()
        End If
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        AddBarcode()
    End Sub
    Private Sub AddBarcode()
        ' An empty box and an unknown barcode both show caption 104 and return the focus to the
        ' barcode box.
        If Me.txtBarcode.Text.Trim = "" Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption(104), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.txtBarcode.Focus()
            Exit Sub
        End If
        Try
            Dim oPallet As clsStockBatch
            oPallet = New clsStockBatch
            ' BatchExists is given the trimmed, upper-case text. The StockBatchID, Closed and
            ' PalletItem used below are read from oPallet after this call. The box is rewritten in
            ' that form only when the batch is found.
            If Not oPallet.BatchExists(Me.txtBarcode.Text.Trim.ToUpper) Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption(104), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.txtBarcode.Focus()
                Exit Sub
            Else
                Me.txtBarcode.Text = Me.txtBarcode.Text.Trim.ToUpper
            End If
            If oPallet.Closed Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0072"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.txtBarcode.Focus()
                Exit Sub
            End If


            Dim sSQL As String
            ' This rejects a part-pallet already linked to any combined pallet. A link removed
            ' by the grid delete (RecordStatus 201) is not counted.
            sSQL = "SELECT StockSourceID FROM PM_StockBatchSource " & _
              "INNER JOIN PM_StockBatch ON PM_StockBatchSource.StockBatchID =  PM_StockBatch.StockBatchID " & _
              "WHERE SourceBatchID =  " & oPallet.StockBatchID & " and BatchType = 3 AND ISNULL(PM_StockBatchSource.RecordStatus, 0) < 201"
            Dim SQLCmdExit As New SqlClient.SqlCommand(sSQL, SystemGlobals.PMdb.cnn)
            ' Any StockSourceID above zero counts as an existing active link to a combined pallet;
            ' no row gives zero, and the add goes on.
            Dim iNum As Integer = CInt(SystemFunctions.NullToZero(SQLCmdExit.ExecuteScalar, 0))
            If iNum > 0 Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0145"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.txtBarcode.Focus()
                Exit Sub
            End If

            ' The second duplicate check looks for the part-pallet in this user's new-mode list.
            ' Both duplicate cases show MSG_0145.
            iNum = CInt(SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("SelectedID", "TEMP_Selected", "SelectedID = " & oPallet.StockBatchID & " AND UserID = " & UserGlobals.gUserID), 0))
            If iNum > 0 Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0145"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.txtBarcode.Focus()
                Exit Sub
            End If

            If Me.radNewPallet.Checked Then

                Dim sSQLAdd As String
                Dim SQLCmdAdd As SqlClient.SqlCommand
                sSQLAdd = "INSERT INTO TEMP_Selected (SelectedID, UserID) " & _
                "VALUES (@StockBatchID, @UserID)"
                SQLCmdAdd = New SqlClient.SqlCommand(sSQLAdd, SystemGlobals.PMdb.cnn)
                SQLCmdAdd.Parameters.AddWithValue("@StockBatchID", oPallet.StockBatchID)
                SQLCmdAdd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                SQLCmdAdd.ExecuteNonQuery()

            ElseIf Me.radUpdatePallet.Checked Then

                ' Update mode needs a combined pallet selected in the combo before anything is
                ' written.
                If Me.cboCombinePallet.ID <= 0 Then
                    MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.cboCombinePallet.Focus()
                    Exit Sub
                End If
                Dim dFreight As Decimal = 0
                ' Freight is read before any insert, so a value that is not a number stops the add
                ' before a link row is written.
                If Not ReadFreight(dFreight, Me.txtTotalFreight) Then Exit Sub
                Dim sSQLAdd As String
                Dim SQLCmdAdd As SqlClient.SqlCommand
                ' The link is written straight to PM_StockBatchSource, with the server's current
                ' time as SourceDate, so update-mode adds take effect at once.
                sSQLAdd = "INSERT INTO PM_StockBatchSource (StockBatchID, SourceBatchID, SourceDate) " & _
                  "VALUES (@StockBatchID,@SourceBatchID, GETDATE())"
                SQLCmdAdd = New SqlClient.SqlCommand(sSQLAdd, SystemGlobals.PMdb.cnn)
                SQLCmdAdd.Parameters.AddWithValue("@StockBatchID", Me.cboCombinePallet.ID)
                SQLCmdAdd.Parameters.AddWithValue("@SourceBatchID", oPallet.StockBatchID)
                SQLCmdAdd.ExecuteNonQuery()

                ' When the part-pallet's item still holds a quantity above zero, AddAdjustment is
                ' called with -1 and eMovementSource.StockCombined, referencing the combined
                ' pallet's ID. A quantity of zero or below gets no adjustment.
                If oPallet.PalletItem.Quantity > 0 Then
                    oPallet.PalletItem.AddAdjustment(-1, 0, "", eMovementSource.StockCombined, Me.cboCombinePallet.ID, "")
                End If

                ' Each add also saves the current reference and freight boxes onto the combined
                ' pallet, so edits in those boxes are written without pressing the update button.
                sSQLAdd = "UPDATE PM_StockBatch " & _
                "SET BatchRef = @BatchRef, E_Numeric1 = @E_Numeric1 " & _
                "WHERE StockbatchID = @StockBatchID "
                SQLCmdAdd = New SqlClient.SqlCommand(sSQLAdd, SystemGlobals.PMdb.cnn)
                SQLCmdAdd.Parameters.AddWithValue("@BatchRef", Me.txtBarcodeRef.Text)
                SQLCmdAdd.Parameters.AddWithValue("@E_Numeric1", dFreight)
                SQLCmdAdd.Parameters.AddWithValue("@StockBatchID", Me.cboCombinePallet.ID)
                SQLCmdAdd.ExecuteNonQuery()

            End If
            ' The grid is reread from the database after a successful add, and the box is cleared
            ' for the next scan.
            FillPalletGrid()
            Me.txtBarcode.Text = ""
            Me.txtBarcode.Focus()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCombinePallets AddBarcode", eErrorLevel.Fatal, "", False)
        End Try
    End Sub
    Private Sub FillPalletGrid()

        ' The row count is reset before the try block, so an empty grid is left even if the query
        ' fails.
        flexPallets.Rows.Count = 0

        Dim SQLreader As SqlClient.SqlDataReader = Nothing
        Dim SQLCommand As SqlClient.SqlCommand

        Dim iIndex As Integer

        Try
            'Create Command
            SQLCommand = New SqlClient.SqlCommand()

            With SQLCommand

                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' The timeout is raised to at least 60 seconds and is never lowered.
                If .CommandTimeout < 60 Then .CommandTimeout = 60
                ' The new-mode procedure is keyed by user and the update procedure by the selected
                ' combined pallet's ID. With neither mode checked, no procedure name is set.
                If Me.radNewPallet.Checked Then
                    .CommandText = "QRY_CombinedPallet_NewList"
                    .Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                ElseIf Me.radUpdatePallet.Checked Then
                    .CommandText = "QRY_CombinedPallet_List"
                    .Parameters.AddWithValue("@StockBatchID", Me.cboCombinePallet.ID)
                End If
            End With

            SystemFunctions.Hourglass(True)

            'Get reader
            SQLreader = SQLCommand.ExecuteReader

            'Add columns
            With Me.flexPallets
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = SQLreader.FieldCount
                ' Column 0 is hidden; in update mode the delete handler reads the StockSourceID
                ' from it. The last column is hidden as well, further down.
                .Cols(0).Visible = False
                Dim srow As C1.Win.C1FlexGrid.Row
                ' Row 0 is built by hand as the header, holding the caption for each field name,
                ' and later becomes the single fixed row. Data rows therefore start at 1, which
                ' the create checks and the delete handler rely on.
                srow = .Rows.Add

                For iIndex = 0 To SQLreader.FieldCount - 1
                    .Cols(iIndex).Name = SQLreader.GetName(iIndex)
                    srow.Item(iIndex) = SystemGlobals.myCaptions.ReadDBCaption(SQLreader.GetName(iIndex))
                    ' Columns are matched by the field names the procedure returns. TotalQuantity
                    ' and DateAdded get localized formats, and LocationID stays hidden but is
                    ' still read by the create location check.
                    Select Case SQLreader.GetName(iIndex)
                        Case "TotalQuantity"
                            .Cols(iIndex).DataType = GetType(Single)
                            .Cols(iIndex).Format = LocalizationFunctions.NumberFormat(1)
                        Case "DateAdded"
                            .Cols(iIndex).DataType = GetType(DateTime)
                            .Cols(iIndex).Format = LocalizationFunctions.DateTimeFormat()
                        Case "LocationID"
                            .Cols(iIndex).Visible = False
                    End Select
                Next

                .Cols(.Cols.Count - 1).Visible = False
                .Rows.Fixed = 1

                ' BatchRef and FreightCost are copied into the text boxes from every row, so the
                ' last row's values remain. With no rows, the boxes keep whatever they held
                ' before.
                If SQLreader.HasRows Then
                    Do While SQLreader.Read
                        srow = .Rows.Add
                        For iIndex = 0 To SQLreader.FieldCount - 1
                            If SQLreader.GetName(iIndex) = "BatchRef" Then Me.txtBarcodeRef.Text = SystemFunctions.NullToEmptyString(SQLreader.Item(iIndex), "")
                            If SQLreader.GetName(iIndex) = "FreightCost" Then Me.txtTotalFreight.Text = SystemFunctions.NullToEmptyString(SQLreader.Item(iIndex), "")
                            srow.Item(iIndex) = SQLreader.Item(iIndex)
                        Next
                    Loop
                End If


                .AutoSizeCols()
            End With
            SQLreader.Close()

        Catch ex As SqlClient.SqlException
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCombinePallets FillPalletGrid SqlException", eErrorLevel.Fatal, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCombinePallets FillPalletGrid", eErrorLevel.Critical, "", False)
        Finally

            ' The reader is closed here if an exception came before the Close above. Redraw and
            ' the hourglass are restored on every path.
            If Not SQLreader Is Nothing Then
                If Not SQLreader.IsClosed Then SQLreader.Close()
            End If
            Me.flexPallets.Redraw = True
            SystemFunctions.Hourglass(False)

        End Try

    End Sub

    Private Sub flexPallets_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexPallets.KeyUp
        If e.KeyCode = Keys.Delete Then
            With Me.flexPallets
                ' Row 0 is the header, so pressing Delete there does nothing. Without the Delete
                ' permission, nothing happens either.
                If .Row > 0 Then
                    If Not UserGlobals.HasPermission(ePermissionType.Delete, True) Then Exit Sub
                    If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0006"), AppGlobals.MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' In new mode, the entry is removed from the user's TEMP_Selected rows by
                        ' the row's StockBatchID column.
                        If Me.radNewPallet.Checked Then
                            Dim sSQL As String
                            Dim SQLCmd As SqlClient.SqlCommand
                            sSQL = "DELETE FROM TEMP_Selected " & _
                                "WHERE (UserID = @UserID) AND (SelectedID = @StockBatchID)"
                            SQLCmd = New SqlClient.SqlCommand(sSQL, SystemGlobals.PMdb.cnn)
                            SQLCmd.Parameters.AddWithValue("@UserID", UserGlobals.gUserID)
                            SQLCmd.Parameters.AddWithValue("@StockBatchID", .Item(.Row, "StockBatchID"))
                            SQLCmd.ExecuteNonQuery()
                        ElseIf Me.radUpdatePallet.Checked Then
                            Dim oCols As clsColumnList
                            Dim sSQLAdd As String
                            Dim SQLCmdAdd As SqlClient.SqlCommand
                            ' In update mode, the link row is not deleted; its RecordStatus is set
                            ' to 201, keyed by the StockSourceID in hidden column 0.
                            oCols = New clsColumnList("PM_StockBatchSource")
                            oCols.AddFieldValue("RecordStatus", 201, False)
                            sSQLAdd = oCols.BuildUpdateCommand("StockSourceID = " & .Item(.Row, 0), True)
                            SQLCmdAdd = New SqlClient.SqlCommand(sSQLAdd, SystemGlobals.PMdb.cnn)
                            SQLCmdAdd.ExecuteNonQuery()

                        End If
                        ' The grid is reloaded after either kind of removal.
                        FillPalletGrid()
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Try
            Dim oPallet As clsStockBatch
            Dim bUpdate As Boolean = False
            Dim sSQL
            ' The mode is taken from the button caption that radNewPallet_CheckedChanged sets, not
            ' from the radio buttons.
            If Me.btnCreate.Text <> "Create Combined Pallet" Then
                bUpdate = True
            End If
            Dim ITotalFreight As Decimal = 0.0
            If Not bUpdate Then

                If Me.cboPalletType.ID <= 0 Then
                    MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.cboPalletType.Focus()
                    Exit Sub
                End If

                ' Rows.Count includes the header row, so at least two part-pallets are needed. For
                ' example, the header plus one part-pallet gives 2 and is refused; with two
                ' part-pallets the count is 3 and the check passes.
                If Me.flexPallets.Rows.Count <= 2 Then
                    MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0146"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.txtBarcode.Focus()
                    Exit Sub
                End If

                ' iLocationID takes the first non-zero LocationID. Every later row must match it,
                ' and null counts as 0. For example, locations 5, 5, null are refused at the third
                ' row, while null, 7, 7 pass because the first row sets nothing.
                Dim iLocationID As Integer = 0
                For i As Integer = 1 To Me.flexPallets.Rows.Count - 1
                    If iLocationID = 0 Then iLocationID = CInt(SystemFunctions.NullToZero(Me.flexPallets.Item(i, "LocationID"), 0))
                    If iLocationID <> SystemFunctions.NullToZero(Me.flexPallets.Item(i, "LocationID"), 0) Then
                        MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0147"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.txtBarcode.Focus()
                        Exit Sub
                    End If
                Next
                ' A blank freight is stored as 0. The update path below checks the value the
                ' same way.
                If Not ReadFreight(ITotalFreight, Me.txtBarcode) Then Exit Sub
            End If

            SystemFunctions.Hourglass(True)
            If Me.btnCreate.Text = "Create Combined Pallet" Then
                oPallet = New clsStockBatch
                ' CreateBatchCombine receives the pallet type, the reference text and the freight;
                ' the part-pallets are not passed here.
                If oPallet.CreateBatchCombine(Me.cboPalletType.ID, Me.txtBarcodeRef.Text, ITotalFreight) Then
                    MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0148"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    ' Switching to update mode clears the temp list and reloads the combined
                    ' pallet combo. The new pallet is then selected there by its StockBatchID.
                    Me.radUpdatePallet.Checked = True
                    SystemFunctions.SelectComboItem(Me.cboCombinePallet, oPallet.StockBatchID, True)
                End If
            Else
                ' The update path runs none of the checks above except the freight check below;
                ' a blank freight is stored as 0.
                If Not ReadFreight(ITotalFreight, Me.txtTotalFreight) Then Exit Sub
                ' The update path writes only the reference and freight onto the selected combined
                ' pallet; the links were already saved as each barcode was added.
                sSQL = "UPDATE PM_StockBatch " & _
                       "SET BatchRef = @BatchRef, E_Numeric1 = @E_Numeric1 " & _
                       "WHERE StockbatchID = @StockBatchID "
                Dim SQLCmdAdd As SqlClient.SqlCommand = New SqlClient.SqlCommand(CStr(sSQL), SystemGlobals.PMdb.cnn)
                SQLCmdAdd.Parameters.AddWithValue("@BatchRef", Me.txtBarcodeRef.Text)
                SQLCmdAdd.Parameters.AddWithValue("@E_Numeric1", ITotalFreight)
                SQLCmdAdd.Parameters.AddWithValue("@StockBatchID", Me.cboCombinePallet.ID)
                SQLCmdAdd.ExecuteNonQuery()
                MessageBox.Show("Updated Combine pallet successfully", AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCombinePallets btnCreate_Click", eErrorLevel.Severe, "", False)
        Finally
            ' Exit Sub inside the try block still runs this Finally block, so every early return
            ' also clears the hourglass.
            SystemFunctions.Hourglass(False)

        End Try
    End Sub

    ''' <summary>
    ''' Reads the freight box into pFreight; a blank box leaves it as it is. Text that is not a number
    ''' is refused with a message, and the focus goes to pFocus.
    ''' </summary>
    Private Function ReadFreight(ByRef pFreight As Decimal, ByVal pFocus As Control) As Boolean
        ' Only txtTotalFreight is read, whichever control is passed for focus. For example,
        ' "12.50" sets pFreight to 12.5 and returns True, while "abc" shows MSG_0168 and returns
        ' False with pFreight unchanged.
        If Len(Me.txtTotalFreight.Text) > 0 Then
            If IsNumeric(Me.txtTotalFreight.Text) Then
                pFreight = CDec(Me.txtTotalFreight.Text)
            Else
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0168"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                pFocus.Focus()
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Each change of selected combined pallet reloads the grid with that pallet's links.
    ''' </summary>
    Private Sub cboCombinePallet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCombinePallet.SelectedIndexChanged
        FillPalletGrid()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' A label can only be printed for a selected combined pallet.
            If Me.cboCombinePallet.ID <= 0 Then
                MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.cboCombinePallet.Focus()
                Exit Sub
            End If
            Dim oPallet As clsStockBatch
            oPallet = New clsStockBatch
            ' The barcode is looked up from the selected ID and loaded through BatchExists, so
            ' PrintLabel runs only when that batch is found.
            If oPallet.BatchExists(SystemGlobals.PMdb.DLookup("Barcode", "PM_StockBatch", "StockBatchID = " & Me.cboCombinePallet.ID)) Then
                oPallet.PrintLabel(0, True)
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmCombinePallets btnPrint_Click", eErrorLevel.Severe, "", False)
        End Try
    End Sub
End Class
