' Builds and refreshes the multi-check grid, where each child check is a set of numbered columns
' such as Response_n, Response_Text_n, QAFlagID_n and ResponseSourceID_n. The up and down buttons
' change the number of checks in _dtMultiCheck and then rebuild the grid through
' FillMultiCheckGrid. On the first call, FillMultiCheckGrid with initialLoad True runs
' InitialiseMultiCheckGrid, which loads _dtMultiCheck, copies header defaults, inserts splitter
' rows and loads _assessmentSamples. Later calls reuse those tables, so the initial load must come
' first. Shared state includes _totalChildChecks, _currentCheckSuffix and _questionColumnWidth,
' which later steps read.
Imports System.Drawing.Printing
Imports Infragistics.Win.UltraWinGrid
Imports Lanvalor.QC.Common.SystemGlobals
Imports System.Data.SqlClient
Imports Infragistics.Win
Imports Lanvalor.QC.Common
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region " Module Level Objects "

#End Region

#Region " Button Events "

    ''' <summary>
    ''' Adds one child check, up to a cap of 50. At 50 the click does nothing, and with no loaded
    ''' assessment (AssessmentID 0) it exits at once.
    ''' </summary>
    Private Sub btnMultiChecksUp_Click(sender As Object, e As EventArgs) Handles btnMultiChecksUp.Click
        Try
            If _response.AssessmentID = 0 Then Exit Sub
            If _totalChildChecks < 50 Then
                txtNumMultiChecks.Text = (_totalChildChecks + 1).ToString
                ' Adding a check marks the response's recommended flag as NotCompleted before the
                ' new columns are added and the grid is rebuilt.
                _response.RecommendedFlag = SystemGlobals.eQAFlag.NotCompleted
                AddMultiCheckToTable()
                FillMultiCheckGrid()
                If cboQuestionSection.Visible Then
                    'Dummy action to refresh summary column:
                    Dim i As Integer = cboQuestionSection.SelectedIndex
                    ' Assigning 0 and then the saved index changes the selection twice, so the
                    ' section's change handling runs again.
                    cboQuestionSection.SelectedIndex = 0
                    cboQuestionSection.SelectedIndex = i
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged and swallowed, so a failed click just leaves the grid as far
            ' as it got.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment btnMultiChecksUp_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the last child check but never goes below one. Once the assessment is saved
    ''' (_isSaved), a warning is shown instead and nothing is removed.
    ''' </summary>
    Private Sub btnMultiChecksDown_Click(sender As Object, e As EventArgs) Handles btnMultiChecksDown.Click
        Try
            If _totalChildChecks <= 1 Then Exit Sub
            If _isSaved Then
                SystemGlobals.CustomMessageBox(SystemGlobals.myResources.LookupResource("MSG_CannotRemoveChildCheck"), SystemGlobals.ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, 0, 0)
            Else
                If _totalChildChecks > 1 Then
                    txtNumMultiChecks.Text = (_totalChildChecks - 1).ToString
                    RemoveMultiCheckFromTable()
                    FillMultiCheckGrid()
                    If cboQuestionSection.Visible Then
                        'Dummy action to refresh summary column:
                        Dim i As Integer = cboQuestionSection.SelectedIndex
                        cboQuestionSection.SelectedIndex = 0
                        cboQuestionSection.SelectedIndex = i
                    End If
                End If
            End If
        Catch ex As Exception
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment btnMultiChecksDown_Click", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

#End Region

#Region " MultiCheck Grid Methods "

    ''' <summary>
    ''' Loads the multi-check rows into _dtMultiCheck, fills header-sourced rows from copied header
    ''' values, inserts two Splitter rows, and loads the question samples that FillMultiCheckGrid
    ''' later tags with a Postfix.
    ''' </summary>
    Private Sub InitialiseMultiCheckGrid()

        _dtFormulaReference = BuildFormulaReferenceDataTable()

        ' Only MultiAudit passes the header grid's table to the query; every other format passes
        ' Nothing.
        If _assessmentFormat = SystemGlobals.eAssessmentFormat.MultiAudit Then
            'For MultiAudit, we just get the current question:
            _dtMultiCheck = _response.GetAssessment_Multi(_response.AssessmentTypeID, _response.AssessmentID, _response.ResponseID, CType(gridHeader.DataSource, DataTable))
        Else
            _dtMultiCheck = _response.GetAssessment_Multi(_response.AssessmentTypeID, _response.AssessmentID, _response.ResponseID, Nothing)
        End If

        'If a variable has been copied from the header, update the default value in the multi-check table:
        For Each row As UltraGridRow In gridHeader.Rows
            ' Only header variables marked both VariableItem and AllowCopy are copied. They go
            ' only into check 1 (Response_1), and only where that cell is still null, so existing
            ' answers are kept.
            If row.Cells("VariableItem").Value = True And row.Cells("AllowCopy").Value = True Then
                For Each dr In _dtMultiCheck.Rows
                    If dr.Item("DataSource") = "QMS_AssessmentHeader" And SystemGlobals.NullToZero(dr.Item("AssessmentSourceID")) = row.Cells("AssessmentHeaderID").Value Then
                        If SystemGlobals.IsNull(dr.Item("Response_1")) Then
                            dr.Item("Response_1") = row.Cells("Response").Value
                            dr.Item("Response_Text_1") = row.Cells("ResponseText").Value
                        End If
                    End If
                Next
            End If
        Next

        'Add Question header row after parent header row:
        Dim iQRow As Integer
        ' The loop keeps overwriting these, so each ends at the last place the sequence changes.
        ' If no change from header to question, or from question to response, is found, the index
        ' stays 0.
        Dim iRRow As Integer
        For i = 1 To _dtMultiCheck.Rows.Count - 1
            If _dtMultiCheck.Rows(i).Item("DataSource") = "QMS_AssessmentQuestion" And _dtMultiCheck.Rows(i - 1).Item("DataSource") = "QMS_AssessmentHeader" Then
                iQRow = i
            End If
            If _dtMultiCheck.Rows(i).Item("DataSource") = "QMS_Response" And _dtMultiCheck.Rows(i - 1).Item("DataSource") = "QMS_AssessmentQuestion" Then
                iRRow = i
            End If
        Next

        'Insert question header after parent header row:
        Dim dr1 As System.Data.DataRow = _dtMultiCheck.NewRow()
        dr1.Item("DataSource") = "Splitter"
        ' The first insert shifts every later row down by one, which is why the second insert uses
        ' iRRow + 1. For example, with rows H,H,Q,Q,R: iQRow=2 and iRRow=4, the first insert gives
        ' H,H,S,Q,Q,R, and R now sits at 5, so the insert at 5 gives H,H,S,Q,Q,S,R.
        _dtMultiCheck.Rows.InsertAt(dr1, iQRow)
        Dim dr2 As System.Data.DataRow = _dtMultiCheck.NewRow()
        dr2.Item("DataSource") = "Splitter"
        _dtMultiCheck.Rows.InsertAt(dr2, iRRow + 1)

        _assessmentSamples = _response.GetResponseQuestionSamples

    End Sub

    ''' <summary>
    ''' Rebuilds the grid from _dtMultiCheck. It sets visible columns, widths, flag colours and
    ''' captions, puts the last check's first editable cell into edit mode, and re-evaluates header
    ''' formulas. With initialLoad True it first builds the table through InitialiseMultiCheckGrid.
    ''' </summary>
    Private Sub FillMultiCheckGrid(Optional ByVal initialLoad As Boolean = False)

        Try

            If initialLoad Then InitialiseMultiCheckGrid()

            'Get total no of child checks:
            _totalChildChecks = _response.GetChildCheckCount(_dtMultiCheck.Columns, "Comments_")

            'Display total no of child checks per question:
            txtNumMultiChecks.Text = _totalChildChecks.ToString

            'Add Postfix column for sample dt:
            If Not _assessmentSamples.Columns.Contains("Postfix") Then
                _assessmentSamples.Columns.Add("Postfix")
            End If

            'Set data for each column Response suffix postfix:
            For i = 1 To _totalChildChecks
                For Each dr1 In _assessmentSamples.Rows
                    For Each dr2 In _dtMultiCheck.Rows
                        If Not SystemGlobals.IsNull(dr1("ResponseQuestionID")) Then
                            If dr1("ResponseQuestionID") = SystemGlobals.NullToZero(dr2("ResponseSourceID_" & i)) Then
                                dr1("Postfix") = i
                            End If
                        End If
                    Next
                Next
            Next

            'Populate header summary:
            Dim iType As Integer
            ' For header rows of a multi-choice type, Summary is taken from the header grid row
            ' with the same data type and a matching AssessmentHeaderID. Other data types leave
            ' Summary unchanged.
            For Each row In _dtMultiCheck.Rows
                If row("DataSource") = "QMS_AssessmentHeader" Then
                    iType = SystemGlobals.NullToZero((row("Lookup_DataTypeID")))
                    Select Case iType
                        Case SystemGlobals.eDataType.MultiChoice, SystemGlobals.eDataType.MultiChoiceList
                            For Each r In gridHeader.DataSource.Rows
                                If iType = SystemGlobals.NullToZero(r("Lookup_DataTypeID")) And row("AssessmentSourceID") = r("AssessmentHeaderID") Then
                                    row("Summary") = r("Response")
                                End If
                            Next
                    End Select
                End If
            Next

            For Each row As DataRow In _dtMultiCheck.Rows
                ' Only a null IsCombo is filled. An existing False value is left as it is.
                If SystemGlobals.NullToZero(row("DataTypeID")) = 10 And SystemGlobals.IsNull(row("IsCombo")) Then
                    row("IsCombo") = True
                End If
            Next

            ' Marks the copied defaults, postfixes and summaries as unchanged before the table is
            ' bound, so they do not show as pending edits.
            _dtMultiCheck.AcceptChanges()

            WinGridSettings.FillGridFromTable(gridMultiCheck, _dtMultiCheck)
            With gridMultiCheck.DisplayLayout.Bands(0)
                .ColumnFilters.ClearAllFilters()
                gridMultiCheck.DisplayLayout.UseFixedHeaders = True

                For Each col As Infragistics.Win.UltraWinGrid.UltraGridColumn In .Columns
                    ' Everything except SortNumber, AttributeText and Summary is hidden. The next
                    ' test shows a column again only if the text after its first nine characters
                    ' is numeric. For example, Response_12 gives "12" and is shown, while
                    ' Response_Text_2 gives "Text_2" and stays hidden. The length test keeps
                    ' Substring(9) inside the key.
                    If col.Key <> "SortNumber" And col.Key <> "AttributeText" And col.Key <> "Summary" Then col.Hidden = True
                    If col.Key.Length > 8 Then
                        If InStr(col.Key, "Response_") > 0 And IsNumeric(col.Key.Substring(9)) Then col.Hidden = False
                    End If
                Next
                If _assessmentFormat = SystemGlobals.eAssessmentFormat.MultiAudit Then
                    .Columns("Summary").Hidden = True
                End If
                With .Columns("SortNumber")
                    .CellActivation = Activation.NoEdit
                    .TabStop = False
                    .Header.Fixed = True
                    .Width = 80
                End With

                With .Columns("AttributeText")
                    .CellActivation = Activation.NoEdit
                    .TabStop = False
                    .Header.Fixed = True
                    ' The question column is limited to the grid width divided by 2.5; for
                    ' example, a width of 1000 gives 400.
                    .MaxWidth = gridMultiCheck.Width / 2.5
                End With

                With .Columns("Summary")
                    .CellActivation = Activation.NoEdit
                    .TabStop = False
                    .Width = 100
                End With

                _assessmentConstraints = _response.GetAssessmentConstraints()
                _questionConstraints = _response.GetAssessmentQuestionConstraints

                'Set initial minimum column width for multi-checks (single check):
                If _totalChildChecks = 1 Then
                    _questionColumnWidth = .Columns("AttributeText").Width
                End If

                'Format multi-check grid for child checks:
                For i = 1 To _totalChildChecks
                    FormatMultiCheckGrid(i)
                    .Columns("Response_" & i).AutoSizeEdit = DefaultableBoolean.True
                    .Columns("Response_" & i).AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand
                    ' Each check column's minimum width is based on the header grid's width, not
                    ' on this grid's width.
                    .Columns("Response_" & i).MinWidth = gridHeader.Width / 2.5
                    If _questionColumnWidth > 0 Then
                        .Columns("AttributeText").MaxWidth = _questionColumnWidth
                    End If

                    For Each row As UltraGridRow In gridMultiCheck.Rows
                        If Not SystemGlobals.IsNull(row.Cells("QAFlagID_" & i).Value) Then
                            ' A check cell with a QA flag gets that flag's colour with white text.
                            ' Cells without a flag keep their current appearance.
                            row.Cells("Response_" & i).Appearance.BackColor = SystemGlobals.QAFlagColour(row.Cells("QAFlagID_" & i).Value)
                            row.Cells("Response_" & i).Appearance.ForeColor = Color.White
                        End If

                        If Not SystemGlobals.IsNull(row.Cells("QAFlagID_" & i).Value) Then
                            ' When a check is flagged Deleted, any hidden rows whose
                            ' ParentQuestionID equals this row's AssessmentSourceID are shown
                            ' again, and their Hide value is cleared.
                            If row.Cells("QAFlagID_" & i).Value = SystemGlobals.eQAFlag.Deleted Then
                                'Unhide any Child rows for the current check:
                                For Each r As UltraGridRow In gridMultiCheck.Rows
                                    If SystemGlobals.NullToZero(r.Cells("Hide").Value) = True And SystemGlobals.NullToZero(r.Cells("ParentQuestionID").Value) = SystemGlobals.NullToZero(row.Cells("AssessmentSourceID").Value) Then
                                        r.Hidden = False
                                        r.Cells("Hide").Value = False
                                    End If
                                Next
                            End If
                        End If

                    Next

                    For Each col As Infragistics.Win.UltraWinGrid.UltraGridColumn In .Columns
                        ' Check columns are captioned by their suffix, so Response_3 shows as
                        ' "Check 3".
                        If col.Key = "Response_" & i Then col.Header.Caption = "Check " & i
                    Next
                Next

            End With

            ' Puts the first editable cell of the newest check (the highest suffix) into edit
            ' mode. If no cell can be edited, nothing is activated.
            For iRow = 0 To gridMultiCheck.Rows().Count - 1
                Dim oCell As UltraGridCell = gridMultiCheck.Rows(iRow).Cells("Response_" & _totalChildChecks)
                If oCell.CanEnterEditMode Then
                    gridMultiCheck.Rows(iRow).Activate()
                    gridMultiCheck.ActiveCell = oCell
                    gridMultiCheck.PerformAction(UltraGridAction.EnterEditMode, False, False)
                    Exit For
                End If
            Next

            ' Summary colouring applies only to the MultiCheck and MultiCheck_Sample formats. Rows
            ' whose Sys_Question is IncludeInSummary, Actual_Score, Actual_QAFlagID or Comments
            ' get a dark grey Summary cell, overriding any flag colour set just before.
            Select Case _assessmentFormat
                Case SystemGlobals.eAssessmentFormat.MultiCheck, SystemGlobals.eAssessmentFormat.MultiCheck_Sample
                    For Each row As UltraGridRow In gridMultiCheck.Rows
                        If Not SystemGlobals.IsNull(row.Cells("Summary_QAFlagID").Value) Then
                            row.Cells("Summary").Appearance.BackColor = SystemGlobals.QAFlagColour(row.Cells("Summary_QAFlagID").Value)
                            row.Cells("Summary").Appearance.ForeColor = Color.White
                        End If

                        Dim QuestionID As String = SystemGlobals.ConvString(row.Cells("Sys_Question").Value)
                        If QuestionID = "IncludeInSummary" Then
                            row.Cells("Summary").Appearance.BackColor = Color.DarkGray
                        End If
                        Select Case SystemGlobals.NullToNothing(row.Cells("Sys_Question").Value)
                            Case "Actual_Score", "Actual_QAFlagID", "Comments"
                                row.Cells("Summary").Appearance.BackColor = Color.DarkGray
                        End Select
                    Next
            End Select

            'Change colour of all splitter bars:
            If _totalChildChecks = 1 Then
                For Each row As UltraGridRow In gridMultiCheck.Rows
                    If row.Cells("DataSource").Value = "Splitter" Then
                        row.Appearance.BackColor = Color.DarkGray
                    End If
                Next
            End If

            For Each row As UltraGridRow In gridMultiCheck.Rows
                If row.Cells("ResponseFormula").Value.ToString.Contains("Header") Then
                    ' This writes into the column for whatever _currentCheckSuffix holds when the
                    ' method starts, because the loop below only sets that value afterwards. After
                    ' a full run, that value equals _totalChildChecks.
                    row.Cells("Response_" & _currentCheckSuffix).Value = CalculateFormula(row.Cells("ResponseFormula").Value)
                End If
            Next

            For Each row As UltraGridRow In gridMultiCheck.Rows
                For i2 = 1 To _totalChildChecks
                    _currentCheckSuffix = i2
                    ' For each check, a non-null header response and its text are cleared and then
                    ' written back. This registers a cell change while _currentCheckSuffix points
                    ' at that check, so any code reading the suffix during the change sees the
                    ' right column.
                    If row.Cells("DataSource").Value = "QMS_AssessmentHeader" Then
                        If Not SystemGlobals.IsNull(row.Cells("Response_" & (i2)).Value) Then
                            Dim response As Object = row.Cells("Response_" & (i2)).Value
                            Dim responseText As Object = row.Cells("Response_Text_" & (i2)).Value
                            row.Cells("Response_" & (i2)).Value = DBNull.Value
                            row.Cells("Response_Text_" & (i2)).Value = DBNull.Value
                            row.Cells("Response_" & (i2)).Value = response
                            row.Cells("Response_Text_" & (i2)).Value = responseText
                        End If
                    End If
                Next
            Next

            ' Accepts the rewrites above, so the rebuilt grid starts with no pending changes.
            _dtMultiCheck.AcceptChanges()

        Catch ex As Exception

            ' Errors are logged and not rethrown, so the grid can be left partly formatted.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment FillMultiCheckGrid", eErrorLevel.Medium, "", False, 0)

        End Try

    End Sub

#End Region

End Class
