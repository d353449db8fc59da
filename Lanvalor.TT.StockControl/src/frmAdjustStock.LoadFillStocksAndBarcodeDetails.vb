' Lets the user find a stock batch by barcode and adjust, transfer, split or close it, and lists
' current stock per location. Load builds the grids, combos, styles, button rights and scales
' settings while blnLoading is True, so FillStocks returns at once during setup. FillStocks
' rewrites this user's TEMP_Selected rows from the location combo, then runs QRY_Stocks_Current
' with the user's ID and shapes flexStock from whatever columns come back. GetBarcodeDetails looks
' the barcode up in PM_StockBatch, offers to reopen a closed batch, then clears the adjustment
' inputs and refills every tab's grid. Both routines hide the codes and split tabs for "PKC"
' barcodes or stock type ID 2.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemGlobals
Partial Public Class frmAdjustStock
    Inherits System.Windows.Forms.Form

    ' The edit right loaded with this screen; blnScreenEdit follows whichever screen opened last.
    Private blnCanEdit As Boolean

#Region "Form handlers"

    ''' <summary>
    ''' Closes the scales connection only when it is open, so closing the form without ever opening
    ''' the scales does not call Close.
    ''' </summary>
    Private Sub frmAdjustStock_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If COMScales.IsOpen Then
            COMScales.Close()
        End If

    End Sub

    Private Sub frmAdjustStock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            AppGlobals.InitialiseModule()

            ' Holds FillStocks off while combos are filled and their indexes set; the Finally
            ' block clears the flag again even if setup throws.
            blnLoading = True

            ' Set up the main Stock grid
            FormatGrid(flexLabel)
            FormatGrid(flexStock)
            FormatGrid(flexItems, True)

            ' Init dates
            dtpFrom.Value = DateAdd(DateInterval.Day, -7, Now())
            ' Both ends keep the current time of day: opening at noon on the 10th gives noon on
            ' the 3rd to noon on the 11th.
            dtpTo.Value = DateAdd(DateInterval.Day, 1, Now())

            ' Stock types
            With cboStockType
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("ST_01")))
                ' Item IDs are 3, 1 and 2 in caption order, and the first item has none;
                ' FillStocks passes the ID as @StockType, and ID 2 hides the codes and split tabs.
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("ST_04"), , , , 3))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("ST_02"), , , , 1))
                .Items.Add(New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption("ST_03"), , , , 2))
                ' Select All
                .SelectedIndex = 0
            End With


            ' Only this combo gets the True flag; FillStocks treats SelectedIndex 0 or -1 as every
            ' stock location.
            FillComboSQL(cboLocation, "SELECT LocationID, LocationName FROM VW_Location WHERE (StockLocation = 1)", True)
            FillComboSQL(cboNewLocation, "SELECT LocationID, LocationName FROM VW_Location WHERE (StockLocation = 1)")


            Dim cs As C1.Win.C1FlexGrid.CellStyle
            With flexStock
                ' An Out of Date style
                cs = .Styles.Add("OutOfDate")
                cs.Font = New Font(Me.Font, FontStyle.Bold)
                cs.ForeColor = Color.Red
            End With

            With flexItems
                ' An adjust style
                cs = .Styles.Add("Adjust")
                cs.BackColor = Color.Yellow
            End With

            ' Other stuff
            For Each PageX As TabPage In tbcAdjustment.TabPages
                PageX.BackColor = SystemColors.Control
            Next

            Dim strSQL As String

            ' Setup Code combo
            strSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode ORDER BY DisplayText"
            cboStockCode = PMdb.FillGridCombo(strSQL)

            FormatGrid(flexCodes, True)

            ' The rights are copied into blnCanEdit here because FillStocks and GetBarcodeDetails
            ' re-enable buttons from that field, not from blnScreenEdit.
            btnAdjust.Enabled = blnScreenEdit
            btnTransfer.Enabled = blnScreenEdit
            btnAdjustCodes.Enabled = blnScreenEdit
            blnCanEdit = blnScreenEdit
            btnCloseStock.Enabled = blnScreenDelete

            With flexSplit
                FormatGrid(flexSplit, True)
                ' An adjust style
                cs = .Styles.Add("Adjust")
                cs.BackColor = Color.Yellow
            End With

            FormatGrid(flexTransfer, True)

            Dim cmdTemp As SqlCommand
            Dim drCode As SqlDataReader
            Dim cbiItem As RentaRio.FlatComboBoxItem
            Dim cbiItem2 As RentaRio.FlatComboBoxItem

            ' The same stock type 11 query feeds both pallet type combos: one through
            ' FillComboSQL, the other through the reader loop below, which puts "(None)" first.
            strSQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockTypeID = 11) ORDER BY DisplayText"
            FillComboSQL(cboSplitPalletType, strSQL)


            cmdTemp = New SqlCommand(strSQL, PMdb.cnn)
            drCode = Nothing
            cbiItem = Nothing
            ' This reader holds PMdb.cnn until it is closed, so no other command can run on that
            ' connection in between.
            drCode = cmdTemp.ExecuteReader

            ClearCombo(cboTfrSplitpalletType, True)

            With cboTfrSplitpalletType
                .BeginUpdate()
                cboTfrSplitpalletType.Items.Add(New RentaRio.FlatComboBoxItem("(None)"))
                Do While drCode.Read
                    ' A one-column result gives text-only items; otherwise column 1 is the text
                    ' and column 0 the item ID, which is the case for this two-column query.
                    If drCode.FieldCount = 1 Then
                        cbiItem2 = New RentaRio.FlatComboBoxItem(ConvString(drCode(0)))
                    Else
                        cbiItem2 = New RentaRio.FlatComboBoxItem(ConvString(drCode(1)), , , , drCode(0))
                    End If
                    .Items.Add(cbiItem2)
                Loop
                .EndUpdate()
                drCode.Close()
                .EndUpdate()
                drCode.Close()
            End With

            ' Unlike the transfer combo, this combo gets "(None)" after the pallet types, at the
            ' end of the list.
            cboSplitPalletType.Items.Add(New RentaRio.FlatComboBoxItem("(None)"))

            ' Splitting follows the add right, while closing stock follows the delete right set
            ' above.
            btnSplit.Enabled = blnScreenAdd
            blnLoading = False

            ' Scales
            iScales = NullToZero(mySettings.OptionValue("ScalesType"))
            ' A missing port setting is written back as COM1, so later reads find a value.
            If mySettings.OptionValue("ScalesCOMPort") = Nothing Then
                mySettings.OptionValue("ScalesCOMPort") = "COM1"
            End If

            ' A missing ScalesType becomes 0 through NullToZero before it is compared with eNone.
            If NullToZero(mySettings.OptionValue("ScalesType")) = clsSettings.eScalesType.eNone Then
                bUseScales = False
            Else
                bUseScales = True
            End If
            ' The weight box and its link start hidden whether or not scales are in use.
            txtGrossWeight.Visible = False
            lnkGrossWeight.Visible = False

            ' Packhouse mode disables the weight box for anyone but an admin; both conditions are
            ' evaluated because And does not short-circuit.
            If (AppGlobals.myConfig.GetSetting(clsConfig.eOptionID.ePackhouseMode) <> 0) And (Not blnAdmin) Then
                txtGrossWeight.Enabled = False
            End If

        Catch ex As Exception
            ' Load errors are logged but not shown, so the form still opens, possibly only partly
            ' set up.
            ErrLog.WriteToErrLog(ex, "frmAdjustStock_Load", eErrorLevel.ApplicationError)
        Finally
            blnLoading = False
        End Try

    End Sub

    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Does nothing while Load runs; afterwards it rebuilds flexStock from scratch on each call.
    ''' </summary>
    Private Sub FillStocks()
        If blnLoading Then Exit Sub

        ' Swap out buttons
        Try
            ' The tab state changes only for barcodes longer than three characters: "PKC1" hides
            ' the tabs, but "PKC" alone, or stock type 2 with a blank barcode, leaves them as they
            ' were.
            If Len(txtBarcode.Text) > 3 Then
                If (txtBarcode.Text.Substring(0, 3).ToUpper = "PKC") Or (cboStockType.ID = 2) Then
                    ' Let's not allow PKC codes
                    tabCodes.Hide()
                    btnAdjustCodes.Enabled = False
                    tabSplit.Hide()
                Else
                    btnAdjustCodes.Enabled = blnCanEdit
                    tabCodes.Show()
                    tabSplit.Show()
                End If
            End If
            ' Set whichever branch ran, and even when the barcode was too short to check.
            btnAdjust.Enabled = blnCanEdit
        Catch
        End Try

        Dim strSQL As String

        ' First delete existing selections table
        Try
            ' Removes only this user's rows, so repeated calls do not pile up rows and other
            ' users' selections stay.
            strSQL = "DELETE FROM TEMP_Selected WHERE (UserID = " & gUserID & ")"
            Dim cmd As New SqlCommand(strSQL, PMdb.cnn)
            cmd.ExecuteNonQuery()

            ' Index 0 or -1 inserts every stock location; any other choice inserts one row from
            ' the combo's ID and text.
            If cboLocation.SelectedIndex <= 0 Then
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) SELECT LocationID, LocationName, " & gUserID & " AS UserID FROM VW_Location WHERE (StockLocation = 1)"
            Else
                strSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) SELECT " & cboLocation.ID _
                & " AS ID, @SelectedText AS Text, " & gUserID & " AS UserID"
                ' Only this branch adds a parameter, and the DELETE before it used none, so the
                ' reused command carries just this one.
                cmd.Parameters.AddWithValue("@SelectedText", cboLocation.Text)
            End If


            ' If the delete or insert fails, the error is logged and the stock query below still
            ' runs against whatever TEMP_Selected then holds.
            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()

        Catch sqx As SqlException
            ErrLog.WriteToErrLog(sqx, "frmAdjustStock FillStocks SelectData SqlException", eErrorLevel.ApplicationError)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock FillStocks SelectData")
        End Try

        ' Cleared before the query so that a failure leaves an empty grid rather than stale rows.
        flexStock.Rows.Count = 0

        Dim dr As SqlDataReader = Nothing
        Try
            Dim cmd As SqlCommand = New SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' Raises the 30-second default to 60 and leaves any longer timeout alone.
                If .CommandTimeout < 60 Then .CommandTimeout = 60
                .CommandText = "QRY_Stocks_Current"
                .Parameters.Add(New SqlParameter("@UserID", gUserID))
                .Parameters.Add(New SqlParameter("@StockType", cboStockType.ID))
                .Parameters.AddWithValue("@Closed", chkClosed.Checked)
                .Parameters.AddWithValue("@ClosedFromDate", dtpFrom.Value)
                .Parameters.AddWithValue("@ClosedToDate", dtpTo.Value)
            End With

            Hourglass(True)
            dr = cmd.ExecuteReader

            Dim objRow As C1.Win.C1FlexGrid.Row

            With flexStock
                .Redraw = False
                .Clear()
                .Rows.Count = 0

                ' The column count follows the result set, and column 0 is hidden; row 0 gets
                ' captions looked up by field name.
                .Cols.Count = dr.FieldCount
                .Cols(0).Visible = False

                objRow = .Rows.Add()
                For intC As Integer = 0 To dr.FieldCount - 1
                    objRow.Item(intC) = myCaptions.ReadDBCaption(dr.GetName(intC))
                    Select Case dr.GetName(intC)
                        Case "Barcode"
                            ' If no Barcode column comes back, iBarcodeCol keeps whatever value it
                            ' held before.
                            iBarcodeCol = intC
                        Case "TotalQuantity"
                            .Cols(intC).DataType = GetType(System.Single)
                            .Cols(intC).Format = NumberFormat(1)
                        Case "TotalWeight"
                            .Cols(intC).DataType = GetType(System.Single)
                            .Cols(intC).Format = NumberFormat(2)
                        Case "DateAdded", "LastMovement", "UseByDate"
                            .Cols(intC).DataType = GetType(System.DateTime)
                            .Cols(intC).Format = DateTimeFormat()
                    End Select
                Next

                ' Freeze the Caption row
                .Rows.Fixed = 1

                If dr.HasRows Then
                    Do While dr.Read
                        objRow = .Rows.Add()
                        For intC As Integer = 0 To dr.FieldCount - 1
                            objRow.Item(intC) = dr.Item(intC)
                        Next
                    Loop
                End If
                .AutoSizeCols()
            End With
            dr.Close()
        Catch sqx As SqlException
            ErrLog.WriteToErrLog(sqx, "frmAdjustStock FillStocks SqlException", eErrorLevel.ApplicationError)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAdjustStock FillStocks", eErrorLevel.SystemError)
        Finally
            ' Covers an exception thrown before the reader was closed above, and always restores
            ' drawing and the cursor.
            If Not (dr Is Nothing) Then If Not dr.IsClosed Then dr.Close()
            flexStock.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    Private Sub cboStockType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStockType.SelectedIndexChanged

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGo.Click
        GetBarcodeDetails()
    End Sub

    ''' <summary>
    ''' Each search resets the adjustment inputs and reloads all tab grids for the batch that was
    ''' found.
    ''' </summary>
    Private Sub GetBarcodeDetails()
        Dim strSQL As String
        Dim dr As SqlDataReader = Nothing

        ' Swap out buttons
        Try
            ' A barcode under three characters makes Substring throw; the empty Catch then skips
            ' the rest of this block, including btnAdjust and SelectTab.
            If (txtBarcode.Text.Substring(0, 3).ToUpper = "PKC") Or (cboStockType.ID = 2) Then
                ' Let's not allow PKC codes
                tabCodes.Hide()
                btnAdjustCodes.Enabled = False
                tabSplit.Hide()
            Else
                btnAdjustCodes.Enabled = blnCanEdit
                tabCodes.Show()
                tabSplit.Show()
            End If
            btnAdjust.Enabled = blnCanEdit
            tbcAdjustment.SelectTab(0)
        Catch
        End Try

        ' A blank barcode gets the same caption 104 message as a barcode that is not found.
        If txtBarcode.Text.Trim = "" Then
            MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            txtBarcode.Focus()
            Exit Sub
        End If

        Try
            Hourglass(True)

            flexLabel.Rows.Count = 0

            strSQL = "SELECT StockBatchID, Barcode, Closed FROM PM_StockBatch WHERE (Barcode = @Barcode)"
            Dim cmdBatch As New SqlCommand(strSQL, PMdb.cnn)
            ' The lookup is on the trimmed, uppercased text, and on a match the box is rewritten
            ' in that form.
            cmdBatch.Parameters.AddWithValue("@Barcode", txtBarcode.Text.Trim.ToUpper)
            dr = cmdBatch.ExecuteReader
            If dr.HasRows Then
                txtBarcode.Text = txtBarcode.Text.Trim.ToUpper
                dr.Read()
                ' The question defaults to No; either way, the batch details still load below.
                If dr("Closed") = True Then
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0125"), MyApp, MessageBoxButtons.YesNo,
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' Reopen
                        Dim cmd As New SqlCommand
                        With cmd
                            .Connection = PMdb.cnn
                            .CommandType = CommandType.StoredProcedure
                            .CommandText = "UP_StockBatch_Open"
                            ' The ID is read before the reader closes, because its values are gone
                            ' after Close.
                            .Parameters.AddWithValue("@StockBatchID", dr("StockBatchID"))
                            ' The reader must be closed before ExecuteNonQuery can use the same
                            ' connection.
                            dr.Close()
                            .ExecuteNonQuery()
                        End With
                    End If
                End If
                ' Catches the paths where the batch was open or the user declined, where the
                ' reader is still open.
                If Not dr.IsClosed Then dr.Close()

                tbcStock.SelectedTab = tabAdjust
                tbcAdjustment.Visible = True

                ' Now clear everything
                txtReason.Text = ""
                ClearCombo(cboNewLocation)
                txtTransferReason.Text = ""
                txtGrossWeight.Text = ""
                txtRef.Text = ""
                ' Transfers default to the whole pallet each time a barcode is loaded.
                chkTransferWholePallet.Checked = True

                FillLabelGrid()
                FillItemsGrid()

                txtCodeReason.Text = ""
                FillCodesGrid()

                txtCloseReason.Text = ""

                FillSplitPalletGrid()

                ' Transfer Stock
                FillTransferStockGrid()

                ' Printing becomes possible only once a barcode has been found.
                btnPrintLabel.Enabled = True
            Else
                MessageBox.Show(myCaptions.ReadCaption(104), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtBarcode.Focus()
            End If
            dr.Close()

        Catch ex As Exception
            ' Lookup errors are logged as user errors with no message box; the Finally restores
            ' the cursor and closes the reader.
            ErrLog.WriteToErrLog(ex, "frmAdjustStock GetBarcodeDetails", eErrorLevel.UserError)
        Finally
            Hourglass(False)
            If Not (dr Is Nothing) Then If Not dr.IsClosed Then dr.Close()
        End Try

    End Sub

    Private Sub txtBarcode_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBarcode.KeyUp
        ' Enter in the barcode box runs the same lookup as the Go button, firing when the key is
        ' released.
        If e.KeyCode = Keys.Enter Then
            GetBarcodeDetails()
        End If
    End Sub

#End Region

End Class
