' Builds a rolling stock grid that gives one line per stock code, with quantities arrived over
' recent days, expected over coming days, two current-stock columns and dispatched over recent
' days. Load restores the saved view and day counts and checks whether PM_Dispatch holds any rows,
' which decides whether the dispatch controls and columns are shown. FillStocks writes the chosen
' locations into TEMP_Selected for the current user, runs APP_TEMP_RollingStock to prepare data
' for that user, then reads QRY_TEMP_RollingStock and adds each row into the grid cell matching
' its MovementType and date. Selecting a quantity cell then calls QRY_RollingStockDetail with that
' cell's stock code, column date and a type number matching the FillStocks movement types, and
' shows the result in flexDetail. The bLoadingGrid flag stops detail lookups while the grid is
' being rebuilt.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions

Public Class frmRollingStock
    ''' <summary>
    ''' Read from configuration at load; every quantity cell is formatted with this many decimals.
    ''' </summary>
    Dim StockQuantityDecimals As Integer
    ''' <summary>
    ''' Set once at load from the PM_Dispatch row count; it hides the dispatch day selector and, in
    ''' FillStocks, the dispatched columns.
    ''' </summary>
    Dim bDispatchRecordsPresent As Boolean
    ''' <summary>
    ''' True only while FillStocks rebuilds flexStock, so selection events raised by that rebuild do
    ''' not start detail queries.
    ''' </summary>
    Dim bLoadingGrid As Boolean

    Private Sub frmRollingStock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            AppGlobals.InitialiseModule()
            Lanvalor.TT.Common.GridFunctions.FormatGrid(flexStock, False, False, False)
            StockQuantityDecimals = myConfig.GetSetting(clsConfig.eOptionID.ProductQuantityDecimals)
            With flexStock
                ' StockAlternate shades the arrived and dispatched date columns, and StockHeld
                ' shades the second current-stock column, so these styles must exist before
                ' FillStocks runs.
                .Styles.Add("StockAlternate").BackColor = Color.FromArgb(216, 231, 252)
                .Styles.Add("StockHeld").BackColor = Color.LightGray
            End With

            FillLocationCombo()

            ' A saved value of 2 selects inner units and 3 selects outer units. Any other value,
            ' including 0, falls back to product units.
            Dim viewbytype As Integer = NullToZero(mySettings.OptionValue("RollingStockViewBy"), 0)
            Select Case viewbytype
                Case 2
                    radInnerUnit.Checked = True
                Case 3
                    radOuterUnit.Checked = True
                Case Else
                    radProductUnit.Checked = True
            End Select

            'if no records in the PM_Dispatch table then hide the dispatch section
            Dim sSelect As String
            sSelect = "SELECT  count(*) as recordcount FROM PM_Dispatch"
            Dim cmd As New SqlClient.SqlCommand(sSelect, PMdb.cnn)
            ' Only the count matters here; any row at all in PM_Dispatch turns the dispatch
            ' section on.
            Dim dispatchrecords As Long = NullToZero(cmd.ExecuteScalar, 0)
            If dispatchrecords > 0 Then
                bDispatchRecordsPresent = True
            Else
                bDispatchRecordsPresent = False
            End If
            numDispatchDays.Visible = bDispatchRecordsPresent
            lblDispatch.Visible = bDispatchRecordsPresent

            ' Each saved day count is applied only when it is numeric, so a missing or non-numeric
            ' setting leaves the control at its designer value.
            If IsNumeric(mySettings.OptionValue("ArrivedDays")) Then numArrivedDays.Value = NullToZero(mySettings.OptionValue("ArrivedDays"), 0)
            If IsNumeric(mySettings.OptionValue("ExpectedDays")) Then numExpectedDays.Value = NullToZero(mySettings.OptionValue("ExpectedDays"), 0)
            If IsNumeric(mySettings.OptionValue("DispatchDays")) Then numDispatchDays.Value = NullToZero(mySettings.OptionValue("DispatchDays"), 0)

        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmRollingStock_Load", eErrorLevel.Warning, "", False)
        End Try
    End Sub

    Private Sub FillLocationCombo()
        Dim LocReader As SqlClient.SqlDataReader = Nothing
        Try
            Hourglass(True)
            Dim sel As String = "SELECT * FROM VW_Location WHERE (StockLocation = 1 OR IntakeLocation=1)"
            LocReader = PMdb.OpenDataReader(sel)
            With cboLocation

                .BeginUpdate()
                .Items.Clear()
                'Add an empty option as default (TTP-305)
                Dim bizitem As New RentaRio.FlatComboBoxItem(myCaptions.ReadCaption(31), "", "", "", 0)
                .Items.Add(bizitem)
                While LocReader.Read
                    bizitem = New RentaRio.FlatComboBoxItem(LocReader("LocationName"), "", "", "", LocReader("LocationID"))
                    .Items.Add(bizitem)
                End While
                .SelectedIndex = 0
                .EndUpdate()
            End With
            ' This closes the reader on the normal path. The Finally block closes it only when an
            ' exception stopped the read before this line.
            LocReader.Close()
        Catch SqlExcep As SqlClient.SqlException
            ErrLog.WriteToErrLog(SqlExcep, "frmRollingStock FillLocationCombo SqlException", eErrorLevel.Critical, "", False)
        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmRollingStock FillLocationCombo", eErrorLevel.Critical, "", False)
        Finally
            If Not LocReader Is Nothing Then
                If Not LocReader.IsClosed Then
                    LocReader.Close()
                End If
            End If
            Hourglass(False)
        End Try
    End Sub

    Private Sub btnFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFill.Click
        FillStocks()
    End Sub

    Private Sub FillStocks()
        Dim iViewBy As Integer = 1
        Dim bHideClosedStocks As Boolean = False
        Dim iExpectedDate As Integer = 0
        Dim iArrivedDate As Integer = 0
        Dim iDispatchDate As Integer = 0
        bLoadingGrid = True


        Try
            Dim sClear As String
            ' Rows left over from this user's previous fill are removed first, so the stored
            ' procedure sees only the current location choice.
            sClear = "DELETE FROM TEMP_Selected WHERE (UserID = @UserID)"
            Dim cmdClear As New SqlClient.SqlCommand(sClear, PMdb.cnn)
            cmdClear.Parameters.AddWithValue("@UserID", gUserID)
            cmdClear.ExecuteNonQuery()

            ' Take the list of Locations from their temporary table.
            Dim sSelection As String
            If cboLocation.SelectedIndex <= 0 Then
                ' With no location chosen, every stock or intake location is copied in. Otherwise
                ' only the chosen item's ID and text are inserted; INSERT...SELECT maps by
                ' position, so the column aliases have no effect.
                sSelection = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) SELECT LocationID, LocationName, @UserID AS UserID" _
                            & " FROM VW_Location WHERE (StockLocation = 1 OR IntakeLocation = 1)"
            Else
                sSelection = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) SELECT " _
                            & "@SelectedID AS SupplierID, @SelectedText AS SupplierName, " _
                            & "@UserID AS UserID"
            End If

            Dim cmdSelection As New SqlClient.SqlCommand
            cmdSelection.Connection = PMdb.cnn
            cmdSelection.CommandText = sSelection
            cmdSelection.Parameters.AddWithValue("@UserID", gUserID)
            If cboLocation.SelectedIndex > 0 Then
                cmdSelection.Parameters.AddWithValue("@SelectedID", cboLocation.ID)
                cmdSelection.Parameters.AddWithValue("@SelectedText", cboLocation.Text)
            End If
            cmdSelection.ExecuteNonQuery()

            If radOuterUnit.Checked = True Then
                iViewBy = 3
            Else
                If radInnerUnit.Checked Then
                    iViewBy = 2
                Else
                    iViewBy = 1
                End If
            End If
            bHideClosedStocks = chkHideClosedStocks.Checked
            ' The view and day counts are saved on every fill, so the next load restores them. If
            ' anything above fails, the local values keep their defaults (product units, zero
            ' days) and the grid is still built with those.
            mySettings.OptionValue("RollingStockViewBy") = iViewBy
            mySettings.OptionValue("ArrivedDays") = numArrivedDays.Value
            mySettings.OptionValue("ExpectedDays") = numExpectedDays.Value
            mySettings.OptionValue("DispatchDays") = numDispatchDays.Value

            iExpectedDate = numExpectedDays.Value
            iArrivedDate = numArrivedDays.Value
            iDispatchDate = numDispatchDays.Value
        Catch SqlExcep As SqlClient.SqlException
            ErrLog.WriteToErrLog(SqlExcep, "frmRollingStock FillStocks SelectData SqlException", eErrorLevel.Warning, "", False)
        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmRollingStock FillStocks SelectData", eErrorLevel.Warning, "", False)
        End Try

        flexStock.Rows.Count = 0

        Dim Reader As SqlClient.SqlDataReader = Nothing
        Try
            ' The start date is midnight today; the same date, through EndOfDate, gives the end
            ' parameter.
            Dim tod As DateTime = Now
            Dim dStartDate As Date = tod.Date

            Dim oCmd As New SqlClient.SqlCommand
            oCmd.CommandTimeout = 120
            With oCmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_TEMP_RollingStock"
                .Parameters.AddWithValue("@UserID", gUserID)
                .Parameters.AddWithValue("@DateStart", dStartDate)
                .Parameters.AddWithValue("@DateEnd", EndOfDate(dStartDate))
                .Parameters.AddWithValue("@ArrivalDays", iArrivedDate)
                .Parameters.AddWithValue("@ExpectedDays", iExpectedDate)
                .Parameters.AddWithValue("@DispatchDays", iDispatchDate)
                .Parameters.AddWithValue("@ViewBy", iViewBy)
                ' CInt of a VB Boolean gives -1 for True and 0 for False, so a checked box sends
                ' -1.
                .Parameters.AddWithValue("@HideClosedStock", CInt(bHideClosedStocks))
                .ExecuteNonQuery()
            End With


            ' A second command reads back the rows that APP_TEMP_RollingStock prepared for this
            ' user.
            oCmd = New SqlClient.SqlCommand
            With oCmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_TEMP_RollingStock"
                .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
            End With

            ' Open the recordset using the parameterised detail SQL statement
            Hourglass(True)
            Reader = oCmd.ExecuteReader

            ' Format the grid correctly
            With flexStock
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Layout with A arrived, E expected and D dispatch days: column 0 is the hidden
                ' ID, 1 is the code, 2 is the description, 3..2+A are arrived, 3+A..2+A+E are
                ' expected, 3+A+E and 4+A+E are current stock, and 5+A+E..4+A+E+D are dispatched.
                ' For example, A=3, E=7, D=2 gives 17 columns.
                .Cols.Count = 5 + iExpectedDate + iArrivedDate + iDispatchDate
                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.FixedOnly

                Dim TitleRowOne As C1.Win.C1FlexGrid.Row = .Rows.Add
                TitleRowOne.AllowMerging = True
                TitleRowOne.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

                Dim TitleRowTwo As C1.Win.C1FlexGrid.Row = .Rows.Add
                ' The UserData on columns 0 to 2 holds reader field names, which the row loop uses
                ' to copy StockCodeID, StockCode and Description.
                .Cols(0).UserData = "StockCodeID"
                .Cols(0).Visible = False
                TitleRowTwo.Item(1) = myCaptions.ReadDBCaption("StockCode")
                .Cols(1).UserData = "StockCode"
                TitleRowTwo.Item(2) = myCaptions.ReadDBCaption("Description")
                .Cols(2).UserData = "Description"


                Dim c As Integer = 2
                If iArrivedDate > 0 Then
                    ' Add Arrived columns
                    For Cnt As Integer = 1 To iArrivedDate
                        c = c + 1
                        TitleRowOne.Item(c) = myCaptions.ReadCaption(114)
                        ' Arrived columns run oldest to newest and end on today. With A=3, Cnt 1
                        ' is today minus 2 days in column 3, and Cnt 3 is today in column 5.
                        Dim dt As Date = DateAdd(DateInterval.Day, 0 - (iArrivedDate - Cnt), Date.Today)
                        TitleRowTwo.Item(c) = Format(dt, "dd-MMM")
                        ' The date kept in UserData becomes the @Date parameter of the detail
                        ' query when this cell is selected.
                        .Cols(c).UserData = dt
                        .Cols(c).Style = .Styles("StockAlternate")
                    Next
                End If

                If iExpectedDate > 0 Then
                    ' Add Expected columns
                    For cnt As Integer = 1 To iExpectedDate
                        c = c + 1
                        TitleRowOne.Item(c) = myCaptions.ReadCaption(113)
                        ' Expected columns start at today: cnt 1 is today and cnt E is today plus
                        ' E-1 days.
                        Dim dt As Date = DateAdd(DateInterval.Day, cnt - 1, Date.Today)
                        TitleRowTwo.Item(c) = Format(dt, "dd-MMM")
                        .Cols(c).UserData = dt
                    Next
                End If

                ' The two current-stock columns carry no date in UserData. The detail lookup tells
                ' them apart by the QS_02 caption in the second header row.
                For cnt As Integer = 1 To 2
                    c = c + 1
                    TitleRowOne.Item(c) = myCaptions.ReadCaption(115)
                    If cnt = 1 Then
                        TitleRowTwo.Item(c) = myCaptions.ReadCaption("QS_02")
                    Else
                        TitleRowTwo.Item(c) = myCaptions.ReadCaption("QS_04")
                        .Cols(c).Style = .Styles("StockHeld")
                    End If
                Next

                If iDispatchDate > 0 Then
                    ' Add Dispatched columns
                    For cnt As Integer = 1 To iDispatchDate
                        c = c + 1
                        TitleRowOne.Item(c) = myCaptions.ReadCaption(116)
                        ' Like the arrived columns, dispatched columns run oldest to newest and
                        ' end on today.
                        Dim dt As Date = DateAdd(DateInterval.Day, 0 - (iDispatchDate - cnt), Date.Today)
                        TitleRowTwo.Item(c) = Format(dt, "dd-MMM")
                        .Cols(c).UserData = dt
                        .Cols(c).Style = .Styles("StockAlternate")
                        .Cols(c).Visible = bDispatchRecordsPresent
                    Next
                End If

                ' The two header rows are fixed, so data rows start at index 2, which the row
                ' search below relies on.
                .Rows.Fixed = 2

                If Reader.HasRows Then
                    Dim RowToAdd As C1.Win.C1FlexGrid.Row
                    While Reader.Read
                        RowToAdd = Nothing
                        ' Rows are found by a linear search of column 0, so reader rows for one
                        ' stock code need not come in order; each new reader row scans every line
                        ' added so far.
                        If .Rows.Count > 2 Then
                            'if there is an existing line for this stock code, use that
                            For curRow As Integer = 2 To .Rows.Count - 1
                                If .GetData(curRow, 0) = Reader("StockCodeID") Then
                                    RowToAdd = .Rows(curRow)
                                    Exit For
                                End If
                            Next
                        End If
                        If RowToAdd Is Nothing Then
                            'there is no existing line; add it
                            RowToAdd = .Rows.Add
                            ' Columns 0 to 2 are filled only when the line is created, using the
                            ' field names held in their UserData.
                            For Cnt As Integer = 0 To 2
                                RowToAdd(Cnt) = Reader.Item(.Cols(Cnt).UserData)
                            Next
                        End If

                        'and add the quantity to the correct column
                        Select Case Reader.Item("MovementType")
                            Case 1 'expected
                                ' i is days from today to the move date. For example, with A=3, a
                                ' move due today (i=0) goes to column 6, the first expected
                                ' column.
                                Dim i As Integer = DateDiff(DateInterval.Day, Date.Today, CDate(Reader.Item("MoveDate")))
                                c = 2 + iArrivedDate + i + 1
                            Case 2 'arrived
                                ' i is days since the move. With A=3, today gives column 5 and two
                                ' days ago gives column 3. Moves i=3 or more days old are skipped,
                                ' but a newly created line stays in the grid.
                                Dim i As Integer = DateDiff(DateInterval.Day, CDate(Reader.Item("MoveDate")), Date.Today)
                                c = 2 + iArrivedDate - i

                                If i >= iArrivedDate Then Continue While

                            Case 3 'tnt
                                ' Movement type 3 fills the first current-stock column, captioned
                                ' QS_02, and type 4 fills the second, held, column.
                                c = 2 + iExpectedDate + iArrivedDate + 1
                            Case 4 'closing
                                c = 2 + iExpectedDate + iArrivedDate + 2
                            Case 5 'dispatched
                                ' With A=3, E=7, D=2, a dispatch today lands in column 16, the
                                ' last one, and yesterday's lands in column 15. Older dispatches
                                ' are skipped in the same way as arrivals.
                                Dim i As Integer = DateDiff(DateInterval.Day, CDate(Reader.Item("MoveDate")), Date.Today)
                                c = 4 + iExpectedDate + iArrivedDate + iDispatchDate - i

                                If i >= iDispatchDate Then Continue While

                        End Select
                        Debug.Print(NullToZero(Reader("TotalQuantity"), 0))
                        ' Several reader rows can fall in the same cell, so each one adds to the
                        ' value already shown rather than replacing it. The cell text is read back
                        ' as a number and rewritten with the configured quantity decimals.
                        RowToAdd(c) = FormatNumber(NullToZero(RowToAdd(c), 0) + NullToZero(Reader("TotalQuantity"), 0), StockQuantityDecimals)

                    End While

                    ' Freezing the ID, code and description keeps them in view while scrolling.
                    ' The selection handler also uses this freeze to ignore clicks on those
                    ' columns.
                    .Cols.Frozen = 3

                    .AutoSizeCols()
                End If

            End With

            Reader.Close()

        Catch SqlExcep As SqlClient.SqlException
            ErrLog.WriteToErrLog(SqlExcep, "frmCurrentStock FillStocks SqlException", eErrorLevel.Warning, "", False)
        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmCurrentStock FillStocks", eErrorLevel.Critical, "", False)
        Finally
            If Reader IsNot Nothing Then
                If Not Reader.IsClosed Then
                    Reader.Close()
                End If
            End If
            ' Redraw is turned back on and the loading flag is cleared even after an error, so the
            ' grid repaints and detail lookups work again.
            flexStock.Redraw = True
            bLoadingGrid = False
            Hourglass(False)
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub cboLocation_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.GotFocus
        cboLocation.BackColor = Color.Yellow
    End Sub


    Private Sub cboLocation_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLocation.LostFocus
        cboLocation.BackColor = SystemColors.Window
    End Sub

    Private Sub flexStock_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexStock.AfterSelChange
        flexDetail.Rows.Count = 0
        Dim dr As SqlClient.SqlDataReader = Nothing
        Try
            Hourglass(True)
            Dim currentrowcount As Integer = 0
            Dim lastprintedoff As Integer = 0
            Dim starttime As String = ""

            With flexStock
                ' Exit Sub inside the Try still runs the Finally block, so the hourglass is reset
                ' and flexDetail redraws empty.
                If bLoadingGrid = True Then Exit Sub
                ' Only the frozen ID, code and description columns and the top header row are
                ' excluded here.
                If flexStock.Col < flexStock.Cols.Frozen Then Exit Sub
                If flexStock.Row < 1 Then Exit Sub

            End With

            Dim cmd As New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_RollingStockDetail"

                If .CommandTimeout < 120 Then .CommandTimeout = 120
                .Parameters.AddWithValue("@StockCodeID", flexStock.GetData(flexStock.Row, 0))
                .Parameters.AddWithValue("@Date", flexStock.Cols(flexStock.Col).UserData)
                .Parameters.AddWithValue("@UserID", gUserID)
                Dim dType As Integer
                Dim col As Object = flexStock.GetData(0, flexStock.Col)
                ' The movement type is recovered from the text of the top header caption and uses
                ' the same numbers as the MovementType cases in FillStocks. It depends on captions
                ' 113 to 116 being distinct; a column that matches none of them sends 0.
                If col = myCaptions.ReadCaption(113) Then
                    dType = 1
                ElseIf col = myCaptions.ReadCaption(114) Then
                    dType = 2
                ElseIf col = myCaptions.ReadCaption(115) Then
                    If flexStock.GetData(1, flexStock.Col) = myCaptions.ReadCaption("QS_02") Then
                        dType = 3
                    Else
                        dType = 4
                    End If
                ElseIf col = myCaptions.ReadCaption(116) Then
                    dType = 5
                End If
                .Parameters.AddWithValue("@Type", dType)

                dr = .ExecuteReader
            End With

            With flexDetail
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' The detail grid takes its shape from whatever fields the procedure returns.
                ' Captions are translated from the field names, and Name keeps the raw field name.
                .Cols.Count = dr.FieldCount

                Dim TitleRow As C1.Win.C1FlexGrid.Row = .Rows.Add
                For colno As Integer = 0 To dr.FieldCount - 1
                    TitleRow.Item(colno) = myCaptions.ReadDBCaption(dr.GetName(colno))
                    .Cols(colno).Caption = TitleRow(colno)
                    .Cols(colno).Name = dr.GetName(colno)
                Next
                .Rows.Fixed = 1

                If dr.HasRows Then

                    Dim RowToAdd As C1.Win.C1FlexGrid.Row

                    While dr.Read

                        If currentrowcount > 0 Then
                            If dr("QAScore") <> currentrowcount Then Continue While
                        End If

                        RowToAdd = .Rows.Add
                        For Cnt As Integer = 0 To dr.FieldCount - 1
                            ' A QAScore value is shown as the text from QAScoreText, and that same
                            ' text is used as the name of the cell's style.
                            If dr.GetName(Cnt) = "QAScore" Then
                                RowToAdd.Item(Cnt) = QAScoreText(dr.Item(Cnt))
                                .SetCellStyle(RowToAdd.Index, Cnt, QAScoreText(dr.Item(Cnt)))
                            Else
                                RowToAdd.Item(Cnt) = dr.Item(Cnt)
                            End If
                        Next

                    End While

                End If
                ' Every column, fixed header included, is sized to its content with an extra space
                ' of 2.
                .AutoSizeCols(0, .Cols.Count - 1, 2)
            End With

            dr.Close()

        Catch sqlExcep As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlExcep, "frmrollingstock flexStock_AfterSelChange SqlException", eErrorLevel.Warning, "", False)
        Catch Excep As Exception
            ErrLog.WriteToErrLog(Excep, "frmrollingstock flexStock_AfterSelChange", eErrorLevel.Critical, "", False)
        Finally
            If dr IsNot Nothing Then
                If Not dr.IsClosed Then
                    dr.Close()
                End If
            End If
            flexDetail.Redraw = True
            Hourglass(False)
        End Try
    End Sub

End Class
