''' <summary>
''' Shows a read-only copy of another grid's rows so the user can filter them by typing text,
''' optionally with a bold totals row under numeric columns, and jump back to a chosen row. The
''' caller must set _flexFilter to the source grid before the form loads, because Load styles the
''' local grid and then calls CopyData. CopyData rebuilds flex from the source and records in
''' NumericColumns which columns hold positive numbers. SearchData later uses that list to recompute
''' the totals over the visible rows only. Each keystroke in the search box reruns SearchData, and
''' toggling the totals checkbox clears the search and rebuilds everything.
''' </summary>
Public Class frmFilterGrid
    ''' <summary>
    ''' Source grid that CopyData reads and that a double-click repositions; it must be set before
    ''' the form loads.
    ''' </summary>
    Public _flexFilter As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' Sorted indices of flex columns, counted after hidden columns are removed, that showed a
    ''' positive number; it stays sorted so Array.BinarySearch works, and while empty UBound gives
    ''' -1, so the subtotal loop does nothing.
    ''' </summary>
    Private NumericColumns() As Integer = {}
    Private TotalsStyle As C1.Win.C1FlexGrid.CellStyle

    Private Sub frmFilterGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GridFunctions.FormatGrid(flex, False, False, False)
        flex.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None

        ' SearchData looks this style up again by the name "TotalsStyle" when it paints the totals
        ' row.
        TotalsStyle = flex.Styles.Add("TotalsStyle", "Normal")
        TotalsStyle.ForeColor = Color.White
        TotalsStyle.BackColor = Color.Gray
        TotalsStyle.Font = New Font(TotalsStyle.Font, FontStyle.Bold)
        TotalsStyle.Format = LocalizationFunctions.NumberFormat(eNumerFormas.Regular)

        CopyData()
    End Sub

    ''' <summary>
    ''' Rebuilds flex from the source by copying the display text cell by cell, mirroring fixed rows
    ''' and column visibility, dropping hidden columns, finding numeric columns and optionally
    ''' adding sums.
    ''' </summary>
    Private Sub CopyData()
        Dim ctr, x As Integer
        Dim row, rowx As C1.Win.C1FlexGrid.Row
        Dim col As C1.Win.C1FlexGrid.Column

        Try
            With flex
                .Cols.Count = 0
                .Rows.Count = 0

                .Cols.Count = _flexFilter.Cols.Count
                For Each rowx In _flexFilter.Rows
                    row = .Rows.Add
                    For ctr = 0 To .Cols.Count - 1
                        ' GetDataDisplay copies the formatted text, so flex holds strings as shown
                        ' in the source rather than the raw values.
                        row.Item(ctr) = _flexFilter.GetDataDisplay(rowx.Index, ctr)
                    Next

                    ' Source subtotal rows are copied but hidden and tagged "HIDE" instead of
                    ' being skipped, so flex row indices stay aligned with the source for the
                    ' double-click jump, and SearchData never reveals them.
                    If rowx.IsNode Then
                        If Not rowx.Style Is Nothing Then
                            If rowx.Style.Name.StartsWith("Subtotal") Then
                                row.UserData = "HIDE"
                                row.Visible = False
                            End If
                        End If
                    End If
                Next

                .Rows.Fixed = _flexFilter.Rows.Fixed

                ' When the source allows editing, the last copied row is dropped; a grid with only
                ' one row keeps it.
                If _flexFilter.AllowEditing Then
                    If .Rows.Count > 1 Then
                        .Rows.Remove(.Rows.Count - 1)
                    End If
                End If

                For Each col In _flexFilter.Cols
                    .Cols.Item(col.Index).Visible = col.Visible
                    .Cols.Item(col.Index).DataType = col.DataType

                    'Hide column with name Fixed
                    Select Case SystemFunctions.ConvString(_flexFilter.Cols.Item(col.Index).Name)
                        Case "Fixed", "Select"
                            .Cols.Item(col.Index).Visible = False
                    End Select
                Next

                'Remove invisible columns
                Do
                    ' Removing a column changes the collection being enumerated, so after each
                    ' removal the scan restarts from the first column, and the Do ends only after
                    ' a full pass finds no hidden column.
                    For Each col In .Cols
                        If col.Visible = False Then
                            .Cols.Remove(col)
                            GoTo StartCollection
                        End If
                    Next
                    Exit Do
StartCollection:
                Loop

                'Fill matrix with numeric columns
                For Each row In .Rows
                    For x = 0 To .Cols.Count - 1
                        If IsNumeric(flex.GetDataDisplay(row.Index, x)) Then
                            If flex.GetDataDisplay(row.Index, x) > 0 Then
                                If NumericColumns Is Nothing Then
                                    ReDim NumericColumns(0)
                                    NumericColumns(0) = x
                                Else
                                    ' BinarySearch returns a negative number when x is absent, and
                                    ' the array is resorted after each append to keep later
                                    ' searches valid.
                                    If Array.BinarySearch(NumericColumns, x) < 0 Then
                                        ReDim Preserve NumericColumns(UBound(NumericColumns) + 1)
                                        NumericColumns(UBound(NumericColumns)) = x
                                        Array.Sort(NumericColumns)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next

                ' Adds sum rows labeled "Total" below the data for each numeric column; SearchData
                ' later overwrites the last row's numeric cells with the sums of the visible rows
                ' only.
                If chkTotalRows.Checked Then
                    .SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
                    For x = 0 To UBound(NumericColumns)
                        .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, NumericColumns(x), "Total")
                    Next
                End If

                .AutoSizeCols()
            End With
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmFilterGrid.CopyData", eErrorLevel.Low, "", False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SearchData()
    End Sub

    ''' <summary>
    ''' Hides each row with no cell containing the search text (case-insensitive), then recomputes
    ''' the totals.
    ''' </summary>
    Private Sub SearchData()
        Dim rowctr, colctr, TotalOnTop As Integer
        Dim search As String
        Dim TotalDecimalResults As Decimal

        Try
            search = txtSearch.Text.Trim.ToUpper
            TotalOnTop = 0

            With flex
                ' Keeps the totals row (there is one only when a column holds numbers) out of the filtering, so it always stays visible.
                If chkTotalRows.Checked AndAlso NumericColumns.Length > 0 Then TotalOnTop = 1

                .Redraw = False
                If .Rows.Count > 1 Then
                    ' Row 0 is skipped as the header; for example, with 10 rows and a totals row,
                    ' rows 1 to 8 are filtered.
                    For rowctr = 1 To .Rows.Count - 1 - TotalOnTop
                        ' Rows tagged as hidden subtotals are left unchanged, whatever the search
                        ' text.
                        If .Rows.Item(rowctr).UserData = "HIDE" Then

                        ElseIf search = "" Then
                            .Rows(rowctr).Visible = True
                        ElseIf .Cols.Count > 0 Then
                            .Rows.Item(rowctr).Visible = False
                            For colctr = 0 To .Cols.Count - 1
                                If .GetData(rowctr, colctr).ToString.ToUpper.Contains(search) Then
                                    .Rows.Item(rowctr).Visible = True
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If

                If chkTotalRows.Checked Then
                    For colctr = 0 To .Cols.Count - 1
                        TotalDecimalResults = 0

                        If Array.BinarySearch(NumericColumns, colctr) >= 0 Then
                            ' Sums rows 1 to the second-to-last, treating the last row as the
                            ' totals row; for example, visible rows holding 5 and 7 give 12.
                            For rowctr = 1 To .Rows.Count - 2
                                If .Rows(rowctr).Visible Then
                                    TotalDecimalResults = TotalDecimalResults + SystemFunctions.NullToZero(flex.GetData(rowctr, colctr), 0)
                                End If
                            Next

                            .SetData(.Rows.Count - 1, colctr, TotalDecimalResults)
                            .SetCellStyle(.Rows.Count - 1, colctr, .Styles("TotalsStyle"))
                        End If
                    Next

                End If
            End With

        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmFilterGrid.SearchData", eErrorLevel.Low, "", False)
        Finally
            ' Re-enabling Redraw in Finally keeps an error from leaving the grid frozen.
            flex.Redraw = True
        End Try
    End Sub

    Private Sub txtSearch_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.GotFocus
        txtSearch.SelectAll()
    End Sub

    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        SearchData()
    End Sub


    Private Sub flex_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flex.DoubleClick
        With flex
            ' Because flex rows keep the source's row indices, the same index selects and scrolls
            ' to the matching source row.
            If .Row > 0 Then
                _flexFilter.Row = .Row
                _flexFilter.TopRow = .Row
                Me.Close()
            End If
        End With
    End Sub


    Private Sub chkTotalRows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTotalRows.CheckedChanged
        ' Clearing the text raises TextChanged, so SearchData runs before CopyData rebuilds the
        ' grid.
        txtSearch.Text = ""
        CopyData()
    End Sub
End Class
