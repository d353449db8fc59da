' Handles the sales forecast grid's key and mouse events and the stock filter combos. Pressing
' Delete marks the matching forecast order item as deleted and reloads the grid. Ctrl+Alt+F in the
' Ref column copies the current reference down to later rows and writes it to the matching
' confirmed and forecast order items. After each key release and mouse release, CalcSummaryData
' fills the count, sum and average boxes from the selected cells. Changing the sub group reloads
' the stock code list, and choosing a stock code or pressing the fill button calls UpdateGrid.
#Region "Imports..."
Imports System.Math
Imports System.Data.SqlClient
Imports Lanvalor.TT.Common.clsDatabase
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.frmMain
#End Region

Partial Public Class frmSalesForecast
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region

#Region " Form Flexgrid Events "

    ''' <summary>
    ''' Handles two shortcuts, Delete and Ctrl+Alt+F, and then refreshes the summary boxes on every
    ''' key release, whichever key it was.
    ''' </summary>
    Private Sub flexForecast_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexForecast.KeyUp
        Dim iSOID As Integer
        Dim iSIID As Integer                                    'SalesItemID
        Dim iSOIID As Integer
        Dim oNew As Lanvalor.TT.Common.clsColumnList
        Dim oCopyRow As C1.Win.C1FlexGrid.Row
        Dim iCustomerID As Integer
        Dim iRow As Integer
        Dim iStockCodeID As Integer
        Dim iOrderID As Integer
        Dim oItem As Lanvalor.TT.Common.clsColumnList
        Dim iItemID As Integer
        Dim iForecastOrderID As Integer
        Try
            If e.KeyCode = Keys.Delete Then

                With flexForecast
                    If .Row > 0 Then
                        ' The question uses Button2 as the default, so pressing Enter answers No
                        ' and nothing is deleted.
                        If MessageBox.Show(SystemGlobals.myCaptions.ReadCaption("MSG_0006"), AppGlobals.MyApp, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question, System.Windows.Forms.MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                            ' The CustomerID of the selected row is matched against DepotID, and
                            ' the selected column's UserData supplies the date, to find an open
                            ' forecast order (OrderStatus=1) for that day.
                            iSOID = CInt(flexForecast(flexForecast.RowSel, "CustomerID"))
                            iSOIID = NullToZero(pmdb.DLookup("SalesOrderID", "PM_SalesOrder", "OrderStatus=1 AND DepotID=" & iSOID & " AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(flexForecast.Cols(flexForecast.ColSel).UserData.ToString, True)), 0)
                            If iSOIID > 0 Then
                                ' Only items with RecordStatus below 201 are matched, so an item
                                ' that is already deleted is not found again.
                                iSIID = NullToZero(pmdb.DLookup("SalesItemID", "PM_SalesOrderItems", "SalesOrderID=" & iSOIID & " AND StockCodeID=" & flexForecast(flexForecast.RowSel, "StockCodeID") & " AND Recordstatus<201"), 0)

                                oNew = New Lanvalor.TT.Common.clsColumnList("PM_SalesOrderItems")
                                If iSIID > 0 Then
                                    ' The item is kept but its RecordStatus is set to 201, which
                                    ' the lookup above then excludes.
                                    oNew.AddFieldValue("RecordStatus", 201, False)
                                    oNew.ExecuteUpdate(SystemGlobals.pmdb.cnn, "SalesItemID=" & iSIID, True)
                                End If
                            End If
                            ' The grid is reloaded even when no order or item matched.
                            FillForecastGrid()
                        End If
                    End If
                End With

            End If

            ' This runs outside the Delete branch, so any key release, such as a cursor move that
            ' extends the selection, updates the summary boxes.
            Call CalcSummaryData()
            ' The shortcut acts only when the current column is named Ref; that column's UserData
            ' holds the date used in the lookups below.
            If (e.Control And e.Alt) And (e.KeyValue = Keys.F) And flexForecast.Cols(flexForecast.Col).Name = "Ref" Then '  ctrl-alt-f
                With flexForecast
                    If .Row > 0 Then
                        oCopyRow = .Rows(.Row)
                        If .Col > 1 Then
                            ' The loop runs from the current row to Rows.Count - 2, so the grid's
                            ' last row is never filled.
                            For iRow = .Row To .Rows.Count - 2
                                ' A row gets the reference only if the cell three columns left of
                                ' Ref holds a positive number and its own Ref cell is empty, so
                                ' existing references are never overwritten.
                                If NullToZero(flexForecast(iRow, flexForecast.Col - 3), 0) > 0 And (flexForecast(iRow, flexForecast.Col) Is Nothing Or flexForecast(iRow, flexForecast.Col) = "") Then
                                    iStockCodeID = CInt(flexForecast(iRow, "StockCodeID"))
                                    iCustomerID = CInt(flexForecast(iRow, "CustomerID"))
                                    flexForecast(iRow, flexForecast.Col) = oCopyRow(flexForecast.Col)

                                    ' Each "(X=id OR id=0)" pair drops that filter when the id is
                                    ' 0; for example, iCustomerID = 0 gives "(CustomerID=0 OR
                                    ' 0=0)", which matches any customer. This lookup finds a
                                    ' confirmed order (OrderStatus=2) for the day.
                                    iOrderID = NullToZero(pmdb.DLookup("SalesOrderID", "VW_SalesOrders", "OrderStatus=2 AND (CustomerID=" & iCustomerID & " OR " & iCustomerID & "=0) AND (StockCodeID=" & iStockCodeID & " OR " & iStockCodeID & "=0) AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(CDate(.Cols(flexForecast.Col).UserData), True)), 0)
                                    If iOrderID > 0 Then
                                        ' The item inherits the same zero-means-any filters, and
                                        ' then gets the copied reference and RecordStatus 20.
                                        iItemID = NullToZero(pmdb.DLookup("SalesItemID", "VW_SalesOrders", "SalesOrderID=" & iOrderID & " AND (StockCodeID=" & iStockCodeID & " OR " & iStockCodeID & " =0) AND (CustomerID=" & iCustomerID & " OR " & iCustomerID & "=0) "), 0)
                                        oItem = New Lanvalor.TT.Common.clsColumnList("PM_SalesOrderItems")
                                        oItem.AddFieldValue("ItemRef", ConvString(flexForecast(iRow, flexForecast.Col)), False)
                                        oItem.AddFieldValue("RecordStatus", 20, False)
                                        oItem.ExecuteUpdate(SystemGlobals.pmdb.cnn, "SalesItemID=" & iItemID, True)
                                    End If

                                    ' The same reference is also written to the forecast order
                                    ' (OrderStatus=1), where the row's CustomerID is matched
                                    ' against DepotID as in the Delete branch.
                                    iForecastOrderID = NullToZero(pmdb.DLookup("SalesOrderID", "VW_SalesOrders", "OrderStatus=1 AND (DepotID=" & iCustomerID & " OR " & iCustomerID & "=0) AND (StockCodeID=" & iStockCodeID & " OR " & iStockCodeID & "=0) AND dbo.FNC_TrimDate(DateRequired) = " & SQLDate(CDate(.Cols(flexForecast.Col).UserData), True)), 0)
                                    If iForecastOrderID > 0 Then
                                        iItemID = NullToZero(pmdb.DLookup("SalesItemID", "VW_SalesOrders", "SalesOrderID=" & iForecastOrderID & " AND (StockCodeID=" & iStockCodeID & " OR " & iStockCodeID & " =0) AND (DepotID=" & iCustomerID & " OR " & iCustomerID & "=0) "), 0)
                                        oItem = New Lanvalor.TT.Common.clsColumnList("PM_SalesOrderItems")
                                        oItem.AddFieldValue("ItemRef", ConvString(flexForecast(iRow, flexForecast.Col)), False)
                                        oItem.AddFieldValue("RecordStatus", 20, False)
                                        oItem.ExecuteUpdate(SystemGlobals.pmdb.cnn, "SalesItemID=" & iItemID, True)
                                    End If
                                End If
                            Next
                        End If
                    End If
                End With
            End If

        Catch myException As Exception
            SystemGlobals.ErrLog.WriteToErrLog(myException, "frmSalesForecast flexForecast_KeyUp", eErrorLevel.normal, "", False)
        End Try
    End Sub

    Private Sub flexForecast_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flexForecast.MouseMove


    End Sub

    ''' <summary>
    ''' Sums and counts the numeric cells between the cursor cell and the selection end, then writes
    ''' count, sum and average to the text boxes.
    ''' </summary>
    Private Sub CalcSummaryData()

        Dim iAvg As Double
        Dim iCount As Integer
        Dim iCol As Integer
        Dim iRow As Integer
        Dim iSum2 As Double

        Try
            iSum2 = 0
            iAvg = 0
            iCount = 0
            ' A single-cell selection clears the boxes; only a range with at least two cells is
            ' summed.
            If flexForecast.Row - flexForecast.RowSel <> 0 Or flexForecast.Col - flexForecast.ColSel <> 0 Then
                ' Min and Max order the bounds, so a range dragged up or leftwards is scanned the
                ' same way.
                For iCol = Min(flexForecast.Col, flexForecast.ColSel) To Max(flexForecast.Col, flexForecast.ColSel)
                    For iRow = Min(flexForecast.Row, flexForecast.RowSel) To Max(flexForecast.Row, flexForecast.RowSel)
                        Debug.Print(flexForecast.GetData(iRow, iCol))
                        ' Non-numeric and empty cells are skipped and do not count toward the
                        ' average; for example, cells 2, 4 and "x" give count 2, sum 6 and average
                        ' 3.
                        If IsNumeric(flexForecast.GetData(iRow, iCol)) Then
                            iSum2 = iSum2 + flexForecast.GetData(iRow, iCol)
                            iCount = iCount + 1
                        End If
                    Next
                Next
            Else
                txtCount.Text = ""
                txtAvg.Text = ""
                txtSum.Text = ""
            End If

            Debug.Print("Count" & iCount)
            Debug.Print("Sum" & iSum2)
            ' If a range holds no numeric cell, nothing is written, so the boxes keep their
            ' earlier values.
            If iCount > 0 Then
                iAvg = iSum2 / iCount
                Debug.Print("Average" & iAvg)
                txtCount.Text = iCount
                txtAvg.Text = iAvg
                txtSum.Text = iSum2
            End If

        Catch myException As Exception
            SystemGlobals.ErrLog.WriteToErrLog(myException, "frmSalesForecast flexTrends_DoubleClick", eErrorLevel.normal, "", False)
        End Try
    End Sub

    Private Sub flexForecast_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles flexForecast.MouseUp
        Call CalcSummaryData()
    End Sub
#End Region

#Region "Form ComboBox Events"

    Private Sub cboStockCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStockCode.SelectedIndexChanged
        Dim myLVI As ListViewItemID
        ' The handler does nothing while the form is loading or while bRaiseCboEvent is cleared.
        If blnIsLoading Then Exit Sub
        If bRaiseCboEvent = False Then Exit Sub

        ' When exactly one customer is checked, it is checked again with bRaiseCboEvent cleared.
        ' Any handler gated on that flag, this one included, returns early during the loop.
        If lstCustomers.CheckedItems.Count = 1 Then
            If lstCustomers.Items.Count > 0 Then
                bRaiseCboEvent = False
                For Each myLVI In lstCustomers.CheckedItems
                    myLVI.Checked = True
                Next
                bRaiseCboEvent = True
            End If
        End If

        Call UpdateGrid()
    End Sub
#End Region

#Region "Form Button Events"

    Private Sub btnFillGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFillGrid.Click
        Call UpdateGrid()
    End Sub
#End Region

#Region "Form SubGroup Events"

    Private Sub cboStockSubGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStockSubGroup.SelectedIndexChanged
        Dim mySQL As String
        cboStockCode.Items.Clear()
        ' "(All)" lists every stock code. Any other text filters by sub group, with single quotes
        ' doubled so that they stay inside the SQL string literal.
        If cboStockSubGroup.Text = "(All)" Then
            mySQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode ORDER BY DisplayText"
        Else
            mySQL = "SELECT StockCodeID, DisplayText FROM VW_StockCode WHERE (StockCodeSubGroup = '" & Replace(cboStockSubGroup.Text, "'", "''") & "') ORDER BY DisplayText"
        End If
        FillComboSQL(cboStockCode, mySQL, True, 0)
    End Sub
#End Region

End Class
