' Shows, for a chosen range of weeks, each stock code's demand quantity beside its allocation
' quantity, colouring each allocation cell by whether it covers the demand. On load the two week
' combos are filled and preset, and the QA score styles are registered. Then FillGrid rebuilds the
' whole grid from the QRY_DemandAllocationStatus stored procedure. Any change to either combo
' calls FillGrid again. The blnIsLoading flag keeps the grid from being built while the combos are
' still being set up.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemClasses
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports Lanvalor.TT.Common.SystemGlobals

Public Class frmDemandAllocationStatus
    ''' <summary>
    ''' True while the form is loading, so FillGrid returns at once for any combo change events
    ''' raised during setup.
    ''' </summary>
    Private blnIsLoading As Boolean
    Private WeekFrom As clsWeekNoCombo
    Private WeekTo As clsWeekNoCombo

    Private Sub frmDemandAllocationStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            AppGlobals.InitialiseModule()
            ' Set before the combos are filled so their SelectedIndexChanged events reach
            ' UpdateGrid but do not query the database.
            blnIsLoading = True
            WeekFrom = New clsWeekNoCombo(cboWeekFrom)
            WeekTo = New clsWeekNoCombo(cboWeekTo)
            WeekFrom.Fill()
            WeekTo.Fill()
            WeekFrom.SelectCurrentWeek()
            ' Sets the end week 20 entries past the start, a 21-week span; for example, a start
            ' index of 30 gives an end index of 50.
            If cboWeekFrom.SelectedIndex > 1 Then
                cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex + 20
            End If
            FormatGrid(flexAllocation, False, False, True)
            ' Registers one grid style per QA score, named by its QAScoreText, which FillGrid
            ' later applies to the allocation cells.
            For count As Integer = 1 To 3
                With flexAllocation.Styles.Add(QAScoreText(count), "Normal")
                    .BackColor = QAScoreColour(count)
                End With
            Next
            blnIsLoading = False
            FillGrid()
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandAllocationStatus_Load", eErrorLevel.Warning, "", False)
        Finally
            blnIsLoading = False
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub UpdateGrid(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboWeekFrom.SelectedIndexChanged, cboWeekTo.SelectedIndexChanged
        ' Keeps the end week at or after the start week; otherwise FillGrid would compute a week
        ' count of zero or less.
        Select Case sender.name
            Case "cboWeekFrom", "cboWeekTo"
                If cboWeekFrom.SelectedIndex > cboWeekTo.SelectedIndex Then
                    cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex
                End If
        End Select
        FillGrid()
    End Sub

    Private Sub FillGrid()
        ' Skips the rebuild during form load; the Load handler calls FillGrid once at its end.
        If blnIsLoading Then Exit Sub

        flexAllocation.Rows.Count = 0
        Dim rs As SqlClient.SqlDataReader = Nothing
        Dim lngNumOfWeeks As Integer
        Dim r As Integer
        Dim c As Integer
        Dim dteWeekStarts As Date
        Dim lngCol As Integer
        Dim rngWeek As C1.Win.C1FlexGrid.CellRange
        Dim rngStartDate As C1.Win.C1FlexGrid.CellRange
        Dim rowHdg As C1.Win.C1FlexGrid.Row
        Dim rowCurrent As C1.Win.C1FlexGrid.Row
        Dim cmd As SqlClient.SqlCommand
        Try
            Hourglass(True)
            ' Counts the weeks inclusively from the combo positions; start index 10 and end index
            ' 12 give 3 weeks.
            lngNumOfWeeks = cboWeekTo.SelectedIndex - cboWeekFrom.SelectedIndex + 1
            With flexAllocation
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Column 0 holds the hidden stock ID and column 1 the stock code; each week then
                ' takes a pair of columns. So 3 weeks give 8 columns.
                .Cols.Count = 2 + (lngNumOfWeeks * 2)
                .Cols(0).Name = "StockCodeID"
                .Cols("StockCodeID").Visible = False
                .Cols(1).Name = "StockCode"
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
                ' Builds three fixed heading rows: row 0 holds the week numbers, row 1 the week
                ' start dates and row 2 the captions over each column pair.
                rowHdg = .Rows.Add
                rowHdg("StockCode") = myCaptions.ReadCaption(59)
                rowHdg.AllowMerging = True
                rowHdg.TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                rowHdg = .Rows.Add
                rowHdg("StockCode") = myCaptions.ReadCaption(62)
                rowHdg.AllowMerging = True
                rowHdg.TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                .Cols("StockCode").TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

                rowHdg = .Rows.Add
                rowHdg("StockCode") = myCaptions.ReadDBCaption("StockCode")
                For c = 0 To lngNumOfWeeks - 1
                    dteWeekStarts = WeekFrom.StartDate.AddDays(c * 7)
                    ' Week c starts at column 2 + 2c; for example, week 1 uses columns 4 and 5.
                    lngCol = 2 + (c * 2)
                    ' Each week number and start date spans both columns of its pair, and the
                    ' FixedOnly merging joins them in the header.
                    rngWeek = .GetCellRange(0, lngCol, 0, lngCol + 2 - 1)
                    rngStartDate = .GetCellRange(1, lngCol, 1, lngCol + 2 - 1)
                    rngWeek.Data = WeekFrom.WeekNo() + c
                    rngStartDate.Data = dteWeekStarts
                    rowHdg(lngCol) = myCaptions.ReadCaption(61)
                    rowHdg(lngCol + 1) = myCaptions.ReadCaption(157)
                    ' Reuses lngCol as the loop variable, which is safe because it is recalculated
                    ' at the start of each outer pass.
                    For lngCol = lngCol To lngCol + 2 - 1
                        .Cols(lngCol).DataType = GetType(Decimal)
                        .Cols(lngCol).Format = NumberFormat(0)
                        .Cols(lngCol).TextAlignFixed = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                    Next
                Next
                .Cols.Frozen = 2
                .Rows.Fixed = 3
                cmd = New SqlClient.SqlCommand
                With cmd
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "QRY_DemandAllocationStatus"
                    .Parameters.AddWithValue("@DateFrom", WeekFrom.StartDate)
                    .Parameters.AddWithValue("@DateTo", WeekTo.EndDate)
                End With
                rs = cmd.ExecuteReader
                If rs.HasRows Then
                    Dim dteCurrentDate As Date
                    Do Until Not rs.Read
                        rowCurrent = Nothing
                        ' Find or add the row for this stock
                        If .Rows.Count > .Rows.Fixed Then
                            For r = .Rows.Fixed To .Rows.Count - 1
                                ' Searches the data rows linearly for an existing row with this
                                ' stock ID, so each stock appears on one row however many records
                                ' it has.
                                If .GetData(r, "StockCodeID") = rs("StockCodeID") Then
                                    rowCurrent = .Rows(r)
                                    Exit For
                                End If
                            Next
                        End If
                        If rowCurrent Is Nothing Then
                            rowCurrent = .Rows.Add
                            rowCurrent("StockCodeID") = rs("StockCodeID")
                            rowCurrent("StockCode") = rs("StockCode")
                        End If
                        dteCurrentDate = rs.Item("DateRequired")
                        ' The left column of each pair is tested against its start date in row 1.
                        ' A record belongs to a week when its date falls within the start date
                        ' plus six days.
                        For c = .Cols.Frozen To .Cols.Count - 1 Step 2
                            If .GetData(1, c) <= dteCurrentDate And DateAdd(DateInterval.Day, 6, .GetData(1, c)) >= dteCurrentDate Then
                                'Add the totals for this week
                                rowCurrent.Item(c) = rs("DemandQuantity")
                                rowCurrent.Item(c + 1) = rs("AllocationQuantity")
                                ' Allocation cells that are null or zero get the Missing style.
                                ' Otherwise the cell is Good when the allocation is at least the
                                ' demand and Poor when it is lower. For example, demand 50 with
                                ' allocation 40 is Poor.
                                If NullToZero(rowCurrent.Item(c + 1), 0) = 0 Then
                                    .SetCellStyle(rowCurrent.Index, c + 1, QAScoreText(eQAScore.Missing))
                                Else
                                    If Val(rowCurrent.Item(c + 1)) >= Val(rowCurrent.Item(c)) Then
                                        .SetCellStyle(rowCurrent.Index, c + 1, QAScoreText(eQAScore.Good))
                                    Else
                                        .SetCellStyle(rowCurrent.Index, c + 1, QAScoreText(eQAScore.Poor))
                                    End If
                                End If
                                Exit For
                            ElseIf dteCurrentDate < .GetData(1, c) Then
                                Exit For
                            End If
                        Next
                    Loop
                End If
                rs.Close()
                .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Complete
                .Tree.Column = 1
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Nodes + C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly
                ' Create the subtotals
                For c = 2 To .Cols.Count - 1

                    .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, c, myCaptions.ReadCaption(31))
                Next
                .AutoSizeCols()
                .Col = 0
            End With
        Catch sqlEx As SqlClient.SqlException
            ' Database errors are logged as warnings and other errors as critical. In both cases
            ' the grid keeps whatever was built before the failure.
            ErrLog.WriteToErrLog(sqlEx, "frmDemandAllocationStatus FillGrid SqlException", eErrorLevel.Warning, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandAllocationStatus FillGrid", eErrorLevel.Critical, "", False)
        Finally
            ' Closes the reader if an exception skipped the normal Close, and always restores
            ' redrawing and the cursor.
            If Not rs Is Nothing Then
                If Not (rs.IsClosed) Then
                    rs.Close()
                End If
            End If
            flexAllocation.Redraw = True
            Hourglass(False)
        End Try
    End Sub

End Class
