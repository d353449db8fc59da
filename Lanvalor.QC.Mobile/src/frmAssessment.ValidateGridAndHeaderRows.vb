' Checks data entry on the assessment form's grids and colours cells to show the outcome.
' ValidateGridRow is the entry point for one row: it applies a per-grid check for required or
' parent-matched responses, then, for gridHeader rows only, passes the row to ValidateHeaderRow.
' ValidateHeaderRow branches on the row's DataLookupID and checks it against other header rows,
' found through IntHeaderLookup or direct DataTable.Select calls, against configuration settings
' and against a stored procedure. The form field _packsAreEntered links two header branches, so
' the order in which header rows are validated changes the result. The three colour helpers at the
' end write or reset a cell's Appearance colours.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Lanvalor.QC.Common
Imports System.Data.SqlClient
Imports System.Math


Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form


#Region "Data Entry Validation"

    ''' <summary>
    ''' Returns True when the row passes, and False when a check fails. A failing check returns
    ''' through Return False or through Exit Function, which leaves the default False. It also
    ''' returns False when an exception is logged. blnShowMessage controls whether the helpers show
    ''' a message box. blnComplete only affects the required-response check for gridMultiCheck rows.
    ''' </summary>
    Private Function ValidateGridRow(grid As UltraGrid, row As UltraGridRow, blnShowMessage As Boolean, Optional blnComplete As Boolean = False) As Boolean
        Try
            Dim blnRowValid As Boolean = False

            ' The grid is chosen by comparing Name strings, not by object identity, so any grid
            ' whose Name equals gridMultiCheck's or gridAssessment's gets that grid's rules.
            Select Case grid.Name

                Case gridMultiCheck.Name
                    Dim TopQAFlagCheckRows() As DataRow

                    ' Takes the rows of the multi-check table whose Sys_Question is
                    ' Actual_QAFlagID. Only the first such row is read below.
                    TopQAFlagCheckRows = CType(gridMultiCheck.DataSource, DataTable).
                                            AsEnumerable.
                                            Where(Function(dr) ConvString(dr("Sys_Question")).Equals("Actual_QAFlagID")).
                                            ToArray

                    'Going to need to go get the values for the checks here before validating
                    Dim intResponses(_totalChildChecks) As Integer
                    Dim topQAFlagCheckValue As Integer
                    Dim i As Integer
                    ' intResponses has indexes 0 to _totalChildChecks, and index 0 is never
                    ' filled. If no matching row exists, every entry stays 0, which counts as
                    ' below 3 in the required check further down.
                    If TopQAFlagCheckRows.Length > 0 Then
                        For i = 1 To _totalChildChecks
                            intResponses(i) = CDbl(NullToZero(TopQAFlagCheckRows(0).Item("Response_" & i)))
                        Next
                    End If


                    'For each cell in the row
                    For iCell As Integer = 0 To row.Cells.Count - 1
                        ' For each cell, every Response_1 to Response_n key is tested. Only the
                        ' cell whose key matches runs the checks, using the top-row value for that
                        ' same index.
                        For i = 1 To _totalChildChecks
                            topQAFlagCheckValue = intResponses(i)
                            If row.Cells(iCell).Column.Key = "Response_" & i Then

                                'Force Response to match parent 
                                If Not IsDBNull(row.Cells("MustMatchParent").Value) Then
                                    ' A row flagged MustMatchParent must hold the same value as
                                    ' the header row that shares its DataLookupID. A mismatch
                                    ' fails the whole row at once, even before the required check.
                                    If CType(row.Cells("MustMatchParent").Value, Boolean) Then
                                        'If parentResponse is different from Response value, set colours as for validation error and exit.
                                        Dim dataLookupID = CInt(row.Cells("DataLookupID").Value)
                                        Dim SiblingValue = IdTextPairHeaderLookup(dataLookupID)
                                        ' The header key is the header Response converted to an
                                        ' integer and then to text. It is compared with this
                                        ' cell's text. If no header row matches, the key is 0, so
                                        ' the cell must read "0".
                                        If Not SiblingValue.Key.ToString = ConvString(row.Cells("Response_" & i).Value) Then
                                            row.Cells("Response_" & i).Appearance.BackColor = Color.Red
                                            If blnShowMessage = True Then
                                                CustomMessageBox(myResources.LookupResource("MSG_MustMatchParent"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                            End If
                                            Return False
                                        Else
                                            ' Clears an earlier mismatch highlight by copying the
                                            ' first cell's background. A background that was never
                                            ' red is left alone.
                                            if row.Cells("Response_" & i).Appearance.BackColor = Color.Red then row.Cells("Response_" & i).Appearance.BackColor = row.Cells(0).Appearance.BackColor
                                        End If
                                    End If
                                End If

                                ' Applies only when blnComplete is set. It compares
                                ' ResponseRequired with -1 because VB stores True as -1 in numeric
                                ' form, so a True flag counts as required.
                                If IsNull(row.Cells(iCell).Value) And NullToZero(row.Cells("ResponseRequired").Value) = -1 And blnComplete Then

                                    ' Rows sourced from QMS_AssessmentHeader are always required
                                    ' once empty. Other rows are required only while
                                    ' radRed_Overall is unchecked and the top row's value for this
                                    ' check index is below 3. For example, a top value of 3 lets
                                    ' the cell stay empty.
                                    If row.Cells("DataSource").Value = "QMS_AssessmentHeader" Then
                                        SetUICellIsRequired(grid, row.Cells(iCell), blnShowMessage)
                                        Return False
                                    ElseIf radRed_Overall.Checked = False And topQAFlagCheckValue < 3 Then
                                        SetUICellIsRequired(grid, row.Cells(iCell), blnShowMessage)
                                        Return False
                                    End If
                                End If
                            End If
                        Next

                    Next

                ' In gridAssessment, an empty Response is an error only when the row is required
                ' and its Hide cell is False. Exit Function then returns False after the cell is
                ' marked.
                Case gridAssessment.Name
                    For iCell As Integer = 0 To row.Cells.Count - 1
                        Select Case row.Cells(iCell).Column.Key
                            Case "Response"
                                If IsNull(row.Cells(iCell).Value) And row.Cells("ResponseRequired").Value = True And row.Cells("Hide").Value = False Then
                                    SetUICellIsRequired(grid, row.Cells(iCell), blnShowMessage)
                                    Exit Function
                                End If
                        End Select
                    Next

                ' Every other grid, including gridHeader, checks only ResponseRequired and ignores
                ' Hide. A header row must pass this before its lookup-specific checks run.
                Case Else
                    For iCell As Integer = 0 To row.Cells.Count - 1
                        Select Case row.Cells(iCell).Column.Key
                            Case "Response"
                                If IsNull(row.Cells(iCell).Value) And row.Cells("ResponseRequired").Value = True Then
                                    SetUICellIsRequired(grid, row.Cells(iCell), blnShowMessage)
                                    Exit Function
                                End If
                        End Select
                    Next
            End Select

            ' Only header rows get the extra checks. Rows of other grids that reach this point are
            ' valid.
            If grid Is gridHeader Then
                blnRowValid = ValidateHeaderRow(row, blnShowMessage)
            Else
                blnRowValid = True
            End If
            Return blnRowValid

        Catch ex As Exception
            ' After logging, the function returns its default, False, so an unexpected error
            ' counts as a failed row.
            ErrLog.WriteToErrLog(ex, "frmAssessment ValidateGridRow")
        End Try
    End Function

    'below function is to find the header row that match the lookupid and return its response
    Private Function IntHeaderLookup(lookupId As Integer) As Integer

        ' The filter quotes the ID, and the DataTable expression compares it against DataLookupID.
        ' Only the first matching row is used.
        Dim dr() As DataRow = CType(gridHeader.DataSource, DataTable).Select("DataLookupID='" & lookupId.ToString & "'")
        Dim outInt As Integer = 0
        If dr.Count > 0 Then
            ' A null Response becomes 0. Because 0 is also returned when no row matches, callers
            ' cannot tell a missing row from a zero answer.
            outInt = CType(NullToZero(dr(0).Item("Response")), Integer)
        End If
        Return outInt

    End Function

    'below function is to find the header row that match the lookupId and return its responsetext
    Private Function IdTextPairHeaderLookup(lookupId As Integer) As KeyValuePair(Of Integer, String)
        Dim dr() As DataRow = CType(gridHeader.DataSource, DataTable).Select("DataLookupID='" & lookupId.ToString & "'")
        If dr.Count > 0 Then
            ' Response goes through Single before CInt, which uses banker's rounding. For example,
            ' 2.5 becomes 2 and 3.5 becomes 4.
            Dim value As Single = NullToZero(dr(0).Item("Response"))
            Dim text As String = ConvString(dr(0).Item("ResponseText"))
            Return New KeyValuePair(Of Integer, String)(CInt(value), text)
        Else
            ' No matching header row gives key 0 and empty text. ValidateGridRow's MustMatchParent
            ' check then expects the text "0".
            Return New KeyValuePair(Of Integer, string)(0, String.Empty)
        End If
    End Function

    ''' <summary>
    ''' Returns True when the row passes and False when a branch rejects it. A branch rejects a row
    ''' with Exit Try or Exit Function, which both leave the default False. It also returns False
    ''' after a logged exception. GoTo NextSection skips the rest of a branch but still ends in
    ''' Return True, so it marks a pass.
    ''' </summary>
    Private Function ValidateHeaderRow(headerRow As UltraGridRow, blnShowMessage As Boolean) As Boolean
        Try

            ' The ID is read as a Single and compared with whole numbers, so only exact matches
            ' select a branch. A null ID becomes 0 and only reaches the hotsheet step.
            Dim lookupId As Single = NullToZero(headerRow.Cells("DataLookupID").Value)

            ' Compares this row's Response with the ordered quantity. The row passes when the
            ' Response is empty, when the tolerance is not positive or when no ordered quantity
            ' exists.
            If lookupId = 17 Then
                If IsNull(headerRow.Cells("Response").Value) Then GoTo NextSection
                If Not PercentReceivingTolerance > 0 Then GoTo NextSection
                'as if percentRecevingTolerance is 0 then there is no point in checking.
                'otherThan that we will be checking the response value, which is an integer, is greater
                'than QTY_ordered + QTY_ordered * percentReceivingTolerance

                Dim iQuantityReceived As Integer
                iQuantityReceived = CType(NullToZero(headerRow.Cells("Response").Value), Integer)

                Dim iQuantityOrdered As Integer
                iQuantityOrdered = IntHeaderLookup(clsDataLookup.eDataLookupID.Quantityordered)

                ' An ordered quantity of 0, from a missing or empty row, leaves nothing to compare
                ' against, so the check is skipped.
                If Not iQuantityOrdered > 0 Then
                    GoTo NextSection
                End If

                ' If 100 is ordered and FractionReceivingTolerance is 0.1, the ceiling is
                ' CInt(110.0) = 110. A received quantity of 111 fails, while 110 passes.
                Dim highestPossibleResponse As Integer = CInt(iQuantityOrdered * (1 + FractionReceivingTolerance))
                If Not iQuantityReceived > highestPossibleResponse Then GoTo NextSection
                'if quantity received(response) is not higher than the highest amount of received 
                'specified by the tolerance (as a percentage after all) then exit

                If blnShowMessage Then
                    ' The message uses PercentReceivingTolerance, while the limit above uses
                    ' FractionReceivingTolerance. With the numbers above it would read "100 +10% =
                    ' 110" when the percentage setting is 10.
                    Dim sMessageDetail As String
                    sMessageDetail = iQuantityOrdered & " +" & PercentReceivingTolerance & "% = " & highestPossibleResponse
                    CustomMessageBox(myResources.LookupResource("MSG_QuantityOrderedExceededInHeader").Replace("{VALUE}", CStr(headerRow.Cells("HeaderText").Value)).Replace("{QTYORDERED}", sMessageDetail),
                                     ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                End If
                ' Exit Try skips NextSection, so the hotsheet colouring does not run, and the
                ' function returns False.
                Exit Try
                                                        
            ElseIf lookupId = 18 Then

                ' Reads the lookup 17 row's Response as the quantity for the stored procedure. An
                ' empty Response here only resets this cell's colours.
                If Not IsNull(headerRow.Cells("Response").Value) Then
                    Dim iQuantityReceived As Integer = 0
                    With CType(gridHeader.DataSource, DataTable)
                        Dim lookupQtyReceived As Integer = 17
                        Dim drQtyReceived() As DataRow = .Select("DataLookupID='" & lookupQtyReceived & "'")
                        If drQtyReceived.Count > 0 Then iQuantityReceived = CType(NullToZero(drQtyReceived(0).Item("Response")), Integer)
                    End With

                    'Check quantity standard if enabled
                    If NullToZero(_config.GetSetting(clsConfig.eOptionID.QuantityStandards)) = 1 Then
                        ' The minimum check runs only when the QuantityStandards setting is 1 and
                        ' the lookup 17 quantity is positive. When the setting is off, the cell
                        ' colours are left as they are.
                        If iQuantityReceived > 0 Then
                            'Check if minimum qty checked is reached
                            Dim command = New SqlCommand()
                            command.Connection = myDb.cnn
                            command.CommandType = CommandType.StoredProcedure
                            command.CommandText = "QRY_QuantityStandard_GetMinQtyChecked"

                            command.Parameters.AddWithValue("@QuantityReceived", iQuantityReceived)

                            ' The procedure receives whether the flag in _qaFlagId is a rejection,
                            ' so the minimum can differ between rejected and accepted assessments.
                            If _lookup.GetQAFlag_IsRejection(_qaFlagId) = True Then
                                command.Parameters.AddWithValue("@Reject", True)
                            Else
                                command.Parameters.AddWithValue("@Reject", False)
                            End If

                            Dim iMinQtyChecked As Integer
                            Try
                                ' A null result becomes 0, and any response of 0 or more then
                                ' passes. The command is disposed even if the call throws, and the
                                ' exception then reaches the outer Catch.
                                iMinQtyChecked = CType(NullToZero(command.ExecuteScalar), Integer)
                            Finally
                                command.Dispose()
                            End Try
                            command = Nothing

                            ' The cell turns red on a shortfall and green otherwise, with white
                            ' text in both cases.
                            If NullToZero(headerRow.Cells("Response").Value) < iMinQtyChecked Then
                                headerRow.Cells("Response").Appearance.BackColor = QAFlagColour(SystemGlobals.eQAFlag.Red)
                                headerRow.Cells("Response").Appearance.ForeColor = Color.White
                                ' The message is shown only while _packsAreEntered is False. That
                                ' field is set by the lookup 45 branch, so once a lookup 45
                                ' response has been validated, a shortfall here only colours the
                                ' cell.
                                If blnShowMessage And _packsAreEntered = False Then
                                    CustomMessageBox(myResources.LookupResource("MSG_MinValueNotMet").Replace("{VALUE}", CStr(headerRow.Cells("HeaderText").Value)),
                                                     ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                End If
                                'Exit Function (Check that qty samples is less than qty received)
                                If _packsAreEntered Then
                                    ' When packs are entered, the shortfall does not block, and
                                    ' the function returns True through NextSection. Otherwise
                                    ' Exit Function returns False.
                                    GoTo NextSection
                                Else
                                    Exit Function
                                End If
                            Else
                                headerRow.Cells("Response").Appearance.BackColor = QAFlagColour(SystemGlobals.eQAFlag.Green)
                                headerRow.Cells("Response").Appearance.ForeColor = Color.White
                            End If
                        Else
                            ' A zero lookup 17 quantity clears any earlier red or green by copying
                            ' the first cell's colours.
                            headerRow.Cells("Response").Appearance.BackColor = headerRow.Cells(0).Appearance.BackColor
                            headerRow.Cells("Response").Appearance.ForeColor = headerRow.Cells(0).Appearance.ForeColor
                        End If
                    End If
                Else
                    headerRow.Cells("Response").Appearance.BackColor = headerRow.Cells(0).Appearance.BackColor
                    headerRow.Cells("Response").Appearance.ForeColor = headerRow.Cells(0).Appearance.ForeColor
                End If


            ElseIf lookupId = 45 Then
                'Check if response < minimum count
                If Not IsNull(headerRow.Cells("Response").Value) Then
                    ' Set as soon as this row has a Response, whatever the minimum check below
                    ' finds. It stays set, which later relaxes the lookup 18 check.
                    _packsAreEntered = True
                    'Get qty F3 response from the header
                    Dim iQtyF3 As Integer = 0
                    With CType(gridHeader.DataSource, DataTable)
                        Dim lookupQtyF3 As Integer = 48
                        Dim drQtyF3() As DataRow = .Select("DataLookupID='" & lookupQtyF3 & "'")
                        ' The quantity sent to the stored procedure comes from the lookup 48 row,
                        ' not from lookup 17. A missing or null value gives 0, and the check is
                        ' then skipped.
                        If drQtyF3.Count > 0 Then iQtyF3 = CType(NullToZero(drQtyF3(0).Item("Response")), Integer)
                    End With

                    'Check quantity standard if enabled
                    If NullToZero(_config.GetSetting(clsConfig.eOptionID.QuantityStandards)) = 1 Then
                        If iQtyF3 > 0 Then
                            'Check if minimum qty checked is reached
                            Dim command = New SqlCommand()
                            command.Connection = myDb.cnn
                            command.CommandType = CommandType.StoredProcedure
                            command.CommandText = "QRY_QuantityStandard_GetMinQtyChecked"

                            command.Parameters.AddWithValue("@QuantityReceived", iQtyF3)

                            If _lookup.GetQAFlag_IsRejection(_qaFlagId) = True Then
                                command.Parameters.AddWithValue("@Reject", True)
                            Else
                                command.Parameters.AddWithValue("@Reject", False)
                            End If

                            Dim iMinQtyChecked As Integer
                            Try
                                iMinQtyChecked = CType(NullToZero(command.ExecuteScalar), Integer)
                            Finally
                                command.Dispose()
                            End Try
                            command = Nothing

                            ' Unlike lookup 18, a shortfall here always fails with False, and the
                            ' message depends only on blnShowMessage.
                            If NullToZero(headerRow.Cells("Response").Value) < iMinQtyChecked Then
                                headerRow.Cells("Response").Appearance.BackColor = QAFlagColour(SystemGlobals.eQAFlag.Red)
                                headerRow.Cells("Response").Appearance.ForeColor = Color.White
                                If blnShowMessage Then
                                    CustomMessageBox(myResources.LookupResource("MSG_MinValueNotMet").Replace("{VALUE}", CStr(headerRow.Cells("HeaderText").Value)),
                                                     ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                End If
                                'Exit Function (Check that qty samples is less than qty received)
                                Exit Function
                            Else
                                headerRow.Cells("Response").Appearance.BackColor = QAFlagColour(SystemGlobals.eQAFlag.Green)
                                headerRow.Cells("Response").Appearance.ForeColor = Color.White
                            End If
                        Else
                            headerRow.Cells("Response").Appearance.BackColor = headerRow.Cells(0).Appearance.BackColor
                            headerRow.Cells("Response").Appearance.ForeColor = headerRow.Cells(0).Appearance.ForeColor
                        End If
                    End If

                Else
                    headerRow.Cells("Response").Appearance.BackColor = headerRow.Cells(0).Appearance.BackColor
                    headerRow.Cells("Response").Appearance.ForeColor = headerRow.Cells(0).Appearance.ForeColor
                End If
            ElseIf lookupId = 39 Then
                ' A Response that is not a date leaves the colours unchanged and passes.
                If Not IsNull(headerRow.Cells("Response").Value) Then
                    If IsDate(headerRow.Cells("Response").Value) Then
                        Dim _dateReceived As Date = CType(headerRow.Cells("Response").Value, Date)
                        Dim _lowerDateReceivedThreshold As Date
                        ' The lower bound is the lookup 16 row's Response, or today when that row
                        ' is missing or empty. If that Response cannot convert to a date, the
                        ' exception is logged and the function returns False.
                        Dim drLowerDateReceivedThreshold() As DataRow = CType(gridHeader.DataSource, DataTable).Select("DataLookupID='" & "16" & "'")
                        If drLowerDateReceivedThreshold.Count > 0 Then
                            If Not IsNull(drLowerDateReceivedThreshold(0).Item("Response")) Then
                                _lowerDateReceivedThreshold = drLowerDateReceivedThreshold(0).Item("Response")
                            Else
                                _lowerDateReceivedThreshold = CDate(Date.Today)
                            End If
                        Else
                            _lowerDateReceivedThreshold = CDate(Date.Today)
                        End If
                        ' A date before the bound turns red. A date on or after it resets to the
                        ' first cell's colours.
                        If _dateReceived < _lowerDateReceivedThreshold Then
                            headerRow.Cells("Response").Appearance.BackColor = QAFlagColour(SystemGlobals.eQAFlag.Red)
                            headerRow.Cells("Response").Appearance.ForeColor = Color.White
                            ' The red date is rejected only when the AllowFutureReceiptDate
                            ' setting is False. When the setting is True, the cell stays red but
                            ' the row passes through NextSection.
                            If _config.GetSetting(clsConfig.eOptionID.AllowFutureReceiptDate) = False Then
                                If blnShowMessage Then
                                    CustomMessageBox(myResources.LookupResource("MSG_InvalidDatePrevious").Replace("{DATE}", CStr(headerRow.Cells("HeaderText").Value)),
                                                     ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                End If
                                Exit Try
                            End If
                        Else
                            headerRow.Cells("Response").Appearance.BackColor = headerRow.Cells(0).Appearance.BackColor
                            headerRow.Cells("Response").Appearance.ForeColor = headerRow.Cells(0).Appearance.ForeColor

                        End If
                    End If
                Else
                    headerRow.Cells("Response").Appearance.BackColor = headerRow.Cells(0).Appearance.BackColor
                    headerRow.Cells("Response").Appearance.ForeColor = headerRow.Cells(0).Appearance.ForeColor
                End If

            ElseIf lookupId = 56 Then
                'Display colours based on supplier approval status 
                Dim cell As UltraGridCell = headerRow.Cells("Response")
                ' An empty Response skips colouring and passes.
                Dim memberValue = cell.Value
                If IsNull(memberValue) Then GoTo NextSection
                ' The Response is used directly as an eQAFlag value, so its colours come from
                ' QAFlagColour and QAFlagForeColour.
                Dim actionCode = CType(memberValue, eQAFlag)
                cell.Appearance.BackColor = QAFlagColour(actionCode)
                cell.Appearance.ForeColor = QAFlagForeColour(actionCode)

                ' Only a Yellow flag fails, and only while SupplierApprovalMobileAction is 1.
                ' Other flags just colour the cell and pass.
                If SupplierApprovalMobileAction = 1 AndAlso
                    actionCode.Equals(eQAFlag.Yellow) Then

                    If blnShowMessage Then
                        CustomMessageBox(myResources.LookupResource("MSG_SupplierApprovalCheckGrower"), ApplicationName,
                                         MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                    End If

                    ' Setting the function name gives False explicitly. Exit Try then skips the
                    ' hotsheet step.
                    ValidateHeaderRow = False
                    Exit Try


                End If

            ElseIf lookupId = 2 Then
                Dim intSupplierID As Integer
                Dim cell As UltraGridCell = headerRow.Cells("Response")
                ' Uses the supplier row's Response, or 0, together with this row's Response to ask
                ' for the worst earlier flag for that pair.
                intSupplierID = IntHeaderLookup(clsDataLookup.eDataLookupID.Supplier)
                Dim stockCodeID As Single
                stockCodeID = NullToZero(cell.Value)
                ' NoColour resets the cell. Any other flag colours it. This branch never fails the
                ' row.
                Dim oQAFlagID As eQAFlag = _response.GetPreviousWorstQAFlag(intSupplierID, stockCodeID)
                If oQAFlagID = eQAFlag.NoColour Then
                    ResetCellColour(cell)
                Else
                    cell.Appearance.BackColor = QAFlagColour(oQAFlagID)
                    cell.Appearance.ForeColor = QAFlagForeColour(oQAFlagID)
                End If


            End If
' Reached by every GoTo above and by every branch that does not exit, but not after Exit Try or
' Exit Function.
NextSection:
            ' Rows whose SourceObjectColumn is "hotsheet", in any case, get colours that replace
            ' any set above. A true Response gives blue with white text, and any other value
            ' resets the cell.
            If ConvString(headerRow.Cells("SourceObjectColumn").Value).ToLower = "hotsheet" Then
                Dim cell As UltraGridCell = headerRow.Cells("Response")
                If ConvBoolean(cell.Value) Then
                    SetCellColour(cell, Color.Blue, Color.White)
                Else
                    ResetCellColour(cell)
                End If
            End If

            ' Only reaching this line gives True. Every earlier exit leaves the default False.
            Return True


        Catch ex As Exception
            ' Logged at warning level. The function then returns False, so an error blocks the row
            ' in ValidateGridRow.
            ErrLog.WriteToErrLog(ex, "frmAssessment ValidateHeaderRow", eErrorLevel.Warning)
        End Try

    End Function


    ''' <summary>
    ''' Turns a QA flag into colours. NoColour resets the cell instead of looking up a colour.
    ''' </summary>
    Private Sub SetCellColour(cell As UltraGridCell, qaFlagId as SystemGlobals.eQAFlag)
        If qaFlagId = eQAFlag.NoColour Then
            ResetCellColour(cell)
            Return
        End If

        SetCellColour(cell, QAFlagColour(qaFlagId), QAFlagForeColour(qaFlagId))
    End Sub

    ''' <summary>
    ''' Sets both colours together, so callers never leave a cell with only one of them changed.
    ''' </summary>
    Private Sub SetCellColour(cell As UltraGridCell, backColour as Color, foreColour as Color)
        cell.Appearance.BackColor = backColour
        cell.Appearance.ForeColor = foreColour
    End Sub

    ''' <summary>
    ''' The neutral colours are whatever the row's first cell currently shows. If that cell has
    ''' itself been coloured, the reset copies those colours.
    ''' </summary>
    Private Sub ResetCellColour(cell As UltraGridCell)
        ' get the row that this cell belongs to
        Dim row As UltraGridRow = cell.Row

        ' resets the cell's colors to those used for the first cell in the row
        cell.Appearance.BackColor = row.Cells(0).Appearance.BackColor
        cell.Appearance.ForeColor = row.Cells(0).Appearance.ForeColor
    End Sub

#End Region

End Class
