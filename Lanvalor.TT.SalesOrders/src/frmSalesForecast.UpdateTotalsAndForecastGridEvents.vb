' Keeps the sales forecast grid's order totals, cell editing and forecast-filling tools in step
' with what the user selects. UpdateTotals saves the checked customers in TEMP_Selected under the
' current user. It then sums open order quantities from VW_SalesOrders into the grid's last two
' columns, one column per order status. The edit events decide which cells may change and pass
' each finished edit to UpdateData, while btnFunction_Click copies or spreads a cell's values
' across later date columns. Moving the grid cursor or changing any trend filter leads to
' FillTrendsGrid.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports System.Data.SqlClient
Imports System.Windows.Forms
Partial Public Class frmSalesForecast
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs PMdb.cnn to be open. Both totals queries join against the TEMP_Selected rows written
    ''' here, so the delete and inserts must finish before the reads. Deleting first stops customers
    ''' unchecked since the last run from still being counted.
    ''' </summary>
    Private Sub UpdateTotals()
        Dim s As String = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
        Dim cmd As New SqlCommand(s, PMdb.cnn)

        cmd.Parameters.AddWithValue("@UserID", gUserID)
        cmd.ExecuteNonQuery()

        Dim rdr As SqlClient.SqlDataReader
        Dim I As Integer, J As Integer

        Dim d1 As String = "INSERT INTO TEMP_Selected (SelectedID, UserID) VALUES (@CustomerID, @UserID)"
        ' Each checked item becomes one TEMP_Selected row tagged with the current user, so users
        ' running this at the same time keep separate selections. With nothing checked, the join
        ' below matches no rows and both totals columns stay empty.
        For Each it As ListViewItemID In lstCustomers.CheckedItems
            cmd = New SqlCommand(d1, PMdb.cnn)
            cmd.CommandText = d1
            cmd.Parameters.AddWithValue("@CustomerID", it.ID)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            cmd.ExecuteNonQuery()
        Next

        ' Blanks the two totals columns in every data row before adding again, so repeated calls
        ' do not stack on earlier sums.
        With flexForecast
            For I = .Rows.Fixed To .Rows.Count - 1
                With .Rows(I)
                    .Item(flexForecast.Cols.Count - 2) = Nothing
                    .Item(flexForecast.Cols.Count - 1) = Nothing
                End With
            Next
        End With


        ' Passing 0 as the stock code matches every stock code. BETWEEN is inclusive, and the
        ' upper bound goes through EndOfDate so orders required on the last selected day are
        ' counted. The join compares SelectedID with DepotID.
        s = "SELECT SUM(QuantityOrdered) AS Quantity, CustomerID ,StockCodeID FROM dbo.VW_SalesOrders " & _
            " INNER JOIN TEMP_Selected ON TEMP_Selected.SelectedID=VW_SalesOrders.DepotID and TEMP_Selected.UserID=@UserID" & _
            " WHERE  (StockCodeID=@StockCodeID OR @StockCodeID=0) AND (DateRequired BETWEEN @DateFrom AND @DateTo) " & _
            "AND (OrderStatus = 1) GROUP BY CustomerID,StockCodeID"
        With flexForecast

            cmd = New SqlCommand(s, PMdb.cnn)

            cmd.Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
            cmd.Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            cmd.Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
            cmd.Parameters.AddWithValue("@userID", gUserID)
            rdr = cmd.ExecuteReader()

            If rdr.HasRows Then
                J = .Cols.Count - 2
                While rdr.Read
                    ' Linear scan for the first row with the same CustomerID and StockCodeID. A
                    ' result with no matching row is dropped, and because the query groups by
                    ' those two keys, each pair arrives only once.
                    For I = .Rows.Fixed To .Rows.Count - 1
                        With .Rows(I)
                            If .Item("CustomerID") = rdr("CustomerID") And .Item("StockCodeID") = rdr("StockCodeID") Then
                                .Item(J) += NullToZero(rdr("Quantity"), 0)
                                Exit For
                            End If
                        End With
                    Next
                End While
            End If
            rdr.Close()


            ' Same query as above for OrderStatus 2, added into the last column instead of the
            ' second to last.
            s = "SELECT SUM(QuantityOrdered) as Quantity, CustomerID ,StockCodeID FROM dbo.VW_SalesOrders " & _
                " INNER JOIN TEMP_Selected ON TEMP_Selected.SelectedID=VW_SalesOrders.DepotID and TEMP_Selected.UserID=@UserID" & _
                " WHERE (StockCodeID=@StockCodeID OR @StockCodeID=0) AND (DateRequired BETWEEN @DateFrom AND @DateTo) " & _
                "AND (OrderStatus = 2) GROUP BY CustomerID,StockCodeID"


            cmd = New SqlCommand(s, PMdb.cnn)
            cmd.Parameters.AddWithValue("@DateFrom", dtpFrom.Value)
            cmd.Parameters.AddWithValue("@DateTo", EndOfDate(dtpTo.Value))
            cmd.Parameters.AddWithValue("@StockCodeID", cboStockCode.ID)
            cmd.Parameters.AddWithValue("@UserID", gUserID)
            rdr = cmd.ExecuteReader()
            If rdr.HasRows Then
                J = .Cols.Count - 1
                While rdr.Read
                    For I = .Rows.Fixed To .Rows.Count - 1
                        With .Rows(I)
                            If .Item("CustomerID") = rdr("CustomerID") And .Item("StockCodeID") = rdr("StockCodeID") Then
                                .Item(J) += NullToZero(rdr("Quantity"), 0)
                                Exit For
                            End If
                        End With
                    Next
                End While
            End If
            rdr.Close()
        End With


    End Sub

    ''' <summary>
    ''' Every committed cell edit goes to UpdateData with False as the third argument, whereas
    ''' btnFunction_Click passes True for the cells it fills.
    ''' </summary>
    Private Sub flexForecast_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexForecast.AfterEdit
        UpdateData(e.Row, e.Col, False)
    End Sub

    Private Sub flexForecast_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexForecast.BeforeEdit
        Try
            With flexForecast
                ' A cell is editable only when it is in an unfrozen column, is not in the grid's
                ' last row, and its column's date (held in UserData) is after today. For example,
                ' with today as the 5th, a column dated the 5th is locked and one dated the 6th is
                ' open.
                If e.Col >= .Cols.Frozen And e.Row <> .Rows.Count - 1 Then
                    If CDate(flexForecast.Cols(e.Col).UserData) <= Date.Today Then e.Cancel = True
                Else
                    e.Cancel = True
                End If
                ' Confirmed cells get extra checks that can only cancel the edit. Rows 0 to 2 are
                ' locked, and so is a cell with no value or no UserData.
                If flexForecast.Cols(e.Col).Name = "Confirmed" Then
                    If e.Row > 2 Then
                        If flexForecast.GetData(e.Row, e.Col) Is Nothing Then e.Cancel = True
                        If flexForecast.GetUserData(e.Row, e.Col) Is Nothing Then e.Cancel = True
                    Else
                        e.Cancel = True
                    End If
                End If
            End With
        Catch ex As Exception
            ' Any exception, such as UserData that CDate cannot convert, is logged at low level,
            ' and the edit goes ahead unless e.Cancel was already set.
            ErrLog.WriteToErrLog(ex, "frmSalesForecast flexForecast_BeforeEdit", eErrorLevel.Low, "", False)
        End Try
    End Sub

    Private Sub flexForecast_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexForecast.ValidateEdit
        With flexForecast
            ' Numeric text is accepted anywhere, except that a UnitCost entry is refused while the
            ' cell two columns to its left holds no number. Non-numeric text is accepted only in
            ' the Ref column. Empty editor text skips all checks.
            If Not IsNull(.Editor.Text) Then
                If IsNumeric(.Editor.Text) Then
                    If .Cols(e.Col).Name = "UnitCost" Then
                        If Not IsNumeric(.Cols(e.Col - 2)(e.Row)) Then e.Cancel = True
                    End If
                Else
                    If flexForecast.Cols(e.Col).Name <> "Ref" Then e.Cancel = True
                End If
            End If
        End With
    End Sub

    Private Sub grpeInfo_ExpandedStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpeInfo.ExpandedStateChanged
        Dim W As Integer

        ' When expanded, the right pane gets the group's width plus 200 pixels and the splitter
        ' width, and the user may drag it. For example, width 1000, group 150 and splitter 4 give
        ' W = 354 and a distance of 646. When collapsed, the pane shrinks to the group's width and
        ' is locked.
        If grpeInfo.Expanded Then
            W = 200 + grpeInfo.Width + splForecast.SplitterWidth
            splForecast.SplitterDistance = splForecast.Width - W
            splForecast.IsSplitterFixed = False
        Else
            splForecast.SplitterDistance = splForecast.Width - grpeInfo.Width
            splForecast.IsSplitterFixed = True
        End If

    End Sub

    Private Sub btnFunction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFunction.Click
        Try

            Dim nDay As Integer
            Dim nQty As Single, nCost As Single, nRef As Single
            Dim sRef As String = ""

            ' The target date must lie after dtpFrom and no later than dtpTo.
            If dtpFunction.Value > dtpTo.Value Or dtpFunction.Value <= dtpFrom.Value Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0088"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                dtpFunction.Focus()
            Else
                With flexForecast
                    ' Nothing happens when the cursor is on a fixed row or a frozen column. Below,
                    ' it also stops when the current column is dated on or after the target, or
                    ' the current cell is empty or zero.
                    If .Row < .Rows.Fixed Or .Col < .Cols.Frozen Then
                        Exit Sub
                    End If

                    If CDate(.Cols(.Col).UserData) >= dtpFunction.Value Then
                        MessageBox.Show(myCaptions.ReadCaption("MSG_0088"), AppGlobals.MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        dtpFunction.Focus()
                        Exit Sub
                    End If
                    If NullToZero(.Item(.Row, .Col), 0) = 0 Then Exit Sub
                    ' Reads the four values of the current cell's group by offset, so the grid
                    ' must keep the column order Prov, UnitQuantity, UnitCost, Ref. Whichever of
                    ' the four is selected, the same four cells are gathered.
                    Select Case .Cols(.Col).Name
                        Case "Prov"
                            nQty = NullToZero(.Item(.Row, .Col), 0)
                            nCost = NullToZero(.Item(.Row, .Col + 1), 0)
                            nRef = NullToZero(.Item(.Row, .Col + 2), 0)
                            sRef = ConvString(.Item(.Row, .Col + 3))
                        Case "UnitQuantity"
                            nQty = NullToZero(.Item(.Row, .Col - 1), 0)
                            nCost = NullToZero(.Item(.Row, .Col), 0)
                            nRef = NullToZero(.Item(.Row, .Col + 1), 0)
                            sRef = ConvString(.Item(.Row, .Col + 2))
                        Case "UnitCost"
                            nQty = NullToZero(.Item(.Row, .Col - 2), 0)
                            nCost = NullToZero(.Item(.Row, .Col - 1), 0)
                            nRef = NullToZero(.Item(.Row, .Col), 0)
                            sRef = ConvString(.Item(.Row, .Col + 1))
                        Case "Ref"
                            nQty = NullToZero(.Item(.Row, .Col - 3), 0)
                            nCost = NullToZero(.Item(.Row, .Col - 2), 0)
                            nRef = NullToZero(.Item(.Row, .Col - 1), 0)
                            sRef = ConvString(.Item(.Row, .Col))
                    End Select
                    Dim N As Integer
                    N = .Col
                    ' Index 0 or below copies: writing starts at the next column, so the source
                    ' cell keeps its value. Index 1 spreads: writing starts at the current column,
                    ' which is overwritten with the divided quantity. Other indexes also start at
                    ' the current column, with the quantity unchanged.
                    Select Case cboFunctions.SelectedIndex
                        Case Is <= 0
                            N = .Col + 1
                        Case 1
                            If nQty > 0 Then
                                ' Spreading divides the quantity over the days the loop below
                                ' fills: from the column's day up to the day before the target.
                                ' For example, a column dated the 1st with a target of the 11th
                                ' gives nDay = 10, so a quantity of 50 becomes 5 on each of 10 days.
                                nDay = DateDiff(DateInterval.Day, CDate(.Cols(.Col).UserData), dtpFunction.Value)
                                nQty = nQty / nDay
                            End If
                    End Select
                    ' Runs at least once, then continues while the next column's date is before
                    ' the target, so the first column dated on or after the target is left alone.
                    ' Each Prov cell written is formatted to one decimal by FormatNumber and saved
                    ' through UpdateData.
                    Do
                        Select Case flexForecast.Cols(N).Name
                            Case "Prov"
                                .Item(.Row, N) = FormatNumber(nQty, 1)
                                UpdateData(.Row, N, True)
                            Case "UnitCost"
                                .Item(.Row, N) = nRef
                            Case "UnitQuantity"
                                .Item(.Row, N) = nCost
                            Case "Ref"
                                .Item(.Row, N) = sRef
                        End Select
                        N += 1
                    Loop While CDate(.Cols(N).UserData) < dtpFunction.Value
                End With
            End If
        Catch ex As Exception
            ' Any exception is logged at medium level and ends the operation; cells already
            ' written keep their new values.
            ErrLog.WriteToErrLog(ex, "frmSalesForecast btnFunction_Click", eErrorLevel.Medium, "", False)
        End Try

    End Sub

    Private Sub flexForecast_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexForecast.RowColChange
        Dim bShowInfo As Boolean

        With flexForecast
            bShowInfo = False
            ' Trend details are refreshed only for a data row with a positive CustomerID, and only
            ' while the info group is expanded.
            If .Row >= .Rows.Fixed Then
                If NullToZero(.Item(.Row, "CustomerID"), 0) > 0 Then
                    bShowInfo = grpeInfo.Expanded
                End If
            End If
            If .Col >= .Cols.Frozen Then SelDate = CDate(.Cols(.Col).UserData)
            ' Confirmed columns use trend options 0 or 1, and other columns use 2 or 3; a setting
            ' outside the pair is moved to 1 or 3. Changing the index also raises UpdateTrends, so
            ' FillTrendsGrid can run here whether or not bShowInfo is set, and again at the end.
            If flexForecast.Cols(flexForecast.Col).Name = "Confirmed" Then
                If cboTrendOrders.SelectedIndex <> 1 And cboTrendOrders.SelectedIndex <> 0 Then
                    cboTrendOrders.SelectedIndex = 1
                End If
            Else
                If cboTrendOrders.SelectedIndex <> 3 And cboTrendOrders.SelectedIndex <> 2 Then
                    cboTrendOrders.SelectedIndex = 3
                End If
            End If
            If bShowInfo Then FillTrendsGrid()
        End With

    End Sub

    ''' <summary>
    ''' Any change to the trend date range or to the order or display choice rebuilds the trends
    ''' grid.
    ''' </summary>
    Private Sub UpdateTrends(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpTrendTo.ValueChanged, dtpTrendFrom.ValueChanged, cboTrendOrders.SelectedIndexChanged, cboTrendShow.SelectedIndexChanged
        FillTrendsGrid()
    End Sub

End Class
