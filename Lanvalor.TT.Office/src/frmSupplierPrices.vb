' Keeps a supplier's dated unit prices for raw stock and for varieties in two editable grids.
' Choosing a supplier reloads both grids from VW_SupplierPrice. Each grid gets a hidden key
' column, lookup maps for stock code and currency, and, when adding is allowed, a trailing blank
' row pre-filled with the current year's dates. Each cell edit is written straight to
' PM_SupplierPrice: an update when the row has a key, or an insert once a stock code is set. Load
' must run first, because it sets the permission flag, the lookup maps and the default dates that
' the fill and edit routines use.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.ConfigGlobals
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions

Public Class frmSupplierPrices

    ''' <summary>
    ''' The grid that last got focus, set by the GotFocus handlers and read by btnDelete_Click;
    ''' while it is Nothing, delete does nothing.
    ''' </summary>
    Private flexCurrent As C1FlexGrid

    ''' <summary>
    ''' ID-to-text lookups attached as column DataMaps, so cells hold IDs but show names; filled
    ''' once on load.
    ''' </summary>
    Private cboRaw As System.Collections.Specialized.ListDictionary
    Private cboVariety As System.Collections.Specialized.ListDictionary
    Private cboCurrency As System.Collections.Specialized.ListDictionary

    ''' <summary>
    ''' Default period stamped on new rows: 1 January to 31 December of the year the form loaded.
    ''' </summary>
    Private dateFrom As Date
    Private dateTo As Date
    ''' <summary>
    ''' Starts True and is narrowed on load, then passed to FormatGrid for both grids.
    ''' </summary>
    Private blnCanEdit As Boolean = True

Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Me.Close()
End Sub

Private Sub frmSupplierPrices_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim myPerm As clsTablePermission

    Try
        FillSupplierCombo(cboSupplier, False, 0)

        ' Table permission is checked first, and the user's screen rights apply only when it
        ' allows editing, so screen rights can narrow edit and delete but never widen them.
        myPerm = New clsTablePermission(PMdb.cnn, "PM_SupplierPrice")
        blnCanEdit = myPerm.AllowEdit

        btnDelete.Enabled = blnCanEdit

        If blnCanEdit Then
                btnDelete.Enabled = UserGlobals.blnScreenDelete
            blnCanEdit = UserGlobals.blnScreenEdit
            End If

        FormatGrid(flexRaw, blnCanEdit, False, True)
        FormatGrid(flexVariety, blnCanEdit, False, True)
        ' Each entry shows the unit in brackets, or "no unit" when it is null; type 1 feeds the
        ' raw grid and type 4 the variety grid, matching the filters in the fill queries.
        cboRaw = PMdb.FillGridCombo("SELECT StockCodeID, DisplayText + ' (' + ISNULL(UnitName,N'no unit') + ')' FROM VW_StockCode WHERE (StockTypeID = 1)", 0)
        cboVariety = PMdb.FillGridCombo("SELECT StockCodeID, DisplayText + ' (' + ISNULL(UnitName,N'no unit') + ')' FROM VW_StockCode WHERE (StockTypeID = 4)", 0)

        cboCurrency = PMdb.FillGridCombo("SELECT CurrencyID, CurrencyCode + N' (' + Currency + N')' AS DisplayText FROM APP_Currency ORDER BY CurrencyCode", 0)


        dateFrom = DateSerial(Date.Today.Year, 1, 1)
        dateTo = DateSerial(Date.Today.Year, 12, 31)

        ' Only the tab is removed; the variety grid is still refilled on each supplier change.
        If Not myModules.ModuleInstalled(eModule.AdvancedDyeing) Then
            tbcStockCodes.TabPages.Remove(tabVarieties)
        End If

    Catch ex As Exception
        ErrLog.WriteToErrLog(ex, "frmSupplierPrices_Load", eErrorLevel.Medium, "", False)
    End Try
End Sub


''' <summary>
''' fills the raw material grid
''' </summary>
Private Sub FillRawGrid()
    Dim dr As SqlDataReader = Nothing
    Dim myCmd As SqlCommand
    Dim strSQL As String
    Dim i As Integer
    Dim myRow As Row

    Try
        Hourglass(True)

        ' Ordering by stock code, then DateFrom, lists each code's price periods together in date
        ' order.
        strSQL = "SELECT SupplierPriceID, StockCodeID, DateFrom, DateTo, UnitCost, CurrencyID " & _
                            "FROM VW_SupplierPrice WHERE (StockTypeID = 1 AND SupplierID = " & cboSupplier.ID & ") ORDER BY StockCodeID, DateFrom"

        myCmd = New SqlCommand(strSQL, PMdb.cnn)
        dr = myCmd.ExecuteReader

        With flexRaw
            .Redraw = False
            .Clear()
            .Rows.Count = 0
            ' Columns are rebuilt from the reader's fields, so their order follows the SELECT
            ' list; GridAfterEdit relies on column 0 being the key and column 1 the stock code.
            .Cols.Count = dr.FieldCount

            myRow = .Rows.Add

            For i = 0 To dr.FieldCount - 1
                ' Row 0 takes the captions, while UserData keeps the database field name that
                ' later writes use as the column to set.
                myRow.Item(i) = myCaptions.ReadDBCaption(dr.GetName(i))
                .Cols(i).Name = dr.GetName(i)
                .Cols(i).UserData = dr.GetName(i)

                Select Case .Cols(i).UserData.ToString
                    Case "SupplierPriceID"
                        .Cols(i).Visible = False
                    Case "DateFrom", "DateTo"
                        .Cols(i).DataType = GetType(System.DateTime)
                    Case "StockCodeID"
                        .Cols(i).DataMap = cboRaw
                    Case "CurrencyID"
                        .Cols(i).DataMap = cboCurrency
                End Select
            Next

            ' Making the caption row fixed means data rows start at index 1.
            .Rows.Fixed = 1


            If dr.HasRows Then
                While dr.Read
                    myRow = .Rows.Add

                    For i = 0 To dr.FieldCount - 1
                        myRow.Item(i) = dr(i)
                    Next
                End While
            End If

            ' The blank entry row is added only when a supplier is chosen and the user may add;
            ' inserts happen from this row.
            If Not cboSupplier.SelectedIndex = -1 And UserGlobals.blnScreenAdd Then
                myRow = .Rows.Add()
                FormatNewRow(flexRaw)
            End If

            .AutoSizeCols()
        End With

    Catch ex As SqlException
        ErrLog.WriteToErrLog(ex, "frmSupplierPrices FillRawGrid SqlException", eErrorLevel.Low, "", False)

    Catch ex As Exception
        ErrLog.WriteToErrLog(ex, "frmSupplierPrices FillRawGrid", eErrorLevel.Low, "", False)

    Finally
        ' The reader is closed even on failure, since an open reader would block further commands
        ' on the shared connection.
        If Not dr Is Nothing Then
            If Not dr.IsClosed Then dr.Close()
        End If

        flexRaw.Redraw = True
        Hourglass(False)
    End Try

End Sub

    ''' <summary>
    ''' Sets the default dates in the last row, finding the columns by UserData so it works for both
    ''' grids whatever their layout. It acts only when there is more than the caption row, so
    ''' callers must add the new row first.
    ''' </summary>
    Public Sub FormatNewRow(ByVal flex As C1FlexGrid)
        Dim i As Integer
        Try
            With flex
                If .Rows.Count > 1 Then
                    i = 0
                    Dim myData As String

                    For i = 0 To .Cols.Count - 1
                        myData = .Cols(i).UserData.ToString

                        Select Case myData
                            Case "DateFrom"
                                .SetData(.Rows.Count - 1, i, Me.dateFrom)
                            Case "DateTo"
                                .SetData(.Rows.Count - 1, i, Me.dateTo)
                        End Select
                    Next
                End If
            End With


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplierPrices FormatNewRow", eErrorLevel.Low, "", False)
        End Try
    End Sub

''' <summary>
''' Both grids reload together, so each always shows the selected supplier.
''' </summary>
Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged
    FillRawGrid()
    FillVarietyGrid()
End Sub

''' <summary>
''' Focus on either the tab or the grid makes delete target the raw grid.
''' </summary>
Private Sub tabRaw_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabRaw.GotFocus, flexRaw.GotFocus
    flexCurrent = flexRaw
End Sub


    ''' <summary>
    ''' Saves one edit at once. A row with a key gets an update of just the edited field. A row
    ''' without one is inserted only when column 1 holds a stock code; for example, a unit cost
    ''' typed before choosing the code is not written yet, but is included, along with the default
    ''' dates, when the code is chosen.
    ''' </summary>
    Private Sub GridAfterEdit(ByVal flex As C1FlexGrid, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim myCol As clsColumnList
        Dim myCmd As SqlCommand


        Try
            With flex
                .AutoSizeCol(e.Col, 2)
                myCol = New clsColumnList("PM_SupplierPrice")

                ' NullToZero turns an empty key into 0, which sends new rows to the insert branch.
                If NullToZero(.Item(e.Row, 0), 0) > 0 Then 'update
                    myCol.AddFieldValue(.Cols(e.Col).UserData, .Item(e.Row, e.Col), False)

                    SQL = myCol.BuildUpdateCommand("SupplierPriceID = " & .Item(e.Row, 0), True)
                    myCmd = New SqlCommand(SQL, PMdb.cnn)
                    myCmd.ExecuteNonQuery()
                ElseIf Not IsNull(.Item(e.Row, 1)) Then ' insert
                    myCol.AddFieldValue("SupplierID", cboSupplier.ID, False)
                    myCol.AddFieldValue("StockCodeID", .Item(e.Row, 1), False)
                    ' StockCodeID has already been added above, so the other cells of the row,
                    ' including the default dates and values typed earlier, are added from column 2.
                    For i As Integer = 2 To .Cols.Count - 1
                        If Not IsNull(.Item(e.Row, i)) Then
                            myCol.AddFieldValue(.Cols(i).UserData, .Item(e.Row, i), False)
                        End If
                    Next
                    ' Storing the returned key in column 0 makes later edits to this row updates
                    ' instead of inserts.
                    .Item(e.Row, 0) = myCol.ExecuteAppend(PMdb.cnn, "SupplierPriceID")

                    ' A fresh blank row replaces the one just saved, so entry can go on.
                    .Rows.Add()
                    FormatNewRow(flex)
                End If
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplierPrices flex_AfterEdit", eErrorLevel.High, "", False)
        End Try
    End Sub

''' <summary>
''' Soft-deletes the selected saved row by setting RecordStatus 201 in the table named by the grid's
''' Tag, matched on column 0's field and key. Caption and unsaved rows are ignored, and the dialog
''' defaults to No.
''' </summary>
Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
    Dim myCol As clsColumnList

    If flexCurrent Is Nothing Then Exit Sub

    With flexCurrent
        If .Row > 0 AndAlso NullToZero(.Item(.Row, 0), 0) > 0 Then
            If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                myCol = New clsColumnList(flexCurrent.Tag)
                myCol.AddFieldValue("RecordStatus", 201, False)
                myCol.ExecuteUpdate(PMdb.cnn, .Cols(0).UserData & " = " & .Item(.Row, 0), True)
                .Rows.Remove(.Row)
            End If
        End If

    End With
End Sub

    ''' <summary>
    ''' fill the variety grid
    ''' </summary>
    Private Sub FillVarietyGrid()
        Dim dr As SqlDataReader = Nothing
        Dim myCmd As SqlCommand
        Dim strSQL As String
        Dim i As Integer
        Dim myRow As Row

        Try
            Hourglass(True)

            ' Same as the raw query, but for type 4 and with three extra variety fields.
            strSQL = "SELECT SupplierPriceID, StockCodeID, DateFrom, DateTo, UnitCost, CurrencyID, CostFactor, NumRows, SeedsPerM " & _
                    "FROM VW_SupplierPrice WHERE (StockTypeID = 4 AND SupplierID = " & cboSupplier.ID & ") ORDER BY StockCodeID, DateFrom"

            myCmd = New SqlCommand(strSQL, PMdb.cnn)
            dr = myCmd.ExecuteReader

            With flexVariety
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                .Cols.Count = dr.FieldCount

                myRow = .Rows.Add

                For i = 0 To dr.FieldCount - 1
                    myRow.Item(i) = myCaptions.ReadDBCaption(dr.GetName(i))
                    .Cols(i).Name = dr.GetName(i)
                    .Cols(i).UserData = dr.GetName(i)

                    Select Case .Cols(i).UserData.ToString
                        Case "SupplierPriceID"
                            .Cols(i).Visible = False
                        Case "DateFrom", "DateTo"
                            .Cols(i).DataType = GetType(System.DateTime)
                        Case "StockCodeID"
                            .Cols(i).DataMap = cboVariety
                        Case "CurrencyID"
                            .Cols(i).DataMap = cboCurrency
                        Case "CostFactor"
                            ' This caption replaces the database caption set just above.
                            myRow.Item(i) = myCaptions.ReadCaption(126)
                    End Select
                Next

                .Rows.Fixed = 1


                If dr.HasRows Then
                    While dr.Read
                        myRow = .Rows.Add

                        For i = 0 To dr.FieldCount - 1
                            myRow.Item(i) = dr(i)
                        Next
                    End While
                End If

                ' The same entry-row rule as the raw grid.
                If Not cboSupplier.SelectedIndex = -1 And UserGlobals.blnScreenAdd Then
                    myRow = .Rows.Add()
                    FormatNewRow(flexVariety)
                End If

                .AutoSizeCols()
            End With

        Catch ex As SqlException
            ErrLog.WriteToErrLog(ex, "frmSupplierPrices FillVarietyGrid SqlException", eErrorLevel.Low, "", False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmSupplierPrices FillVarietyGrid", eErrorLevel.Low, "", False)

        Finally
            If Not dr Is Nothing Then
                If Not dr.IsClosed Then dr.Close()
            End If

            flexVariety.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Both grids hand edits to GridAfterEdit, so they share one save path.
    ''' </summary>
    Private Sub flexVariety_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexVariety.AfterEdit
        GridAfterEdit(flexVariety, e)
    End Sub

Private Sub flexVariety_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexVariety.GotFocus
    flexCurrent = flexVariety
End Sub

Private Sub flexRaw_AfterEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexRaw.AfterEdit
    GridAfterEdit(flexRaw, e)
End Sub
End Class
