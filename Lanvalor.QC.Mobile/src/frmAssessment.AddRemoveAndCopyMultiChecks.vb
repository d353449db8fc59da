' Adds and removes per-check column groups on the shared multi-check table, and copies responses
' from one check to the next when the grid is double-clicked. _dtMultiCheck holds one row per
' question, header or response item. Each check has its own group of suffixed columns, and there
' is one set of Summary columns. _totalChildChecks is the highest check suffix and must stay in
' step with the column groups, because the remove path builds column names from it. The
' double-click handlers write into the table and then re-select the section combo, so its
' ValueChanged handler rebuilds the grid's row filter; every routine logs its errors instead of
' raising them.
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Math
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports InstrumentHandlers
Imports Lanvalor.QC.Common

Partial Public Class frmAssessment
  Inherits System.Windows.Forms.Form


  ''' <summary>
  ''' Adds the next check's columns and keeps the Summary columns after them: summary values are
  ''' copied out, the Summary columns are dropped, the new suffixed columns are added, and the
  ''' Summary columns are rebuilt and refilled.
  ''' </summary>
  Private Sub AddMultiCheckToTable()
    Try
      ' Holds Summary values keyed by AssessmentSourceID; only rows with a non-null Summary are
      ' kept, so other rows come back with empty summaries.
      Dim dtSummaryTemp As New DataTable
      dtSummaryTemp.Columns.Add("AssessmentQuestionID", GetType(Integer))
      dtSummaryTemp.Columns.Add("Summary_SourceID", GetType(Integer))
      dtSummaryTemp.Columns.Add("SummaryResponse", GetType(String))
      dtSummaryTemp.Columns.Add("Summary_QAFlagID", GetType(Integer))
      dtSummaryTemp.Columns.Add("Summary_Score", GetType(String))
      For Each Row In _dtMultiCheck.Rows
        If Not IsNull(Row("Summary")) Then
          Dim rw As DataRow = dtSummaryTemp.NewRow
          rw("AssessmentQuestionID") = Row("AssessmentSourceID")
          rw("Summary_SourceID") = Row("Summary_SourceID")
          rw("SummaryResponse") = Row("Summary")
          rw("Summary_QAFlagID") = Row("Summary_QAFlagID")
          rw("Summary_Score") = Row("Summary_Score")
          dtSummaryTemp.Rows.Add(rw)
        End If
      Next

      ' Dropping these columns discards their data, which is why the loop above saves it first.
      _dtMultiCheck.Columns.Remove("Multi_SampleSummaryID")
      _dtMultiCheck.Columns.Remove("Summary_SourceID")
      _dtMultiCheck.Columns.Remove("Summary")
      _dtMultiCheck.Columns.Remove("Summary_QAFlagID")
      _dtMultiCheck.Columns.Remove("Summary_Score")

      ' Example: with two checks, the counter becomes 3 and every column below gets the suffix _3,
      ' such as Response_3; RemoveMultiCheckFromTable uses this counter to find the columns to
      ' remove.
      _totalChildChecks += 1
      _currentCheckSuffix = _totalChildChecks
      _isSaved = False

      _dtMultiCheck.Columns.Add("ResponseSourceID_" & _totalChildChecks, GetType(Integer))
      ' Added without a type, so the column takes the DataTable default of String.
      _dtMultiCheck.Columns.Add("Response_" & _totalChildChecks)
      _dtMultiCheck.Columns.Add("Response_Text_" & _totalChildChecks, GetType(String))
      _dtMultiCheck.Columns.Add("Response_Boolean_" & _totalChildChecks, GetType(Boolean))
      _dtMultiCheck.Columns.Add("Response_Date_" & _totalChildChecks, GetType(Date))
      _dtMultiCheck.Columns.Add("Response_Numeric_" & _totalChildChecks, GetType(Double))
      _dtMultiCheck.Columns.Add("Response_SourceID_" & _totalChildChecks, GetType(Integer))
      _dtMultiCheck.Columns.Add("Score_" & _totalChildChecks, GetType(Single))
      _dtMultiCheck.Columns.Add("QAFlagID_" & _totalChildChecks, GetType(Integer))
      _dtMultiCheck.Columns.Add("Comments_" & _totalChildChecks, GetType(String))

      ' The restore loop below writes Summary, Summary_SourceID, Summary_QAFlagID and
      ' Summary_Score, so those columns must exist again after this call.
      _response.AddMultiSummaryColumns(_dtMultiCheck, _response.AssessmentID)

      ''populate the new column with header level values
      For Each Row In gridHeader.DataSource.Rows
        If NullToZero(Row("AllowCopy")) = True And NullToZero(Row("VariableItem")) = True Then
          For Each MultiCheckBodyRow In _dtMultiCheck.Rows
            If MultiCheckBodyRow("DataSource") = "QMS_AssessmentHeader" And NullToZero(MultiCheckBodyRow("AssessmentSourceID")) = Row("AssessmentHeaderID") Then
              MultiCheckBodyRow("Response_" & _currentCheckSuffix) = Row("Response")
              MultiCheckBodyRow("Response_Text_" & _currentCheckSuffix) = Row("ResponseText")
            End If
          Next
        End If
      Next

      If dtSummaryTemp.Rows.Count > 0 Then
        For Each sumRow In _dtMultiCheck.Rows
          For Each tempRow In dtSummaryTemp.Rows
            ' NullToZero is applied to the body row, so a row with a null AssessmentSourceID is
            ' compared as 0.
            If NullToZero(sumRow("AssessmentSourceID")) = tempRow("AssessmentQuestionID") Then
              sumRow("Summary_SourceID") = tempRow("Summary_SourceID")
              sumRow("Summary") = tempRow("SummaryResponse")
              sumRow("Summary_QAFlagID") = tempRow("Summary_QAFlagID")
              sumRow("Summary_Score") = tempRow("Summary_Score")
            End If
          Next
        Next
      End If

      ' In single-check format the new check is included in the summary by default; only the first
      ' row whose Sys_Question is IncludeInSummary is set.
      If _assessmentFormat = SystemGlobals.eAssessmentFormat.SingleCheck Then
        Dim inClauseRow As DataRow() = _dtMultiCheck.Select("Sys_Question = 'IncludeInSummary'")
        If inClauseRow.Length > 0 Then
          inClauseRow(0)("Response_" & _currentCheckSuffix) = "Yes"
          inClauseRow(0)("Response_Boolean_" & _currentCheckSuffix) = True
        End If
      End If

    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment AddMultiCheck")
    End Try
  End Sub

  ''' <summary>
  ''' Removes the ten-column group for the highest check suffix, mirroring AddMultiCheckToTable, and
  ''' leaves the Summary columns in place; if a Remove throws, the error is logged and the lines
  ''' after it, including the counter decrement, are skipped.
  ''' </summary>
  Private Sub RemoveMultiCheckFromTable()
    Try

      _dtMultiCheck.Columns.Remove("ResponseSourceID_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("Response_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("Response_Text_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("Response_Boolean_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("Response_Date_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("Response_Numeric_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("Response_SourceID_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("Score_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("QAFlagID_" & _totalChildChecks)
      _dtMultiCheck.Columns.Remove("Comments_" & _totalChildChecks)

      ' Keeping the counter in step with the column groups lets the next add or remove build the
      ' right names.
      _totalChildChecks -= 1
      _currentCheckSuffix = _totalChildChecks
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment RemoveMultiCheckFromTable")
    End Try
  End Sub

  ''' <summary>
  ''' Turns the given check's Response cell into an image cell showing the centered comment icon;
  ''' intCheckPostfix is the check suffix, so 2 targets Response_2.
  ''' </summary>
  Private Sub ShowCommentIndicator(ByVal row As UltraGridRow, ByVal intCheckPostfix As Integer)
    Try
      '13315 Pop up group comment icon
      Dim commentImage As Image = SystemGlobals.myImages.LoadImage("comment")
      row.Cells("Response_" & intCheckPostfix).Style = UltraWinGrid.ColumnStyle.Image
      row.Cells("Response_" & intCheckPostfix).Appearance.Image = commentImage
      row.Cells("Response_" & intCheckPostfix).Appearance.ImageVAlign = VAlign.Middle
      row.Cells("Response_" & intCheckPostfix).Appearance.ImageHAlign = HAlign.Center
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment ShowCommentIndicator", eErrorLevel.warning)
    End Try
  End Sub


  Private Sub gridMultiCheck_DoubleClickCell(sender As Object, e As UltraWinGrid.DoubleClickCellEventArgs) Handles gridMultiCheck.DoubleClickCell
    Try
      ' Double-clicks on check columns or the Summary column are ignored, so only the other
      ' columns trigger the fill.
      If InStr(CType(e.Cell.Column.Header, UltraWinGrid.HeaderBase).Caption, "Check") > 0 Or CType(e.Cell.Column.Header, UltraWinGrid.HeaderBase).Caption = "Summary" Then
        Return
      End If

      Dim intCurrentBlankCheck As Integer

      For Each BodyRow In _dtMultiCheck.Rows
        ' Only a question row that matches the clicked row's AttributeText and AssessmentSourceID
        ' is handled, and only when at least two checks exist.
        If Not IsNull(BodyRow("AttributeText")) AndAlso (BodyRow("AttributeText") = e.Cell.Row.Cells("AttributeText").Value And NullToZero(BodyRow("AssessmentSourceID")) = NullToZero(e.Cell.Row.Cells("AssessmentSourceID").Value) And BodyRow("DataSource") = "QMS_AssessmentQuestion" And _totalChildChecks > 1) Then

          ' If the last check already has a response, there is nothing left to fill.
          If Not IsNull(BodyRow("Response_" & _totalChildChecks)) Then
            Return
          End If

          ' Searches backward from the second-to-last check for the latest filled response and
          ' stops above check 1. Example: with 4 checks, Response_3 empty and Response_2 filled,
          ' intCurrentBlankCheck becomes 2; if none is found it stays 0.
          For intChild As Integer = 1 To _totalChildChecks
            If _totalChildChecks - intChild > 1 Then
              If Not IsNull(BodyRow("Response_" & _totalChildChecks - intChild)) Then
                intCurrentBlankCheck = _totalChildChecks - intChild
                Exit For
              End If
            End If
          Next

          ' Copies each check forward into the next, from intCurrentBlankCheck up to the last. In
          ' the example, 2 is copied to 3 and then 3 to 4. Starting from 0, the copying begins at
          ' check 1, so check 1 is carried through every later check; only rows with
          ' CopyRepeatCheck set are copied.
          For intChild As Integer = intCurrentBlankCheck To _totalChildChecks
            If intChild < _totalChildChecks And intChild > 0 Then
              If BodyRow("CopyRepeatCheck") Then
                BodyRow("Response_" & intChild + 1) = BodyRow("Response_" & intChild)
                BodyRow("Response_Text_" & intChild + 1) = BodyRow("Response_Text_" & intChild)
                BodyRow("Score_" & intChild + 1) = BodyRow("Score_" & intChild)
                BodyRow("QAFlagID_" & intChild + 1) = BodyRow("QAFlagID_" & intChild)
                ' The value is also written through the grid's active row in edit mode, so this
                ' step assumes the active row is the double-clicked row.
                gridMultiCheck.ActiveCell = gridMultiCheck.ActiveRow.Cells("Response_" & intChild + 1)
                gridMultiCheck.PerformAction(UltraGridAction.EnterEditMode)
                gridMultiCheck.ActiveRow.Cells("Response_" & intChild + 1).Value = BodyRow("Response_" & intChild)
                gridMultiCheck.PerformAction(UltraGridAction.ExitEditMode)
              End If
            End If
          Next

          ' Setting the index to 0 and back raises ValueChanged, which reapplies the section
          ' filter after the table change.
          If cboQuestionSection.Visible = True Then
            Dim index As Integer = cboQuestionSection.SelectedIndex
            cboQuestionSection.SelectedIndex = 0
            cboQuestionSection.SelectedIndex = index
          End If

          ' Only the first row matching the clicked AttributeText and AssessmentSourceID is processed.
          Return
        End If
      Next

    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment gridMultiCheck_DoubleClickCell", eErrorLevel.warning)
    End Try
  End Sub


  ''' <summary>
  ''' Double-clicking a check header copies the previous check's values into that check for every
  ''' row, then refreshes the grid and keeps the horizontal scroll position.
  ''' </summary>
  Private Sub gridMultiCheck_DoubleClickHeader(sender As Object, e As UltraWinGrid.DoubleClickHeaderEventArgs) Handles gridMultiCheck.DoubleClickHeader

    Try
      If e.Header.Caption = "Summary" Then
        Return
      End If

      ' Skips the first six characters of the caption, so "Check 3" yields 3; a shorter or
      ' non-numeric caption throws and is logged.
      Dim currentCount As Integer = e.Header.Caption.Substring(6)
      ' Check 1 has no previous check to copy from.
      If currentCount > 1 Then
        ' BeginUpdate suspends grid painting until the EndUpdate below, so the row-by-row changes
        ' and refill are drawn once.
        gridMultiCheck.BeginUpdate()
        Dim colRegion As Infragistics.Win.UltraWinGrid.ColScrollRegion = gridMultiCheck.ActiveColScrollRegion
        ' Saved because refilling the grid can move the column scroll region; it is restored after
        ' the refresh.
        Dim prevColRegion As Integer = colRegion.Position

        For Each Row In _dtMultiCheck.Rows
          ' What is copied depends on the row type. Question rows copy response, text, score and
          ' flag only when CopyRepeatCheck is set; QMS_Response rows copy just Response; AQCMulti
          ' rows copy Response and its Boolean value. Other DataSource values are left as they
          ' are.
          Select Case Row("DataSource")
            Case "QMS_AssessmentQuestion"
              If Row("CopyRepeatCheck") Then
                Row("Response_" & currentCount) = Row("Response_" & currentCount - 1)
                Row("Response_Text_" & currentCount) = Row("Response_Text_" & currentCount - 1)
                Row("Score_" & currentCount) = Row("Score_" & currentCount - 1)
                Row("QAFlagID_" & currentCount) = Row("QAFlagID_" & currentCount - 1)
              End If
            Case "QMS_Response"
              Row("Response_" & currentCount) = Row("Response_" & currentCount - 1)
            Case "AQCMulti"
              Row("Response_" & currentCount) = Row("Response_" & currentCount - 1)
              Row("Response_Boolean_" & currentCount) = Row("Response_Boolean_" & currentCount - 1)
          End Select
        Next

        FillMultiCheckGrid(False)

        If cboQuestionSection.Visible = True Then
          Dim index As Integer = cboQuestionSection.SelectedIndex
          cboQuestionSection.SelectedIndex = 0
          cboQuestionSection.SelectedIndex = index
        End If

        colRegion.Position = prevColRegion

        gridMultiCheck.EndUpdate()

      End If

    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment gridMultiCheck_DoubleClickHeader", eErrorLevel.warning)
    End Try
  End Sub


  ''' <summary>
  ''' Filters band 0 of the multi-check grid to the question rows of the selected section.
  ''' </summary>
  Private Sub cboQuestionSection_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboQuestionSection.ValueChanged
    Try
      If cboQuestionSection.Value IsNot Nothing Then
        Dim cfm As UltraWinGrid.UltraGridBand = gridMultiCheck.DisplayLayout.Bands(0)

        ' Clearing first keeps conditions from piling up across selections; a non-string value
        ' therefore leaves the grid unfiltered on these two columns.
        cfm.ColumnFilters("AssessmentSourceID").FilterConditions.Clear()
        cfm.ColumnFilters("DataSource").FilterConditions.Clear()

        If cboQuestionSection.Value.GetType Is GetType(String) Then
          ' The value is a list of AssessmentSourceID values separated by a comma and space;
          ' example: "12, 15" shows rows with AssessmentSourceID 12 or 15 whose DataSource is
          ' QMS_AssessmentQuestion.
          Dim strArray As String() = Split(CType(cboQuestionSection.Value, String), ", ")
          For Each str As String In strArray
            cfm.ColumnFilters("AssessmentSourceID").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals, str)
            ' The same DataSource condition is added once per ID; all its conditions are
            ' identical, so that column's logical operator does not change the result.
            cfm.ColumnFilters("DataSource").FilterConditions.Add(Infragistics.Win.UltraWinGrid.FilterComparisionOperator.Equals, "QMS_AssessmentQuestion")
          Next
          cfm.ColumnFilters("AssessmentSourceID").LogicalOperator = Infragistics.Win.UltraWinGrid.FilterLogicalOperator.Or
        End If
      End If
    Catch ex As Exception
      SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment cboQuestionSection_ValueChanged", eErrorLevel.warning)
    End Try

  End Sub
End Class
