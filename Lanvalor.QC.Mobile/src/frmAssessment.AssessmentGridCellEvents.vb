' Handles cell events for the assessment grids on the form. When a cell is activated, it builds
' the guidance text and the guidance button state for the active question. Before edit mode ends,
' it asks the user about a numeric response that is out of range. After a cell changes, it
' validates the row, re-runs row and assessment constraint checks, fills ResponseText from
' Response, and recalculates formula cells that reference the changed cell. CheckRowSystemQuestion
' handles rows whose Sys_Question is SampleCount or SampleWeight. It compares the entered quantity
' with a minimum from a stored procedure and with a quantity held in the header grid.
' gridAssessment, gridShelfLife and gridMultiCheck share these paths, with gridMultiCheck using
' suffixed column names and its own update routine.
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals
Imports System.Data.SqlClient

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Set True by AfterCellUpdate for the grids other than gridMultiCheck. While it is True, a
    ''' call for the same column key as l returns at once.
    ''' </summary>
    Private k As Boolean
    ''' <summary>
    ''' Column key recorded by the AfterCellUpdate call that set k. It is compared with the key of
    ''' each later call until both are cleared.
    ''' </summary>
    Private l As String
    Private n As Boolean

#End Region

#Region "Grid Events"

    ''' <summary>
    ''' Returns False only when the quantity checks below leave QA flag 3 on the response. Rows
    ''' without Sys_Question, rows with matching _questionConstraints entries, empty responses and
    ''' other Sys_Question values return True. When showMessage is False, no message boxes appear
    ''' and later rows with ScoreCalculationID 2 are re-checked through CheckRowConstraints.
    ''' </summary>
    Private Function CheckRowSystemQuestion(ByVal row As UltraGridRow, ByVal grid As UltraGrid, ByVal showMessage As Boolean) As Boolean
        Try
            Dim fieldResponse As String
            Dim fieldAssessmentQuestionID As String
            Dim fieldQAFlagID As String
            Dim fieldAttributeText As String

            ' gridMultiCheck keeps one set of Response_ and QAFlagID_ columns per check, selected
            ' by _currentCheckSuffix. With a suffix s, the columns read are Response_s and
            ' QAFlagID_s, and the question ID comes from AssessmentSourceID.
            If grid.Name <> gridMultiCheck.Name Then
                fieldResponse = "Response"
                fieldAssessmentQuestionID = "AssessmentQuestionID"
                fieldQAFlagID = "Recommended_QAFlagID"
                fieldAttributeText = "Question"
            Else
                fieldResponse = "Response_" & _currentCheckSuffix
                fieldAssessmentQuestionID = "AssessmentSourceID"
                fieldQAFlagID = "QAFlagID_" & _currentCheckSuffix
                fieldAttributeText = "AttributeText"
            End If

            ' The result defaults to True, so every early exit and every path that never sets flag
            ' 3 reports the row as passing.
            CheckRowSystemQuestion = True

            If IsNull(row.Cells("Sys_Question").Value) Then Exit Function

            Dim assessmentQuestionID As Integer = CInt(NullToZero(row.Cells(fieldAssessmentQuestionID).Value))
            ' The ID is concatenated into the filter, so a null ID filters on 0. The sample logic
            ' below runs only when no constraint row matches and a response exists.
            Dim questionRows As DataRow() = _questionConstraints.Select("AssessmentQuestionID = " & assessmentQuestionID)

            If questionRows.Length = 0 And Not IsNull(row.Cells(fieldResponse).Value) Then
                Select Case ConvString(row.Cells("Sys_Question").Value)
                    Case "SampleCount", "SampleWeight"
                        ' Only the silent pass touches later rows. The test compares grid indexes,
                        ' so the current order of rows in the grid decides which rows are
                        ' re-checked.
                        If Not showMessage Then
                            'Set filters to false for all rows after (result > than) current row
                            'Only for rows with action 'Count'
                            For Each r As UltraGridRow In grid.Rows
                                If r.Index > row.Index Then
                                    If NullToZero(r.Cells("ScoreCalculationID").Value) = 2 Then
                                        CheckRowConstraints(r, grid, True)
                                    End If
                                End If
                            Next
                        End If

                        'Retrieve sample size from datalist
                        Dim dtHeader As DataTable = gridHeader.DataSource
                        ' The quantity logic continues only when the header holds no row with
                        ' DataLookupID 18. If such a row exists, the function returns True without
                        ' changing any flag.
                        Dim dataListRows As DataRow() = dtHeader.Select("DataLookupID='18'")
                        If dataListRows.Count() = 0 Then
                            'stored so that we can check for changes.
                            _response.QuantityChecked = CInt(NullToZero(row.Cells(fieldResponse).Value))

                            'make suggestions according to standard only if option to do so is turned on:
                            If NullToZero(_config.GetSetting(clsConfig.eOptionID.ufs_System_MakeSuggestions)) = 1 Then
                                ' The response cell's colours are reset to the ID cell's colours
                                ' and its flag is cleared first. Because of this, a flag from an
                                ' earlier value does not survive when quantityReceived is 0 and
                                ' the checks below are skipped.
                                row.Cells(fieldResponse).Appearance.BackColor = row.Cells(fieldAssessmentQuestionID).Appearance.BackColor
                                row.Cells(fieldResponse).Appearance.ForeColor = SystemColors.ControlText
                                row.Cells(fieldQAFlagID).Value = DBNull.Value

                                Dim quantityReceived As Integer = 0
                                ' quantityReceived is read from the header row with DataLookupID
                                ' 17, using the column named by fieldResponse. With no such row,
                                ' or a null or zero value, it stays 0 and no flag is set.
                                dataListRows = dtHeader.Select("DataLookupID='17'")
                                If dataListRows.Count() > 0 Then
                                    quantityReceived = CInt(NullToZero(dataListRows(0)(fieldResponse)))
                                End If

                                If quantityReceived > 0 Then
                                    Dim minQty As Integer
                                    ' The stored procedure gets the received quantity, with
                                    ' @Reject True when either radQARed or radRed_Overall is
                                    ' checked. A null result becomes 0, so any response of 0 or
                                    ' more then passes the minimum test.
                                    Dim command As New SqlCommand
                                    command.Connection = myDb.cnn
                                    command.CommandType = CommandType.StoredProcedure
                                    command.CommandText = "QRY_QuantityStandard_GetMinQtyChecked"

                                    command.Parameters.AddWithValue("@QuantityReceived", quantityReceived)
                                    If radQARed.Checked Or radRed_Overall.Checked Then
                                        command.Parameters.AddWithValue("@Reject", True)
                                    Else
                                        command.Parameters.AddWithValue("@Reject", False)
                                    End If
                                    minQty = CInt(NullToZero(command.ExecuteScalar()))
                                    command = Nothing

                                    ' Example: with quantityReceived 50 and minQty 8, a response
                                    ' of 5 gets flag 3 here. A response of 60 gets flag 1 here but
                                    ' then exceeds 50 and is set to 3 below. A response of 20 ends
                                    ' with flag 1.
                                    If NullToZero(row.Cells(fieldResponse).Value) < minQty Then
                                        row.Cells(fieldQAFlagID).Value = 3
                                        If showMessage Then CustomMessageBox(myResources.LookupResource("MSG_MinValueNotMet").Replace("{VALUE}", CStr(row.Cells(fieldAttributeText).Value)), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    Else
                                        row.Cells(fieldQAFlagID).Value = 1
                                    End If

                                    ' The upper-bound test runs after the minimum test, so it can
                                    ' replace the 1 set above with 3. Each exceeded bound shows
                                    ' its own message when showMessage is True.
                                    If NullToZero(row.Cells(fieldResponse).Value) > quantityReceived Then
                                        row.Cells(fieldQAFlagID).Value = 3
                                        If showMessage Then CustomMessageBox(myResources.LookupResource("MSG_QuantityCheckedExceeded"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    ElseIf IsNull(row.Cells(fieldQAFlagID).Value) Then
                                        row.Cells(fieldQAFlagID).Value = 1
                                    End If
                                End If

                                ' The response cell takes the colour for its flag. Flag 3 is the
                                ' value that turns the result to False.
                                If Not IsNull(row.Cells(fieldQAFlagID).Value) Then
                                    row.Cells(fieldResponse).Appearance.BackColor = QAFlagColour(CType(CInt(row.Cells(fieldQAFlagID).Value), eQAFlag))
                                    If row.Cells(fieldQAFlagID).Value = 3 Then
                                        CheckRowSystemQuestion = False
                                    End If
                                End If
                                ' White text is used whenever the response background differs from
                                ' the background of the question text cell.
                                If row.Cells(fieldResponse).Appearance.BackColor <> row.Cells(fieldAttributeText).Appearance.BackColor Then
                                    row.Cells(fieldResponse).Appearance.ForeColor = Color.White
                                End If
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment CheckRowConstraints")
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the guidance panel each time a cell is activated. The text is cleared, then
    ''' gathered from lookup guidance, ShortGuidance and the _guidance row matching GuidanceID, in
    ''' an order set by ufsShowTakeNotes. The button is enabled from the URL and attachment counts,
    ''' and the active row is scrolled into view.
    ''' </summary>
    Private Sub gridAssessment_AfterCellActivate(sender As Object, e As EventArgs) Handles gridAssessment.AfterCellActivate
        Try
            txtQuestionGuidance.Text = ""
            ' ActiveRow must be set. If it is Nothing, the exception is logged at Medium level and
            ' the text box stays cleared.
            Dim dataType As Integer = CInt(NullToZero(gridAssessment.ActiveRow.Cells("DataTypeID").Value))
            Dim dataLookupID As Integer = CInt(NullToZero(gridAssessment.ActiveRow.Cells("DataLookupID").Value))

            ' When the dataType is 9 or 10
            ' and we use the existing idea of passing a lookupID as the last parameter to 

            Select Case (dataType)
                ' For data type 10, the lookup ID passed to LookupConstraintGuidance comes from
                ' CustomLookupID. Type 9 and all other types keep DataLookupID.
                Case 9, 10
                    If (dataType = 9) Then
                        ' We want to use the underlying header datatype 
                        dataLookupID = CInt(NullToZero(gridAssessment.ActiveRow.Cells("DataLookupID").Value))
                    Else
                        ' We pass the lookupID from the custom list associated with the row
                        dataLookupID = CInt(NullToZero(gridAssessment.ActiveRow.Cells("CustomLookupID").Value))
                    End If
                Case Else
            End Select

            Dim guidanceAttachmentCount As Integer = 0
            ' guidanceAttachmentCount is passed so LookupConstraintGuidance can report attachments
            ' on the constraints' guidance, which is checked further down.
            Dim lookupGuidance As String = LookupConstraintGuidance(gridAssessment.ActiveRow.Cells("AssessmentQuestionID").Value, dataType, dataLookupID, guidanceAttachmentCount)
            Dim constraintGuidance As String = ""
            ' Tag carries the current question's GuidanceURL. It is cleared first so a URL from
            ' the previously active row cannot enable the button.
            btnQuestionGuidance.Tag = Nothing 'Reset the attachment info
            Dim guidanceID As Integer = CInt(NullToZero(gridAssessment.ActiveRow.Cells("GuidanceID").Value))

            Dim hasAttachments As Boolean = False
            If guidanceID > 0 Then
                Dim rows() As DataRow = _guidance.Select("GuidanceID = " & guidanceID)
                If rows.Length > 0 Then
                    Dim row As DataRow = rows(0)
                    If Not IsNull(row("GuidanceString")) Then constraintGuidance = row("GuidanceString").ToString()
                    btnQuestionGuidance.Tag = row("GuidanceURL").ToString() 'Get the attachment (if any)
                    ' hasAttachments becomes True when either NumAttachments or
                    ' NumLinkedAttachments is above 0.
                    hasAttachments = CBool(row("NumAttachments") > 0)
                    If Not hasAttachments Then hasAttachments = CBool(row("NumLinkedAttachments") > 0)
                End If
            End If

            ' With the option on, the order is ShortGuidance, then the _guidance text, then lookup
            ' guidance; with it off, lookup guidance comes first. Each part is prefixed with a
            ' newline only when text already exists, so the box never starts with a blank line.
            If CBool(_config.GetSetting(clsConfig.eOptionID.ufsShowTakeNotes)) Then
                If ConvString(gridAssessment.ActiveRow.Cells("ShortGuidance").Text).Length > 0 Then
                    If txtQuestionGuidance.TextLength > 0 Then
                        txtQuestionGuidance.Text += vbNewLine & ConvString(gridAssessment.ActiveRow.Cells("ShortGuidance").Text)
                    Else
                        txtQuestionGuidance.Text = ConvString(gridAssessment.ActiveRow.Cells("ShortGuidance").Text)
                    End If
                End If

                If constraintGuidance.Length > 0 Then
                    If txtQuestionGuidance.TextLength > 0 Then
                        txtQuestionGuidance.Text += vbNewLine & constraintGuidance
                    Else
                        txtQuestionGuidance.Text = constraintGuidance
                    End If
                End If

                If lookupGuidance.Length > 0 Then
                    If txtQuestionGuidance.TextLength > 0 Then
                        txtQuestionGuidance.Text += vbNewLine & lookupGuidance
                    Else
                        txtQuestionGuidance.Text = lookupGuidance
                    End If
                End If
            Else
                If lookupGuidance.Length > 0 Then
                    If txtQuestionGuidance.TextLength > 0 Then
                        txtQuestionGuidance.Text += vbNewLine & lookupGuidance
                    Else
                        txtQuestionGuidance.Text = lookupGuidance
                    End If
                End If
                If ConvString(gridAssessment.ActiveRow.Cells("ShortGuidance").Text).Length > 0 Then
                    If txtQuestionGuidance.TextLength > 0 Then
                        txtQuestionGuidance.Text += vbNewLine & ConvString(gridAssessment.ActiveRow.Cells("ShortGuidance").Text)
                    Else
                        txtQuestionGuidance.Text = ConvString(gridAssessment.ActiveRow.Cells("ShortGuidance").Text)
                    End If
                End If
                If constraintGuidance.Length > 0 Then

                    If txtQuestionGuidance.TextLength > 0 Then
                        txtQuestionGuidance.Text += vbNewLine & constraintGuidance
                    Else
                        txtQuestionGuidance.Text = constraintGuidance
                    End If
                End If
            End If

            ' Attachments on the constraints' guidance (guidanceAttachmentCount) enable the
            ' guidance button even without a URL or attachments on the question's own guidance.
            If guidanceAttachmentCount > 0 Then hasAttachments = True

            With btnQuestionGuidance
                If Not IsNull(.Tag) Or hasAttachments Then
                    .Enabled = True
                    .Image = myImages.LoadImage("preview_16")
                    .ForeColor = SystemColors.WindowText
                Else
                    .Enabled = False
                    .Image = Nothing
                End If

                ' The panel is shown at a fixed height of 55 whenever there is text or the button
                ' is enabled. The button text turns red when ufsParamGuidanceDefaultExpand is 0
                ' and there is text, or when the text is longer than 100 characters. Example: 120
                ' characters with the option set to 1 takes the second branch. In both cases
                ' Enabled is forced True, even with no URL or attachments.
                If txtQuestionGuidance.TextLength > 0 Or .Enabled Then
                    .Visible = True
                    txtQuestionGuidance.Visible = True
                    txtQuestionGuidance.Height = 55
                    If CBool(_config.GetSetting(clsConfig.eOptionID.ufsParamGuidanceDefaultExpand) = 0 And txtQuestionGuidance.TextLength > 0) Then
                        .ForeColor = Color.Red
                        .Enabled = True
                    ElseIf txtQuestionGuidance.TextLength > 100 Then
                        .ForeColor = Color.Red
                        .Enabled = True
                    End If

                Else
                    .Visible = False
                    txtQuestionGuidance.Visible = False
                    gridAssessment.Refresh()
                End If
            End With

            Dim activeRow As UltraGridRow = gridAssessment.ActiveRow
            ' Scrolls the active row into view in both the row scroll region and the column scroll
            ' region.
            gridAssessment.ActiveRowScrollRegion.ScrollRowIntoView(activeRow)
            gridAssessment.ActiveColScrollRegion.ScrollRowIntoView(activeRow, gridAssessment.ActiveRowScrollRegion)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridAssessment_AfterCellActivate", eErrorLevel.Medium)
        End Try
    End Sub

    'this handles the BeforeExitEditMode event of the gridAssessment control
    Private Sub gridAssessment_BeforeExitEditMode(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventArgs) Handles gridAssessment.BeforeExitEditMode
        ' Only the Response column with DataTypeID 7 or 8 is checked. Underscores are removed from
        ' the displayed text, so "1_2_" becomes "12". If the result is numeric and outside the
        ' question's minimum and maximum, the user is asked. Yes keeps the cell active and cancels
        ' leaving edit mode; No lets the value stand.
        Try
            Dim grid As UltraGrid = CType(sender, UltraGrid)
            Dim columnKey As String = grid.ActiveCell.Column.Key
            If columnKey = "Response" Then
                Dim dataType As Single = NullToZero(grid.ActiveCell.Row.Cells("DataTypeID").Value)
                If dataType = 7 OrElse dataType = 8 Then
                    Dim strData As String = Replace(grid.ActiveCell.Text, "_", "")

                    'Check to see if the display is different from the database value
                    If IsNumeric(strData) Then
                        ' The question ID comes from gridAssessment.ActiveRow and the value from
                        ' the sender's active cell. Both refer to the same grid because this
                        ' handler is wired only to gridAssessment.
                        If Not _response.NumericWithinMinMax(CInt(gridAssessment.ActiveRow.Cells("AssessmentQuestionID").Value), NullToZero(strData)) Then
                            If CustomMessageBox(myResources.LookupResource("MSG_ResponseNotInRange"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                grid.ActiveCell.Row.Cells("Response").Activate()
                                e.Cancel = True
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridAssessment_BeforeExitEditMode", eErrorLevel.High)
        End Try
    End Sub

    'this handles the AfterCellUpdate event of the gridAssessment, gridMultiCheck and gridShelfLife controls
    Private Sub gridAssessment_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles gridAssessment.AfterCellUpdate, gridShelfLife.AfterCellUpdate, gridMultiCheck.AfterCellUpdate
        ' When the rounding setting returns Nothing, numeric ResponseText is rounded to two
        ' decimal places.
        Dim digits As Integer = If(_config.GetSetting(clsConfig.eOptionID.ufsParamRoundQuestionResponse), 2)
        Try
            Dim columnKey As String = e.Cell.Column.Key

            ' Changes to Question or AttributeText return here, before k and l are read or set.
            If columnKey = "Question" OrElse columnKey = "AttributeText" Then Exit Sub

            Dim grid As UltraGrid = CType(sender, UltraGrid)
            'block the events only for gridAssessment so that multi-check grid will still update
            'this is to prevent a bug where the cell update gets fired twice in the same grid
            If grid.Name <> gridMultiCheck.Name Then
                ' The first call records its column key in l and sets k. A later call arriving
                ' with the same key while k is True returns before validation, Row.Update and the
                ' value writes below. A call with a different key proceeds and clears k and l when
                ' it finishes.
                If k Then
                    If l = e.Cell.Column.Key Then Exit Sub
                Else
                    k = True
                    l = e.Cell.Column.Key
                End If
            End If

            'gridMultiCheck has a different update procedure
            If grid.Name = gridMultiCheck.Name Then
                ' An IsCombo change only commits the row; no validation or flag logic runs for it.
                If e.Cell.Column.Key = "IsCombo" Then
                    e.Cell.Row.Update()
                    Exit Sub
                End If

                ' These early exits skip the reset of k and l at the end, and this branch never
                ' sets them.
                If UpdateMultiCheckGrid(e, grid, digits) Then Exit Sub
            Else
                'original code for the single-check grid
                If ValidateGridRow(grid, e.Cell.Row, False, False) Then
                    _response.RecommendedFlag = eQAFlag._NoResponse 'reset the Recommended flag though it would get reset when we call check constraints
                    e.Cell.Row.Update()

                    Select Case e.Cell.Column.Key
                        Case "Response"
                            ' A cleared response resets Score to 0 before the constraints are
                            ' re-run.
                            If IsNull(e.Cell.Row.Cells("Response").Text) Then
                                e.Cell.Row.Cells("Score").Value = 0
                            End If

                            ' Row constraints run before the assessment-wide check. ResponseText
                            ' is then refilled from Response according to DataTypeID, and the row
                            ' is committed again.
                            CheckRowConstraints(e.Cell.Row, grid, True)
                            CheckAssessmentConstraints(False, grid)
                            Select Case NullToZero(e.Cell.Row.Cells("DataTypeID").Value)
                                Case 3 'Date box
                                    If IsDBNull(e.Cell.Row.Cells("Response").Value) Then
                                        e.Cell.Row.Cells("ResponseText").Value = DBNull.Value
                                    Else
                                    e.Cell.Row.Cells("ResponseText").Value = CDate(e.Cell.Row.Cells("Response").Value).ToShortDateString
                                    End If
                                Case 4, 5, 7
                                    e.Cell.Row.Cells("ResponseText").Value = e.Cell.Row.Cells("Response").Value
                                Case 8 'Numeric data type
                                    ' response text will contain the full precision,
                                    ' We need to round the resulting number to match the precision set for the assessment
                                    Dim convertedResponse As Double
                                    ' Example: with digits 2, a response of 3.14159 stores 3.14 in
                                    ' ResponseText while Response keeps its full value. A value
                                    ' that does not parse is copied unchanged.
                                    If Double.TryParse(e.Cell.Row.Cells("Response").Value, convertedResponse) Then
                                        e.Cell.Row.Cells("ResponseText").Value = Math.Round(convertedResponse, digits)
                                    Else
                                        e.Cell.Row.Cells("ResponseText").Value = e.Cell.Row.Cells("Response").Value
                                    End If
                                Case Else
                                    e.Cell.Row.Cells("ResponseText").Value = e.Cell.Row.Cells("Response").Text
                            End Select
                            e.Cell.Row.Update()
                        Case "Score"
                            If Not IsDBNull(e.Cell.Row.Cells("Score").Value) Then
                                ' Scores above 100 are capped at 100 before the constraint check
                                ' for the sending grid. gridMultiCheck never reaches this code.
                                If e.Cell.Row.Cells("Score").Value > 100 Then
                                    e.Cell.Row.Cells("Score").Value = 100
                                End If
                            End If

                            If sender Is gridAssessment Then
                                CheckAssessmentConstraints(False, grid)
                            ElseIf sender Is gridShelfLife Then
                                CheckShelfLifeConstraints()
                            End If
                    End Select

                    'check for formula calculations
                    If _dtFormulaReference IsNot Nothing Then
                        ' _dtFormulaReference maps a changed cell, given as grid name, row index
                        ' and column key, to cells whose formulas use it. Each target cell is
                        ' recalculated from the text in the "<column>Formula" cell of its row.
                        ' Example: a change to Response in row 2 of gridAssessment matches entries
                        ' with ReferenceRow '2' and recomputes each UpdateRow/UpdateColumn cell.
                        Dim formulaRows() As DataRow = _dtFormulaReference.Select("ReferenceGrid='" & grid.Name & "' AND ReferenceRow='" & e.Cell.Row.Index & "' AND ReferenceColumn='" & e.Cell.Column.Key & "'")

                        If formulaRows.Length > 0 Then
                            For Each formRow In formulaRows
                                Dim formulaCell As UltraGridRow = grid.Rows(CInt(formRow("UpdateRow")))
                                Dim formula As String = ConvString(formulaCell.Cells(formRow("UpdateColumn").ToString() & "Formula").Value)
                                If Not IsNull(formula) Then
                                    formulaCell.Cells(formRow("UpdateColumn")).Value = CalculateFormula(formula)
                                End If
                            Next
                        End If
                    End If
                Else
                    ' When ValidateGridRow returns False, a Response change resets the cell colour
                    ' to the ID cell's colour and sets Score to 0. An edit in the first row also
                    ' resets the recommended flag and the status label to no response.
                    Select Case e.Cell.Column.Key
                        Case "Response"
                            e.Cell.Row.Cells("Response").Appearance.BackColor = e.Cell.Row.Cells("AssessmentQuestionID").Appearance.BackColor
                            e.Cell.Row.Cells("Score").Value = 0
                            CheckAssessmentConstraints(False, grid)
                    End Select

                    If e.Cell.Row.Index = 0 Then
                        _response.RecommendedFlag = eQAFlag._NoResponse
                        lblQAFlag_Status.BackColor = Color.Gray
                        lblQAFlag_Status.Text = QAFlagText(eQAFlag._NoResponse)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridAssessment_AfterCellUpdate")
        End Try
        ' These lines run after a logged exception too, but not after the Exit Sub returns above.
        k = False
        l = ""
    End Sub

#End Region

End Class
