' Handles grid cell updates for multi-check assessments, where each question row has Response_n,
' Score_n and QAFlagID_n columns for each child check and a Summary column across them.
' MultiCheckQuestionAfterUpdate validates the edited row, commits it and rescores it. It then
' applies formulas and constraints and, for the two multi-check formats, refreshes the row summary
' through UpdateMultiCheckSummary. That method either builds a numeric table of the per-check
' values for _response.GetMultiSummaryFromSampleSummary or takes the text response with the
' highest QA flag. Form state such as _currentCheckSuffix, _totalChildChecks, _assessmentFormat
' and _response decides which columns are read.
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Multi-Check"

    ''' <summary>
    ''' Acts only when the edited cell is the current check's response column on the row whose
    ''' Sys_Question is Actual_QAFlagID. That cell and the matching band 0 column header both take
    ''' the colour of the flag, with a null value treated as flag 0.
    ''' </summary>
    Private Sub MultiCheckOverallAfterUpdate(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)

        If e.Cell.Column.Key = "Response_" & _currentCheckSuffix AndAlso e.Cell.Row.Cells("Sys_Question").Value.ToString = "Actual_QAFlagID" Then

            e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Appearance.BackColor = QAFlagColour(CType(NullToZero(e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Value), eQAFlag))
            e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Appearance.ForeColor = Color.White

            For Each c As Infragistics.Win.UltraWinGrid.UltraGridColumn In gridMultiCheck.DisplayLayout.Bands(0).Columns
                If c.Key = "Response_" & _currentCheckSuffix Then
                    ' The gradient is cleared so that the flat flag colour set below is what shows
                    ' on the header.
                    c.Header.Appearance.BackGradientStyle = Infragistics.Win.GradientStyle.None

                    c.Header.Appearance.BackColor = QAFlagColour(CType(NullToZero(e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Value), eQAFlag))
                    c.Header.Appearance.ForeColor = Color.White
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' includeInSummaryRow holds the row whose Response_Boolean_n columns mark which checks count
    ''' toward the summary. It may be empty, in which case every check that has values is used.
    ''' </summary>
    Private Sub MultiCheckQuestionAfterUpdate(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByVal gridUpdate As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal includeInSummaryRow() As DataRow, ByVal decimalPlaces As Integer)

        If ValidateGridRow(gridUpdate, e.Cell.Row, False, False) = True Then
            _response.RecommendedFlag = 0
            ' Row.Update commits the edit to the bound data before the scoring, formula and
            ' summary steps read it.
            e.Cell.Row.Update()
            SetResponseOrScore(gridUpdate, e)
            ' Formula calculation and the assessment-wide constraint check run only when formula
            ' references are loaded.
            If _dtFormulaReference IsNot Nothing Then
                CalculateResponsesByFormula(gridUpdate, e, decimalPlaces)
                CheckAssessmentConstraints(False, gridUpdate)
            End If

            ' Summaries are recomputed only for the two multi-check formats, and other formats
            ' stop after scoring.
            Select Case _assessmentFormat
                Case SystemGlobals.eAssessmentFormat.Multi_MultiCheck, SystemGlobals.eAssessmentFormat.Multi_Sample_MultiCheck
                    UpdateMultiCheckSummary(gridUpdate, e, decimalPlaces, includeInSummaryRow)
            End Select
        Else
            ' On a failed validation, only an edit to the current check's response cell resets
            ' that cell. An invalid edit on the first row also puts the QA flag status label back
            ' to grey with the flag 0 text.
            If e.Cell.Column.Key = "Response_" & _currentCheckSuffix Then
                ResetResponseCell(gridUpdate, e)
            End If
            If e.Cell.Row.Index = 0 Then
                _response.RecommendedFlag = 0
                lblQAFlag_Status.BackColor = Color.Gray
                lblQAFlag_Status.Text = QAFlagText(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the background of the row's AssessmentQuestionID cell onto the response cell and sets
    ''' the current score to 0. It then reruns the assessment constraint check.
    ''' </summary>
    Private Sub ResetResponseCell(ByVal gridUpdate As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs)
        e.Cell.Row.Cells("Response_" & _currentCheckSuffix).Appearance.BackColor = e.Cell.Row.Cells("AssessmentQuestionID").Appearance.BackColor
        e.Cell.Row.Cells("Score_" & _currentCheckSuffix).Value = 0
        Call CheckAssessmentConstraints(False, gridUpdate)
    End Sub

    Private Sub UpdateMultiCheckSummary(ByVal gridUpdate As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByVal decimalPlaces As Integer, ByVal includeInSummaryRow() As System.Data.DataRow)

        ' Multi_SampleSummaryID takes priority over SampleSummaryID. If both are null the ID stays
        ' 0, which sends the row to the worst-flag path.
        Dim SampleSummaryID As Integer = 0
        If IsDBNull(e.Cell.Row.Cells("Multi_SampleSummaryID").Value) And Not IsDBNull(e.Cell.Row.Cells("SampleSummaryID").Value) Then
            SampleSummaryID = e.Cell.Row.Cells("SampleSummaryID").Value
        ElseIf Not IsDBNull(e.Cell.Row.Cells("Multi_SampleSummaryID").Value) Then
            SampleSummaryID = e.Cell.Row.Cells("Multi_SampleSummaryID").Value
        End If
        ' A SampleCount system row is forced to ID 5 whatever the ID columns hold, and the null
        ' check guards the string comparison.
        If Not IsNull(e.Cell.Row.Cells("Sys_Question").Value) Then
            If e.Cell.Row.Cells("Sys_Question").Value = "SampleCount" Then  'if this row is sample count then use multicheck
                SampleSummaryID = 5
            End If
        End If

        ' Numeric summarising needs both a positive ID and a Decimal or Integer data type. For
        ' example, ID 4 on a text question still goes to SetSummaryToWorstQaFlag. Summary totals
        ' are recalculated afterwards on either path.
        If SampleSummaryID > 0 And (NullToZero(e.Cell.Row.Cells("DataTypeID").Value) = eQuestionType.Decimal Or NullToZero(e.Cell.Row.Cells("DataTypeID").Value) = eQuestionType.Integer) Then
            Call CalculateSummaryFromSampleSummary(e, SampleSummaryID, includeInSummaryRow, decimalPlaces, gridUpdate)
        Else
            Call SetSummaryToWorstQaFlag(e, includeInSummaryRow, gridUpdate)
        End If

        Call CalculateSummaryValues(includeInSummaryRow, decimalPlaces, gridUpdate)

    End Sub

    Private Sub CalculateSummaryFromSampleSummary(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByVal sampleSummaryId As Integer, ByVal includeInSummaryRow() As DataRow, ByVal decimalPlaces As Integer, ByVal gridUpdate As Infragistics.Win.UltraWinGrid.UltraGrid)
        Dim sampleCount As Integer
        ' The sample count total comes from the Sample Count row of _dtMultiCheck and stays 0 when
        ' that row is absent.
        Dim sampleCountRow As System.Data.DataRow() = _dtMultiCheck.Select("AttributeText = 'Sample Count'")
        If sampleCountRow.Count > 0 Then sampleCount = NullToZero(sampleCountRow(0)("Summary"))

        ' A fresh table with one row per child check is built for
        ' GetMultiSummaryFromSampleSummary. The IncludeInSummary column exists only for
        ' Multi_Sample_MultiCheck.
        Dim dtMultiCheck As New DataTable
        dtMultiCheck.Columns.Add("AssessmentQuestionID", GetType(Integer))
        dtMultiCheck.Columns.Add("Response_Numeric", GetType(Single))
        dtMultiCheck.Columns.Add("Score", GetType(Single))
        dtMultiCheck.Columns.Add("QAFlagID", GetType(Integer))
        If _assessmentFormat = eAssessmentFormat.Multi_Sample_MultiCheck Then dtMultiCheck.Columns.Add("IncludeInSummary", GetType(Boolean))
        dtMultiCheck.Columns.Add("ScoreCalculationID", GetType(Integer))
        dtMultiCheck.Columns.Add("QuestionLevelID", GetType(Integer))
        dtMultiCheck.Columns.Add("SampleCountTotal", GetType(Integer))

        ' Check numbers run from 1 to _totalChildChecks, matching the column name suffixes.
        For i As Integer = 1 To _totalChildChecks
            Select Case sampleSummaryId
                ' IDs 4 and 11 add a row for every check and read null responses as 0, while other
                ' IDs skip checks whose response is null. With three checks and Response_2 empty,
                ' IDs 4 and 11 give three rows and any other ID gives two.
                Case 4, 11  'Generate response/score rows for each source assessment
                    Dim sourceRow As DataRow = dtMultiCheck.NewRow
                    sourceRow("AssessmentQuestionID") = e.Cell.Row.Cells("AssessmentSourceID").Value
                    sourceRow("Response_Numeric") = NullToZero(e.Cell.Row.Cells("Response_" & i).Value)
                    sourceRow("Score") = NullToZero(e.Cell.Row.Cells("Score_" & i).Value)
                    sourceRow("QAFlagID") = NullToZero(e.Cell.Row.Cells("QAFLagID_" & i).Value)
                    ' The include flag, score calculation, level and sample count are filled only
                    ' when the include column exists and an include row was passed; otherwise they
                    ' stay null.
                    If dtMultiCheck.Columns.Contains("IncludeInSummary") AndAlso includeInSummaryRow.Length > 0 Then
                        sourceRow("IncludeInSummary") = includeInSummaryRow(0)("Response_Boolean_" & i)
                        sourceRow("ScoreCalculationID") = e.Cell.Row.Cells("ScoreCalculationID").Value
                        sourceRow("QuestionLevelID") = e.Cell.Row.Cells("QuestionLevelID").Value
                        sourceRow("SampleCountTotal") = sampleCount
                    End If
                    dtMultiCheck.Rows.Add(sourceRow)
                Case Else
                    If Not IsNull(e.Cell.Row.Cells("Response_" & i).Value) Then
                        Dim sourceRow As DataRow = dtMultiCheck.NewRow
                        sourceRow("AssessmentQuestionID") = e.Cell.Row.Cells("AssessmentSourceID").Value
                        sourceRow("Response_Numeric") = CType(e.Cell.Row.Cells("Response_" & i).Value, Single)
                        sourceRow("Score") = NullToZero(e.Cell.Row.Cells("Score_" & i).Value)
                        sourceRow("QAFlagID") = NullToZero(e.Cell.Row.Cells("QAFLagID_" & i).Value)
                        If dtMultiCheck.Columns.Contains("IncludeInSummary") AndAlso includeInSummaryRow.Length > 0 Then
                            sourceRow("IncludeInSummary") = includeInSummaryRow(0)("Response_Boolean_" & i)
                            sourceRow("ScoreCalculationID") = e.Cell.Row.Cells("ScoreCalculationID").Value
                            sourceRow("QuestionLevelID") = e.Cell.Row.Cells("QuestionLevelID").Value
                            sourceRow("SampleCountTotal") = sampleCount
                        End If
                        dtMultiCheck.Rows.Add(sourceRow)
                    End If
            End Select
        Next

        ' A zero result writes 0 formatted to decimalPlaces. Otherwise the cell is rewritten only
        ' when the stored summary differs from the computed one, and then the summary flag is
        ' cleared and row constraints are rechecked. The summary is computed afresh for each
        ' comparison and assignment.
        If _response.GetMultiSummaryFromSampleSummary(sampleSummaryId, dtMultiCheck, False) = 0 Then
            e.Cell.Row.Cells("Summary").Value = FormatNumber(0, decimalPlaces)
        Else
            If NullToZero(e.Cell.Row.Cells("Summary").Value) <> _response.GetMultiSummaryFromSampleSummary(sampleSummaryId, dtMultiCheck, False) Then
                e.Cell.Row.Cells("Summary").Value = _response.GetMultiSummaryFromSampleSummary(sampleSummaryId, dtMultiCheck, False)
                If Not IsNull(e.Cell.Row.Cells("Summary").Value) Then
                    e.Cell.Row.Cells("Summary").Value = FormatNumber(e.Cell.Row.Cells("Summary").Value, decimalPlaces)
                    e.Cell.Row.Cells("Summary_QAFlagID").Value = DBNull.Value
                    Call CheckRowConstraints(e.Cell.Row, gridUpdate, False)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects a flag and text pair for each check that has both values. When an include row is
    ''' given, only checks whose Response_Boolean_n is true are collected.
    ''' </summary>
    Private Sub SetSummaryToWorstQaFlag(ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs, ByVal includeInSummaryRow() As DataRow, ByVal gridUpdate As Infragistics.Win.UltraWinGrid.UltraGrid)

        'determine summary by worst QAFlagID
        Dim QaFlagIdAndSummary As New List(Of KeyValuePair(Of Integer, String))
        If includeInSummaryRow.Length > 0 Then
            For c As Integer = 1 To _totalChildChecks
                If Not IsNull(e.Cell.Row.Cells("QAFlagID_" & c).Value) And Not IsNull(e.Cell.Row.Cells("Response_Text_" & c).Value) And NullToZero(includeInSummaryRow(0)("Response_Boolean_" & c)) = True Then
                    QaFlagIdAndSummary.Add(New KeyValuePair(Of Integer, String)(e.Cell.Row.Cells("QAFlagID_" & c).Value, e.Cell.Row.Cells("Response_Text_" & c).Value))
                End If
            Next
        Else
            For c As Integer = 1 To _totalChildChecks
                If Not IsNull(e.Cell.Row.Cells("QAFlagID_" & c).Value) And Not IsNull(e.Cell.Row.Cells("Response_Text_" & c).Value) Then
                    QaFlagIdAndSummary.Add(New KeyValuePair(Of Integer, String)(e.Cell.Row.Cells("QAFlagID_" & c).Value, e.Cell.Row.Cells("Response_Text_" & c).Value))
                End If
            Next
        End If

        ' Flags of 0 or below are ignored and the highest flag ID wins. Descending order keeps
        ' ties in list order, so flags 1, 3, 3 pick the first pair with flag 3. With no positive
        ' flag, both summary cells are cleared and no row constraint check runs.
        If QaFlagIdAndSummary.Any(Function(k) k.Key > 0) Then
            Dim orderedFlags = From i In QaFlagIdAndSummary Where i.Key > 0 Order By i.Key Descending Select i
            e.Cell.Row.Cells("Summary").Value = orderedFlags.First.Value
            e.Cell.Row.Cells("Summary_QAFlagID").Value = orderedFlags.First.Key
            Call CheckRowConstraints(e.Cell.Row, gridUpdate, False)
        Else
            e.Cell.Row.Cells("Summary").Value = DBNull.Value
            e.Cell.Row.Cells("Summary_QAFlagID").Value = DBNull.Value
        End If

    End Sub

#End Region

End Class
