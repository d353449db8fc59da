' Recomputes the summary columns of an assessment grid from per-check columns numbered 1 to
' _totalChildChecks, and recalculates formula-driven cells after a response cell changes.
' CalculateSummaryValues walks every grid row and sets one or more summaries on it: a numeric
' sample summary from _response.GetMultiSummaryFromSampleSummary, the text of the highest QA flag,
' a header total that is also written back to gridHeader's data source, and a distinct-answer list
' for the multi-summary format. CalculateResponsesByFormula handles one edited cell. It finds the
' dependent cells in _dtFormulaReference, recalculates them with CalculateFormula, then refreshes
' the numeric summary of those rows. Both methods choose the sample summary type the same way and
' build the same kind of per-check DataTable. When includeInSummaryRow is not empty, its
' Response_Boolean_n values mark which checks count.
Imports System.Data.SqlClient
Imports System.Linq
Imports Lanvalor.QC.Common
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Infragistics.Win.UltraWinSpellChecker
Imports Infragistics.Win.UltraWinCalcManager
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports System.Windows.Forms
Imports Lanvalor.QC.Common.SystemGlobals

Partial Public Class frmAssessment
    Inherits Form

#Region " Declare internal variables"

#End Region

    ''' <summary>
    ''' Each row is handled on its own, and later sections can overwrite a Summary set by earlier
    ''' ones: the header total replaces it for header rows of type 7 or 8, and the multi-summary
    ''' list replaces it for type 1 or 10 rows. decimalPlaces is used only to format the numeric
    ''' sample summary.
    ''' </summary>
    Private Sub CalculateSummaryValues(includeInSummaryRow As DataRow(), decimalPlaces As Integer, gridUpdate As UltraGrid)

        Dim sampleSummaryID As Integer
        For Each row As UltraGridRow In gridUpdate.Rows
            ' Multi_SampleSummaryID wins whenever it is set; SampleSummaryID is used only when the
            ' multi value is DBNull, and 0 means no numeric summary. For example, multi DBNull
            ' with SampleSummaryID 3 gives 3, and multi 5 gives 5 whatever SampleSummaryID holds.
            sampleSummaryID = 0
            If IsDBNull(row.Cells("Multi_SampleSummaryID").Value) And Not IsDBNull(row.Cells("SampleSummaryID").Value) Then
                sampleSummaryID = CInt(row.Cells("SampleSummaryID").Value)
            ElseIf Not IsDBNull(row.Cells("Multi_SampleSummaryID").Value) Then
                sampleSummaryID = CInt(row.Cells("Multi_SampleSummaryID").Value)
            End If

            ' Only rows with a summary type and DataTypeID 7 or 8 get a numeric summary. All other
            ' rows, including numeric rows with no summary type, fall to the QA flag branch below.
            If sampleSummaryID > 0 And (NullToZero(row.Cells("DataTypeID").Value) = 7 Or NullToZero(row.Cells("DataTypeID").Value) = 8) Then
                ' totalSampleCount stays 0 when _dtMultiCheck has no 'Sample Count' row. Otherwise
                ' the same total goes into every per-check row.
                Dim rowCount() As DataRow = _dtMultiCheck.Select("AttributeText = 'Sample Count'")
                Dim totalSampleCount As Integer
                If rowCount.Count > 0 Then
                    totalSampleCount = NullToZero(rowCount(0)("Summary"))
                End If
                Dim dtSampleSummary As DataTable
                dtSampleSummary = New DataTable
                dtSampleSummary.Columns.Add("AssessmentQuestionID", GetType(Integer))
                dtSampleSummary.Columns.Add("Response_Numeric", GetType(Single))
                dtSampleSummary.Columns.Add("Score", GetType(Single))
                dtSampleSummary.Columns.Add("QAFlagID", GetType(Integer))
                dtSampleSummary.Columns.Add("IncludeInSummary", GetType(Boolean))
                dtSampleSummary.Columns.Add("ScoreCalculationID", GetType(Integer))
                dtSampleSummary.Columns.Add("QuestionLevelID", GetType(Integer))
                dtSampleSummary.Columns.Add("SampleCountTotal", GetType(Integer))

                For i As Integer = 1 To _totalChildChecks
                    ' Types 4 and 11 get a row for every check, with blanks counted as zero. With
                    ' responses 2, blank and 4 the table holds 2, 0 and 4, while other types skip
                    ' the blank and hold only 2 and 4.
                    If sampleSummaryID = 4 OrElse sampleSummaryID = 11 Then
                        Dim dRow As DataRow
                        dRow = dtSampleSummary.NewRow
                        dRow.Item("AssessmentQuestionID") = row.Cells("AssessmentSourceID").Value
                        dRow.Item("Response_Numeric") = NullToZero(row.Cells("Response_" & i).Value)
                        dRow.Item("Score") = NullToZero(row.Cells("Score_" & i).Value)
                        dRow.Item("QAFlagID") = NullToZero(row.Cells("QAFLagID_" & i).Value)
                        ' When no include row was passed, IncludeInSummary, ScoreCalculationID,
                        ' QuestionLevelID and SampleCountTotal stay DBNull in the table.
                        If includeInSummaryRow.Length > 0 Then
                            dRow.Item("IncludeInSummary") = includeInSummaryRow(0)("Response_Boolean_" & i)
                            dRow.Item("ScoreCalculationID") = row.Cells("ScoreCalculationID").Value
                            dRow.Item("QuestionLevelID") = row.Cells("QuestionLevelID").Value
                            dRow.Item("SampleCountTotal") = totalSampleCount
                        End If
                        dtSampleSummary.Rows.Add(dRow)
                    Else
                        If IsNull(row.Cells("Response_" & (i)).Value) = False Then
                            Dim dRow As DataRow
                            dRow = dtSampleSummary.NewRow
                            dRow.Item("AssessmentQuestionID") = row.Cells("AssessmentSourceID").Value
                            ' CSng throws if a non-blank response cannot be converted to a number.
                            dRow.Item("Response_Numeric") = CSng(row.Cells("Response_" & (i)).Value)
                            dRow.Item("Score") = NullToZero(row.Cells("Score_" & i).Value)
                            dRow.Item("QAFlagID") = NullToZero(row.Cells("QAFLagID_" & i).Value)
                            If includeInSummaryRow.Length > 0 Then
                                dRow.Item("IncludeInSummary") = includeInSummaryRow(0)("Response_Boolean_" & i)
                                dRow.Item("ScoreCalculationID") = row.Cells("ScoreCalculationID").Value
                                dRow.Item("QuestionLevelID") = row.Cells("QuestionLevelID").Value
                                dRow.Item("SampleCountTotal") = totalSampleCount
                            End If
                            dtSampleSummary.Rows.Add(dRow)
                        End If
                    End If
                Next
                ' A zero result shows as zero with the given decimal places, for example "0.00"
                ' for 2, and leaves the QA flag and constraints as they are. A non-zero result is
                ' written only when it differs from the current Summary (blank counts as 0). It is
                ' then formatted, its QA flag is cleared and the row constraints are rechecked, so
                ' an unchanged summary triggers no constraint check.
                If _response.GetMultiSummaryFromSampleSummary(sampleSummaryID, dtSampleSummary, False) = 0 Then
                    row.Cells("Summary").Value = FormatNumber(0, decimalPlaces)
                Else
                    If (NullToZero(row.Cells("Summary").Value) <> _response.GetMultiSummaryFromSampleSummary(sampleSummaryID, dtSampleSummary, False)) Then
                        row.Cells("Summary").Value = _response.GetMultiSummaryFromSampleSummary(sampleSummaryID, dtSampleSummary, False)
                        If IsNull(row.Cells("Summary").Value) = False Then
                            row.Cells("Summary").Value = FormatNumber(row.Cells("Summary").Value, decimalPlaces)
                            row.Cells("Summary_QAFlagID").Value = DBNull.Value
                            CheckRowConstraints(row, gridUpdate, False)
                        End If
                    End If
                End If
            Else
                ' Flag branch: collects (QAFlagID, Response_Text) pairs for checks that have both
                ' values.
                Dim flags As New List(Of KeyValuePair(Of Integer, String))
                For i As Integer = 1 To _totalChildChecks
                    ' A checkbox value of -1 is VB True. With an include row, only checks marked
                    ' -1 count; without one, every check with a flag and a text counts.
                    If includeInSummaryRow.Length > 0 Then
                        If IsNull(row.Cells("QAFlagID_" & (i)).Value) = False _
                            And IsNull(row.Cells("Response_Text_" & (i)).Value) = False _
                            And NullToZero(includeInSummaryRow(0)("Response_Boolean_" & i)) = -1 Then
                            flags.Add(New KeyValuePair(Of Integer, String)(CInt(row.Cells("QAFlagID_" & (i)).Value), CStr(row.Cells("Response_Text_" & (i)).Value)))
                        End If
                    Else
                        If IsNull(row.Cells("QAFlagID_" & (i)).Value) = False _
                            And IsNull(row.Cells("Response_Text_" & (i)).Value) = False Then
                            flags.Add(New KeyValuePair(Of Integer, String)(CInt(row.Cells("QAFlagID_" & (i)).Value), CStr(row.Cells("Response_Text_" & (i)).Value)))
                        End If
                    End If
                Next
                ' The highest positive flag ID wins, and flags of 0 or less never do. For example,
                ' (2,"A"), (5,"B") and (0,"C") give Summary "B" and Summary_QAFlagID 5. Among
                ' equal IDs the sort is stable, so the lowest check number is taken.
                If flags.Any(Function(f) f.Key > 0) Then
                    Dim flagDisplayHighestRank = From i In flags Where i.Key > 0 Order By i.Key Descending Select i
                    row.Cells("Summary").Value = flagDisplayHighestRank.First.Value
                    row.Cells("Summary_QAFlagID").Value = flagDisplayHighestRank.First.Key
                    CheckRowConstraints(row, gridUpdate, False)
                Else
                    ' Clearing both cells keeps a flag from an earlier pass from staying on the
                    ' row.
                    row.Cells("Summary").Value = DBNull.Value
                    row.Cells("Summary_QAFlagID").Value = DBNull.Value
                End If
            End If
            'Handle Total Stuff here
            If row.Cells("DataSource").Value = "QMS_AssessmentHeader" Then
                Dim DataTypeID As Integer
                DataTypeID = NullToZero(row.Cells("Lookup_DataTypeID").Value)

                Select Case DataTypeID

                    Case 7, 8
                        Dim total As Double
                        total = 0
                        ' Only checks marked -1 in the include row are added, so the total stays 0
                        ' when no include row was passed. For example, responses 3, 4 and 5 with
                        ' marks -1, 0 and -1 give 8.
                        For i As Integer = 1 To _totalChildChecks
                            If includeInSummaryRow.Length > 0 Then
                                If NullToZero(includeInSummaryRow(0)("Response_Boolean_" & i)) = -1 Then
                                    total += NullToZero(row.Cells("Response_" & (i)).Value)
                                End If
                            End If
                        Next
                        ' The raw total replaces any summary set above and is not formatted to
                        ' decimalPlaces.
                        row.Cells("Summary").Value = total
                        Dim headerRowHeader As DataRow()
                        ' Copies the total into the gridHeader data row with the same DataLookupID
                        ' so the header shows it. If no row matches, only this grid cell changes.
                        headerRowHeader = gridHeader.DataSource.Select("DataLookupID=" & row.Cells("DataLookupID").Value)
                        If headerRowHeader.Count > 0 Then
                            headerRowHeader(0)("Response") = total
                            headerRowHeader(0)("ResponseText") = total
                        End If
                End Select
            End If
            ' In the multi-summary format, text and lookup rows (DataTypeID 1 or 10) summarise the
            ' distinct answers of the checks.
            If _assessmentFormat = eAssessmentFormat.AQCMultiSummary And (NullToZero(row.Cells("DataTypeID").Value) = 10 Or NullToZero(row.Cells("DataTypeID").Value) = 1) Then
                Dim summaryResponseList As New List(Of KeyValuePair(Of Object, String))
                For i = 0 To _totalChildChecks - 1
                    If includeInSummaryRow.Length > 0 Then
                        ' An answer counts only if it is present, has no QA flag, is marked -1 in
                        ' the include row and comes from a QMS_AssessmentQuestion row. Without an
                        ' include row nothing is collected.
                        If IsNull(row.Cells("Response_" & (i + 1)).Value) = False And IsNull(row.Cells("QAFlagID_" & (i + 1)).Value) = True And NullToZero((includeInSummaryRow(0)("Response_Boolean_" & (i + 1)))) = -1 And row.Cells("DataSource").Value = "QMS_AssessmentQuestion" Then
                            summaryResponseList.Add(New KeyValuePair(Of Object, String)(row.Cells("Response_" & (i + 1)).Value, CStr(row.Cells("Response_Text_" & (i + 1)).Value)))
                        End If
                    End If
                Next
                ' Distinct compares whole pairs, so two checks match only when both the response
                ' value and its text are equal.
                Dim summaryResponseDistinct = summaryResponseList.Distinct
                ' A single answer is shown as it is, and for lookup rows (type 10) its value also
                ' becomes Summary_SourceID. With no answers, Summary keeps whatever earlier
                ' sections set.
                If summaryResponseDistinct.Count = 1 Then
                    If row.Cells("DataTypeID").Value = 10 Then
                        row.Cells("Summary_SourceID").Value = summaryResponseDistinct(0).Key
                    End If
                    row.Cells("Summary").Value = summaryResponseDistinct(0).Value

                ElseIf summaryResponseDistinct.Count > 1 Then
                    ' -1 in Summary_SourceID marks mixed answers. The texts are joined in check
                    ' order, for example "X, Y".
                    row.Cells("Summary_SourceID").Value = -1
                    Dim commaSeparatedList As String
                    commaSeparatedList = ""
                    For Each value As KeyValuePair(Of Object, String) In summaryResponseDistinct
                        If commaSeparatedList.Length = 0 Then
                            commaSeparatedList = value.Value
                        Else
                            commaSeparatedList = commaSeparatedList & ", " & value.Value
                        End If
                    Next
                    row.Cells("Summary").Value = commaSeparatedList

                End If

            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs for one edited cell and recalculates every formula cell that references it. It then
    ''' refreshes the numeric summary of each affected row, but only when that row already shows a
    ''' summary.
    ''' </summary>
    Private Sub CalculateResponsesByFormula(gridUpdate As UltraGrid, e As CellEventArgs, decimalPlaces As Integer)
        Dim sampleSummaryID As Integer

        ' Any key holding "Response_" has at least 9 characters, so the Substring is safe. It
        ' reduces keys such as Response_2 or Response_Text_2 to "Response_", so all check columns
        ' of a row share one set of references.
        If e.Cell.Column.Key.Contains("Response_") Then
            Dim rows() As DataRow
            rows = _dtFormulaReference.Select("ReferenceGrid='" & gridUpdate.Name & "' AND ReferenceRow='" & e.Cell.Row.Index & "' AND ReferenceColumn='" & e.Cell.Column.Key.Substring(0, 9) & "'")
            If rows.Length > 0 Then
                For Each rw As DataRow In rows
                    ' UpdateRow is used as an index into gridUpdate.Rows, and ReferenceRow is
                    ' matched against the edited row's index.
                    Dim r As UltraGridRow = gridUpdate.Rows(rw("UpdateRow"))
                    Dim formula As String
                    ' Score targets read their formula from ScoreFormula. Other targets use their
                    ' first 8 characters plus "Formula", so "Response_" maps to ResponseFormula.
                    If rw("UpdateColumn").StartsWith("Score") Then
                        formula = SystemGlobals.ConvString(r.Cells(rw("UpdateColumn").ToString.Substring(0, 5) & "Formula").Value)
                    Else
                        formula = SystemGlobals.ConvString(r.Cells(rw("UpdateColumn").ToString.Substring(0, 8) & "Formula").Value)
                    End If
                    If IsNull(formula) = False Then
                        ' Only the current check's cell is recalculated, taken as UpdateColumn
                        ' plus _currentCheckSuffix. DBNull becomes Nothing so it can be compared
                        ' with the calculated value.
                        Dim oldValue = r.Cells(rw("UpdateColumn") & _currentCheckSuffix).value
                        If TypeOf (oldValue) Is DBNull Then
                            oldValue = Nothing
                        End If
                        Dim newValue As Object = CalculateFormula(formula)
                        Dim updateValue As Boolean = True
                        ' The late-bound comparison can throw for mismatched types. In that case
                        ' updateValue stays True and the new value is written anyway.
                        Try
                            If oldValue = newValue Then
                                updateValue = False
                            End If
                        Catch ex As Exception

                        End Try

                        If updateValue Then
                            r.Cells(rw("UpdateColumn") & _currentCheckSuffix).value = newValue
                        End If

                        ' Picks the summary type by the same rule as CalculateSummaryValues, with
                        ' the multi ID taking precedence.
                        sampleSummaryID = 0
                        If IsDBNull(r.Cells("Multi_SampleSummaryID").Value) And Not IsDBNull(r.Cells("SampleSummaryID").Value) Then
                            sampleSummaryID = CInt(r.Cells("SampleSummaryID").Value)
                        ElseIf Not IsDBNull(r.Cells("Multi_SampleSummaryID").Value) Then
                            sampleSummaryID = CInt(r.Cells("Multi_SampleSummaryID").Value)
                        End If

                        If sampleSummaryID > 0 Then
                            ' Unlike the table in CalculateSummaryValues, this one has no
                            ' IncludeInSummary column and no include row is applied, so every
                            ' check is passed on.
                            Dim dtSampleSummary As DataTable
                            dtSampleSummary = New DataTable
                            dtSampleSummary.Columns.Add("AssessmentQuestionID", GetType(Integer))
                            dtSampleSummary.Columns.Add("Response_Numeric", GetType(Single))
                            dtSampleSummary.Columns.Add("Score", GetType(Single))
                            dtSampleSummary.Columns.Add("QAFlagID", GetType(Integer))
                            dtSampleSummary.Columns.Add("ScoreCalculationID", GetType(Integer))
                            dtSampleSummary.Columns.Add("QuestionLevelID", GetType(Integer))
                            dtSampleSummary.Columns.Add("SampleCountTotal", GetType(Integer))

                            For i As Integer = 1 To _totalChildChecks
                                If sampleSummaryID = 4 OrElse sampleSummaryID = 11 Then
                                    Dim dRow As DataRow
                                    dRow = dtSampleSummary.NewRow
                                    dRow.Item("AssessmentQuestionID") = r.Cells("AssessmentSourceID").Value
                                    dRow.Item("Response_Numeric") = NullToZero(r.Cells("Response_" & i).Value)
                                    dRow.Item("Score") = NullToZero(r.Cells("Score_" & i).Value)
                                    dRow.Item("QAFlagID") = NullToZero(r.Cells("QAFLagID_" & i).Value)
                                    dtSampleSummary.Rows.Add(dRow)
                                Else
                                    If IsNull(r.Cells("Response_" & i).Value) = False Then
                                        Dim dRow As DataRow
                                        dRow = dtSampleSummary.NewRow
                                        dRow.Item("AssessmentQuestionID") = r.Cells("AssessmentSourceID").Value
                                        dRow.Item("Response_Numeric") = CSng(r.Cells("Response_" & i).Value)
                                        dRow.Item("Score") = NullToZero(r.Cells("Score_" & i).Value)
                                        dRow.Item("QAFlagID") = NullToZero(r.Cells("QAFLagID_" & i).Value)
                                        dtSampleSummary.Rows.Add(dRow)
                                    End If
                                End If


                            Next
                            Dim tempResult As Single
                            tempResult = _response.GetMultiSummaryFromSampleSummary(sampleSummaryID, dtSampleSummary, False)
                            ' Summary is refreshed only when it already holds a value that differs
                            ' from the result, so an empty Summary stays empty here. No QA flag is
                            ' cleared and no constraint check runs.
                            If IsNull(r.Cells("Summary").Value) = False Then
                                If r.Cells("Summary").Value <> tempResult Then
                                    r.Cells("Summary").Value = tempResult
                                    If IsNull(r.Cells("Summary").Value) = False Then
                                        r.Cells("Summary").Value = FormatNumber(r.Cells("Summary").Value, decimalPlaces)
                                    End If
                                End If
                            End If
                        End If

                    End If
                Next
            End If
        End If
    End Sub


End Class
