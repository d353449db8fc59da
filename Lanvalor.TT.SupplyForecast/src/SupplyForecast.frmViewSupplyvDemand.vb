' Shows, for the chosen stock code and range of weeks, each supplier's demanded quantity, forecast
' supply and the balance between them, one row per supplier grouped by country with subtotals.
' Loading fills two week lists spanning this year and next, setting a flag so selection changes
' during setup don't build the grid. After that, any change to the week or stock combos runs
' UpdateGrid, which keeps the end week no earlier than the start and calls FillGrid. FillGrid
' works out the date range, lays out three columns per week, lists suppliers, then adds demand and
' supply from two stored-procedure queries. The cell-change and owner-draw handlers colour and
' outline the balance columns.
Imports System.Drawing.Color
Imports System.Windows.Forms.Form
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.GridFunctions
Public Class frmViewSupplyvDemand

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' True while Load sets up the combos and grid, so FillGrid returns at once when selection
    ''' events fire during that setup.
    ''' </summary>
    Private blnIsLoading As Boolean

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmViewSupplyvDemand_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            InitialiseModule()

            blnIsLoading = True

            Me.cboWeekFrom.Items.Clear()
            Me.cboWeekTo.Items.Clear()

            Dim iYear As Integer
            Dim intWeek As Integer
            Dim strWeek As String
            Dim flatItem As RentaRio.FlatComboBoxItem

            ' Builds 106 entries: indices 0 to 52 are weeks 1 to 53 of this year and indices 53 to
            ' 105 are weeks 1 to 53 of next year, so index 55 reads "3/" plus next year.
            For intWeek = 1 To 106
                If intWeek <= 53 Then
                    strWeek = CStr(intWeek) & "/" & CStr(Year(Today))
                Else
                    strWeek = CStr(intWeek - 53) & "/" & CStr(Year(Today) + 1)
                End If

                flatItem = New RentaRio.FlatComboBoxItem(strWeek, "", "", "", intWeek)
                Me.cboWeekFrom.Items.Add(flatItem)
                ' The same item goes into both combos, so an index means the same week in each;
                ' FillGrid relies on this when it converts indices to weeks.
                Me.cboWeekTo.Items.Add(flatItem)

            Next intWeek

            ' The index is the week number minus one, and the end is three entries later, giving a
            ' four-week range; these assignments raise UpdateGrid, which does nothing yet because
            ' the flag is still set.
            Me.cboWeekFrom.SelectedIndex = GetWeekNo(Date.Today) - 1
            Me.cboWeekTo.SelectedIndex = Me.cboWeekFrom.SelectedIndex + 3

            FormatGrid(flexForecast, True, False, True)

            With Me.flexForecast
                .AllowEditing = False
                ' Owner drawing is what makes flexForecast_OwnerDrawCell run.
                .DrawMode = DrawModeEnum.OwnerDraw

                Dim cs As CellStyle
                ' These style names are looked up in flexForecast_CellChanged.
                cs = .Styles.Add("Positive")
                cs.ForeColor = Color.Black
                cs = .Styles.Add("Negative")
                cs.ForeColor = Color.Red

            End With

            blnIsLoading = False

            ' The flag is cleared first, so if filling the stock combo changes its selection, the
            ' handler goes on to build the grid.
            FillStockCodeCombo(Me.cboStockCode, True, 1)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewSupplyvDemand_Load", eErrorLevel.Medium, "", False)
        End Try

    End Sub

    Private Sub UpdateGrid(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboWeekFrom.SelectedIndexChanged, cboWeekTo.SelectedIndexChanged, cboStockCode.SelectedIndexChanged
        ' The control name is read late-bound from the sender.
        Dim strName As String = sender.name

        Select Case strName
            Case "cboWeekFrom", "cboWeekTo"
                If cboWeekFrom.SelectedIndex > cboWeekTo.SelectedIndex Then
                    ' This assignment raises the handler again for cboWeekTo, which fills the grid
                    ' before this call carries on to its own FillGrid.
                    cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex
                End If

        End Select

        FillGrid()
    End Sub

    ''' <summary>
    ''' Rebuilds the whole grid from the combos: the first try block turns the combo indices into a
    ''' start date and an end date-time, and the second lays out the grid and fills it from three
    ''' queries.
    ''' </summary>
    Private Sub FillGrid()
        Dim i As Integer
        Dim intWeeks As Integer
        Dim intWeekStart As Integer
        Dim datWeekStart As Date
        Dim intWeekEnd As Integer
        Dim datWeekEnd As Date
        Dim datWeek As Date
        Dim strSQL As String
        Dim cmd As SqlClient.SqlCommand
        Dim dtr As SqlClient.SqlDataReader = Nothing
        Dim r As Row
        Dim r1 As Row
        Dim r2 As Row
        Dim cr As CellRange
        Dim cr2 As CellRange
        Dim objStockCode As RentaRio.FlatComboBoxItem
        Dim intWeek As Integer
        Dim intYear As Integer
        Dim intYearStart As Integer
        Dim intYearEnd As Integer
        Dim intCol As Integer
        Dim strCountry As String
        Dim i2 As Integer
        Dim strCriteria() As String

        If blnIsLoading Then
            Exit Sub
        End If

        If cboStockCode.SelectedIndex = -1 Then
            Exit Sub
        End If

        Me.flexForecast.Rows.Count = 0

        '
        '   Set up the column headings with a loop
        '
        Dim s As String

        Try

            ' The count includes both ends, so indices 10 to 13 give 4 weeks.
            intWeeks = cboWeekTo.SelectedIndex - cboWeekFrom.SelectedIndex + 1

            ' This maps the index back to a week and year in the same way the combo entries were
            ' built: index 55 becomes week 3 of next year.
            If Me.cboWeekFrom.SelectedIndex < 53 Then
                intWeekStart = cboWeekFrom.SelectedIndex + 1
                datWeekStart = GetWeekStart(intWeekStart, Year(Today))
            Else
                intWeekStart = cboWeekFrom.SelectedIndex - 52
                datWeekStart = GetWeekStart(intWeekStart, Year(Today) + 1)
            End If

            ' A week 1 whose start date falls in December belongs to the following year, so the
            ' year is taken from the start date plus one.
            If intWeekStart = 1 And datWeekStart.Month = 12 Then
                intYearStart = datWeekStart.Year + 1
            Else
                intYearStart = datWeekStart.Year
            End If

            If Me.cboWeekTo.SelectedIndex < 53 Then
                intWeekEnd = cboWeekTo.SelectedIndex + 1
                datWeekEnd = GetWeekStart(intWeekEnd, Year(Today))
            Else
                intWeekEnd = cboWeekTo.SelectedIndex - 52
                datWeekEnd = GetWeekStart(intWeekEnd, Year(Today) + 1)
            End If
            ' Six days after the start of the end week, with a time of 23:59:59 added, covers the
            ' whole of the last week; the value goes through text and back to a Date, so it relies
            ' on the current culture reading its own date format.
            datWeekEnd = CStr(DateAdd(DateInterval.Day, 6, datWeekEnd)) & " 23:59:59"

            If intWeekEnd = 1 And datWeekEnd.Month = 12 Then
                intYearEnd = datWeekEnd.Year + 1
            Else
                intYearEnd = datWeekEnd.Year
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewSupplyvDemand FillGrid step 1", eErrorLevel.Medium, "", False)
            Exit Sub
        End Try

        dtr = Nothing
        Try
            Hourglass(True)
            With Me.flexForecast
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Columns 0 to 2 hold country, hidden SupplierID and supplier text; each week then
                ' takes three columns: demand, supply and balance.
                .Cols.Count = intWeeks * 3 + 3
                .Cols(1).Visible = False
                .AllowMerging = CType(5, AllowMergingEnum)

                '
                '   Add 3 rows for captions
                '
                r = .Rows.Add
                r(2) = myCaptions.ReadCaption(59)   'code is set to country
                r.AllowMerging = True
                r.TextAlignFixed = TextAlignEnum.CenterCenter
                r1 = .Rows.Add
                r1(2) = myCaptions.ReadCaption(62)    'code is set to supplier
                r1.AllowMerging = True
                r1.TextAlignFixed = TextAlignEnum.CenterCenter
                .Cols(2).TextAlignFixed = TextAlignEnum.RightCenter
                r2 = .Rows.Add
                r2(0) = myCaptions.ReadDBCaption("RegionName")
                r2(2) = myCaptions.ReadDBCaption("SupplierName")
                Dim cs As CellStyle

                '
                '   Set up the columns - 3 columns per week
                '
                For i = 0 To intWeeks - 1

                    ' Weeks past 53 wrap into the end year, so starting at week 50 with i = 5
                    ' gives week 2 of intYearEnd.
                    intWeek = intWeekStart + i
                    If intWeek <= 53 Then
                        intYear = intYearStart
                    Else
                        intWeek = intWeek - 53
                        intYear = intYearEnd
                    End If

                    datWeek = GetWeekStart(intWeek, intYear)

                    intCol = 3 + (i * 3)

                    ' Row 0 carries the week number and row 1 its start date across the week's
                    ' three columns, which the row merging set above joins into one cell.
                    cr = .GetCellRange(0, intCol, 0, intCol + 2)
                    cr2 = .GetCellRange(1, intCol, 1, intCol + 2)

                    cr.Data = intWeek
                    cr2.Data = datWeek

                    r2(intCol) = myCaptions.ReadCaption(61)
                    r2(intCol + 1) = myCaptions.ReadCaption(88)
                    r2(intCol + 2) = myCaptions.ReadCaption(89)

                    .Cols(intCol).DataType = GetType(Decimal)
                    .Cols(intCol).TextAlignFixed = TextAlignEnum.CenterCenter

                    .Cols(intCol + 1).DataType = GetType(Decimal)
                    .Cols(intCol + 1).TextAlignFixed = TextAlignEnum.CenterCenter

                    .Cols(intCol + 2).DataType = GetType(Decimal)
                    .Cols(intCol + 2).TextAlignFixed = TextAlignEnum.CenterCenter

                    ' When GetWeekStart gives no date for a week number, that week's three columns
                    ' are hidden.
                    If datWeek = Nothing Then
                        .Cols(intCol).Visible = False
                        .Cols(intCol + 1).Visible = False
                        .Cols(intCol + 2).Visible = False
                    End If

                Next i

                .Cols.Frozen = 3
                .Rows.Fixed = 3

                objStockCode = Me.cboStockCode.SelectedItem
                ' The selected stock code ID goes into the shared global gStockCodeID, and the
                ' choice of query below depends on it.
                gStockCodeID = objStockCode.ID

                ' Ordering by country keeps each country's suppliers together, which the
                ' per-country subtotals on column 0 need.
                strSQL = "SELECT PM_Supplier.SupplierID, PM_Supplier.SupplierName, PM_Supplier.SupplierCode, APP_Country.CountryID, APP_Country.Country " & _
                         "FROM PM_Supplier LEFT OUTER JOIN APP_Country ON PM_Supplier.CountryID = APP_Country.CountryID " & _
                         "WHERE (PM_Supplier.Hide = 0) AND (PM_Supplier.RecordStatus < 180) AND (PM_Supplier.SupplierTypeID = 1) " & _
                         "ORDER BY APP_Country.Country, PM_Supplier.SupplierName"
                cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                dtr = cmd.ExecuteReader

                If dtr.HasRows Then
                    Do While dtr.Read
                        r = .Rows.Add
                        r(0) = dtr.Item("Country")
                        r(1) = dtr.Item("SupplierID")
                        r(2) = dtr.Item("SupplierCode") & " - " & dtr.Item("SupplierName")
                    Loop
                Else
                    ' With no suppliers there are no rows to match, so the grid keeps only its
                    ' headers; Finally still closes the reader and restores drawing.
                    Exit Try
                End If

                dtr.Close()

                '
                '   Get orders from demand allocation screen 
                '
                If gStockCodeID = 0 Then
                    ' An ID of 0 uses the procedure without a stock code; otherwise the ID is
                    ' passed first, followed by the two dates.
                    strSQL = "QRY_DemandAllocationSupplier " & SQLDate(datWeekStart, False) & ", " & SQLDate(datWeekEnd, False)
                Else
                    ReDim strCriteria(5)
                    strCriteria(0) = "QRY_DemandAllocationSupplierIndStockCode "
                    strCriteria(1) = CStr(gStockCodeID)
                    strCriteria(2) = ", "
                    strCriteria(3) = SQLDate(datWeekStart, False)
                    strCriteria(4) = ", "
                    strCriteria(5) = SQLDate(datWeekEnd, False)
                    strSQL = Join(strCriteria, "")
                End If
                cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                dtr = cmd.ExecuteReader

                If dtr.HasRows Then
                    Do While dtr.Read

                        ' Each result row is matched to its supplier by a linear scan of the data
                        ' rows on the hidden SupplierID column; the first match takes the value
                        ' and the scan stops.
                        For i = 3 To .Rows.Count - 1
                            r = .Rows.Item(i)

                            If r.Item(1) = dtr.Item("SupplierID") Then

                                ' The week's offset from the first week, counted by date so that a range
                                ' running into next year after a 53-week year finds its column.
                                intCol = DateDiff(DateInterval.Day, datWeekStart, GetWeekStartDate(dtr.Item("DateRequired"))) \ 7

                                ' Example: a week start 14 days after datWeekStart gives 14 \ 7 =
                                ' 2, so the demand column is 2 * 3 + 3 = 9.
                                intCol = (intCol * 3) + 3

                                r.Item(intCol) = FormatNumber(NullToZero(r.Item(intCol), 0) + dtr.Item("TotalQuantity"), 0)
                                ' Quantities for the same supplier and week add up, and the
                                ' balance is set to minus the demand; this pass must come before
                                ' the supply pass, which overwrites the balance.
                                r.Item(intCol + 2) = -r.Item(intCol)

                                Exit For
                            End If
                        Next i
                    Loop
                End If
                dtr.Close()

                '
                '   Get amounts from Supply Forecast screen
                '
                If gStockCodeID = 0 Then
                    strSQL = "QRY_SupplyForecastSupplier " & SQLDate(datWeekStart, False) & ", " & SQLDate(datWeekEnd, False)
                Else
                    ReDim strCriteria(5)
                    strCriteria(0) = "QRY_SupplyForecastSupplierIndStockCode "
                    strCriteria(1) = CStr(gStockCodeID)
                    strCriteria(2) = ", "
                    strCriteria(3) = SQLDate(datWeekStart, False)
                    strCriteria(4) = ", "
                    strCriteria(5) = SQLDate(datWeekEnd, False)
                    strSQL = Join(strCriteria, "")
                End If
                cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                dtr = cmd.ExecuteReader

                If dtr.HasRows Then
                    Do While dtr.Read

                        For i = 3 To .Rows.Count - 1
                            r = .Rows.Item(i)

                            If r.Item(1) = dtr.Item("SupplierID") Then

                                ' The week's offset from the first week, counted by date so that a range
                                ' running into next year after a 53-week year finds its column.
                                intCol = DateDiff(DateInterval.Day, datWeekStart, GetWeekStartDate(dtr.Item("AssessmentDate"))) \ 7

                                ' The extra 1 selects the week's supply column, one to the right
                                ' of demand.
                                intCol = (intCol * 3) + 3 + 1

                                r.Item(intCol) = FormatNumber(NullToZero(r.Item(intCol), 0) + dtr.Item("TotalAmount"), 0)
                                ' The balance becomes supply minus demand, with an empty demand
                                ' cell counted as zero; a week with demand but no supply keeps the
                                ' minus value from the demand pass.
                                r.Item(intCol + 1) = FormatNumber(r.Item(intCol) - NullToZero(r.Item(intCol - 1), 0), 0)

                                Exit For
                            End If
                        Next i
                    Loop
                End If
                dtr.Close()

                ' Column 0 becomes the tree column, so the subtotal rows can group by country.
                .Tree.Style = TreeStyleFlags.Simple
                .Tree.Column = 0
                .AllowMerging = CType(12, AllowMergingEnum)
                Dim strStock As String

                ' A grand total row with caption 31 is added for each numeric column only when the
                ' stock combo isn't on its first entry; the per-country subtotals are always
                ' added.
                For i = 3 To .Cols.Count - 1
                    If Me.cboStockCode.SelectedIndex > 0 Then
                        .Subtotal(AggregateEnum.Sum, 0, -1, i, myCaptions.ReadCaption(31))
                    End If
                    .Subtotal(AggregateEnum.Sum, 1, 0, i)
                Next i

                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, CType(2, AutoSizeFlags))
                ' The cursor goes to the hidden SupplierID column.
                .Col = 1
            End With
        Catch ex As SqlClient.SqlException
            ErrLog.WriteToErrLog(ex, "frmViewSupplyvDemand FillGrid step 2 SqlException", eErrorLevel.High, "", False)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewSupplyvDemand FillGrid step 2", eErrorLevel.Medium, "", False)
        Finally
            ' This runs on success, on Exit Try and on error, so the reader is closed and drawing
            ' and the cursor are restored on every path.
            If Not dtr Is Nothing Then
                If Not dtr.IsClosed Then
                    dtr.Close()
                End If
            End If
            Me.flexForecast.Redraw = True
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Only balance columns are styled, found by the caption 89 in header row 2: values of zero or
    ''' more are black and values below zero are red.
    ''' </summary>
    Private Sub flexForecast_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexForecast.CellChanged
        With Me.flexForecast
            If .Rows.Count > 3 Then
                If .GetData(2, e.Col) = myCaptions.ReadCaption(89) Then
                    Dim cs As CellStyle
                    ' Val stops at the first character it can't read, so "-1,234" gives -1 and
                    ' "1,234" gives 1, but the sign stays correct.
                    If Val(.GetData(e.Row, e.Col)) >= 0 Then
                        cs = .Styles("Positive")
                    Else
                        cs = .Styles("Negative")
                    End If
                    .SetCellStyle(e.Row, e.Col, cs)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' For balance columns the cell is drawn as usual and a one-pixel MidnightBlue line is added on
    ''' its right edge, marking the end of each week's three columns.
    ''' </summary>
    Private Sub flexForecast_OwnerDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs) Handles flexForecast.OwnerDrawCell
        With Me.flexForecast
            If .Rows.Count > 1 Then
                If .GetData(2, e.Col) <> myCaptions.ReadCaption(89) Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            e.DrawCell()
            Dim rctLine As Rectangle = e.Bounds
            ' The rectangle is narrowed to its last pixel column inside the cell bounds.
            rctLine.X = rctLine.Right - 1
            rctLine.Width = 1
            e.Graphics.FillRectangle(Brushes.MidnightBlue, rctLine)

        End With

    End Sub

End Class
