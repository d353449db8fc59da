' Builds the guidance shown beside the label check grid and keeps edited grid rows consistent.
' When a cell is activated, the active row's short guidance, its entry in _guidance and
' LookupConstraintGuidance are joined in the guidance box, and the guidance button is set up from
' that text and from a guidance URL. When a cell is edited, the row is validated and committed,
' its response is copied to ResponseText, the score sets a recommended QA flag, constraints are
' rechecked, and cells whose formulas reference the edited cell are recalculated through
' _dtFormulaReference.
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Shared
Imports Lanvalor.QC.Common
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Label Check Grid"
    Private Sub gridLabelCheck_AfterCellActivate(sender As Object, e As System.EventArgs) Handles gridLabelCheck.AfterCellActivate
        'Show Guidance.
        Try
            'Get Guidance.
            txtLabelCheckGuidance.Text = gridLabelCheck.ActiveRow.Cells("ShortGuidance").Text & ""
            ' The Tag is cleared first because it is the test at the button set-up below, so a row
            ' with no guidance entry leaves the button disabled.
            btnLabelCheckGuidance.Tag = Nothing
            Dim lGuidanceID As Integer = NullToZero(gridLabelCheck.ActiveRow.Cells("GuidanceID").Value)

            If lGuidanceID > 0 Then
                ' Only the first matching guidance row is used; with no match, just the short
                ' guidance and constraint guidance are shown.
                Dim _dataRows() As DataRow = _guidance.Select("GuidanceID = " & lGuidanceID)
                If _dataRows.Length > 0 Then
                    Dim _dataRow As DataRow = _dataRows(0)
                    If Not IsNull(_dataRow.Item("GuidanceString")) Then
                        ' Each further piece of guidance goes on a new line only when text is
                        ' already present, so the box never starts with a blank line.
                        If txtLabelCheckGuidance.TextLength > 0 Then
                            txtLabelCheckGuidance.Text &= vbCrLf & _dataRow.Item("GuidanceString").ToString
                        Else
                            txtLabelCheckGuidance.Text = _dataRow.Item("GuidanceString").ToString
                        End If
                    End If
                    btnLabelCheckGuidance.Tag = _dataRow.Item("GuidanceURL").ToString
                End If
            End If

            'Look Up Constraint Guidance.
            Dim lDataTypeID As Integer = NullToZero(gridLabelCheck.ActiveRow.Cells("DataTypeID").Value)
            Dim lDataLookupID As Integer = NullToZero(gridLabelCheck.ActiveRow.Cells("DataLookupID").Value)

            ' Type 9 keeps DataLookupID and type 10 uses CustomLookupID; every other type passes
            ' the DataLookupID already read.
            Select Case lDataTypeID
                Case 9
                    lDataLookupID = NullToZero(gridLabelCheck.ActiveRow.Cells("DataLookupID").Value)
                Case 10
                    lDataLookupID = NullToZero(gridLabelCheck.ActiveRow.Cells("CustomLookupID").Value)
            End Select
            Dim guidanceAttachmentCount As Integer = 0
            Dim constraintGuidance As String = Me.LookupConstraintGuidance(CInt(gridLabelCheck.ActiveRow.Cells("AssessmentQuestionID").Value), lDataTypeID, lDataLookupID, guidanceAttachmentCount)

            If constraintGuidance.Length > 0 Then
                If txtLabelCheckGuidance.TextLength > 0 Then
                    txtLabelCheckGuidance.Text &= vbCrLf & constraintGuidance
                Else
                    txtLabelCheckGuidance.Text = constraintGuidance
                End If
            End If
            'Reset visibility.
            With btnLabelCheckGuidance
                If Not IsNull(.Tag) Then
                    .Enabled = True
                    .Image = myImages.LoadImage("preview_16")
                    .ForeColor = SystemColors.WindowText
                Else
                    .Enabled = False
                    .Image = Nothing
                End If

                ' The box and button stay visible when there is either text or a URL, and both are
                ' hidden when there is neither.
                If txtLabelCheckGuidance.TextLength > 0 Or .Enabled Then
                    .Visible = True
                    txtLabelCheckGuidance.Visible = True

                    ' Long guidance turns the button red and enables it even without a URL; for
                    ' example, 150 characters and no URL give a visible, enabled, red button with
                    ' no image.
                    If txtLabelCheckGuidance.TextLength > 100 Then
                        .ForeColor = Color.Red
                        .Enabled = True
                    End If
                Else
                    .Visible = False
                    txtLabelCheckGuidance.Visible = False
                End If
            End With
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the guidance stays as far as it was built.
            ErrLog.WriteToErrLog(ex, "frmAssessment gridLabelCheck_AfterCellActivate", eErrorLevel.Error, "", False, 0)
        End Try

    End Sub

    Private Sub gridLabelCheck_AfterCellUpdate(sender As Object, e As CellEventArgs) Handles gridLabelCheck.AfterCellUpdate
        ' Edits to the Question column skip validation, constraint checks and formula updates.
        Select Case e.Cell.Column.Key
            Case "Question"
                Exit Sub
        End Select

        If ValidateGridRow(gridLabelCheck, e.Cell.Row, False, False) Then
            ' The row is committed once after validation, and again after ResponseText is set so
            ' that the copied value is committed too.
            e.Cell.Row.Update()

            Select Case e.Cell.Column.Key
                Case "Response"
                    CheckRowLabelCheckConstraints(e.Cell.Row)

                    ' Type 3 stores the response as a short date string (a cleared one as DBNull).
                    ' Types 4, 5, 7 and 8 copy the raw value. All others copy the displayed text.
                    Select Case NullToZero(e.Cell.Row.Cells("DataTypeID").Value)
                        Case 3
                            If IsDBNull(e.Cell.Row.Cells("Response").Value) Then
                                e.Cell.Row.Cells("ResponseText").Value = DBNull.Value
                            Else
                            e.Cell.Row.Cells("ResponseText").Value = CDate(e.Cell.Row.Cells("Response").Value).ToShortDateString
                            End If
                        Case 4, 5, 7, 8
                            e.Cell.Row.Cells("ResponseText").Value = e.Cell.Row.Cells("Response").Value
                        Case Else
                            e.Cell.Row.Cells("ResponseText").Value = e.Cell.Row.Cells("Response").Text
                    End Select
                    e.Cell.Row.Update()
                Case "Score"
                    ' A score of 0 recommends flag 1 and any other score recommends flag 3; the
                    ' Response cell takes that flag's colour.
                    If e.Cell.Row.Cells("Score").Value = 0 Then
                        e.Cell.Row.Cells("Recommended_QAFlagID").Value = 1
                        e.Cell.Row.Cells("Response").Appearance.BackColor = QAFlagColour(CInt(e.Cell.Row.Cells("Recommended_QAFlagID").Value))
                    Else
                        e.Cell.Row.Cells("Recommended_QAFlagID").Value = 3
                        e.Cell.Row.Cells("Response").Appearance.BackColor = QAFlagColour(CInt(e.Cell.Row.Cells("Recommended_QAFlagID").Value))
                    End If
            End Select

            ' The grid-wide constraint check runs after the row-level one for every validated
            ' edit, whichever column changed.
            CheckLabelCheckConstraints()

            'update cells which are set by formula
            Dim myGrid As UltraGrid = sender
            If sender Is gridLabelCheck And _dtFormulaReference IsNot Nothing Then

                ' Editing the Response cell of row 2 matches references where ReferenceRow is '2'
                ' and ReferenceColumn is 'Response', each compared as text.
                Dim _dataRows() As DataRow = _dtFormulaReference.Select("ReferenceGrid='" & CStr(myGrid.Name) & "' AND ReferenceRow='" & e.Cell.Row.Index & "' AND ReferenceColumn='" & e.Cell.Column.Key & "'")
                If _dataRows.Length > 0 Then
                    Dim _formula As String
                    Dim _dataRow As DataRow
                    Dim _row As UltraGridRow
                    For Each _dataRow In _dataRows
                        _row = gridLabelCheck.Rows(CInt(_dataRow("UpdateRow")))
                        ' An empty edited cell ends the whole handler, so no formula is
                        ' recalculated and the text colour step at the end is skipped.
                        If e.Cell.Text = "" Then Exit Sub

                        ' The formula comes from a sibling column named after the target plus
                        ' "Formula", so a target column of Score is read from ScoreFormula.
                        _formula = ConvString(_row.Cells(_dataRow("UpdateColumn").ToString & "Formula").Value)
                        If Not IsNull(_formula) Then _row.Cells(_dataRow("UpdateColumn")).Value = CalculateFormula(_formula)
                    Next
                End If
            End If

            'set active row text color.
            If e.Cell.Row.Cells("Response").Appearance.BackColor <> e.Cell.Row.Cells("AssessmentQuestionID").Appearance.BackColor Then e.Cell.Row.Cells("Response").Appearance.ForeColor = Color.White

        End If

    End Sub
#End Region

End Class
