' Lets the user pick field croppings, optionally pre-selected from startup data, and then shows
' what was traced from them on several result tabs. Choosing a supplier fills the field list, and
' choosing a field fills the crop selection grid. Pressing Trace writes the ticked croppings for
' the current user into TEMP_Selected and runs a stored procedure for that user. Each result tab
' fills its grid only when it becomes the selected tab, by running its own stored procedure for
' the same user. The shared flag blnTraceOK links these steps: the result grids stay empty while
' it is False.
Imports RentaRio
Imports Lanvalor.TT.Common
Imports Lanvalor.TT.Common.SystemGlobals
Imports Lanvalor.TT.Common.SystemFunctions
Imports Lanvalor.TT.Common.GridFunctions
Imports Lanvalor.TT.Common.UserGlobals
Imports Lanvalor.TT.Common.LocalizationFunctions

Public Class frmTraceCrop

#Region "Private Variables"
    ''' <summary>
    ''' Cropping IDs to pre-select, filled in Load from gStartupData; when not empty,
    ''' FillSelectCropsGrid ticks matching rows and, with no field chosen, drops every other row.
    ''' </summary>
    Public TraceFieldCroppingID As New Collection
    ''' <summary>
    ''' True only after btnTrace_Click stored at least one selected cropping; it is cleared whenever
    ''' the crop grid is rebuilt, so stale results are never shown against a new selection.
    ''' </summary>
    Private blnTraceOK As Boolean = False
#End Region

#Region "Private Events"

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Prepares the form, hides the tabs of modules that are not installed, and reads any startup
    ''' request before the user interacts.
    ''' </summary>
    Private Sub frmTraceCrop_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tpg As TabPage

        Try
            Call InitialiseModule()
            FillSupplierCombo(cboSupplier, True, 1)

            FormatGrid(flexSelect, False, False, True)
            flexSelect.AllowEditing = True

            ' Tabs are removed rather than hidden, so the tab index used later in btnTrace_Click
            ' counts only the pages that remain.
            If myModules.ModuleInstalled(eModule.GoodsIntake) = False Then tbcTrace.TabPages.Remove(tpgIntake)

            If myModules.ModuleInstalled(eModule.ArrivalQA) = False Then
                tbcTrace.TabPages.Remove(tpgArrivalQA)
                tbcTrace.TabPages.Remove(tpgQAActions)
            End If

            If myModules.ModuleInstalled(eModule.Production) = False Then
                tbcTrace.TabPages.Remove(tpgProductionIn)
                tbcTrace.TabPages.Remove(tpgProductionOut)
            End If

            If myModules.ModuleInstalled(eModule.Dispatch) = False Then tbcTrace.TabPages.Remove(tpgDispatch)

            For Each tpg In tbcTrace.TabPages
                tpg.BackColor = SystemColors.Control
            Next

            ' gStartupData is expected as "TYPE;value", for example "JOB;1234" or "FIELD;56"; any
            ' other shape is ignored.
            If IsNull(gStartupData) = False Then

                Dim Pieces() As String = gStartupData.Split(";"c)

                ' A value holding a second semicolon, such as "JOB;1;2", splits into three pieces
                ' and so is skipped entirely.
                If Pieces.Length = 2 Then

                    'Reset the trace crop collection.
                    TraceFieldCroppingID.Clear()

                    ' Only JOB and FIELD are recognised, case-insensitively; any other type leaves
                    ' the collection empty, so no rows are pre-ticked or filtered.
                    Select Case Pieces(0).ToUpper
                        Case "JOB"
                            'Find the field croppings from the Intake job card number (ConsignmentID).
                            Dim strSQL As String = "SELECT PMFieldCroppingID FROM VW_HarvestAllocationCropping WHERE (ConsignmentID = @ConsignmentID)"
                            Dim cmdJOBS As New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                            cmdJOBS.Parameters.Add(New SqlClient.SqlParameter("@ConsignmentID", NullToZero(Pieces(1), 0)))
                            Dim drJOBS As SqlClient.SqlDataReader = cmdJOBS.ExecuteReader
                            ' A job card may map to several croppings, so every returned ID is
                            ' collected; when none match, the collection stays empty and the grid
                            ' is not filtered.
                            If drJOBS.HasRows Then
                                While drJOBS.Read
                                    TraceFieldCroppingID.Add(drJOBS("PMFieldCroppingID"))
                                End While
                            End If

                            drJOBS.Close()

                        Case "FIELD"
                            'Use the field cropping ID from the field card.
                            TraceFieldCroppingID.Add(NullToZero(Pieces(1), 0))
                    End Select
                End If

                ' Clearing the global consumes the request, so a later opening of this form does
                ' not repeat the same pre-selection.
                gStartupData = Nothing

            End If


            ' Selecting the first field item fires cboField_SelectedIndexChanged, which builds the
            ' crop grid at once; this happens only if cboField was already filled by the supplier
            ' handler.
            If TraceFieldCroppingID.Count > 0 Then
                If cboField.Items.Count > 0 Then
                    cboField.SelectedIndex = 0
                End If

            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceCrop_Load", eErrorLevel.Warning, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the field list for the chosen supplier; supplier index 0 means no supplier filter
    ''' and lists the fields of every farm.
    ''' </summary>
    Private Sub cboSupplier_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSupplier.SelectedIndexChanged
        Dim drFIELD As SqlClient.SqlDataReader = Nothing
        Dim cmd As SqlClient.SqlCommand
        Dim cbi As FlatComboBoxItem
        Dim strSQL As String

        ' The old field selection and crop grid are cleared first, so the crop grid never shows
        ' rows from a previous supplier.
        cboField.SelectedItem = Nothing
        cboField.Items.Clear()
        flexSelect.Rows.Count = 0

        If cboSupplier.SelectedIndex <> -1 Then      'IF THE USER HAS SELECTED SOMETHING FROM THE DROP DOWN LIST.
            Try
                If cboSupplier.SelectedIndex = 0 Then
                    strSQL = "SELECT VW_CW_Field.PMFieldID, VW_CW_Field.FieldName" & _
                    " FROM VW_CW_FarmInfo INNER JOIN" & _
                    " VW_CW_Field ON VW_CW_FarmInfo.PMFarmerID = VW_CW_Field.PMFarmerID" & _
                    " ORDER BY VW_CW_Field.FieldName"
                Else
                    strSQL = "SELECT VW_CW_Field.PMFieldID, VW_CW_Field.FieldName" & _
                             " FROM VW_CW_FarmInfo INNER JOIN" & _
                             " VW_CW_Field ON VW_CW_FarmInfo.PMFarmerID = VW_CW_Field.PMFarmerID" & _
                             " WHERE (VW_CW_FarmInfo.SupplierID = " & cboSupplier.ID & ")" & _
                             " ORDER BY VW_CW_Field.FieldName"
                End If


                cmd = New SqlClient.SqlCommand(strSQL, PMdb.cnn)
                drFIELD = cmd.ExecuteReader

                With cboField
                    .BeginUpdate()
                    ' The first field item carries ID 0 and stands for all fields; other code
                    ' treats cboField index 0 as no field filter.
                    cbi = New FlatComboBoxItem(myCaptions.ReadCaption(31), "", "", "", 0)
                    Call .Items.Add(cbi)


                    'LOOP THROUGH THE dr DATA READER THAT CONTAINS THE DATA NEEDED FOR THE DROP DOWN LIST.
                    While drFIELD.Read
                        cbi = New FlatComboBoxItem(drFIELD.Item("FieldName"), "", "", "", drFIELD.Item("PMFieldID"))
                        Call .Items.Add(cbi)       '  ...ADD EACH ITEM TO THE LIST.
                    End While
                    .EndUpdate()
                    drFIELD.Close()     '  ...CLOSE THE DATAREADER.
                End With

            Catch dbEX As SqlClient.SqlException
                ErrLog.WriteToErrLog(dbEX, "frmTraceCrop cboSupplier_SelectedIndexChanged SqlException", eErrorLevel.Warning, "", False)

            Catch ex As Exception
                ErrLog.WriteToErrLog(ex, "frmTraceCrop cboSupplier_SelectedIndexChanged", eErrorLevel.Warning, "", False)

            Finally
                If drFIELD Is Nothing = False Then
                    '        CLOSE THE DATAREADER THAT WAS USED TO RETRIEVE DATA.
                    If drFIELD.IsClosed = False Then drFIELD.Close()
                End If

                Call Hourglass(False)       '  TURN OFF THE HOURGLASS.
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Builds the selection grid with a tick box in column 0 followed by the query's columns, so
    ''' column 1 is PMFieldCroppingID, 4 is Crop, 5 is Split and 7 is CropBlock; btnTrace_Click
    ''' reads cells by these positions, so the SELECT column order must not change.
    ''' </summary>
    Private Sub FillSelectCropsGrid()
        Dim drCROPS As SqlClient.SqlDataReader = Nothing
        Dim strSQL As String
        Dim strSuffix As String
        Dim strWhere As String
        Dim row As C1.Win.C1FlexGrid.Row
        Dim i As Integer
        Dim intCol As Integer
        Dim strFieldName As String

        ' Any earlier trace no longer matches the rebuilt grid, so the result tabs are blanked
        ' until Trace is pressed again.
        blnTraceOK = False

        Try
            Call Hourglass(True)

            strSQL = "SELECT DISTINCT VW_CW_FieldCroppingDetails.PMFieldCroppingID, VW_CW_FarmInfo.SupplierName, VW_CW_Field.FieldName, VW_CW_FieldCroppingDetails.Crop, VW_CW_FieldCroppingDetails.Split, VW_CW_FieldCroppingDetails.Variety," & _
                              " VW_CW_FieldCroppingDetails.CropBlock, VW_CW_FieldCroppingDetails.DrillDate, VW_CW_FieldCroppingDetails.HarvestDate" & _
                              " FROM VW_CW_FarmInfo INNER JOIN" & _
                              " VW_CW_Field ON VW_CW_FarmInfo.PMFarmerID = VW_CW_Field.PMFarmerID INNER JOIN" & _
                              " VW_CW_FieldCroppingDetails ON VW_CW_Field.PMFieldID = VW_CW_FieldCroppingDetails.PMFieldID"

            strSuffix = " ORDER BY VW_CW_FarmInfo.SupplierName, VW_CW_Field.FieldName, VW_CW_FieldCroppingDetails.HarvestDate DESC"

            strWhere = ""

            ' Index 0 in either combo means no filter; with both chosen the clauses are joined by
            ' AND.
            If cboSupplier.SelectedIndex > 0 Then
                strWhere = "(SupplierID = " & cboSupplier.ID & ")"
            End If

            If cboField.SelectedIndex > 0 Then
                If strWhere <> "" Then strWhere &= " AND "
                strWhere = strWhere & "(VW_CW_Field.PMFieldID = " & cboField.ID & ")"
            End If

            If strWhere <> "" Then strWhere = " WHERE " & strWhere

            strSQL = strSQL & strWhere & strSuffix

            drCROPS = PMdb.OpenDataReader(strSQL)

            With flexSelect
                .Redraw = False
                .Clear()
                .Rows.Count = 0
                ' Nine query columns give ten grid columns, the extra one at position 0 holding
                ' the tick box.
                .Cols.Count = drCROPS.FieldCount + 1        'Extra column for check box
                row = .Rows.Add

                row.Item(0) = myCaptions.ReadCaption(141)

                ' Making column 0 Boolean lets the grid draw and edit it as a check box.
                DirectCast(.Cols(0), C1.Win.C1FlexGrid.RowCol).DataType = GetType(Boolean)

                For i = 0 To drCROPS.FieldCount - 1
                    'Populate headings.
                    intCol = i + 1
                    row.Item(intCol) = myCaptions.ReadDBCaption(drCROPS.GetName(i))
                    .Cols(intCol).Name = drCROPS.GetName(i)

                    strFieldName = drCROPS.GetName(i)

                    ' The ID column is always hidden, and supplier or field names are hidden when
                    ' a filter already fixes them, since every row would repeat the same value.
                    Select Case strFieldName
                        Case "PMFieldCroppingID"
                            DirectCast(.Cols(intCol), C1.Win.C1FlexGrid.RowCol).Visible = False

                        Case "SupplierName"
                            If cboSupplier.SelectedIndex > 0 Then
                                DirectCast(.Cols(intCol), C1.Win.C1FlexGrid.RowCol).Visible = False
                            Else
                                DirectCast(.Cols(intCol), C1.Win.C1FlexGrid.RowCol).Visible = True
                            End If

                        Case "FieldName"
                            If cboField.SelectedIndex > 0 Then
                                DirectCast(.Cols(intCol), C1.Win.C1FlexGrid.RowCol).Visible = False
                            Else
                                DirectCast(.Cols(intCol), C1.Win.C1FlexGrid.RowCol).Visible = True
                            End If
                    End Select
                Next

                ' Row 0 holds the headings and is made fixed, so data rows start at index 1.
                .Rows.Fixed = 1

                If drCROPS.HasRows = True Then
                    While drCROPS.Read
                        'Create a new row within the grid and initialise the cell values.
                        row = .Rows.Add
                        row.Item(0) = False

                        For i = 0 To drCROPS.FieldCount - 1
                            intCol = i + 1
                            row.Item(intCol) = drCROPS(i)
                        Next

                        ' Each row is ticked when its cropping ID appears in the startup
                        ' collection; the loop stops at the first match.
                        If TraceFieldCroppingID.Count > 0 Then

                            'Select all the cropping entries from the collection
                            'previously passed to the form during load.
                            For Each intFieldCroppingID As Integer In TraceFieldCroppingID
                                If row.Item(1) = intFieldCroppingID Then
                                    row.Item(0) = True
                                    Exit For
                                End If
                            Next

                            ' With all fields listed, unticked rows are dropped so only the
                            ' requested croppings remain; once a single field is chosen, its other
                            ' croppings stay visible but unticked.
                            If row.Item(0) = False And (cboField.SelectedIndex = 0) Then .Rows.Remove(row.Index)
                        End If
                    End While
                End If

                'Set the column widths to fit the data, but still leaving room for column headings.
                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, C1.Win.C1FlexGrid.AutoSizeFlags.IgnoreHidden)
            End With

            drCROPS.Close()

        Catch dbEX As SqlClient.SqlException
            ErrLog.WriteToErrLog(dbEX, "frmTraceCrop FillSelectCropsGrid SqlException", eErrorLevel.Warning, "", False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceCrop FillSelectCropsGrid", eErrorLevel.Warning, "", False)

        Finally
            If drCROPS Is Nothing = False Then
                If drCROPS.IsClosed = False Then drCROPS.Close()
            End If
            flexSelect.Redraw = True

            Call Hourglass(False)
        End Try

    End Sub

    ''' <summary>
    ''' Any change of field switches back to the crop tab and rebuilds the selection grid, including
    ''' the all-fields choice at index 0.
    ''' </summary>
    Private Sub cboField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboField.SelectedIndexChanged
        tbcTrace.SelectedTab = tpgCrops

        flexSelect.Rows.Count = 0

        If cboField.SelectedIndex <> -1 Then
            FillSelectCropsGrid()
        End If
    End Sub

    ''' <summary>
    ''' Only the tick box column can be edited; every data cell is read-only.
    ''' </summary>
    Private Sub flexSelect_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles flexSelect.BeforeEdit

        Select Case e.Col
            Case 0
                e.Cancel = False
            Case Else
                e.Cancel = True
        End Select

    End Sub

    ''' <summary>
    ''' Stores the ticked croppings for the current user and runs the trace procedure over them
    ''' before showing results.
    ''' </summary>
    Private Sub btnTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrace.Click
        Dim strSql As String
        Dim cmd As SqlClient.SqlCommand
        Dim row As C1.Win.C1FlexGrid.Row
        Dim ucSelect As clsColumnList

        Try
            blnTraceOK = False

            'Delete any existing temp entries marked as selected in the TEMP_Selected table.
            strSql = "DELETE FROM TEMP_Selected WHERE (UserID = " & gUserID & ")"

            cmd = New SqlClient.SqlCommand(strSql, PMdb.cnn)
            cmd.ExecuteNonQuery()

            txtStockCodes.Text = ""
            For Each row In flexSelect.Rows

                If row.Index = 0 Then
                    'Ignore the header row.
                ElseIf row(0) = True Then
                    ' The text box lists each ticked row as Split followed by Crop in brackets,
                    ' one per line.
                    txtStockCodes.Text = txtStockCodes.Text + row(5) & " (" & row(4) & ")" & vbCrLf

                    ucSelect = New clsColumnList("TEMP_Selected")
                    ucSelect.AddFieldValue("UserID", gUserID, False)
                    ucSelect.AddFieldValue("SelectedID", row(1), False)    'PMFieldCroppingID
                    ucSelect.AddFieldValue("SelectedText", row(7), False)  'CropBlock

                    ' blnTraceOK becomes True once any append reports a stored row; if none
                    ' succeed, the result tabs stay empty and a warning is shown.
                    If ucSelect.ExecuteAppend(PMdb.cnn, "SelectedID") > 0 Then blnTraceOK = True
                End If
            Next

            cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = "APP_StockBatchIntake_TraceCrop"
                ' The timeout is raised to at least 240 seconds but never lowered below an already
                ' larger default.
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
            End With

            ' The procedure runs even when nothing was ticked; only the result display depends on
            ' blnTraceOK.
            cmd.ExecuteNonQuery()

            If blnTraceOK = True Then
                ' Changing the selected tab fires tbcTrace_SelectedIndexChanged, which fills the
                ' grid of whichever page now sits at index 1 after the module pages were removed.
                tbcTrace.SelectedIndex = 1
            Else
                MessageBox.Show(myCaptions.ReadCaption("MSG_0024"), MyApp, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If


        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceCrop FillSelectCropsGrid", eErrorLevel.Warning, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Each result tab maps to one stored procedure; tabs not listed, such as the crop selection
    ''' tab, do nothing when selected.
    ''' </summary>
    Private Sub tbcTrace_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbcTrace.SelectedIndexChanged

        Select Case tbcTrace.SelectedTab.Name
            Case "tpgApplications"
                FillTraceGrid(flexApplications, "QRY_Trace_CropApplications")
            Case "tpgAllocation"
                FillTraceGrid(flexHarvestAllocation, "QRY_Trace_CropAllocation")
            Case "tpgIntake"
                FillTraceGrid(flexIntake, "QRY_Trace_CropIntake")
            Case "tpgArrivalQA"
                FillTraceGrid(flexArrivalQA, "QRY_Trace_CropArrivalQA")
            Case "tpgDispatch"
                FillTraceGrid(flexDispatch, "QRY_Trace_CropDispatch")
            Case "tpgQAActions"
                FillTraceGrid(flexQAActions, "QRY_Trace_CropQAActions")
            Case "tpgProductionIn"
                FillTraceGrid(flexProductionIn, "QRY_Trace_CropProductionIn")
            Case "tpgProductionOut"
                FillTraceGrid(flexProductionOut, "QRY_Trace_CropProductionOut")
        End Select

    End Sub

    ''' <summary>
    ''' Shared by both buttons, which are told apart by the sender's name; any name other than
    ''' btnSelectAll clears every tick. The header row at index 0 is skipped.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click, btnSelectAll.Click
        Dim row As C1.Win.C1FlexGrid.Row

        For Each row In flexSelect.Rows
            If row.Index > 0 Then
                Select Case sender.name
                    Case "btnSelectAll"
                        row(0) = True
                    Case Else
                        row(0) = False
                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the barcode trace form only when a data row is double-clicked on a column whose name
    ''' is BARCODE, in any letter case; the applications and allocation grids are not wired to this
    ''' handler.
    ''' </summary>
    Private Sub flex_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles flexQAActions.DoubleClick, flexProductionIn.DoubleClick, flexProductionOut.DoubleClick, flexIntake.DoubleClick, flexArrivalQA.DoubleClick, flexDispatch.DoubleClick
        Dim frmTraceBarcode As New frmTraceBarcode
        Dim flex As C1.Win.C1FlexGrid.C1FlexGrid
        Dim strBarcode As String

        flex = DirectCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)

        If flex.Row > 0 Then
            If UCase(flex.Cols(flex.Col).Name) = "BARCODE" Then

                strBarcode = flex.GetData(flex.Row, flex.Col)

                With frmTraceBarcode
                    .MdiParent = SystemGlobals.Forms.AppMDIForm
                    .Barcode = strBarcode
                    .Show()
                    .Dock = DockStyle.Fill
                End With

            End If

        End If
    End Sub
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Fills the given grid from a stored procedure called with the current user, taking its
    ''' columns and headings from the reader, so each procedure decides its own layout.
    ''' </summary>
    Private Sub FillTraceGrid(ByVal flex As C1.Win.C1FlexGrid.C1FlexGrid, ByVal pCommand As String)
        Dim drGOODS As SqlClient.SqlDataReader = Nothing

        Dim row As C1.Win.C1FlexGrid.Row
        Dim i As Integer
        Dim cmd As SqlClient.SqlCommand

        Try
            Call Hourglass(True)

            FormatGrid(flex, False, False, True)
            With flex
                .Clear()
                .Cols.Count = 0
                .Rows.Count = 0

            End With

            ' The grid is cleared before this check, so a tab opened without a successful trace
            ' shows an empty grid; the Finally block still restores redraw and the cursor.
            If blnTraceOK = False Then
                Exit Sub
            End If

            cmd = New SqlClient.SqlCommand
            With cmd
                .Connection = PMdb.cnn
                .CommandType = CommandType.StoredProcedure
                .CommandText = pCommand
                If .CommandTimeout < 240 Then .CommandTimeout = 240
                .Parameters.Add(New SqlClient.SqlParameter("@UserID", gUserID))
            End With

            ' Debug.Print output appears only in debug builds and gives a rough timing of the
            ' procedure.
            Debug.Print(pCommand)
            Debug.Print("Started: " & Now)

            drGOODS = cmd.ExecuteReader

            Debug.Print("Finished: " & Now)

            With flex
                .Redraw = False


                .Cols.Count = drGOODS.FieldCount
                row = .Rows.Add

                'Populate the headings.
                For i = 0 To drGOODS.FieldCount - 1
                    row.Item(i) = myCaptions.ReadDBCaption(drGOODS.GetName(i))
                    .Cols(i).Name = drGOODS.GetName(i)
                Next

                .Rows.Fixed = 1

                If drGOODS.HasRows = True Then
                    While drGOODS.Read
                        'Create a new row within the flex grid and initialise the cell values.
                        row = .Rows.Add

                        For i = 0 To drGOODS.FieldCount - 1
                            ' Column types are decided only from the first data row: a Date there
                            ' gives the column the date type and format, while a null in that row
                            ' leaves the column unformatted for all later rows.
                            If row.Index = 1 Then
                                If drGOODS(i).GetType Is GetType(Date) Then
                                    DirectCast(.Cols(i), C1.Win.C1FlexGrid.RowCol).DataType = GetType(Date)
                                    DirectCast(.Cols(i), C1.Win.C1FlexGrid.RowCol).Format = DateTimeFormat()
                                End If
                            End If

                            row.Item(i) = drGOODS(i)
                        Next

                    End While
                End If

                'Set the column widths to fit the data, but still leaving room for column headings.
                .AutoSizeCols(0, 0, .Rows.Count - 1, .Cols.Count - 1, 2, C1.Win.C1FlexGrid.AutoSizeFlags.IgnoreHidden)
            End With

            drGOODS.Close()

        Catch dbEX As SqlClient.SqlException
            ErrLog.WriteToErrLog(dbEX, "frmTraceCrop FillTraceGrid SqlException", eErrorLevel.Error, "", False)

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmTraceCrop FillTraceGrid", eErrorLevel.Warning, "", False)

        Finally
            If drGOODS Is Nothing = False Then
                If drGOODS.IsClosed = False Then drGOODS.Close()
            End If
            flex.Redraw = True
            Call Hourglass(False)    ' Turn off the hourglass, back to normal mouse.

        End Try

    End Sub
#End Region

End Class
