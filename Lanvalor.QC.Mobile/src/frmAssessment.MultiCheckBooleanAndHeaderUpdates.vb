' Recomputes the multi-check grid after a cell edit so that summaries, header totals and response
' text stay in step with the per-check responses. MultiCheckResponseBooleanAfterUpdate mirrors the
' current check's response into its boolean cell. It then walks every grid row and rebuilds
' Summary by one of several rules, chosen by sample-summary IDs, data type and assessment format,
' and finishes with the overall score and constraints. MultiCheckHeaderAfterUpdate turns the
' edited response into a value by data type and totals header checks. It then triggers the lookup,
' writes the response text once the row validates, and recalculates dependent formulas. Both
' methods share _currentCheckSuffix, _totalChildChecks, gridHeader and the per-check include flags
' held in the first row of includeInSummaryRow.
#Region " Imports "
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals


#End Region

Partial Public Class frmAssessment
#Region " Class Level Declarations "

    Inherits System.Windows.Forms.Form


#End Region


#Region " MultiCheck Column Specific Routines "

    ''' <summary>
    ''' Handles a change to the current check's response in a boolean column and then refreshes
    ''' every row's Summary. It indexes includeInSummaryRow(0) without a length check, so the caller
    ''' must pass at least one row. That row must hold Response_Boolean_1 through
    ''' Response_Boolean_N, where N is _totalChildChecks.
    ''' </summary>
    Private Sub MultiCheckResponseBooleanAfterUpdate(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByVal gridUpdate As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal includeInSummaryRow() As DataRow, ByVal decimalPlaces As Integer)

        'Here this is a checkbox event. This inserts the value True/False in the correct cell based on if the response is 1 or 0 in the response cell for the current check
        If NullToZero(e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Value) = 1 Then
            e.Cell.Row.Cells("Response_Boolean_" & _currentCheckSuffix).Value = True
        Else
            e.Cell.Row.Cells("Response_Boolean_" & _currentCheckSuffix).Value = False
        End If

        ' Reset for each row: Multi_SampleSummaryID wins when present, SampleSummaryID is used
        ' only when it is absent, and a row with neither stays 0 and falls to the text branch
        ' below.
        Dim parentID As Integer
        For Each gridRow As Infragistics.Win.UltraWinGrid.UltraGridRow In gridUpdate.Rows

            parentID = 0
            If IsDBNull(gridRow.Cells("Multi_SampleSummaryID").Value) And Not IsDBNull(gridRow.Cells("SampleSummaryID").Value) Then
                parentID = CInt(gridRow.Cells("SampleSummaryID").Value)
            ElseIf Not IsDBNull(gridRow.Cells("Multi_SampleSummaryID").Value) Then
                parentID = CInt(gridRow.Cells("Multi_SampleSummaryID").Value)
            End If
            If Not IsNull(gridRow.Cells("Sys_Question").Value) Then
                ' A SampleCount system question is forced to parent 5 whatever IDs the row
                ' carries.
                If gridRow.Cells("Sys_Question").Value = "SampleCount" Then
                    parentID = 5
                End If
            End If
            If parentID > 0 And (NullToZero(gridRow.Cells("DataTypeID").Value) = 7 Or NullToZero(gridRow.Cells("DataTypeID").Value) = 8) Then


                ' The sample count comes from the first _dtMultiCheck row labelled 'Sample Count';
                ' with no such row, sampleCountTotal keeps the Integer default 0 and that 0 is
                ' copied into every source row.
                Dim sampleCountRows() As DataRow = _dtMultiCheck.Select("AttributeText = 'Sample Count'")
                Dim sampleCountTotal As Integer
                If sampleCountRows.Count > 0 Then
                    sampleCountTotal = NullToZero(sampleCountRows(0)("Summary"))
                End If

                Dim dtSources As New DataTable
                dtSources.Columns.Add("AssessmentQuestionID", GetType(Integer))
                dtSources.Columns.Add("Response_Numeric", GetType(Single))
                dtSources.Columns.Add("Score", GetType(Single))
                dtSources.Columns.Add("QAFlagID", GetType(Integer))
                dtSources.Columns.Add("IncludeInSummary", GetType(Boolean))
                dtSources.Columns.Add("ScoreCalculationID", GetType(Integer))
                dtSources.Columns.Add("QuestionLevelID", GetType(Integer))
                dtSources.Columns.Add("SampleCountTotal", GetType(Integer))

                ' Builds one candidate source row per child check for
                ' GetMultiSummaryFromSampleSummary. Excluded checks are passed too, carrying their
                ' IncludeInSummary flag.
                For i As Integer = 1 To _totalChildChecks
                    ' Parents 4 and 11 get a row for every check, with blanks counted as 0; other
                    ' parents skip blank checks. Example: with 3 checks and check 2 blank, parent
                    ' 4 passes 3 rows and parent 6 passes 2.
                    If parentID = 4 Or parentID = 11 Then
                        Dim dr As DataRow
                        dr = dtSources.NewRow
                        dr("AssessmentQuestionID") = gridRow.Cells("AssessmentSourceID").Value
                        dr("Response_Numeric") = NullToZero(gridRow.Cells("Response_" & i).Value)
                        dr("Score") = NullToZero(gridRow.Cells("Score_" & i).Value)
                        dr("QAFlagID") = NullToZero(gridRow.Cells("QAFLagID_" & i).Value)
                        dr("IncludeInSummary") = includeInSummaryRow(0).Item("Response_Boolean_" & i)
                        dr("ScoreCalculationID") = gridRow.Cells("ScoreCalculationID").Value
                        dr("QuestionLevelID") = gridRow.Cells("QuestionLevelID").Value
                        dr("SampleCountTotal") = sampleCountTotal
                        dtSources.Rows.Add(dr)
                    Else
                        If Not IsNull(gridRow.Cells("Response_" & i).Value) Then
                            Dim dr As DataRow
                            dr = dtSources.NewRow
                            dr("AssessmentQuestionID") = gridRow.Cells("AssessmentSourceID").Value
                            ' Only non-null responses reach this branch, so CSng sees the raw cell
                            ' value.
                            dr("Response_Numeric") = CSng(gridRow.Cells("Response_" & i).Value)
                            dr("Score") = NullToZero(gridRow.Cells("Score_" & i).Value)
                            dr("QAFlagID") = NullToZero(gridRow.Cells("QAFLagID_" & i).Value)
                            dr("IncludeInSummary") = includeInSummaryRow(0).Item("Response_Boolean_" & i)
                            dr("ScoreCalculationID") = gridRow.Cells("ScoreCalculationID").Value
                            dr("QuestionLevelID") = gridRow.Cells("QuestionLevelID").Value
                            dr("SampleCountTotal") = sampleCountTotal
                            dtSources.Rows.Add(dr)
                        End If
                    End If
                Next

                ' A zero result writes zero formatted to decimalPlaces but leaves Summary_QAFlagID
                ' and the constraints alone. A different non-zero result replaces Summary, clears
                ' the flag and rechecks the row. A result equal to the current Summary leaves the
                ' row untouched.
                If _response.GetMultiSummaryFromSampleSummary(parentID, dtSources, False) = 0 Then
                    gridRow.Cells("Summary").Value = FormatNumber(0, decimalPlaces)
                ElseIf NullToZero(gridRow.Cells("Summary").Value) <> _response.GetMultiSummaryFromSampleSummary(parentID, dtSources, False) Then
                    gridRow.Cells("Summary").Value = _response.GetMultiSummaryFromSampleSummary(parentID, dtSources, False)
                    If Not IsNull(gridRow.Cells("Summary").Value) Then
                        gridRow.Cells("Summary").Value = FormatNumber(gridRow.Cells("Summary").Value, decimalPlaces)
                        gridRow.Cells("Summary_QAFlagID").Value = DBNull.Value
                        CheckRowConstraints(gridRow, gridUpdate, False)
                    End If
                End If
            Else  'if the datatype is not a NUMERIC(%) or SUM multicheck question
                'Get all the non-null textboxes for this row/check 
                Dim dictionaryList As New List(Of KeyValuePair(Of Integer, String))

                ' A check contributes only when it has both a QA flag and response text and its
                ' include flag is True; a null include flag becomes 0 and counts as excluded.
                For i As Integer = 1 To _totalChildChecks
                    'if the flag is populated, the response text is populated, and the check is included in the summary
                    If Not IsNull(gridRow.Cells("QAFlagID_" & i).Value) And Not IsNull(gridRow.Cells("Response_Text_" & i).Value) And NullToZero(includeInSummaryRow(0).Item("Response_Boolean_" & i)) = True Then
                        dictionaryList.Add(New KeyValuePair(Of Integer, String)(CInt(gridRow.Cells("QAFlagID_" & i).Value), CStr(gridRow.Cells("Response_Text_" & i).Value)))
                    End If
                Next
                ' Only positive flag IDs count, and the highest one wins. Example: flags 2 with
                ' text "A" and 3 with text "B" give Summary "B" and Summary_QAFlagID 3. With no
                ' positive flag, both cells are cleared.
                If dictionaryList.Any(Function(p) p.Key > 0) Then

                    Dim orderedList = From i In dictionaryList Where i.Key > 0 Order By i.Key Descending Select i
                    gridRow.Cells("Summary").Value = orderedList.First.Value
                    gridRow.Cells("Summary_QAFlagID").Value = orderedList.First.Key
                    CheckRowConstraints(gridRow, gridUpdate, False)
                Else
                    gridRow.Cells("Summary").Value = DBNull.Value
                    gridRow.Cells("Summary_QAFlagID").Value = DBNull.Value

                End If


            End If

            ' Runs after the branches above, so for a header row with lookup type 7 or 8 the plain
            ' sum of included responses overwrites any Summary set earlier, unformatted.
            If gridRow.Cells("DataSource").Value = "QMS_AssessmentHeader" Then
                'if this is a header check, set the total of the included responses into the cell in the grid
                Select Case CInt(NullToZero(gridRow.Cells("Lookup_DataTypeID").Value))
                    Case 7, 8
                        Dim sum As Double = 0
                        For i As Integer = 1 To _totalChildChecks
                            If NullToZero(includeInSummaryRow(0).Item("Response_Boolean_" & i)) = True Then
                                sum = sum + NullToZero(gridRow.Cells("Response_" & i).Value)
                            End If
                        Next
                        gridRow.Cells("Summary").Value = sum

                        ' Only the first gridHeader row with a matching DataLookupID is updated,
                        ' and both Response and ResponseText get the numeric sum.
                        Dim headerRows() As DataRow = gridHeader.DataSource.Select("DataLookupID=" & gridRow.Cells("DataLookupID").Value)
                        If headerRows.Count > 0 Then
                            headerRows(0).Item("Response") = sum
                            headerRows(0).Item("ResponseText") = sum
                        End If
                End Select
            End If


            ' In the simplified grid, types 10 and 1 list the included responses that have no QA
            ' flag, and only on rows sourced from QMS_AssessmentQuestion.
            If _assessmentFormat = eAssessmentFormat.SimplifiedQuestionGrid And (NullToZero(gridRow.Cells("DataTypeID").Value) = 10 Or NullToZero(gridRow.Cells("DataTypeID").Value) = 1) Then

                Dim dictionaryList As New List(Of KeyValuePair(Of Object, String))

                For i As Integer = 0 To _totalChildChecks - 1
                    If Not IsNull(gridRow.Cells("Response_" & i + 1).Value) And IsNull(gridRow.Cells("QAFlagID_" & i + 1).Value) And NullToZero(includeInSummaryRow(0).Item("Response_Boolean_" & i + 1)) = True And gridRow.Cells("DataSource").Value = "QMS_AssessmentQuestion" Then
                        dictionaryList.Add(New KeyValuePair(Of Object, String)(gridRow.Cells("Response_" & i + 1).Value, CStr(gridRow.Cells("Response_Text_" & i + 1).Value)))
                    End If
                Next

                ' Distinct compares both the response value and its text. One distinct pair puts
                ' its text in Summary, and only type 10 also stores the value as Summary_SourceID.
                ' Several pairs set Summary_SourceID to -1 and join the texts with ", ", for
                ' example "Yes, No". With none, both cells are left as they were.
                Dim orderedList = From i In dictionaryList Distinct Select i
                If orderedList.Count = 1 Then
                    If gridRow.Cells("DataTypeID").Value = 10 Then
                        gridRow.Cells("Summary_SourceID").Value = orderedList(0).Key
                    End If

                    gridRow.Cells("Summary").Value = orderedList(0).Value
                ElseIf orderedList.Count > 1 Then

                    gridRow.Cells("Summary_SourceID").Value = -1
                    Dim output As String = ""
                    For Each option1 In orderedList
                        If output.Length = 0 Then
                            output = option1.Value
                        Else
                            output = output & ", " & option1.Value
                        End If
                    Next
                    gridRow.Cells("Summary").Value = output
                End If

            End If
        Next


        ' Recomputed from gridMultiCheck's data source only after every row's Summary is
        ' refreshed, so the overall score and its constraints see the new values.
        txtScore_Overall.Text = _response.MultiCheckAverage(gridMultiCheck.DataSource, True)

        MultiCheckOverallConstraints()

    End Sub

    ''' <summary>
    ''' Handles an edit to a header-type check. Unlike the boolean handler, it tolerates an empty
    ''' includeInSummaryRow, in which case every check counts as excluded.
    ''' </summary>
    Private Sub MultiCheckHeaderAfterUpdate(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByVal gridUpdate As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal dataTypeId As Integer, ByVal includeInSummaryRow() As DataRow, ByVal dataLookupId As Integer)

        ' Untyped, so it holds a string, DBNull or raw cell value and is compared late-bound
        ' below.
        Dim thisValue

        Select Case dataTypeId
            Case 3
                ' Dates are normalised to a short date string; anything that is not a date becomes
                ' DBNull.
                If IsDate(e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Value) Then
                    thisValue = CDate(e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Value).ToShortDateString
                Else
                    thisValue = DBNull.Value
                End If
            Case 4, 5

                thisValue = e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Value

            Case 7, 8
                thisValue = e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Value

                Select Case _assessmentFormat
                    Case eAssessmentFormat.HorizontalQuestionGrid, eAssessmentFormat.HorizontalQuestionItemGrid
                        ' The total is only built when the row's lookup data type matches the type
                        ' being handled, and only in the two horizontal formats.
                        If dataTypeId = NullToZero(e.Cell.Row.Cells("Lookup_DataTypeID").Value) Then
                            Dim sum As Double = 0
                            For i As Integer = 1 To _totalChildChecks

                                If includeInSummaryRow.Length > 0 Then

                                    If NullToZero(includeInSummaryRow(0).Item("Response_Boolean_" & i)) = True Then
                                        sum = sum + NullToZero(e.Cell.Row.Cells("Response_" & i).Value)
                                    End If

                                End If

                            Next
                            ' The total, zero included, goes to Summary and to the header
                            ' row.
                            e.Cell.Row.Cells("Summary").Value = sum


                            ' The header row is found by AssessmentHeaderID matching the row's
                            ' AssessmentSourceID, not by DataLookupID as in the boolean handler;
                            ' only the first match is written.
                            Dim headerRows() As DataRow = gridHeader.DataSource.Select("AssessmentHeaderID=" & e.Cell.Row.Cells("AssessmentSourceID").Value)
                            If headerRows.Count > 0 Then
                                headerRows(0).Item("Response") = sum
                                headerRows(0).Item("ResponseText") = sum
                            End If

                        End If
                End Select

            Case Else
                ' Other types use the cell's display text rather than its stored value.
                thisValue = e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Text
        End Select


        ' The lookup fires only when the edited column is the current check's response; edits to
        ' other columns skip it.
        If e.Cell.Column.Key = "Response_" & _currentCheckSuffix Then
            TriggerLookup(dataLookupId, thisValue, _isBinding, gridUpdate)
        End If

        ' Response text is written only when the row validates. For type 10, a non-numeric value
        ' is always copied, while a numeric value is copied only when it differs from the stored
        ' response. Every other type always copies. Row.Update commits each write.
        If ValidateGridRow(gridUpdate, e.Cell.Row, False, False) Then
            If e.Cell.Row.Cells("DataTypeID").Value = 10 And Not IsNumeric(thisValue) Then
                e.Cell.Row.Cells("Response_Text_" & _currentCheckSuffix).Value = thisValue
                e.Cell.Row.Update()
            ElseIf e.Cell.Row.Cells("DataTypeID").Value = 10 And IsNumeric(thisValue) Then
                If thisValue <> NullToZero(e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Value) Then
                    e.Cell.Row.Cells("Response_Text_" & _currentCheckSuffix).Value = thisValue
                    e.Cell.Row.Update()
                End If

            ElseIf e.Cell.Row.Cells("DataTypeID").Value <> 10 Then

                e.Cell.Row.Cells("Response_Text_" & _currentCheckSuffix).Value = thisValue
                e.Cell.Row.Update()
            End If
            If _dtFormulaReference IsNot Nothing And e.Cell.Column.Key = "Response_" & _currentCheckSuffix Then
                ' Matches references by grid control name, row index and the first 9 characters of
                ' the column key, which are "Response_". The check suffix is therefore dropped, so
                ' every check of that row matches.
                Dim formulaRow() As DataRow = _dtFormulaReference.Select("ReferenceGrid='" & CType(gridUpdate, Control).Name & "' AND ReferenceRow='" & e.Cell.Row.Index & "' AND ReferenceColumn='" & e.Cell.Column.Key.Substring(0, 9) & "'")
                If formulaRow.Length > 0 Then
                    For Each formula As DataRow In formulaRow
                        Dim formulaGridRow As Infragistics.Win.UltraWinGrid.UltraGridRow = gridUpdate.Rows(formula.Item("UpdateRow"))
                        Dim responseFormula As String = ConvString(formulaGridRow.Cells("ResponseFormula").Value)
                        If Not IsNull(responseFormula) Then
                            ' The target cell is UpdateColumn plus the current suffix. For
                            ' example, UpdateColumn "Response_" with suffix 3 gives "Response_3",
                            ' so formulas recalculate within the same check.
                            formulaGridRow.Cells(formula.Item("UpdateColumn") & _currentCheckSuffix).value = CalculateFormula(responseFormula)
                        End If
                    Next
                End If
            End If

        End If

    End Sub


#End Region
End Class
