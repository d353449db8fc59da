' Lets a user load a supplier's weekly demand for one stock code or a stock code group into
' flexVariety, tick weeks that still need area, list the supplier's fields that can take the whole
' remaining area, tick one field and save allocation records for it. FillVarietyGrid rebuilds the
' per-user temp tables TEMP_Selected and TEMP_SupplierDemandGC. FillFieldGrid and btnSave_Click
' then read those tables and the grid's Select, TotalArea and AllocatedArea columns, so a variety
' fill must come before either of them. The form-level fields SupplierID, blnTransplanted and
' sDateCol are set during that fill and are reused by the later steps. Selecting a variety row or
' a field row opens floating panels with existing allocations or cropping history, and deleting an
' allocation soft-deletes it and reloads the variety grid.
#Region " Imports "

Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.LocalizationFunctions
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

#End Region

''' <summary>
''' This form for matching selected demand to actual fields, with drill down details
''' </summary>
''' <remarks></remarks>
Public Class frmFieldAllocation

    '****************************************
    'Form Display
    '****************************************

    Dim iDisableCols As Integer
    ''' <summary>
    ''' Supplier used by every query after a variety fill. It is copied from cboSupplier only in
    ''' FillVarietyGrid, so it stays the supplier of the last fill until the grid is refilled.
    ''' </summary>
    Dim SupplierID As Integer = 0
    ''' <summary>
    ''' Looked up from PM_StockCode on each fill. It chooses the planting or drilling program query
    ''' and decides whether demand rows are matched by PlantDate/PlantWeek or by
    ''' DrillDate/DrillWeek.
    ''' </summary>
    Dim blnTransplanted As Boolean = False
    ''' <summary>
    ''' Name of the week date column in flexVariety. FillVarietyGrid sets it to whichever of
    ''' PlantDate or DrillDate the program query returns. The allocated-area matching and
    ''' FillCurrentAllocation both read the row's week start from this column.
    ''' </summary>
    Dim sDateCol As String = "PlantDate"
    Dim dateDrill As Date
    Dim dateHarvest As Date
    ''' <summary>
    ''' Sum of the unallocated area over the selected variety rows, built by FillFieldGrid and used
    ''' there to hide fields that cannot hold all of it.
    ''' </summary>
    Dim sngAreaRequired As Single = 0
    ''' <summary>
    ''' Raised while FillVarietyGrid rebuilds flexVariety so that selection-change events fired by
    ''' the rebuild do not run FillCurrentAllocation against a half-built grid.
    ''' </summary>
    Dim blnFillingGrid As Boolean = False

    Private Sub frmFieldAllocation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Hourglass(True)

            InitialiseModule()

            'Initialise controls
            dtpFrom.Value = DateSerial(DateTime.Today.Year, 1, 1)
            dtpTo.Value = DateSerial(DateTime.Today.Year, 12, 31)

            With flexVariety
                FormatGrid(flexVariety, False, False, True)

                'Add Styles here. This code prevents problems caused when these styles are not defined on the
                'grid and calculated columns try to use them.

                Dim cs As C1.Win.C1FlexGrid.CellStyle

                ' These styles are applied by name to AllocatedArea cells in FillVarietyGrid: red
                ' when nothing is allocated, amber when part is allocated, green when the week is
                ' fully allocated.
                cs = .Styles.Add("TotalRed", .Styles.Normal)
                cs.BackColor = QAScoreColour(SystemFunctions.eQAScore.Poor)

                cs = .Styles.Add("TotalAmber", .Styles.Normal)
                cs.BackColor = QAScoreColour(SystemFunctions.eQAScore.Good)

                cs = .Styles.Add("TotalGreen", .Styles.Normal)
                cs.BackColor = QAScoreColour(SystemFunctions.eQAScore.Excellent)

            End With

            FillSupplierCombo(cboSupplier, False, 1)

            ' The AvailableArea cells in FillFieldGrid use these styles: red when no area is free,
            ' green when the whole field is free, amber otherwise.
            FormatGrid(flexFields, blnScreenEdit, False, True)

            With flexFields
                'Add Styles here. This code prevents problems caused when these styles are not defined on the
                'grid and calculated columns try to use them.
                Dim cs As C1.Win.C1FlexGrid.CellStyle
                cs = .Styles.Add("AreaGreen", .Styles.Normal)
                cs.BackColor = QAScoreColour(SystemFunctions.eQAScore.Excellent)

                cs = .Styles.Add("AreaAmber", .Styles.Normal)
                cs.BackColor = QAScoreColour(SystemFunctions.eQAScore.Good)

                cs = .Styles.Add("AreaRed", .Styles.Normal)
                cs.BackColor = QAScoreColour(SystemFunctions.eQAScore.Poor)

            End With

            ' The history and current-allocation panels start collapsed. They are made visible
            ' only by the selection handlers once they have data to show.
            FormatGrid(flexHistory, False, False, True)
            grpeHistory.Expanded = False
            FormatGrid(flexCurrent, False, False, True)
            grpeAllocation.Expanded = False

            For Each tabPage As TabPage In tbcFieldAllocation.TabPages
                tabPage.BackColor = SystemColors.Control
            Next

            ' If this changes the check state, rad_CheckedChanged runs and fills cboStockCode with
            ' individual stock codes.
            radStockCode.Checked = True

            ' Saving is tied to the add permission flag rather than to the edit flag used for the
            ' field grid.
            btnSave.Enabled = blnScreenAdd

        Catch Exp As Exception
            ' Errors are logged and not rethrown, so the form still opens with whatever was
            ' initialised before the failure.
            ErrLog.WriteToErrLog(Exp, "frmFieldAllocation_Load", eErrorLevel.High, "", False)
        Finally
            Hourglass(False)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    '****************************************
    'Fill Variety Selection Grid
    '****************************************

    Private Function ValidateData() As Boolean

        ' The returned flag is True only when both a supplier and a stock code or group are
        ' chosen. FillVarietyGrid treats False as a reason to stop.
        Dim blnError As Boolean = False

        ' An inverted range is corrected rather than rejected. For example, From 10 March and To 1
        ' March becomes To 17 March.
        If dtpFrom.Value > dtpTo.Value Then
            dtpTo.Value = dtpFrom.Value.AddDays(7)
        End If

        ' Both missing-selection cases show the same caption and move focus to the empty combo.
        If cboSupplier.SelectedIndex = -1 Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cboSupplier.Focus()
        ElseIf cboStockCode.SelectedIndex = -1 Then
            MessageBox.Show(myCaptions.ReadCaption("MSG_0022"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cboStockCode.Focus()
        Else
            blnError = True
        End If

        Return blnError
    End Function

    Private Sub btnFill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFill.Click
        FillVarietyGrid()
    End Sub

    ''' <summary>
    ''' Works in two stages. Stage one rewrites this user's TEMP_Selected rows and runs
    ''' APP_TEMP_SupplierDemandGC to build the demand temp table. Stage two loads the planting or
    ''' drilling program into flexVariety and then adds an AllocatedArea column from existing field
    ''' allocations.
    ''' </summary>
    Private Sub FillVarietyGrid()

        If Not ValidateData() Then Exit Sub
        blnFillingGrid = True

        'Delete all records from the temp selection table for the current user
        'and add in the required stockcode
        Dim datFrom As Date
        Dim datTo As Date
        Try
            ' Both grids are emptied first so a field list or selection from earlier criteria
            ' cannot be saved against the new demand.
            flexVariety.Rows.Count = 0
            flexFields.Rows.Count = 0

            gSupplierID = cboSupplier.ID
            datFrom = dtpFrom.Value
            datTo = EndOfDate(dtpTo.Value)

            Dim sSQL As String
            Dim command As SqlCommand

            ' Only this user's rows are removed, because TEMP_Selected is shared and keyed by
            ' UserID.
            sSQL = "DELETE FROM TEMP_Selected WHERE (UserID = " & gUserID & ")"
            command = New SqlCommand(sSQL, PMdb.cnn)
            command.ExecuteNonQuery()

            ' In single-code mode one row is inserted for the chosen code. In group mode every
            ' stock code of the group with StockTypeID 1 is inserted, with the group name as
            ' SelectedText.
            If radStockCode.Checked = True Then

                gStockCodeID = cboStockCode.ID
                blnTransplanted = PMdb.DLookup("Transplanted", "PM_StockCode", "StockCodeID=" & gStockCodeID)

                sSQL = "INSERT INTO TEMP_Selected (SelectedID, UserID) SELECT " & gStockCodeID & ", " & gUserID
                command = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                command.ExecuteNonQuery()

            Else

                ' Zero marks that no single stock code is current while a group is selected.
                gStockCodeID = 0
                ' In group mode the Transplanted value comes from a lookup on the group name, so
                ' the whole group is loaded as planted or as drilled according to that one value.
                ' Quotes are doubled to keep the literal intact.
                blnTransplanted = PMdb.DLookup("Transplanted", "PM_StockCode", "StockCodeGroup=N'" & Replace(cboStockCode.Text, "'", "''") & "'")

                sSQL = "INSERT INTO TEMP_Selected (SelectedID, SelectedText, UserID) " & _
                    "SELECT StockCodeID, StockCodeGroup, @UserID AS UserID FROM VW_StockCode " & _
                    "WHERE (StockCodeGroup = @StockCodeGroup) AND (StockTypeID = 1)"
                command = New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                command.Parameters.AddWithValue("@UserID", gUserID)
                command.Parameters.AddWithValue("@StockCodeGroup", cboStockCode.Text)
                command.ExecuteNonQuery()

            End If

            'Get the total area allocated to each variety
            SupplierID = cboSupplier.ID

            command = New SqlCommand
            With command
                .CommandType = CommandType.StoredProcedure
                .Connection = PMdb.cnn
                ' The timeout is raised to at least 60 seconds and is never lowered.
                If .CommandTimeout < 60 Then .CommandTimeout = 60
                .CommandText = "APP_TEMP_SupplierDemandGC"
                .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
                .Parameters.Add(New SqlClient.SqlParameter("@SupplierID", SupplierID))
                .Parameters.Add(New SqlClient.SqlParameter("@DateFrom", datFrom))
                ' The demand temp table is built for a range one year longer than the one
                ' displayed. For a To date of 31 December, it runs to 31 December of the next
                ' year, while the program queries below use the unextended date.
                .Parameters.Add(New SqlClient.SqlParameter("@DateTo", datTo.AddYears(1)))
                .ExecuteNonQuery()
            End With


            'Get a datareader on variety demand
        Catch Exp As Exception
            ' A failure in stage one ends the fill with both grids empty.
            ErrLog.WriteToErrLog(Exp, "frmFieldAllocation FillVarietyGrid step 1", eErrorLevel.High, "", False)
            Exit Sub
        End Try

        Dim sdr As SqlDataReader = Nothing

        Try
            Hourglass(True)

            'Load up the grid and add the data
            With flexVariety
                .Redraw = False
                .Clear()
                .Rows.Count = 0

                Dim command As SqlCommand = New SqlCommand
                With command
                    .Connection = PMdb.cnn
                    .CommandType = CommandType.StoredProcedure

                    ' Transplanted crops are listed by planting date and drilled crops by drilling
                    ' date. The returned date column later sets sDateCol.
                    If blnTransplanted Then
                        .CommandText = "QRY_SupplierProgram_Planting"
                    Else
                        .CommandText = "QRY_SupplierProgram_Drilling"
                    End If

                    .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateFrom", datFrom))
                    .Parameters.Add(New SqlClient.SqlParameter("@DateTo", datTo))
                End With

                sdr = command.ExecuteReader

                Dim col As C1.Win.C1FlexGrid.Column
                Dim row As C1.Win.C1FlexGrid.Row
                Dim colCount As Integer

                'Add the header row. Also set column data types here for all selected times of data
                .Cols.Count = sdr.FieldCount
                row = .Rows.Add

                For colCount = 0 To sdr.FieldCount - 1
                    row.Item(colCount) = myCaptions.ReadDBCaption(sdr.GetName(colCount))
                    .Cols(colCount).Name = sdr.GetName(colCount)

                    Select Case .Cols(colCount).Name
                        ' The ID columns are left untouched because matching,
                        ' FillCurrentAllocation and saving read them by name.
                        Case "StockCodeID", "VarietyID"    'ignore these columns  
                        Case "SupplierName", "TotalTrays", "TotalCost", "TotalMetres", "DeliveryDate"
                            .Cols(colCount).Visible = False
                        Case "StockCode"
                            ' The StockCode column only varies in group mode, so it is shown only
                            ' then.
                            .Cols(colCount).Visible = radStockGroup.Checked
                        Case "PlantDate", "DrillDate", "HarvestDate"
                            .Cols(colCount).DataType = GetType(Date)
                            ' If both PlantDate and DrillDate were returned, the later one in
                            ' column order would win.
                            If .Cols(colCount).Name = "PlantDate" _
                            Or .Cols(colCount).Name = "DrillDate" Then
                                'Keep hold of the name of the date column (drill or plant)
                                sDateCol = .Cols(colCount).Name
                            End If
                        Case "TotalArea"
                            .Cols(colCount).DataType = GetType(Single)
                            .Cols(colCount).Format = NumberFormat(4)
                        Case "TotalPlants", "PlantMetres"
                            .Cols(colCount).DataType = GetType(Integer)
                            .Cols(colCount).Format = NumberFormat(0)
                    End Select

                Next

                'Add the select flag and set as the leftmost column
                col = .Cols.Insert(0)
                row.Item(0) = myCaptions.ReadCaption("141")    'Select
                col.Name = "Select"

                col.DataType = GetType(System.Boolean)

                'Fix the header row
                .Rows.Fixed = 1

                ' Each data row starts unselected. Values are written by field name into the
                ' shifted columns.
                If sdr.HasRows Then
                    'Fill the rest of the grid
                    While sdr.Read
                        row = .Rows.Add
                        row("Select") = False
                        For colCount = 0 To sdr.FieldCount - 1
                            row(sdr.GetName(colCount)) = sdr.Item(colCount)
                        Next
                    End While
                End If

                'closedown the datareader and the grid update
                sdr.Close()

                ' The rename happens after filling, so the column keeps the values loaded as
                ' DeliveryDate but is addressed as DrillDate from here on. It stays hidden, as set
                ' in the header loop.
                If blnTransplanted Then
                    .Cols.Item("DeliveryDate").Name = "DrillDate"
                End If

                ' Allocation totals are only worked out when there is at least one data row below
                ' the header.
                If .Rows.Count > .Rows.Fixed Then


                    'Now add a column to show the area remaining for a variety
                    col = .Cols.Insert(.Cols.Item("TotalArea").Index + 1)
                    col.Name = "AllocatedArea"
                    .Item(0, col.Index) = myCaptions.ReadDBCaption(col.Name)

                    col.DataType = GetType(Single)
                    col.Format = NumberFormat(4)

                    'Get the drill and area data for each variety
                    Dim command2 As SqlCommand = New SqlCommand
                    With command2
                        .Connection = PMdb.cnn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "QRY_SupplierFieldAllocation"
                        .Parameters.AddWithValue("@SupplierID", SupplierID)
                        .Parameters.AddWithValue("@UserID", gUserID)
                        .Parameters.AddWithValue("@DateFrom", datFrom)
                        .Parameters.AddWithValue("@DateTo", datTo)
                    End With

                    'Get the total area allocated to each variety
                    sdr = command2.ExecuteReader
                    If sdr.HasRows Then
                        While sdr.Read
                            'Find the matching row
                            For Each row In .Rows
                                If row.Index > 0 Then
                                    If row.Item("VarietyID") = sdr.Item("VarietyID") Then
                                        If (row.Item(sDateCol) <= sdr.Item("PlantDate")) _
                                           And (DateAdd(DateInterval.Day, 6, row.Item(sDateCol)) >= sdr.Item("PlantDate")) Then
                                            'This week has been allocated. Get current total and add area to it
                                            row.Item("AllocatedArea") = NullToZero(row.Item("AllocatedArea"), 0) + sdr.Item("TotalArea")
                                        End If
                                    End If
                                End If
                            Next
                        End While
                    End If

                    ' Rows with no matching record get 0 so the comparisons below have a number.
                    For Each row In .Rows
                        If row.Index > 0 Then
                            If Not IsNumeric(row.Item("AllocatedArea")) Then
                                row.Item("AllocatedArea") = 0
                            End If
                            ' The 0.0001 tolerance absorbs Single rounding. With TotalArea 2.5, an
                            ' allocated 2.49995 shows green, 1.0 shows amber and 0 shows red.
                            ' flexVariety_Click uses the same tolerance to refuse selecting green
                            ' rows.
                            If row.Item("AllocatedArea") + 0.0001 >= row.Item("TotalArea") Then
                                .SetCellStyle(row.Index, .Cols.Item("AllocatedArea").Index, "TotalGreen")
                            ElseIf row.Item("AllocatedArea") > 0 Then
                                .SetCellStyle(row.Index, .Cols.Item("AllocatedArea").Index, "TotalAmber")
                            Else
                                .SetCellStyle(row.Index, .Cols.Item("AllocatedArea").Index, "TotalRed")
                            End If
                        End If
                    Next

                End If

                .AutoSizeCols()

            End With

            ' The reader is closed here and again, if still open, in Finally, so an exception
            ' part-way through does not leave it open on the shared connection.
            If Not sdr.IsClosed Then sdr.Close()

        Catch sqlErr As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlErr, "frmFieldAllocation FillVarietyGrid step 2 SqlException", eErrorLevel.Medium, "", False)
        Catch Exp As Exception
            ErrLog.WriteToErrLog(Exp, "frmFieldAllocation FillVarietyGrid step 2", eErrorLevel.High, "", False)
        Finally
            If Not sdr Is Nothing Then
                If Not sdr.IsClosed Then sdr.Close()
            End If
            flexVariety.Redraw = True
            Hourglass(False)
        End Try

        ' The flag is cleared only after the rebuild, so selection changes from now on load the
        ' current-allocation panel.
        blnFillingGrid = False
    End Sub

    ''' <summary>
    ''' Works out how much area the selected weeks still need and the earliest drill to latest
    ''' harvest window they span. It then lists the supplier's fields for that window from
    ''' QRY_SupplierFieldCropAreas, keeping only fields whose free area covers the whole
    ''' requirement.
    ''' </summary>
    Private Sub FillFieldGrid()

        flexFields.Rows.Count = 0
        Hourglass(True)

        'First get the total area of demand selected for allocation and the required dates
        Dim datFrom As Date
        Dim datTo As Date
        Dim datDrill As Date
        Dim datHarvest As Date

        Try
            ' Cleared first so a failed or empty selection leaves no stale requirement or label
            ' from an earlier run.
            sngAreaRequired = 0
            lblRequired.Text = ""

            'Get the grid selection into a datatable
            Dim strSQL As String = "SELECT TEMP_SupplierDemandGC.* FROM TEMP_SupplierDemandGC " & _
                "INNER JOIN TEMP_Selected ON TEMP_SupplierDemandGC.UserID = TEMP_Selected.UserID " & _
                "AND TEMP_SupplierDemandGC.StockCodeID = TEMP_Selected.SelectedID " & _
                "WHERE (TEMP_SupplierDemandGC.SupplierID = @SupplierID) AND (TEMP_Selected.UserID = @UserID)"

            Dim command As New SqlCommand(strSQL, PMdb.cnn)
            command.Parameters.AddWithValue("@UserID", gUserID)
            command.Parameters.AddWithValue("@SupplierID", SupplierID)

            'Fill the table
            Dim tblDemands As DataTable = SystemFunctions.OpenDataTable(command)

            'Loop through the grid checking for any drill dates that occur within the selected week
            For Each row As C1.Win.C1FlexGrid.Row In flexVariety.Rows
                If row.Index > 0 Then
                    If row.Item("Select") = True Then
                        'This one is selected for allocation, so get the area
                        sngAreaRequired += (row.Item("TotalArea") - row.Item("AllocatedArea"))

                        'Now find ALL matching data in the table
                        Dim aRows() As DataRow
                        ' An exact date match is tried first. If none is found, rows are matched
                        ' on week number from GetWeekNo.
                        If blnTransplanted Then
                            aRows = tblDemands.Select("PlantDate=" & DBDate(row.Item("PlantDate")))
                            If aRows.Length = 0 Then
                                aRows = tblDemands.Select("PlantWeek=" & GetWeekNo(row.Item("PlantDate")))
                            End If
                        Else
                            datDrill = row.Item("DrillDate")
                            aRows = tblDemands.Select("DrillDate=" & DBDate(row.Item("DrillDate")))
                            If aRows.Length = 0 Then
                                aRows = tblDemands.Select("DrillWeek=" & GetWeekNo(row.Item("DrillDate")))
                            End If
                        End If

                        'Work out the start and end date for this selection

                        If aRows.Length > 0 Then
                            Dim rowSel As DataRow = aRows(0)
                            datDrill = rowSel.Item("DrillDate")
                            datHarvest = rowSel.Item("HarvestDate")
                            For Each r As DataRow In aRows
                                If GetWeekStartDate(r.Item("DrillDate")) = GetWeekStartDate(datDrill) Then
                                    datHarvest = r.Item("HarvestDate")
                                Else
                                    Exit For
                                End If
                            Next
                        End If

                        ' A Date left at Nothing means not yet set. datFrom becomes the earliest
                        ' drill date and datTo the latest harvest date across all ticked rows.
                        If datFrom = Nothing Then
                            datFrom = datDrill
                        ElseIf datDrill <> Nothing Then
                            If datDrill < datFrom Then
                                datFrom = datDrill
                            End If
                        End If

                        If datTo = Nothing Then
                            datTo = datHarvest
                        ElseIf datHarvest > datTo Then
                            datTo = datHarvest
                        End If

                    End If
                End If
            Next

            ' With nothing ticked, or only fully allocated rows, the field grid is left empty and
            ' no field query runs.
            If sngAreaRequired <= 0 Then
                Hourglass(False)
                Exit Sub
            End If
        Catch Exp As Exception
            ErrLog.WriteToErrLog(Exp, "frmFieldAllocation FillFieldGrid GetSelection", eErrorLevel.Medium, "", False)
        End Try

        'Now fill the fields grid
        Dim sdr As SqlDataReader = Nothing

        Try
            Hourglass(True)

            ' The label shows the required area to three decimals and the window that is passed to
            ' the field query.
            lblRequired.Text = myCaptions.ReadCaption(128) & ": " & FormatNumber(sngAreaRequired, 3) & vbCrLf & datFrom & " - " & datTo

            Dim command As SqlCommand = New SqlCommand
            With command
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "QRY_SupplierFieldCropAreas"
                .Parameters.AddWithValue("@SupplierID", SupplierID)
                ' The overall window is sent as the drill and harvest dates, so the procedure
                ' works out each field's free area for that whole span.
                .Parameters.AddWithValue("@DrillDate", datFrom)
                .Parameters.AddWithValue("@HarvestDate", datTo)
            End With

            sdr = command.ExecuteReader

            'Load up the grid and add the data
            With flexFields
                .Redraw = False
                .Clear()
                .Rows.Count = 0

                'Add the extra field columns
                Dim col As C1.Win.C1FlexGrid.Column
                Dim row As C1.Win.C1FlexGrid.Row

                'Add the header row
                .Cols.Count = sdr.FieldCount
                row = .Rows.Add

                For colCount As Integer = 0 To sdr.FieldCount - 1
                    row.Item(colCount) = myCaptions.ReadDBCaption(sdr.GetName(colCount))
                    .Cols.Item(colCount).Caption = row.Item(colCount)
                    .Cols(colCount).Name = sdr.GetName(colCount)


                    'Set column data types
                    Select Case .Cols.Item(colCount).Name
                        ' The ID columns are hidden but kept. flexFields_AfterSelChange reads
                        ' PMFieldID and btnSave_Click reads PMFieldGUID.
                        Case "PMFieldID", "PMFieldGUID"
                            .Cols.Item(colCount).Visible = False
                        Case "FieldArea", "CropArea", "AvailableArea"
                            .Cols.Item(colCount).DataType = GetType(Single)
                            .Cols.Item(colCount).Format = NumberFormat(3)
                    End Select

                Next


                'add the allocated column

                col = .Cols.Add
                col.Name = "Allocated"

                row.Item(col.Index) = myCaptions.ReadDBCaption(col.Name)
                col.DataType = GetType(Boolean)

                'Fix the header row
                .Rows.Fixed = 1

                If sdr.HasRows Then
                    'Fill the rest of the grid
                    While sdr.Read
                        'If the available area is > the area required add the row. Otherwise it cannot be selected
                        'for partial allocation
                        If NullToZero(sdr.Item("AvailableArea"), 0) < sngAreaRequired Then
                            Continue While
                        End If
                        row = .Rows.Add
                        For colCount = 0 To sdr.FieldCount - 1
                            row.Item(colCount) = sdr.Item(colCount)
                            If sdr.GetName(colCount) = "AvailableArea" Then
                                ' Free area is coloured against the field's full area: zero is
                                ' red, equal to FieldArea is green, anything between is amber.
                                If row.Item("AvailableArea") = 0 Then
                                    .SetCellStyle(row.Index, colCount, "AreaRed")
                                ElseIf row.Item("AvailableArea") = row.Item("FieldArea") Then
                                    .SetCellStyle(row.Index, colCount, "AreaGreen")
                                Else
                                    .SetCellStyle(row.Index, colCount, "AreaAmber")
                                End If
                            End If
                        Next
                    End While
                End If

                'closedown the datareader and the grid update
                .AutoSizeCols()
                ' The history panel's width is set to end where the Allocated column starts.
                grpeHistory.Width = .Cols.Item("Allocated").Left
                .Redraw = True
            End With

            'Close the datareader
            sdr.Close()

        Catch Exp As Exception
            ErrLog.WriteToErrLog(Exp, "frmFieldAllocation FillFieldGrid", eErrorLevel.Medium, "", False)
        Finally
            flexFields.Redraw = True
            If Not sdr Is Nothing Then
                If Not sdr.IsClosed Then sdr.Close()
            End If
        End Try

        Hourglass(False)

    End Sub

    ''' <summary>
    ''' Only the Allocated checkbox can be edited. Every other column of the field list is
    ''' read-only.
    ''' </summary>
    Private Sub flexFields_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexFields.BeforeEdit
        With Me.flexFields
            Select Case .Cols.Item(e.Col).Name
                Case "Allocated"
                    e.Cancel = False
                Case Else
                    e.Cancel = True
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Keeps at most one field ticked. Ticking a second field while another is ticked shows a
    ''' message and cancels the edit, while unticking is not checked.
    ''' </summary>
    Private Sub flexFields_ValidateEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles flexFields.ValidateEdit
        With flexFields
            Select Case .Cols(e.Col).Name
                Case "Allocated"
                    If e.Checkbox = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                        'Current row is about to be checked.See if one already checked
                        For i As Integer = 1 To .Rows.Count - 1
                            If Not i = e.Row Then
                                If .Item(i, "Allocated") = True Then
                                    MessageBox.Show(myCaptions.ReadCaption("MSG_0063"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    e.Cancel = True
                                    Exit Sub
                                End If
                            End If
                        Next
                    End If
            End Select
        End With
    End Sub

    '****************************************
    'Handle the GUI aspects
    '****************************************
    Private Sub flexFields_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexFields.AfterSelChange

        Dim sdr As SqlDataReader = Nothing

        Try
            grpeHistory.Visible = False

            With Me.flexFields

                ' The header row, or no row at all, hides the panel and loads nothing.
                If .Row <= 0 Then Exit Sub
                Dim PMFieldID As Integer = CInt(.GetData(.Row, .Cols.Item("PMFieldID").Index))
                ' Comparing an Integer with Nothing compares with 0, so a zero ID is treated as no
                ' field.
                If PMFieldID = Nothing Then Exit Sub

                'Dont refill the grid with the same values
                If PMFieldID = grpeHistory.Tag Then
                    If flexHistory.Rows.Count > 1 Then grpeHistory.Visible = True
                    Exit Sub
                End If

                Hourglass(True)
                ' The ID is cached before the query runs.
                grpeHistory.Tag = PMFieldID

                grpeHistory.BringToFront()

                'Get a datareader
                Dim sSQL As String = "SELECT Crop, Variety, DrillDate, HarvestDate, Split, CropBlock, Area " & _
                        "FROM VW_CW_FieldCroppingDetails WHERE (PMFieldID = " & PMFieldID & _
                        ") ORDER BY DrillDate DESC"

                Dim command As SqlCommand = New SqlCommand(sSQL, PMdb.cnn)
                sdr = command.ExecuteReader

                With flexHistory
                    .Rows.Count = 0
                    .Cols.Count = sdr.FieldCount

                    Dim row As C1.Win.C1FlexGrid.Row
                    Dim colCount As Integer

                    'Add the header row
                    row = .Rows.Add

                    For colCount = 0 To sdr.FieldCount - 1
                        row.Item(colCount) = myCaptions.ReadDBCaption(sdr.GetName(colCount))
                    Next

                    'Fix the header row
                    .Rows.Fixed = 1

                    If sdr.HasRows Then
                        'Fill the rest of the grid
                        While sdr.Read
                            row = .Rows.Add
                            For colCount = 0 To sdr.FieldCount - 1
                                row.Item(colCount) = sdr.Item(colCount)
                            Next
                        End While
                    End If

                    'closedown the datareader and the grid update
                    .AutoSizeCols()
                End With

                ' On a fresh load the panel is shown even when the query returned only the header
                ' row.
                grpeHistory.Visible = True
            End With

        Catch sqlErr As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlErr, "frmFieldAllocation flexFields_AfterSelChange SqlException", eErrorLevel.High, "", False)
        Catch Exp As Exception
            ErrLog.WriteToErrLog(Exp, "frmFieldAllocation flexFields_AfterSelChange", eErrorLevel.High, "", False)
        Finally
            If Not sdr Is Nothing Then
                If Not sdr.IsClosed Then sdr.Close()
            End If
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Lists live allocation records (RecordStatus below 201) for the selected variety row. It uses
    ''' that row's VarietyID, the current SupplierID, and plant dates within the week starting at
    ''' the row's sDateCol date. The panel is shown only when at least one record is found.
    ''' </summary>
    Private Sub FillCurrentAllocation()

        ' Selection changes raised while FillVarietyGrid is rebuilding the grid are ignored.
        If blnFillingGrid Then Exit Sub

        Dim sdr As SqlDataReader = Nothing

        Try
            grpeAllocation.Visible = False

            With Me.flexVariety

                If .Row <= 0 Then Exit Sub
                Dim datFrom As Date
                Dim datTo As Date
                ' The window is seven days. For a row dated Monday the 3rd, it runs to the end of
                ' Sunday the 9th, the same span FillVarietyGrid uses to sum AllocatedArea.
                datFrom = .Item(.Row, sDateCol)
                datTo = EndOfDate(DateAdd(DateInterval.Day, 6, datFrom))
                Dim iVarietyID As Integer = .Item(.Row, "VarietyID")

                'Get a datareader
                Dim sSQL As String = "SELECT PM_DemandAllocatonField.DemandFieldID, VW_CW_Field.FieldName, " & _
                    "PM_DemandAllocatonField.PlantDate, PM_DemandAllocatonField.DrillDate, " & _
                    "PM_DemandAllocatonField.TotalArea, PM_DemandAllocatonField.TotalPlants, " & _
                    "PM_DemandAllocatonField.HarvestDate " & _
                    "FROM PM_DemandAllocatonField INNER JOIN VW_CW_Field " & _
                    "ON PM_DemandAllocatonField.PMFieldGUID = VW_CW_Field.PMFieldGUID " & _
                    "INNER JOIN VW_CW_FarmInfo ON VW_CW_Field.PMFarmerID = VW_CW_FarmInfo.PMFarmerID " & _
                    "WHERE (VW_CW_FarmInfo.SupplierID = @SupplierID) " & _
                        "AND (PM_DemandAllocatonField.VarietyID = @VarietyID) " & _
                        "AND (PM_DemandAllocatonField.RecordStatus < 201) " & _
                        "AND (PM_DemandAllocatonField.PlantDate BETWEEN @DateFrom AND @DateTo) " & _
                        "ORDER BY VW_CW_Field.FieldName"

                Dim command As SqlCommand = New SqlCommand(sSQL, PMdb.cnn)
                With command
                    .Parameters.AddWithValue("@SupplierID", SupplierID)
                    .Parameters.AddWithValue("@VarietyID", iVarietyID)
                    .Parameters.AddWithValue("@DateFrom", datFrom)
                    .Parameters.AddWithValue("@DateTo", datTo)
                End With

                sdr = command.ExecuteReader

                With flexCurrent
                    .Clear()
                    .Rows.Count = 0
                    .Cols.Count = sdr.FieldCount

                    Dim row As C1.Win.C1FlexGrid.Row
                    Dim colCount As Integer

                    'Add the header row
                    row = .Rows.Add

                    For colCount = 0 To sdr.FieldCount - 1
                        row.Item(colCount) = myCaptions.ReadDBCaption(sdr.GetName(colCount))

                        Select Case sdr.GetName(colCount)
                            ' DemandFieldID is hidden but stays in column 0, which
                            ' flexCurrent_KeyUp reads by index to know which record to delete.
                            Case "DemandFieldID"
                                .Cols.Item(colCount).Visible = False
                            Case "TotalArea"
                                .Cols.Item(colCount).DataType = GetType(Single)
                                .Cols.Item(colCount).Format = NumberFormat(3)
                        End Select
                    Next

                    'Fix the header row
                    .Rows.Fixed = 1

                    If sdr.HasRows Then
                        'Fill the rest of the grid
                        While sdr.Read
                            row = .Rows.Add
                            For colCount = 0 To sdr.FieldCount - 1
                                row.Item(colCount) = sdr.Item(colCount)
                            Next
                        End While
                    End If

                    'closedown the datareader and the grid update
                    .AutoSizeCols()

                    ' Only the header row means no allocations, so the panel stays hidden.
                    If .Rows.Count > 1 Then grpeAllocation.Visible = True
                End With
            End With

        Catch sqlErr As SqlClient.SqlException
            ErrLog.WriteToErrLog(sqlErr, "frmFieldAllocation FillCurrentAllocation SqlException", eErrorLevel.High, "", False)
        Catch Exp As Exception
            ErrLog.WriteToErrLog(Exp, "frmFieldAllocation FillCurrentAllocation", eErrorLevel.High, "", False)
        Finally
            If Not sdr Is Nothing Then
                If Not sdr.IsClosed Then sdr.Close()
            End If
            Hourglass(False)
        End Try

    End Sub

    Private Sub flexVariety_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flexVariety.AfterSelChange
        FillCurrentAllocation()
    End Sub

    ''' <summary>
    ''' Toggles the Select tick on a clicked data row; clicks on the header are ignored. Unticking
    ''' is allowed, but ticking is refused for rows already fully allocated within the 0.0001
    ''' tolerance.
    ''' </summary>
    Private Sub flexVariety_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexVariety.Click

        With flexVariety
            If .Row > 0 And .MouseRow > 0 Then
                ' The permission check runs before any change, and the grid is left unchanged when
                ' it fails.
                If Not HasPermission(ePermissionType.Write, True) Then Exit Sub

                Dim rw As C1.Win.C1FlexGrid.Row = .Rows.Item(.Row)
                If rw.Item("Select") = True Then
                    rw.Item("Select") = False
                Else
                    If rw.Item("AllocatedArea") + 0.0001 < rw.Item("TotalArea") Then
                        rw.Item("Select") = True
                    End If
                End If
                ' Any change of selection empties the field list, so FillFieldGrid must be run
                ' again for the new selection before a field can be ticked and saved.
                flexFields.Rows.Count = 0
            End If
        End With
    End Sub

    Private Sub btnFillFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFillFields.Click

        FillFieldGrid()

    End Sub

    ''' <summary>
    ''' Finds the first ticked field and, for each ticked variety row, inserts one
    ''' PM_DemandAllocatonField record holding the remaining area and dates taken from the demand
    ''' temp table. It then reloads the variety grid, which recomputes AllocatedArea and clears the
    ''' ticks.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            'Check if a field has been selected
            Dim PMFieldGUID As Object = Nothing

            With flexFields
                If .Rows.Count > 1 Then
                    For i As Integer = 1 To .Rows.Count - 1
                        If Me.flexFields.Item(i, "Allocated") = True Then
                            PMFieldGUID = .Item(i, "PMFieldGUID")
                            Exit For
                        End If
                    Next
                End If
            End With

            ' With no field ticked, the save ends without a message or any database change.
            If PMFieldGUID Is Nothing Then
                Exit Sub
            End If

            Hourglass(True)

            'Get the grid selection into a datatable, so all the drills and harvest dates can be got
            Dim strSQL As String = "SELECT TEMP_SupplierDemandGC.* FROM TEMP_SupplierDemandGC " & _
                "INNER JOIN TEMP_Selected ON TEMP_SupplierDemandGC.UserID = TEMP_Selected.UserID " & _
                "AND TEMP_SupplierDemandGC.StockCodeID = TEMP_Selected.SelectedID " & _
                "WHERE (TEMP_SupplierDemandGC.SupplierID = @SupplierID) AND (TEMP_Selected.UserID = @UserID)"

            Dim command As New SqlCommand(strSQL, PMdb.cnn)
            command.Parameters.AddWithValue("@UserID", gUserID)
            command.Parameters.AddWithValue("@SupplierID", SupplierID)

            'Fill the table
            Dim tblDemands As DataTable = SystemFunctions.OpenDataTable(command)


            With flexVariety
                For Each row As C1.Win.C1FlexGrid.Row In .Rows
                    If row.Index > 0 Then
                        If row.Item("Select") = True Then
                            'This one is selected for allocation, so add it to the DB
                            Dim cl As New clsColumnList("PM_DemandAllocatonField")
                            cl.AddFieldValue("PMFieldGUID", PMFieldGUID, False)
                            cl.AddFieldValue("StockCodeID", row("StockCodeID"), False)
                            cl.AddFieldValue("VarietyID", row("VarietyID"), False)
                            ' The remaining area, not the whole demand, is stored. After the
                            ' reload, a row's AllocatedArea then reaches its TotalArea and shows
                            ' green.
                            cl.AddFieldValue("TotalArea", row("TotalArea") - row("AllocatedArea"), False)

                            Dim datDrill As Date = Nothing
                            Dim datHarvest As Date

                            'Get all matching plant/drill information for the crop
                            Dim aRows() As DataRow
                            If blnTransplanted Then
                                ' Demand rows are matched by stock code and exact plant date,
                                ' falling back to plant week, sorted by plant date. The plant date
                                ' and plant count are stored from the grid row.
                                aRows = tblDemands.Select("StockCodeID=" & row("StockCodeID") & "AND PlantDate=" & DBDate(row.Item("PlantDate")), "PlantDate ASC")
                                If aRows.Length = 0 Then
                                    aRows = tblDemands.Select("StockCodeID=" & row("StockCodeID") & "AND PlantWeek=" & GetWeekNo(row.Item("PlantDate")), "PlantDate ASC")
                                End If
                                cl.AddFieldValue("PlantDate", row.Item("PlantDate"), False)
                                cl.AddFieldValue("TotalPlants", row.Item("TotalPlants"), False)
                            Else
                                datDrill = row.Item("DrillDate")
                                ' Drilled crops are matched by stock code and exact drill date,
                                ' falling back to drill week. The grid's drill date is kept as a
                                ' default in case no demand row matches.
                                aRows = tblDemands.Select("StockCodeID=" & row("StockCodeID") & "AND DrillDate=" & DBDate(row.Item("DrillDate")), "DrillDate ASC")
                                If aRows.Length = 0 Then
                                    aRows = tblDemands.Select("StockCodeID=" & row("StockCodeID") & "AND DrillWeek=" & GetWeekNo(row.Item("DrillDate")), "DrillDate ASC")
                                End If
                            End If

                            ' The earliest matching row gives the drill date. The harvest date is
                            ' the last one among the following rows in that same drill week, as in
                            ' FillFieldGrid.
                            If aRows.Length > 0 Then
                                Dim rowSel As DataRow = aRows(0)
                                datDrill = rowSel.Item("DrillDate")
                                datHarvest = rowSel.Item("HarvestDate")
                                For Each r As DataRow In aRows
                                    If GetWeekStartDate(r.Item("DrillDate")) = GetWeekStartDate(datDrill) Then
                                        datHarvest = r.Item("HarvestDate")
                                    Else
                                        Exit For
                                    End If
                                Next
                                cl.AddFieldValue("HarvestDate", datHarvest, False)
                            End If

                            ' The drill date is stored only when one was found. For drilled crops,
                            ' the plant date is recorded as that same drill date.
                            If Not datDrill = Nothing Then
                                cl.AddFieldValue("DrillDate", datDrill, False)
                                If Not blnTransplanted Then cl.AddFieldValue("PlantDate", datDrill, False)
                            End If

                            cl.ExecuteAppend(PMdb.cnn, "DemandFieldID")

                        End If
                    End If
                Next

                ' Reloading the grid also empties the field list and rebuilds the temp tables, so
                ' the same selection cannot be saved twice.
                FillVarietyGrid()

                MessageBox.Show(myCaptions.ReadCaption("MSG_0019"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Information)

                tbcFieldAllocation.SelectedTab = tabSelect
            End With

        Catch Exp As Exception
            ErrLog.WriteToErrLog(Exp, "frmFieldAllocation btnSave_Click", eErrorLevel.Medium, "", False)
        Finally
            Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' A new supplier or stock code empties both grids so nothing loaded for the old choice can be
    ''' saved. SupplierID keeps its old value until the next fill.
    ''' </summary>
    Private Sub cbo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged, cboStockCode.SelectedIndexChanged
        flexVariety.Rows.Count = 0
        flexFields.Rows.Count = 0
    End Sub

    ''' <summary>
    ''' With Delete on a data row and after confirmation, the record's RecordStatus is set to 201
    ''' rather than the row being removed. That status takes it out of FillCurrentAllocation's
    ''' below-201 filter.
    ''' </summary>
    Private Sub flexCurrent_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles flexCurrent.KeyUp
        If e.KeyCode = Keys.Delete Then
            With flexCurrent
                If .Row > 0 Then
                    'Delete the record
                    If MessageBox.Show(myCaptions.ReadCaption("MSG_0006"), MyApp, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        Dim cl As New clsColumnList("PM_DemandAllocatonField")
                        cl.AddFieldValue("RecordStatus", 201, False)
                        ' The key is read from column 0, the hidden DemandFieldID column.
                        Dim sSQL As String = cl.BuildUpdateCommand("DemandFieldID = " & .Item(.Row, 0), True)
                        Dim command As New SqlClient.SqlCommand(sSQL, PMdb.cnn)
                        command.ExecuteNonQuery()

                        'Refill grids
                        FillCurrentAllocation()
                        grpeAllocation.Expanded = False
                        FillVarietyGrid()
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Moves cboStockCode beside the checked radio button and refills it. In stock code mode it
    ''' lists individual codes. In group mode it lists distinct non-null group names of live,
    ''' visible stock type 1 codes, and FillVarietyGrid uses the combo's Text as the group name.
    ''' </summary>
    Private Sub rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radStockCode.CheckedChanged, radStockGroup.CheckedChanged

        If radStockCode.Checked = True Then
            cboStockCode.Top = radStockCode.Top
            SystemFunctions.FillStockCodeCombo(cboStockCode, False, 1)
        ElseIf radStockGroup.Checked = True Then
            cboStockCode.Top = radStockGroup.Top
            Dim sSQL As String = "SELECT DISTINCT StockCodeGroup FROM PM_StockCode " & _
                            "WHERE (RecordStatus < 201 AND StockTypeID = 1 AND Hide = 0 AND StockCodeGroup IS NOT NULL) " & _
                            "ORDER BY StockCodeGroup"
            SystemFunctions.FillComboSQL(cboStockCode, sSQL, False, 0)
        End If

    End Sub

End Class
