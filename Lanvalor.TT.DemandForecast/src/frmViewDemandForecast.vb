' Shows a demand forecast as a grid of quantities per week, grouped by customer, stock code or
' stock code group, over a chosen span of weeks. Load fills two week pickers with 159 "week/year"
' entries, 53 each for last, this and next year, and then checks the customer option. That
' option's change handler fills a select combo from the database. Fill validates the choices,
' turns the chosen weeks into a start and end date, runs one of three stored procedures, and
' places each returned quantity in a row found or created for its keys, in a column worked out
' from its week and year. The pickers and the column arithmetic both assume 53 slots per year, so
' the two must stay in step.
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports System.Data.SqlClient
Imports RentaRio

Public Class frmViewDemandForecast

    Private blnLoading As Boolean

    Private Sub frmViewDemandForecast_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            Call InitialiseModule()

            cboWeekFrom.Items.Clear()
            cboWeekTo.Items.Clear()

            ' Fill every week of last year, this year and next year
            Dim iCtr As Integer
            Dim sWeek As String
            ' Each year gets 53 slots whatever its real week count, so an item's index is (year
            ' offset × 53) + week − 1. The item ID holds iCtr, one above the index; e.g. iCtr 60
            ' gives "7/<this year>".
            For iCtr = 1 To 159
                If iCtr <= 53 Then
                    sWeek = CStr(iCtr) & "/" & CStr(Year(Today) - 1)
                ElseIf iCtr <= 106 Then
                    sWeek = CStr(iCtr - 53) & "/" & CStr(Year(Today))
                Else
                    sWeek = CStr(iCtr - 106) & "/" & CStr(Year(Today) + 1)
                End If
                ' The same item object goes into both combos, so they list identical entries.
                Dim fwi As New FlatComboBoxItem(sWeek, "", "", "", iCtr)
                cboWeekFrom.Items.Add(fwi)
                cboWeekTo.Items.Add(fwi)
            Next

            ' Points the from-week at this year's current week: week 10 gives 9 + 53 = index 62,
            ' item "10/<this year>".
            cboWeekFrom.SelectedIndex = GetWeekNo(Today) - 1 + 53
            ' Defaults to a 51-week span: from-index 62 gives to-index 112, item "7/<next year>".
            ' The largest from-index, 105 for week 53, gives 155, still inside the 159 items.
            cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex + 50

            FormatGrid(flexDemand, True, False, True)
            flexDemand.AllowEditing = False

            ' Checking this raises rad_CheckedChanged, which loads the select combo; ValidateData
            ' refuses to fill while that combo is hidden.
            radCustomer.Checked = True


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDemandForecast_Load", eErrorLevel.HighLevelError, "", False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Close this screen
        Me.Close()
    End Sub

    ''' <summary>
    ''' A switch raises this once for the radio being cleared and once for the one being checked.
    ''' Each run reads whichever radio is checked now, so both runs load the same list.
    ''' </summary>
    Private Sub rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            radCustomer.CheckedChanged, radStockCode.CheckedChanged, radStockGroup.CheckedChanged
        ' Fill the select combo with the appropriate data
        Dim drSelect As SqlDataReader = Nothing

        ' Set the combo's position whilst the select data is being read
        Dim sSQL As String
        ' The combo is moved level with the checked radio so it sits beside its option.
        If radCustomer.Checked Then
            cboSelect.Visible = True
            cboSelect.Top = radCustomer.Top
            sSQL = "SELECT CustomerID, CustomerName FROM PM_Customer WHERE (RecordStatus < 201 AND Hide = 0) ORDER BY CustomerName"
        ElseIf radStockCode.Checked Then
            cboSelect.Visible = True
            cboSelect.Top = radStockCode.Top
            sSQL = "SELECT StockCodeID, StockCode + N' - ' + Description As StockText FROM PM_StockCode WHERE (RecordStatus < 201 AND StockTypeID = 1 AND Hide = 0) ORDER BY Description"
        ElseIf radStockGroup.Checked Then
            cboSelect.Visible = True
            cboSelect.Top = radStockGroup.Top
            ' Stock groups have no ID column, hence a single-column query.
            sSQL = "SELECT DISTINCT StockCodeGroup FROM PM_StockCode WHERE (RecordStatus < 201 AND StockTypeID = 1 AND Hide = 0 AND StockCodeGroup IS NOT NULL) ORDER BY StockCodeGroup"
        Else        ' Should never happen
            cboSelect.Visible = False
            Exit Sub
        End If

        Try

            Dim cmdSelect As New SqlCommand(sSQL, PMdb.cnn)
            drSelect = cmdSelect.ExecuteReader

            With cboSelect
                .BeginUpdate()
                ' NB - Note that we don't sort this data because it is coming from the database in the required order (CustomerName / Description)

                .Items.Clear()
                ' Add 'blank' entry at top
                Dim fci As New FlatComboBoxItem(myCaptions.ReadCaption(31), "", "", "", 0)
                ' The blank first entry has ID 0 and means "all"; btnFill_Click treats index 0 as
                ' no filter.
                .Items.Add(fci)

                ' Add records
                Do While drSelect.Read()
                    ' Two-column results take the text from column 1 and the ID from column 0. The
                    ' single-column group result keeps the name as text with ID 0, so the name
                    ' itself is later used for matching.
                    If drSelect.FieldCount > 1 Then
                        fci = New FlatComboBoxItem(drSelect.Item(1), "", "", "", drSelect.Item(0))
                    Else
                        fci = New FlatComboBoxItem(drSelect.Item(0), "", "", "", 0)
                    End If
                    .Items.Add(fci)
                Loop

                .SelectedIndex = 0
                .EndUpdate()
            End With
            drSelect.Close()

        Catch SqlExcp As SqlException
            ErrLog.WriteToErrLog(SqlExcp, "frmViewDemandForecast FillSelectCombo SqlException", eErrorLevel.MediumLevelError, "", False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmViewDemandForecast FillSelectCombo", eErrorLevel.MediumLevelError, "", False)

        Finally
            ' Closes the reader even when reading fails midway, so the shared PMdb.cnn connection
            ' can run the next command.
            If Not drSelect Is Nothing Then
                If Not drSelect.IsClosed Then
                    drSelect.Close()
                End If
            End If
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two stages: first derive the dates, query and field layout, then build the grid. A
    ''' failure in the first stage is logged and leaves the grid empty.
    ''' </summary>
    Private Sub btnFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFill.Click
        ' Populate the grid
        If Not ValidateData() Then Exit Sub

        ' Clear the existing grid
        flexDemand.Rows.Count = 0

        ' Set the variables
        Dim scbi As FlatComboBoxItem = Nothing
        Dim colField As New Collection
        Dim iCount As Integer
        Dim iWeekStart As Integer
        Dim iYearStart As Integer
        Dim iYearEnd As Integer
        Dim sSQL As String
        Dim sStockLine As String


        Try
            ' Calculate number of weeks in period
            iCount = cboWeekTo.SelectedIndex - cboWeekFrom.SelectedIndex + 1

            ' Find start and finish dates
            iWeekStart = CInt(Strings.Left(cboWeekFrom.Text, InStr(cboWeekFrom.Text, "/") - 1))
            ' The year is the last four characters of the "week/year" text.
            iYearStart = CInt(Strings.Right(cboWeekFrom.Text, 4))
            Dim dtmStart As Date = GetWeekStart(iWeekStart, iYearStart)

            Dim iWeekEnd As Integer = CInt(Strings.Left(cboWeekTo.Text, InStr(cboWeekTo.Text, "/") - 1))
            iYearEnd = CInt(Strings.Right(cboWeekTo.Text, 4))
            Dim dtmEnd As Date = GetWeekStart(iWeekEnd, iYearEnd)

            ' Add 6 days, 23 hours and 59 minutes
            dtmEnd = DateAdd(DateInterval.Day, 6, dtmEnd) & " 23:59:59"

            ' scbi stays Nothing for the blank entry and is read only when SelectedIndex > 0.
            If cboSelect.SelectedIndex > 0 Then
                scbi = cboSelect.SelectedItem
            End If

            If radCustomer.Checked Then
                ' Customers
                sSQL = "QRY_DemandForecastByCustomer " & SQLDate(dtmStart, False) & ", " & SQLDate(dtmEnd, True)
                ' Tab-separated captions for the second header row; AddItem splits them into
                ' columns 0 to 3.
                sStockLine = "CustomerID" & vbTab & myCaptions.ReadDBCaption("CustomerName") & vbTab & _
                    "StockCodeID" & vbTab & myCaptions.ReadDBCaption("StockCode")

                ' colField is 1-based: items 1 to 4 feed grid columns 0 to 3, and item 5 is a
                ' second field the filter may match. For customers, a record also passes when its
                ' ParentCustomerID equals the chosen customer.
                colField.Add("CustomerID")
                colField.Add("CustomerName")
                colField.Add("StockCodeID")
                colField.Add("Description")
                colField.Add("ParentCustomerID")

            ElseIf radStockCode.Checked Then
                ' Stockcodes
                sSQL = "QRY_DemandForecastByStockCode " & SQLDate(dtmStart, False) & ", " & SQLDate(dtmEnd, True)
                sStockLine = "StockCodeID" & vbTab & _
                    myCaptions.ReadDBCaption("StockCode") & vbTab & _
                    "CustomerID" & vbTab & _
                    myCaptions.ReadDBCaption("CustomerName")

                colField.Add("StockCodeID")
                colField.Add("Description")
                colField.Add("CustomerID")
                colField.Add("CustomerName")
                ' Item 5 repeats item 1 here, so the filter's second test matches the same field
                ' again.
                colField.Add("StockCodeID")

            ElseIf radStockGroup.Checked Then
                ' Stockcode Groups
                sSQL = "QRY_DemandForecastByStockGroup " & SQLDate(dtmStart, False) & ", " & SQLDate(dtmEnd, True)
                sStockLine = "StockCodeGroup" & vbTab & _
                    myCaptions.ReadDBCaption("StockCodeGroup") & vbTab & _
                    "StockCodeID" & vbTab & _
                    myCaptions.ReadDBCaption("StockCode")

                ' The group name fills both key column 0 and the visible column 1.
                colField.Add("StockCodeGroup")
                colField.Add("StockCodeGroup")
                colField.Add("StockCodeID")
                colField.Add("Description")
                colField.Add("StockCodeGroup")
            Else
                Exit Sub
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandForecast FillDemandGrid step 1", eErrorLevel.MediumLevelError, "", False)
            Exit Sub

        End Try


        ' Fill the data into the grid
        Dim drSelect As SqlDataReader = Nothing

        Try
            Hourglass(True)

            With flexDemand
                .Redraw = False
                .Clear()
                .Rows.Count = 0

                ' Set the number of columns
                .Cols.Count = iCount + 4    ' There are 4 columns other than the weeks

                .Cols(0).Visible = False    ' Customer ID (or stockcode ID for stockcode query)
                .Cols(2).Visible = False    ' Stockcode ID (not needed)

                ' Define fixed columns (for newly enclosed columns)
                .Cols.Frozen = 4

                ' Put the titles in
                Dim rFirstHeader As C1.Win.C1FlexGrid.Row = .Rows.Add
                rFirstHeader.Item(3) = myCaptions.ReadCaption(59)
                Dim rSecondHeader As C1.Win.C1FlexGrid.Row = .AddItem(sStockLine)

                Dim iCol As Integer
                ' For each week, add the week number, year and week start to the grid
                For iCol = 0 To iCount - 1
                    ' Mirrors the pickers' 53-slot layout: start 50/Y with iCol 5 gives 55, which
                    ' becomes week 2 of Y+1. A value past 106 is reached only when the span runs
                    ' from last year to next year, so iYearEnd is the right year.
                    Dim iWeek As Integer = iWeekStart + iCol
                    Dim iYear As Integer
                    If iWeek <= 53 Then
                        iYear = iYearStart
                    ElseIf iWeek <= 106 Then
                        iWeek = iWeek - 53
                        iYear = iYearStart + 1
                    Else
                        iWeek = iWeek - 106
                        iYear = iYearEnd
                    End If
                    Dim dWeekStart As Date = GetWeekStart(iWeek, iYear)
                    rFirstHeader.Item(iCol + 4) = iWeek
                    rSecondHeader.Item(iCol + 4) = dWeekStart
                    ' A week for which GetWeekStart returns the default Date keeps its slot but is
                    ' hidden, so later column arithmetic stays aligned.
                    If dWeekStart = CDate(Nothing) Then
                        .Cols(iCol + 4).Visible = False
                    End If
                Next

                .Rows.Fixed = 2 ' Freeze the headers

                ' Run the datareader and put the data into the grid
                Dim cmdSelect As New SqlCommand(sSQL, PMdb.cnn)
                drSelect = cmdSelect.ExecuteReader

                If drSelect.HasRows Then
                    Dim rRow As C1.Win.C1FlexGrid.Row

                    Do While drSelect.Read()
                        ' Create a new row each time, searching for a partially matching row first
                        rRow = Nothing

                        ' With a specific entry chosen, a record is skipped unless field 1 or,
                        ' failing that, a non-null field 5 equals the choice.
                        If cboSelect.SelectedIndex > 0 Then ' A specific item is specified, so we only want to see that one - skip the record if not
                            Dim oSelected As Object
                            If radStockGroup.Checked Then
                                ' The ID is really the Text in the case of stockcode group
                                oSelected = scbi.Text
                            Else
                                oSelected = scbi.ID
                            End If
                            If ConvString(drSelect.Item(colField(1))) <> oSelected Then
                                If IsNull(drSelect.Item(colField(5))) Then Continue Do
                                If drSelect.Item(colField(5)) <> oSelected Then Continue Do
                            End If
                        End If

                        ' Searches data rows from 2, below the two header rows, for one with the
                        ' same key in column 0 and value in column 2. This lets repeated records
                        ' for the same pair add into one row.
                        If .Rows.Count > 2 Then
                            For intRow As Integer = 2 To .Rows.Count - 1
                                ' Compare the customer / stockcode ID and description of the record just returned
                                If ConvString(.GetData(intRow, 0)) = ConvString(drSelect.Item(colField(1))) _
                                        And .GetData(intRow, 2) = drSelect.Item(colField(3)) Then
                                    rRow = .Rows(intRow)
                                    Exit For
                                End If
                            Next
                        End If

                        If rRow Is Nothing Then
                            rRow = .Rows.Add
                            ' A new row copies fields 1 to 4 into columns 0 to 3.
                            For iField As Integer = 0 To 3  ' There are 4 fields before the week columns start
                                rRow.Item(iField) = drSelect.Item(colField(iField + 1))
                            Next
                        End If

                        Dim iCol1 As Integer
                        ' Uses 53 slots per year, as the headers do. Same year: start week 50,
                        ' record week 52 gives column 6. Next year: week 2 gives 2 + 53 − 50 + 4 =
                        ' 9, the column the header loop gave 2/Y+1.
                        If drSelect.Item("YearRequired") = iYearStart Then
                            iCol1 = (drSelect.Item("WeekRequired") - iWeekStart) + 4
                        Else
                            iCol1 = drSelect.Item("WeekRequired") + (53 * (drSelect.Item("YearRequired") - iYearStart) - iWeekStart) + 4
                        End If

                        ' Records beyond the last week column are dropped rather than raising an
                        ' index error.
                        If iCol1 < .Cols.Count Then ' There may be a problem during changeover weeks - just stop it screwing up the screen
                            ' Quantities for the same row and week accumulate, with an empty cell
                            ' counted as zero. The sum is stored rounded to two decimals.
                            rRow.Item(iCol1) = FormatNumber(NullToZero(rRow.Item(iCol1), CSng(0)) + drSelect.Item("TotalQuantity"), 2)
                        End If
                    Loop
                End If

                ' Totals are built only when data rows exist beyond the two header rows.
                If .Rows.Count > 2 Then
                    ' Outline the tree & add the totals
                    .Tree.Style = C1.Win.C1FlexGrid.TreeStyleFlags.Simple
                    .Tree.Column = 1    ' Needed for each user that opens the grid

                    ' Also add totals across the page so that all columns are shown
                    Dim dblTotal As Double = 0
                    For iCtr As Integer = 0 To iCount - 1
                        ' Level 0 with group column −1 adds a grand total row, which the next line
                        ' reads from row 2, just below the fixed headers, to build the all-weeks
                        ' total. The level 1 call, grouped on column 1, adds subtotal rows per
                        ' customer, stock code or group for the tree to outline.
                        .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 0, -1, iCtr + 4, myCaptions.ReadCaption(31))
                        dblTotal += .GetData(2, iCtr + 4)
                        .Subtotal(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, 1, iCtr + 4)
                    Next
                    ' The all-weeks total goes in column 3 of the grand total row, rounded to
                    ' whole units.
                    .SetData(2, 3, FormatNumber(dblTotal, 0))

                End If

                ' AutoSize the columns
                .AutoSizeCols(0, 1, .Rows.Count - 1, .Cols.Count - 1, 2, C1.Win.C1FlexGrid.AutoSizeFlags.IgnoreHidden)

            End With

            drSelect.Close()

        Catch SqlExcp As SqlException
            ErrLog.WriteToErrLog(SqlExcp, "frmDemandForecast FillDemandGrid step 2 SqlException", eErrorLevel.HighLevelError, "", False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmDemandForecast FillDemandGrid step 2", eErrorLevel.MediumLevelError, "", False)

        Finally
            If Not drSelect Is Nothing Then
                If Not drSelect.IsClosed Then
                    drSelect.Close()
                End If
            End If
            ' Redraw is restored here so a failed fill does not leave the grid frozen.
            flexDemand.Redraw = True
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when both weeks and a select entry are chosen and a select list is
    ''' showing. Otherwise it shows a message and focuses the control at fault.
    ''' </summary>
    Private Function ValidateData() As Boolean
        ' Check the necessary data has been entered
        ValidateData = False

        If cboWeekFrom.SelectedIndex = -1 Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboWeekFrom.Focus()

        ElseIf cboWeekTo.SelectedIndex = -1 Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            cboWeekTo.Focus()

        Else
            ' A reversed range is collapsed to the single from-week instead of being rejected.
            If cboWeekFrom.SelectedIndex > cboWeekTo.SelectedIndex Then
                ' Make the 'from' and 'to' weeks the same - easier than giving a warning!
                cboWeekTo.SelectedIndex = cboWeekFrom.SelectedIndex
            End If

            ' cboSelect is hidden only when no option is checked.
            If Not cboSelect.Visible Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0024"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                radCustomer.Focus()

            ElseIf cboSelect.SelectedIndex = -1 Then
                MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                cboSelect.Focus()
            Else
                ValidateData = True

            End If
        End If


    End Function

End Class
