' Lists current stock batches in a grid and lets the user tick rows, then either move them to
' another stock location or close them with a reason. FillStocks rewrites this user's
' TEMP_Selected rows from the location combo, then runs a stored procedure filtered by stock type
' and stock code, and rebuilds the grid from the reader's columns. Grid column 0 is the tickable
' "Select" column and each reader field i sits in grid column i + 1. The transfer and close
' buttons walk the ticked rows by their "Barcode" value and call FillStocks again afterwards to
' show the new state.
Imports Lanvalor.TT.Common
Imports System.Data.Sql
Imports System.Data.SqlClient

Public Class frmAdjustStockMulti
    ''' <summary>
    ''' Set from the reader's field index during FillStocks, so it is one less than the grid column
    ''' holding "Barcode".
    ''' </summary>
    Private iBarcodeCol As Integer = 0
    ''' <summary>
    ''' FillStocks returns at once while this is True; it is raised during form load and while the
    ''' stock code combo is repopulated.
    ''' </summary>
    Private blnLoading As Boolean = False


#Region "Form Load and variables etc"

    Private Sub frmAdjustStockMulti_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            AppGlobals.InitialiseModule()
            ' The Finally block clears the flag again, so an error here cannot leave FillStocks
            ' blocked.
            blnLoading = True

            GridFunctions.FormatGrid(Me.flexStock, False, False, True)

            Me.flexStock.AllowEditing = True

            ' The ID values 1 to 3 on these items are what FillStocks maps to its @StockType
            ' parameter; setting SelectedIndex fires cboStockType_SelectedIndexChanged, which
            ' fills the stock code combo.
            With Me.cboStockType
                .Items.Add(New RentaRio.FlatComboBoxItem(Common.SystemGlobals.myCaptions.ReadCaption("ST_01"), "", "", "", 1))
                .Items.Add(New RentaRio.FlatComboBoxItem(Common.SystemGlobals.myCaptions.ReadCaption("ST_04"), "", "", "", 2))
                .Items.Add(New RentaRio.FlatComboBoxItem(Common.SystemGlobals.myCaptions.ReadCaption("ST_02"), "", "", "", 3))
                .SelectedIndex = 0
            End With

            ' The source location combo is filled with True as the third argument and the
            ' destination combo with False; FillStocks treats index 0 or below on the source combo
            ' as all stock locations.
            SystemFunctions.FillComboSQL(Me.cboLocation, "SELECT LocationID, LocationName FROM VW_Location WHERE (StockLocation = 1)", True, 0)
            SystemFunctions.FillComboSQL(Me.cboNewLocation, "SELECT LocationID, LocationName FROM VW_Location WHERE (StockLocation = 1)", False, 0)

            With Me.flexStock
                Dim s As C1.Win.C1FlexGrid.CellStyle
                ' Adds a named grid style, bold red text, that rows can later be given by name.
                s = .Styles.Add("OutOfDate")
                s.Font = New System.Drawing.Font(Me.Font, Drawing.FontStyle.Bold)
                s.ForeColor = Drawing.Color.Red
            End With

            Dim tbp As TabPage

            For Each tbp In tbcAdjustment.TabPages
                tbp.BackColor = SystemColors.Control
            Next

            Dim sql As String

            sql = "SELECT StockCodeID, DisplayText FROM VW_StockCode ORDER BY DisplayText"

            ' Now see if the user has edit/delete permission
            btnTransfer.Enabled = UserGlobals.blnScreenEdit
            btnCloseStock.Enabled = UserGlobals.blnScreenDelete

            blnLoading = False

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStockMulti_Load", eErrorLevel.Medium, "", False)
        Finally
            blnLoading = False
        End Try


    End Sub

#End Region

#Region "Form Control methods"

    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged

    End Sub

    Private Sub FillStocks()

        ' The stock type handler fills cboStockCode with this flag set, so changing the type never
        ' reloads the grid by itself.
        If blnLoading Then Exit Sub

        ' Fill the selection table with values for the stock adjustment.
        Try
            Dim sSql As String
            Dim sqlCmd As SqlCommand

            ' This user's TEMP_Selected rows are cleared and refilled before every query, and the
            ' stored procedure below gets the same user ID.
            sSql = "DELETE FROM TEMP_Selected WHERE (UserID = " & gUserID & ")"

            sqlCmd = New SqlCommand(sSql, SystemGlobals.PMdb.cnn)

            sqlCmd.ExecuteNonQuery()

            ' With no specific location chosen, every stock location is copied in; otherwise only
            ' the chosen location's ID and text.
            If Me.cboLocation.SelectedIndex <= 0 Then
                sSql = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) SELECT LocationID, LocationName, " & gUserID & " AS UserID FROM VW_Location WHERE (StockLocation = 1)"
            Else
                sSql = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) SELECT " & Me.cboLocation.ID() & " AS ID, @SelectedText AS Text, " & gUserID & " AS UserID"
                ' The parameter is added to the command that ran the DELETE; it is only used once
                ' CommandText is changed to the INSERT on the next step.
                sqlCmd.Parameters.AddWithValue("@SelectedText", Me.cboLocation.Text)
            End If

            sqlCmd.CommandText = sSql

            sqlCmd.ExecuteNonQuery()

        Catch sqlex As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlex, "frmAdjustStockMulti FillStocks SelectData SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStockMulti FillStocks SelectData", eErrorLevel.Medium, "", False)
        End Try

        ' This runs even if the TEMP_Selected step failed and was logged, so the grid is always
        ' cleared and the query still runs.
        Me.flexStock.Rows.Count = 0

        ' Now fill the grid.
        Dim sDataRdr As SqlDataReader = Nothing

        Try
            Dim iStockType As Integer = 0

            ' Maps the combo ID to the procedure's code: ID 2 sends 3, ID 3 sends 1, and ID 1 or
            ' any other value sends 0.
            Select Case Me.cboStockType.ID
                Case 2
                    iStockType = 3
                Case 3
                    iStockType = 1
            End Select

            Dim sqlCmd As New SqlCommand
            With sqlCmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                If .CommandTimeout < 120 Then .CommandTimeout = 120
                .CommandText = "QRY_Stocks_Current_StockCode"
                .Parameters.Add(New SqlParameter("@UserID", gUserID))
                .Parameters.Add(New SqlParameter("@StockType", iStockType))
                .Parameters.Add(New SqlParameter("@StockCodeID", Me.cboStockCode.ID))
                .Parameters.AddWithValue("@Closed", False)
            End With

            Common.SystemFunctions.Hourglass(True)

            sDataRdr = sqlCmd.ExecuteReader

            Dim aRow As C1.Win.C1FlexGrid.Row
            Dim iCol As Integer

            With Me.flexStock
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' One extra column is added in front of the reader's fields for the "Select" tick
                ' box, so 8 fields give 9 grid columns; the first reader field, in grid column 1,
                ' is hidden.
                .Cols.Count = sDataRdr.FieldCount + 1
                .Cols(1).Visible = False
                ' Fill the heading row before the detail
                aRow = .Rows.Add
                aRow.Item(0) = SystemGlobals.myCaptions.ReadDBCaption("Select")
                .Cols(0).Name = "Select"
                .Cols(0).DataType = GetType(System.Boolean)

                For iCol = 0 To sDataRdr.FieldCount - 1
                    aRow.Item(iCol + 1) = SystemGlobals.myCaptions.ReadDBCaption(sDataRdr.GetName(iCol))
                    .Cols(iCol + 1).Name = sDataRdr.GetName(iCol)
                    ' Only the named fields get a type and localised format; any other field is
                    ' shown unformatted.
                    Select Case sDataRdr.GetName(iCol)
                        Case "Barcode"
                            iBarcodeCol = iCol
                        Case "TotalQuantity"
                            .Cols(iCol + 1).DataType = GetType(System.Single)
                            .Cols(iCol + 1).Format = LocalizationFunctions.NumberFormat(DecimalsEnum.eQuantity)
                        Case "TotalWeight"
                            .Cols(iCol + 1).DataType = GetType(System.Single)
                            .Cols(iCol + 1).Format = LocalizationFunctions.NumberFormat(DecimalsEnum.eWeight)
                        Case "DateAdded", "LastMovement", "UseByDate"
                            .Cols(iCol + 1).DataType = GetType(System.DateTime)
                            .Cols(iCol + 1).Format = LocalizationFunctions.DateTimeFormat
                    End Select
                Next iCol

                .Rows.Fixed = 1

                If sDataRdr.HasRows Then
                    Do While sDataRdr.Read
                        aRow = .Rows.Add
                        ' Each data row starts unticked.
                        aRow.Item(0) = 0
                        For iCol = 0 To sDataRdr.FieldCount - 1
                            aRow.Item(iCol + 1) = sDataRdr.Item(iCol)
                        Next iCol
                    Loop
                End If
                .AutoSizeCols()
            End With
            sDataRdr.Close()

        Catch sqlex As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(sqlex, "frmAdjustStockMulti FillStocks SqlException", eErrorLevel.Medium, "", False)
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStockMulti FillStocks", eErrorLevel.Low, "", False)
        Finally
            ' On an exception the reader may still be open, so it is closed here; the grid redraw
            ' and the hourglass are restored whether the fill worked or not.
            If Not (sDataRdr Is Nothing) Then
                If sDataRdr.IsClosed = False Then sDataRdr.Close()
            End If

            Me.flexStock.Redraw = True

            Common.SystemFunctions.Hourglass(False)

        End Try

    End Sub

    Private Sub cboStockType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStockType.SelectedIndexChanged

        blnLoading = True
        ' The flag stops any event raised while the combo is cleared and refilled from reloading
        ' the grid.
        SystemFunctions.ClearCombo(cboStockCode, True)
        SystemFunctions.FillStockCodeCombo(cboStockCode, True, cboStockType.ID)
        blnLoading = False

    End Sub

#End Region


    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNewLocation.GotFocus, txtTransferReason.GotFocus, txtCloseReason.GotFocus
        ' Uses late binding on sender so the same handler serves the combo and both text boxes;
        ' text boxes also get their content selected.
        sender.BackColor = Color.Yellow
        If TypeOf (sender) Is TextBox Then sender.SelectAll()
    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboNewLocation.LostFocus, txtTransferReason.LostFocus, txtCloseReason.LostFocus
        sender.BackColor = SystemColors.Window
    End Sub

    Private Sub btnTransfer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTransfer.Click

        'Check required fields
        If cboNewLocation.ID <= 0 Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0022"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboNewLocation.Focus()
            Exit Sub
        End If

        ' A VB string compared to Nothing matches the empty string, so a blank or spaces-only
        ' reason is refused.
        If txtTransferReason.Text.Trim = Nothing Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0047"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtTransferReason.Focus()
            Exit Sub
        End If

        ' Transfer all selected records to the new location
        Try

            Dim aRow As C1.Win.C1FlexGrid.Row
            Dim oBatch As clsStockBatch

            For Each aRow In Me.flexStock.Rows
                ' Row 0 is the caption row, so only data rows are checked for a tick.
                If aRow.Index > 0 Then
                    If CType(aRow.Item("Select"), Boolean) Then

                        oBatch = New clsStockBatch

                        'Check that this batch is still referenced in  the database.
                        If (Not oBatch.BatchExists(CStr(aRow.Item("Barcode")))) Then
                            Exit Sub
                        End If

                        ' TransferBatch is called on the same instance that ran BatchExists,
                        ' without the barcode being passed again.
                        oBatch.TransferBatch(Me.cboNewLocation.ID, Me.txtTransferReason.Text, "")

                    End If
                End If
            Next

            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0054"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

            'Reset the form
            Me.cboNewLocation.SelectedIndex = -1
            Me.txtTransferReason.Text = ""
            chkSelectAll.Checked = False
            FillStocks()
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStockMulti btnTransfer_Click", eErrorLevel.Low, "", False)
        End Try

    End Sub

    Private Sub btnCloseStock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCloseStock.Click

        ' Same blank-reason rule as the transfer, applied to the close reason.
        If txtCloseReason.Text.Trim = Nothing Then
            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0047"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtCloseReason.Focus()
            Exit Sub
        End If

        ' Close all selected records
        Try

            Dim aRow As C1.Win.C1FlexGrid.Row
            Dim oBatch As clsStockBatch

            For Each aRow In Me.flexStock.Rows
                If aRow.Index > 0 Then
                    If CType(aRow.Item("Select"), Boolean) Then

                        oBatch = New clsStockBatch

                        'Check that this batch is still referenced in  the database.
                        If (Not oBatch.BatchExists(CStr(aRow.Item("Barcode")))) Then
                            ' As with transfer, a missing batch ends the loop with no message or
                            ' refresh.
                            Exit Sub
                        End If

                        Dim oItem As clsStockItem

                        ' Each stock item in the batch records an adjustment carrying the close
                        ' reason before the batch itself is closed.
                        For Each oItem In oBatch.StockItems
                            oItem.AddAdjustment(0, 0, "Stock closed. (Reason: " & txtCloseReason.Text & ")", eMovementSource.StockAdjustment, 0, "")
                        Next

                        oBatch.CloseBatch()
                    End If
                End If

            Next

            ' The grid is reloaded before the confirmation message appears.
            FillStocks()

            MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0054"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAdjustStockMulti btnCloseStock_Click", eErrorLevel.Low, "", False)
        End Try

    End Sub

    Private Sub flexStock_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexStock.BeforeEdit

        ' First check which column is about to be edited.
        With Me.flexStock

            ' Edits are allowed only in the "Select" column and are cancelled in every other
            ' column, so the grid is read-only apart from the ticks.
            Select Case .Cols(e.Col).Name

                Case "Select"
                    ' These fields can be edited so don't cancel the change
                    e.Cancel = False

                Case Else
                    ' All other fields protected.
                    e.Cancel = True

            End Select
        End With

    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        FillStocks()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Setting Checked in code, as btnTransfer_Click does after a transfer, also runs this loop and
    ''' sets every data row to the new value.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged

        ' Set the 'Select' column to the checked status
        For Each aRow As C1.Win.C1FlexGrid.Row In Me.flexStock.Rows
            If aRow.Index > 0 Then
                aRow.Item(0) = Me.chkSelectAll.Checked
            End If
        Next

    End Sub

End Class
