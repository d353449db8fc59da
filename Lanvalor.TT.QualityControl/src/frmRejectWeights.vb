' Lets a user review and correct reject crate counts and weights recorded against arrival QA
' checks, filtered by a date range, a location and a delivery number (GRN). Loading sets a
' seven-day range and fills the location list. Changing the location or either date refills the
' delivery list from deliveries with QA checks in that range, and the Fill button runs the
' QRY_RejectWeights stored procedure into the grid. Grid columns are named after the result's
' field names, and the edit, recalculation and update handlers all find their cells by those
' names, so they depend on the procedure returning them. Edits are limited to three value columns
' on rows not yet exported, and each edit keeps crates, reject weight and gross weight consistent
' through the row's DefaultWeight. Update writes each changed row back and, for open stock
' batches, records a stock QA action or adjustment, comparing against the ORG columns that hold
' the values last loaded or saved.
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.StockControl

Public Class frmRejectWeights

    Private myGridSettings As clsGridSettings

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Runs the module set-up, then sets a default range of the last seven days counting today (if
    ''' today is the 10th, From is the 4th), prepares the grid and fills the location combo. Errors
    ''' are logged rather than shown, and the hourglass is cleared in Finally.
    ''' </summary>
    Private Sub frmRejectWeights_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SystemFunctions.Hourglass(True)

            AppGlobals.InitialiseModule()

            ' Setting these values can raise dtp_ValueChanged, so FillDNSCombo may already run
            ' here, before the location combo has items.
            dtpFrom.Value = Date.Today.AddDays(-6)
            dtpTo.Value = Date.Today

            GridFunctions.FormatGrid(flexItems, True, False, True)

            ' Filling the location combo ends by selecting its first item, which raises
            ' SelectedIndexChanged and so fills the delivery combo for the chosen filters.
            FillLocationCombo()

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectWeights Load", eErrorLevel.High, "", False)

        Finally
            SystemFunctions.Hourglass(False)

        End Try

    End Sub
    ''' <summary>
    ''' Reads VW_Location through the shared PMdb connection and adds an (All) entry with ID 0 ahead
    ''' of one entry per location, whose ID is its LocationID.
    ''' </summary>
    Private Sub FillLocationCombo()
        '------------------------------------------------------------------------------------------------------------------------
        ' DESCRIPTION:  populates the location combo
        '------------------------------------------------------------------------------------------------------------------------
        Dim myQuery As String
        Dim myDREader As SqlDataReader = Nothing
        Dim NewItem As RentaRio.FlatComboBoxItem

        Try
            SystemFunctions.Hourglass(True)

            myQuery = "SELECT * FROM VW_Location ORDER BY LocationName"
            myDREader = SystemGlobals.PMdb.OpenDataReader(myQuery)

            With cboLocation
                .BeginUpdate()
                .Items.Clear()
                ' Item text comes from caption 31; FillDNSCombo and FillGrid treat only a Text of
                ' exactly "(All)" as no location filter.
                NewItem = New RentaRio.FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(CStr(31)), "", "", "", 0) '(All)
                .Items.Add(NewItem)

                While myDREader.Read
                    NewItem = New RentaRio.FlatComboBoxItem(CStr(myDREader("LocationName")), "", "", "", CInt(myDREader("LocationID")))
                    .Items.Add(NewItem)
                End While
                .EndUpdate()
            End With
            myDREader.Close()

        Catch mySQLEx As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(mySQLEx, "frmRejectWeights FillLocationCombo SqlException", eErrorLevel.High, "", False)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectWeights FillLocationCombo", eErrorLevel.High, "", False)

        Finally
            If myDREader IsNot Nothing Then
                If myDREader.IsClosed = False Then
                    myDREader.Close()
                End If
            End If
            ' Selecting the first entry runs in Finally so it happens on failure too, and it is
            ' what triggers FillDNSCombo.
            cboLocation.SelectedIndex = 0
            SystemFunctions.Hourglass(False)

        End Try

    End Sub

    ''' <summary>
    ''' Lists the distinct GRNs of deliveries that have at least one arrival QA check entered in the
    ''' chosen date range and, unless (All) is chosen, at the chosen location. Each entry gets ID 0,
    ''' so later code uses only the combo's Text.
    ''' </summary>
    Private Sub FillDNSCombo()
        '------------------------------------------------------------------------------------------------------------------------
        ' DESCRIPTION:  populates the delivery number combo
        '------------------------------------------------------------------------------------------------------------------------
        Dim myCmd As SqlCommand
        Dim myQuery As String
        Dim myDREader As SqlDataReader = Nothing
        Dim NewItem As RentaRio.FlatComboBoxItem

        Try
            ' When this test fails the list is left as it was, though Finally still selects its
            ' first item if there is one.
            If cboLocation.ID >= 0 Then
                SystemFunctions.Hourglass(True)

                myQuery = "SELECT DISTINCT PM_Delivery.GRN FROM PM_Delivery " & _
                            "INNER JOIN PM_ArrivalQACheckStock ON PM_ArrivalQACheckStock.GRN = PM_Delivery.GRN " & _
                            "   INNER JOIN PM_ArrivalQACheck ON PM_ArrivalQACheckStock.ArrivalQAID = PM_ArrivalQACheck.ArrivalQAID" & _
                            " WHERE (DateEntered BETWEEN @DateFrom AND @DateTo AND (PM_Delivery.LocationID = @LocationID OR @LocationID IS NULL)) " & _
                            "ORDER BY PM_Delivery.GRN"
                myCmd = New SqlCommand(myQuery, SystemGlobals.PMdb.cnn)
                myCmd.Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                ' The upper bound goes through LocalizationFunctions.EndOfDate, exactly as in
                ' FillGrid, so the delivery list and the grid filter on the same range.
                myCmd.Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))
                ' Passing DBNull for (All) makes "@LocationID IS NULL" true in the WHERE clause,
                ' so deliveries at every location match.
                myCmd.Parameters.AddWithValue("@LocationID", IIf(cboLocation.Text = "(All)", DBNull.Value, cboLocation.ID))
                myDREader = myCmd.ExecuteReader

                cboDNSNumber.Items.Clear()
                cboDNSNumber.SelectedIndex = -1
                cboDNSNumber.Text = ""

                With cboDNSNumber
                    .BeginUpdate()
                    .Items.Clear()
                    NewItem = New RentaRio.FlatComboBoxItem(SystemGlobals.myCaptions.ReadCaption(CStr(31)), "", "", "", 0) '(All)
                    .Items.Add(NewItem)

                    While myDREader.Read
                        ' The GRN text is the value FillGrid later passes as @GRN.
                        NewItem = New RentaRio.FlatComboBoxItem(CStr(myDREader("GRN")), "", "", "", 0)
                        .Items.Add(NewItem)
                    End While
                    .EndUpdate()
                End With
                myDREader.Close()

            End If


        Catch mySQLEx As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(mySQLEx, "frmRejectWeights FillDNSCombo SqlException", eErrorLevel.High, "", False)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectWeights FillDNSCombo", eErrorLevel.High, "", False)

        Finally
            If myDREader IsNot Nothing Then
                If myDREader.IsClosed = False Then
                    myDREader.Close()
                End If
            End If
            ' Selects the first entry after a refill, so a new location or date resets any earlier
            ' delivery choice.
            If cboDNSNumber.Items.Count > 0 Then
                cboDNSNumber.SelectedIndex = 0
            End If
            SystemFunctions.Hourglass(False)

        End Try

    End Sub

    Private Sub btnFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFill.Click
        FillGrid()

    End Sub
    ''' <summary>
    ''' Runs QRY_RejectWeights with the current filters and rebuilds the grid from whatever columns
    ''' it returns: one fixed header row of captions, then one row per result record.
    ''' </summary>
    Private Sub FillGrid()
        Dim myCmd As SqlCommand
        Dim myDRdr As SqlDataReader = Nothing
        Dim i As Integer
        Dim myRow As C1.Win.C1FlexGrid.Row

        ' Cleared before the Try so a failed query leaves an empty grid rather than stale rows.
        flexItems.Rows.Count = 0

        Try
            SystemFunctions.Hourglass(True)

            myCmd = New SqlCommand
            With myCmd
                .Connection = SystemGlobals.PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                ' Raises a shorter timeout to 120 seconds but keeps a longer one.
                If .CommandTimeout < 120 Then .CommandTimeout = 120
                .CommandText = "QRY_RejectWeights"
                ' A Text of "(All)" sends DBNull for the GRN; any other text is sent as the GRN
                ' itself. Location follows the same rule as in FillDNSCombo.
                .Parameters.AddWithValue("@GRN", IIf(cboDNSNumber.Text = "(All)", DBNull.Value, cboDNSNumber.Text))
                .Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
                .Parameters.AddWithValue("@DateTo", LocalizationFunctions.EndOfDate(dtpTo.Value))
                .Parameters.AddWithValue("@LocationID", IIf(cboLocation.Text = "(All)", DBNull.Value, cboLocation.ID))
                myDRdr = .ExecuteReader
            End With

            ' set up the grid
            With flexItems
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Column count follows the reader, so the grid's shape changes with the
                ' procedure's result set.
                .Cols.Count = myDRdr.FieldCount

                myRow = .Rows.Add

                For i = 0 To myDRdr.FieldCount - 1
                    myRow.Item(i) = SystemGlobals.myCaptions.ReadDBCaption(myDRdr.GetName(i))
                    ' The header cell shows a translated caption, while the column Name keeps the
                    ' raw field name; the edit and update handlers look cells up by these names,
                    ' such as "Reject Crates" or "ORGRejectWeight".
                    .Cols(i).Name = myDRdr.GetName(i)
                    'object columns are hidden
                    If i < 10 Then
                        .Cols(i).Visible = False
                    Else
                        .Cols(i).Visible = True
                    End If
                Next
                ' With one fixed row, data rows start at index 1, which is why btnUpdate_Click
                ' loops from 1.
                .Rows.Fixed = 1

                If myDRdr.HasRows Then
                    While myDRdr.Read
                        myRow = .Rows.Add
                        For i = 0 To myDRdr.FieldCount - 1
                            myRow.Item(i) = myDRdr.Item(i)
                        Next
                    End While
                End If
                .AutoSizeCols()
            End With
            myDRdr.Close()

        Catch mySQLEx As SqlException
            SystemGlobals.ErrLog.WriteToErrLog(mySQLEx, "frmRejectWeights btnFill_Click SqlException", eErrorLevel.Warning, "", False)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectWeights btnFill_Click", eErrorLevel.High, "", False)

        Finally
            If myDRdr IsNot Nothing Then
                If myDRdr.IsClosed = False Then
                    myDRdr.Close()
                End If
            End If
            ' Redraw was turned off while rows were added; restoring it in Finally keeps the grid
            ' painting after an error.
            flexItems.Redraw = True
            SystemFunctions.Hourglass(False)

        End Try

    End Sub
    ''' <summary>
    ''' Highlights whichever filter combo has focus; ctrl_LostFocus puts back the normal window
    ''' colour.
    ''' </summary>
    Private Sub ctrl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cboDNSNumber.GotFocus, cboLocation.GotFocus
        Dim myControl As Control = CType(sender, Control)

        myControl.BackColor = Color.Yellow

    End Sub

    Private Sub ctrl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cboDNSNumber.LostFocus, cboLocation.LostFocus
        Dim myControl As Control = CType(sender, Control)

        myControl.BackColor = System.Drawing.SystemColors.Window

    End Sub
    ''' <summary>
    ''' Changing location or either date routes to FillDNSCombo, so the delivery list follows the
    ''' current filters.
    ''' </summary>
    Private Sub cboLocation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLocation.SelectedIndexChanged
        FillDNSCombo()

    End Sub

    ''' <summary>
    ''' Keeps a row's three values consistent after an edit, using Gross Weight = Reject Crates ×
    ''' DefaultWeight + Reject Weight, with empty cells read as 0.
    ''' </summary>
    Private Sub flexItems_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexItems.AfterEdit
        Dim myDefaultWeight As Single
        Dim myRejectCrates As Integer
        Dim myRejectWeight As Single
        Dim myGrossWeight As Single
        Dim myColumnName As String

        Try
            myDefaultWeight = SystemFunctions.NullToZero(flexItems(e.Row, "DefaultWeight"), 0)
            myRejectCrates = CInt(SystemFunctions.NullToZero(flexItems(e.Row, "Reject Crates"), 0))
            myRejectWeight = SystemFunctions.NullToZero(flexItems(e.Row, "Reject Weight"), 0)
            myGrossWeight = SystemFunctions.NullToZero(flexItems(e.Row, "Gross Weight"), 0)

            myColumnName = flexItems.Cols(e.Col).Name
            ' Editing crates or reject weight recomputes gross weight; 4 crates at DefaultWeight
            ' 2.5 plus 1.2 reject weight gives 11.20, stored formatted to two decimals.
            If myColumnName = "Reject Crates" Then
                myGrossWeight = (myRejectCrates * myDefaultWeight) + myRejectWeight
                flexItems(e.Row, "Gross Weight") = FormatNumber(myGrossWeight, 2)
            ElseIf myColumnName = "Gross Weight" Then
                ' Editing gross weight works backwards to crates, skipped when DefaultWeight is 0
                ' so it is never divided by; 11.2 gross minus 1.2 with DefaultWeight 2.5 gives 4
                ' crates. CInt rounds halves to even, so 2.5 becomes 2 and 3.5 becomes 4, and
                ' Gross Weight is not rewritten to match the rounded count.
                If myDefaultWeight > 0 Then
                    myRejectCrates = CInt(CSng((myGrossWeight - myRejectWeight) / myDefaultWeight))
                    flexItems(e.Row, "Reject Crates") = myRejectCrates
                End If
            ElseIf myColumnName = "Reject Weight" Then
                myGrossWeight = (myRejectCrates * myDefaultWeight) + myRejectWeight
                flexItems(e.Row, "Gross Weight") = FormatNumber(myGrossWeight, 2)

            End If

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectWeights flexItems_AfterEdit", eErrorLevel.Warning, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Cancels every edit unless the column is one of the three value columns and the row's
    ''' Exported value is 0, so hidden columns, ORG columns and exported rows stay read-only.
    ''' </summary>
    Private Sub flexItems_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexItems.BeforeEdit
        Dim myColumnName As String
        Dim myAllowColumnResult As Boolean

        e.Cancel = True
        myColumnName = flexItems.Cols(e.Col).Name

        myAllowColumnResult = myColumnName = "Reject Crates" OrElse
                              myColumnName = "Reject Weight" OrElse
                              myColumnName = "Gross Weight"

        If myAllowColumnResult Then
            If flexItems(e.Row, "Exported") = 0 Then
                e.Cancel = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves each data row whose crates, gross weight or reject weight differ from the ORG values
    ''' held since the last fill or save; unchanged rows cause no database work.
    ''' </summary>
    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Dim myRow As Integer
        Dim myColList As clsColumnList
        Dim myCmd As SqlCommand
        Dim mySQL As String
        Dim ArrivalQAActionID As Integer
        Dim myStockBatch As clsStockBatch
        Dim myStockItem As clsStockItem
        Dim myStockBatchAdj As clsStockBatch
        Dim myStockItemAdj As clsStockItem

        Try
            For myRow = 1 To flexItems.Rows.Count - 1
                ' only allow values for open batches to be updated
                If (SystemFunctions.NullToZero(flexItems(myRow, "Reject Crates"), 0) _
                        <> SystemFunctions.NullToZero(flexItems(myRow, "ORGRejectCrates"), 0)) _
                    Or
                    (SystemFunctions.NullToZero(flexItems(myRow, "Gross Weight"), 0) _
                        <> SystemFunctions.NullToZero(flexItems(myRow, "ORGGrossWeight"), 0)) _
                    Or
                    (SystemFunctions.NullToZero(flexItems(myRow, "Reject Weight"), 0) _
                        <> SystemFunctions.NullToZero(flexItems(myRow, "ORGRejectWeight"), 0)) Then
                    ' The grid values are written into PM_ArrivalQACheck's SampleCount, UsableSize
                    ' and SampleSize fields of the row's ArrivalQAID.
                    myColList = New clsColumnList("PM_ArrivalQACheck")
                    myColList.AddFieldValue("SampleCount", flexItems(myRow, "Reject Crates"), False)
                    myColList.AddFieldValue("UsableSize", flexItems(myRow, "Gross Weight"), False)
                    myColList.AddFieldValue("SampleSize", flexItems(myRow, "Reject Weight"), False)
                    mySQL = myColList.BuildUpdateCommand(CStr("ArrivalQAID = " & flexItems(myRow, "ArrivalQAID")), True)
                    myCmd = New SqlCommand(mySQL, SystemGlobals.PMdb.cnn)
                    myCmd.ExecuteNonQuery()

                    ' Stock records change only when the row's batch is not closed and the row has
                    ' a stock batch.
                    If (SystemFunctions.NullToZero(flexItems(myRow, "Closed"), 0) = 0) And SystemFunctions.NullToZero(flexItems(myRow, "StockBatchID"), 0) <> 0 Then
                        ' A reject weight change takes precedence: if both weight and crates
                        ' changed, only this branch runs and no crate adjustment is made.
                        If SystemFunctions.NullToZero(flexItems(myRow, "ORGRejectWeight"), 0) <> SystemFunctions.NullToZero(flexItems(myRow, "Reject Weight"), 0) Then
                            myColList = New clsColumnList("PM_StockBatchQAAction")
                            myColList.AddFieldValue("StockBatchID", flexItems(myRow, "StockBatchID"), False)
                            myColList.AddFieldValue("QAActionID", 5, False) ' allows a negative adjustment
                            myColList.AddFieldValue("ActionDate", Now, False)
                            myColList.AddFieldValue("Comments", "Reject", False)
                            myColList.AddFieldValue("UserID", UserGlobals.gUserID, False)
                            ' The quantity is old minus new reject weight, and the percentage
                            ' divides that by the old weight; lowering the reject weight from 10
                            ' to 7 records 3 and 0.3, while raising it gives negative values.
                            myColList.AddFieldValue("StockQuantity", SystemFunctions.NullToZero(flexItems(myRow, "ORGRejectWeight"), 0) - SystemFunctions.NullToZero(flexItems(myRow, "Reject Weight"), 0), False)
                            myColList.AddFieldValue("StockPercentage", ((SystemFunctions.NullToZero(flexItems(myRow, "ORGRejectWeight"), 0) - SystemFunctions.NullToZero(flexItems(myRow, "Reject Weight"), 0)) / SystemFunctions.NullToZero(flexItems(myRow, "ORGRejectWeight"), 0)), False)
                            ' The ID returned here is what the movement below points at, so the
                            ' action row must be inserted first.
                            ArrivalQAActionID = myColList.ExecuteAppend(SystemGlobals.PMdb.cnn, "StockQAActionID")
                            ' we now need to record the movements applied to the stock batch by the action just created
                            ' this means we need to know what the new action ID is
                            myStockBatch = New clsStockBatch
                            ' The batch item is found by StockBatchID and StockCodeID among
                            ' records with RecordStatus below 201.
                            myStockItem = New clsStockItem(CInt(SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("StockItemID", "PM_StockBatchItems", "StockBatchID=" & CInt(flexItems(myRow, "StockBatchID")) & " AND StockCodeID=" & CInt(flexItems(myRow, "StockCodeID")) & " AND RecordStatus < 201"))))
                            myStockItem.AddMovement(eMovementSource.QAAction, ArrivalQAActionID, Date.MinValue, "", "")
                        ElseIf SystemFunctions.NullToZero(flexItems(myRow, "ORGRejectCrates"), 0) <> SystemFunctions.NullToZero(flexItems(myRow, "Reject Crates"), 0) Then
                            myStockBatchAdj = New clsStockBatch
                            myStockItemAdj = New clsStockItem(CInt(SystemFunctions.NullToZero(SystemGlobals.PMdb.DLookup("StockItemID", "PM_StockBatchItems", "StockBatchID=" & CInt(flexItems(myRow, "StockBatchID")) & " AND StockCodeID=" & CInt(flexItems(myRow, "StockCodeID")) & " AND RecordStatus < 201"))))
                            ' Adjusts the batch item by old minus new crates, so going from 5 to 3
                            ' crates adjusts by 2, tagged with the RejectWeights movement source.
                            myStockItemAdj.AddAdjustment(CSng(SystemFunctions.NullToZero(flexItems(myRow, "ORGRejectCrates"), 0) - SystemFunctions.NullToZero(flexItems(myRow, "Reject Crates"), 0)),
                                                     0, "From Reject Weight", eMovementSource.RejectWeights, 0, "")
                        End If

                    End If
                    ' Copying the saved values into the ORG columns stops a second click from
                    ' writing the row again. If an exception ends the loop, earlier rows stay
                    ' written and reset, while later rows keep their differences and are retried
                    ' on the next click.
                    flexItems(myRow, "ORGRejectCrates") = flexItems(myRow, "Reject Crates")
                    flexItems(myRow, "ORGGrossWeight") = flexItems(myRow, "Gross Weight")
                    flexItems(myRow, "ORGRejectWeight") = flexItems(myRow, "Reject Weight")
                End If
            Next

            ' Shown only when the whole loop finishes; failures are logged instead and give no
            ' message.
            MessageBox.Show("Updated successfully", AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmRejectWeights btnUpdate_Click", eErrorLevel.Warning, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Either date picker changing refills the delivery list so it covers the new range.
    ''' </summary>
    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles dtpFrom.ValueChanged, dtpTo.ValueChanged


        FillDNSCombo()

    End Sub

End Class
