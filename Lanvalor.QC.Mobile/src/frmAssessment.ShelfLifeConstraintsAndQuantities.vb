' Handles the shelf-life tab's grid editor buttons, works out the recommended shelf-life flag,
' sets limits and visibility on the quantity controls, runs a spell check over a grid and its
' comment box, builds constraint guidance text, and checks combo entries before a header, footer
' or multi-check cell leaves edit mode. The methods share the form's _response object:
' CheckShelfLifeConstraints writes RecommendedFlag and RecommendedScore, and RefreshQuantities
' writes the three quantity fields. _includeCommentSection decides whether the plain quantity and
' comment controls or the "_Overall" ones are used. RefreshQuantities only shows or hides the
' accepted-quantity control, and the VisibleChanged handlers pass that visibility on to its
' sibling controls. Most methods log exceptions instead of raising them.
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common.DataFunctions
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports DataType = Lanvalor.QC.Common.Enumerators.DataType

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts on the shelf-life grid's active row according to the editor button key. "Samples" opens
    ''' the samples dialog, and "NumericUp" and "NumericDown" step the Response cell. Any other key
    ''' opens the shared number pad.
    ''' </summary>
    Private Sub ShowShelfLifeNumberPad(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)
        Try
            Select Case e.Button.Key
                Case Is = "Samples"
                    Using samplesDialog As New frmSamplesDialog
                    With samplesDialog
                        ' Appends the active question's text in square brackets to the dialog
                        ' title, so the user can see which question the samples belong to.
                        .Text &= " [" & gridShelfLife.ActiveRow.Cells("Question").Text & "]"
                        .SamplesDataTable = _assessmentSamples
                        .AssessmentQuestionID = gridShelfLife.ActiveRow.Cells("AssessmentQuestionID").Value
                        .DataTypeID = gridShelfLife.ActiveRow.Cells("DataTypeID").Value
                        If .ShowDialog(myForms.AppMDIForm) = DialogResult.OK Then
                            gridShelfLife.ActiveRow.Cells("Response").Value = .ReturnValue
                            ' The existing comment is replaced only when the dialog returns sample
                            ' text. Otherwise the comment stays as it was.
                            If .SampleText <> "" Then gridShelfLife.ActiveRow.Cells("QuestionComment").Value = .SampleText
                        End If
                    End With
                    End Using
                Case Is = "NumericUp"
                    ' Data types other than whole and decimal numbers match no case here, so the
                    ' Response cell is left unchanged.
                    Select Case gridShelfLife.ActiveRow.Cells("DataTypeID").Value
                        Case Is = DataType.NumericWhole
                            'numeric whole number up one
                            If IsNull(gridShelfLife.ActiveRow.Cells("Response").Value) Then gridShelfLife.ActiveRow.Cells("Response").Value = 1 Else gridShelfLife.ActiveRow.Cells("Response").Value += 1
                        ' For example, a decimal response of 2.3 becomes 2.4, and an empty
                        ' response becomes 0.1.
                        Case Is = DataType.NumericDecimal
                            'numeric decimal up incremental 1 decimal point
                            If IsNull(gridShelfLife.ActiveRow.Cells("Response").Value) Then gridShelfLife.ActiveRow.Cells("Response").Value = 0.1 Else gridShelfLife.ActiveRow.Cells("Response").Value += 0.1
                    End Select
                Case Is = "NumericDown"
                    Select Case gridShelfLife.ActiveRow.Cells("DataTypeID").Value
                        Case Is = DataType.NumericWhole
                            'numeric whole number down one
                            If IsNull(gridShelfLife.ActiveRow.Cells("Response").Value) Then gridShelfLife.ActiveRow.Cells("Response").Value = -1 Else gridShelfLife.ActiveRow.Cells("Response").Value -= 1
                        Case Is = DataType.NumericDecimal
                            'numeric decimal down incremental 1 decimal point
                            If IsNull(gridShelfLife.ActiveRow.Cells("Response").Value) Then gridShelfLife.ActiveRow.Cells("Response").Value = -0.1 Else gridShelfLife.ActiveRow.Cells("Response").Value -= 0.1
                    End Select
                ' Any other button key, including the default number-pad button, opens the shared
                ' number pad for this grid.
                Case Else
                    Me.ShowNumberPad(gridShelfLife)
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment ShowShelfLifeNumberPad", eErrorLevel.Med, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the shared text dialog on the Response column, so this and the comment button differ
    ''' only in which column they edit.
    ''' </summary>
    Private Sub ShowShelfLifeTextDialog(sender As Object, e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)
        ShowTextDialog(gridShelfLife, "Response")
    End Sub

    Private Sub ShowShelfLifeCommentDialog(sender As Object, e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)
        ShowTextDialog(gridShelfLife, "QuestionComment")
    End Sub

    ''' <summary>
    ''' Only the "ComboPopup" key is handled. Other button keys do nothing.
    ''' </summary>
    Private Sub ComboButtonAction_ShelfLife(sender As Object, e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)
        Select Case e.Button.Key
            Case Is = "ComboPopup"
                ShowComboPopup(gridShelfLife)
        End Select
    End Sub

    ''' <summary>
    ''' Starts from NA and a score of 0 on every call, so an earlier recommendation is not carried
    ''' over. The grid is scanned only when there is no starred day in cboShelfLifeDay, or when the
    ''' selected day is on or before the starred day. The first row with a recommended flag that is
    ''' either the ShelfLifeAssessment system question or marked to update the overall flag supplies
    ''' the result.
    ''' </summary>
    Private Sub CheckShelfLifeConstraints()
        Try
            _response.RecommendedFlag = eQAFlag.NA
            _response.RecommendedScore = 0

            Dim comparisonDay As Integer = 0
            ' The first item whose display text contains "*" sets the comparison day. If no item
            ' is starred, the day stays 0.
            For Each i As Infragistics.Win.ValueListItem In cboShelfLifeDay.Items
                If i.DisplayText.Contains("*") Then
                    comparisonDay = i.DataValue
                    Exit For
                End If
            Next

            ' For example, if the starred day is 5, selecting 3 scans the rows, but selecting 7
            ' leaves the flag at NA.
            If comparisonDay = 0 Or cboShelfLifeDay.Value <= comparisonDay Then
                Dim currentRow As UltraGridRow
                For Each currentRow In gridShelfLife.Rows
                    ' Rows are checked in grid order and both branches stop at the first match. So
                    ' a row that only has UpdateOverallQAFlag set wins over a ShelfLifeAssessment
                    ' row that comes after it.
                    If Not IsNull(currentRow.Cells("Recommended_QAFlagID").Value) And ConvString(currentRow.Cells("Sys_Question").Value) = "ShelfLifeAssessment" Then
                        _response.RecommendedFlag = currentRow.Cells("Recommended_QAFlagID").Value
                        Exit For
                    ElseIf Not IsNull(currentRow.Cells("Recommended_QAFlagID").Value) And currentRow.Cells("UpdateOverallQAFlag").Value = True Then
                        _response.RecommendedFlag = currentRow.Cells("Recommended_QAFlagID").Value
                        Exit For
                    End If
                Next
            End If

            ' An NA flag matches no case, so the radio button that was already checked stays
            ' checked.
            Select Case _response.RecommendedFlag
                Case eQAFlag.Green
                    radShelfLifeGreen.Checked = True
                Case eQAFlag.Amber
                    radShelfLifeAmber.Checked = True
                Case eQAFlag.Red
                    radShelfLifeRed.Checked = True
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment CheckShelfLifeConstraints", eErrorLevel.Low, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the accepted control's visibility onto the label and the rejected control, so
    ''' RefreshQuantities only has to toggle numQuantityAccepted.
    ''' </summary>
    Private Sub numQuantityAccepted_VisibleChanged(sender As Object, e As System.EventArgs) Handles numQuantityAccepted.VisibleChanged
        lblQuantityAccepted.Visible = numQuantityAccepted.Visible
        lblQuantityRejected.Visible = numQuantityAccepted.Visible
        numQuantityRejected.Visible = numQuantityAccepted.Visible
    End Sub

    ''' <summary>
    ''' Reads the header grid's bound DataTable, so it needs gridHeader to be bound first. If a
    ''' lookup row is missing or its response is null, that quantity becomes 0.
    ''' </summary>
    Private Sub RefreshQuantities()
        Try
            Dim dt As DataTable = gridHeader.DataSource
            Dim dr() As DataRow = dt.Select("DataLookupID='17'")
            If dr.Count > 0 Then _response.QuantityReceived = NullToZero(dr(0)("Response")) Else _response.QuantityReceived = 0
            dr = dt.Select("DataLookupID='18'")
            If dr.Count > 0 Then _response.QuantityChecked = NullToZero(dr(0)("Response")) Else _response.QuantityChecked = 0
            dr = dt.Select("DataLookupID='36'")
            If dr.Count > 0 Then _response.QuantityOrdered = NullToZero(dr(0)("Response")) Else _response.QuantityOrdered = 0

            Dim maxQuantity As Integer
            Dim minQuantity As Integer
            ' The upper limit is the received quantity when it is positive, and the ordered
            ' quantity otherwise. For example, with 100 ordered, receiving 0 gives 100 and
            ' receiving 80 gives 80.
            If _response.QuantityReceived > 0 Then maxQuantity = _response.QuantityReceived Else maxQuantity = _response.QuantityOrdered
            ' Whatever this calculation returns is used as the maximum for the rejected control,
            ' and possibly for the replaced control.
            minQuantity = CalculateMaxAllowedToProcess(_response.QuantityOrdered, _response.QuantityReceived)

            ' If the setting is absent it defaults to 0. A value of -1 hides the accepted control
            ' in the plain layout, and 3 makes the replaced maximum use the upper limit.
            Dim numQtyReplacedEnabled As Integer = _config.GetIntegerSetting(Common.clsConfig.eOptionID.EnableQtyAccepted, 0)

            ' Without the comment section the plain quantity controls are configured. Otherwise
            ' the "_Overall" controls are.
            If Not _includeCommentSection Then
                numQuantityAccepted.Maximum = maxQuantity
                numQuantityRejected.Maximum = minQuantity

                ' For example, with a positive upper limit the control is shown unless the setting
                ' is -1. A limit of 0 always hides it.
                If maxQuantity > 0 And numQtyReplacedEnabled <> -1 Then
                    numQuantityAccepted.Visible = True
                Else
                    numQuantityAccepted.Visible = False
                End If
            Else
                numQtyAccepted_Overall.Maximum = maxQuantity
                numQtyRejected_Overall.Maximum = minQuantity

                ' Any setting other than 3 caps the replaced quantity at the same value as the
                ' rejected quantity.
                If numQtyReplacedEnabled = 3 Then
                    numQtyReplaced_Overall.Maximum = maxQuantity
                Else
                    numQtyReplaced_Overall.Maximum = minQuantity
                End If

                ' Unlike the plain layout, the overall layout shows its controls whenever the
                ' upper limit is positive, whatever the setting is.
                If maxQuantity > 0 Then
                    numQtyAccepted_Overall.Visible = True
                Else
                    numQtyAccepted_Overall.Visible = False
                End If
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment RefreshQuantities", eErrorLevel.High, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the grid and comment box that match the assessment format, and switches to their tab
    ''' so the dialogs appear over visible controls. The wait cursor is cleared in Finally even when
    ''' an exception is logged.
    ''' </summary>
    Private Sub tbtnSpellCheck_Click(sender As Object, e As EventArgs) Handles tbtnSpellCheck.Click
        Try
            Hourglass(True)
            Dim iGrid As UltraGrid
            Dim iComment As TextBox
            Dim pBand As UltraGridBand

            Select Case _response.GetAssessmentFormat()
                Case eAssessmentFormat.SummaryShelfLifeAssessment
                    iGrid = gridShelfLife
                    iComment = txtShelfLifeComments
                    tbcAssessment.SelectedTab = tabShelfLife
                Case eAssessmentFormat.SummaryLabelCheckAssessment
                    iGrid = gridLabelCheck
                    iComment = txtLabelCheckComments
                    tbcAssessment.SelectedTab = tabLabelCheck
                Case Else
                    iGrid = gridAssessment
                    If Not _includeCommentSection Then
                        iComment = txtComments
                    Else
                        iComment = txtComments_Overall
                    End If
                    tbcAssessment.SelectedTab = tabAssessment
            End Select

            ' Only the first band is checked, so rows in child bands are never spell-checked.
            pBand = iGrid.DisplayLayout.Bands(0)

            For i As Integer = 0 To pBand.Columns.Count - 1
                If pBand.Columns(i).SpellChecker IsNot Nothing Then
                    For Each pRow As UltraGridRow In iGrid.Rows
                        Dim wrongWords As Infragistics.Win.SpellInfo()
                        With pRow.Cells(i)
                            ' Misspellings are found with the form-level spellChecker, but the
                            ' dialog is shown through the column's own SpellChecker.
                            wrongWords = spellChecker.CheckText(pRow.Cells(i).Text)
                            If wrongWords.Count > 0 Then
                                iGrid.Focus()
                                pRow.Cells(i).Activate()

                                ' The cell has to be in edit mode so that EditorResolved is the
                                ' live editor that the dialog corrects.
                                iGrid.PerformAction(UltraGridAction.EnterEditMode)

                                pBand.Columns(i).SpellChecker.ShowSpellCheckDialog(pRow.Cells(i).EditorResolved)
                            End If
                        End With
                    Next
                End If
            Next

            Dim pWrongWords2 As Infragistics.Win.SpellInfo()
            ' The comment box is checked last, after every grid cell has been handled.
            pWrongWords2 = spellChecker.CheckText(iComment.Text)

            If pWrongWords2.Count > 0 Then
                iComment.Focus()
                spellChecker.ShowSpellCheckDialog(iComment)
            End If

            ' The completion message appears whether or not any word was wrong. It is skipped only
            ' if an exception was raised.
            CustomMessageBox(myResources.LookupResource("MSG_SpellCheckComplete"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, 0, 0)
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment tbtnSpellCheck_Click", eErrorLevel.High, "", False, 0)
        Finally
            Hourglass(False)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the question's constraints in ascending QAFlagID order and builds one line of
    ''' guidance per constraint, joining the lines with CRLF. The attachment counts are added to the
    ''' attachmentCount argument without resetting it, so the caller supplies the starting value. If
    ''' an exception occurs, the text built so far is returned.
    ''' </summary>
    Private Function LookupConstraintGuidance(pAssessmentQuestionId As Integer, pDataTypeId As Integer, pDataLookupId As Integer, ByRef attachmentCount As Integer) As String
        Dim pGuidance As String = ""
        Try
            Dim pConstr() As DataRow = _questionConstraints.Select("AssessmentQuestionID = " & pAssessmentQuestionId, "QAFlagID ASC")
            If pConstr.Length > 0 Then
                Dim pSourceDt As DataTable = Nothing
                ' A source table is loaded only for the two combo types when they have a positive
                ' lookup ID. For every other type the prefix falls back to the QAFlag name.
                Select Case pDataTypeId
                    Case DataType.SystemList_Combo
                        If pDataLookupId > 0 Then
                            pSourceDt = OpenDataTable(_lookup.GetLookupCommand(pDataTypeId, pDataLookupId))
                        End If
                    Case DataType.UserList_Combo
                        If pDataLookupId > 0 Then
                            pSourceDt = OpenDataTable(_lookup.GetLookupCommand(pDataTypeId, pDataLookupId))
                        End If
                End Select
                For Each pRow As DataRow In pConstr
                    With pRow
                        Dim pShortGuide As String = ConvString(pRow("ShortGuidance"))
                        Dim pGuidanceID As Integer = NullToZero(pRow("GuidanceID"))
                        ' When the constraint points to a guidance record, that record's full text
                        ' is added on a new line after any short guidance.
                        If pGuidanceID > 0 Then
                            Dim pGuideRows As DataRow() = _guidance.Select("GuidanceID = " & pGuidanceID)
                            If pGuideRows.Length > 0 Then
                                If Not IsNull(pGuideRows(0)("GuidanceString")) Then
                                    If Not IsNull(pShortGuide) Then
                                        pShortGuide &= vbCrLf & pGuideRows(0)("GuidanceString").ToString
                                    Else
                                        pShortGuide = pGuideRows(0)("GuidanceString").ToString
                                    End If
                                End If
                                ' The counts are added even when the guidance text is null, and
                                ' they build up across every constraint of the question.
                                attachmentCount += pGuideRows(0)("NumAttachments")
                                attachmentCount += pGuideRows(0)("NumLinkedAttachments")
                            End If
                        End If

                        If Not IsNull(pShortGuide) Then
                            ' If a source table exists and the constraint has a source ID but no
                            ' source row matches, the line gets no prefix at all, because the
                            ' QAFlag branch is not reached.
                            If pSourceDt IsNot Nothing And NullToZero(pRow("Constraint_SourceID")) > 0 Then
                                ' Matches the source ID against the table's first column and uses
                                ' the second column as the display name. For example, a QAFlag of
                                ' "Red" with guidance "Too warm" gives "RED: Too warm".
                                Dim pRows() As DataRow = pSourceDt.Select(pSourceDt.Columns(0).ColumnName & "=" & pRow("Constraint_SourceID"))
                                If pRows.Length > 0 Then pShortGuide = ConvString(pRows(0)(1)).ToUpper & ": " & pShortGuide
                            ElseIf Not IsNull(pRow("QAFlag")) Then
                                pShortGuide = ConvString(pRow("QAFlag")).ToUpper & ": " & pShortGuide
                            End If
                            If pGuidance.Length > 0 Then
                                pGuidance &= vbCrLf & pShortGuide
                            Else
                                pGuidance = pShortGuide
                            End If
                        End If
                    End With
                Next
            End If
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment LookupConstraintGuidance", eErrorLevel.Med, "", False, 0)
        End Try
        Return pGuidance
    End Function

    ''' <summary>
    ''' One handler serves the header, footer and multi-check grids. It cancels leaving edit mode
    ''' when a combo cell without a lookup data type holds text that is not in the list. Empty text
    ''' is always allowed.
    ''' </summary>
    Private Sub gridHeaderFooter_BeforeExitEditMode(sender As Object, e As Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventArgs) Handles gridHeader.BeforeExitEditMode, gridFooter.BeforeExitEditMode, gridMultiCheck.BeforeExitEditMode
        Try
            Dim iGrid As UltraGrid = sender

            ' The multi-check grid checks only the response column for the current check suffix,
            ' then exits so the general check below does not run as well.
            If iGrid.Name = gridMultiCheck.Name Then
                Dim colKey = iGrid.ActiveCell.Column.Key
                If colKey = "Response_" & _currentCheckSuffix Then
                    If Not iGrid.ActiveCell.EditorComponent Is Nothing AndAlso (TypeOf iGrid.ActiveCell.EditorComponent Is UltraComboEditor And IsNull(iGrid.ActiveRow.Cells("Lookup_DataTypeID").Value)) Then
                        With CType(iGrid.ActiveCell.EditorComponent, UltraComboEditor)
                            If Not IsNull(iGrid.ActiveCell.Text) Then
                                If Not .IsItemInList(iGrid.ActiveCell.Text) Then
                                    CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                    iGrid.ActiveCell.Activate()
                                    e.Cancel = True
                                End If
                            End If
                        End With
                    End If
                End If
                Exit Sub
            End If

            ' Columns other than Response leave edit mode without any check.
            Select Case iGrid.ActiveCell.Column.Key
                Case Is = "Response"
                    If Not iGrid.ActiveCell.EditorComponent Is Nothing AndAlso (TypeOf iGrid.ActiveCell.EditorComponent Is UltraComboEditor And IsNull(iGrid.ActiveRow.Cells("Lookup_DataTypeID").Value)) Then
                        With CType(iGrid.ActiveCell.EditorComponent, UltraComboEditor)
                            ' A disposed combo editor is skipped, so its list is never queried.
                            If Not .IsDisposed Then
                                If Not IsNull(iGrid.ActiveCell.Text) Then
                                    ' Any AllowMultiSelect value other than False goes to the
                                    ' multi-select branch. That branch also accepts text
                                    ' containing "+" even when the text is not a list item.
                                    Select Case iGrid.ActiveRow.Cells("AllowMultiSelect").Value
                                        Case False
                                            If Not .IsItemInList(iGrid.ActiveCell.Text) Then
                                                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                                iGrid.ActiveCell.Activate()
                                                e.Cancel = True
                                            End If
                                        Case Else
                                            If Not .IsItemInList(iGrid.ActiveCell.Text) And Not iGrid.ActiveCell.Text.Contains("+") Then
                                                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, 0, 0)
                                                iGrid.ActiveCell.Activate()
                                                e.Cancel = True
                                            End If
                                    End Select
                                End If
                            End If
                        End With
                    End If
            End Select
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridAssessment_BeforeExitEditMode", eErrorLevel.Med, "", False, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the overall accepted control's visibility onto the rejected and replaced controls
    ''' and their labels.
    ''' </summary>
    Private Sub numQtyAccepted_Overall_VisibleChanged(sender As Object, e As System.EventArgs) Handles numQtyAccepted_Overall.VisibleChanged
        lblQtyAccepted_Overall.Visible = numQtyAccepted_Overall.Visible
        lblQtyRejected_Overall.Visible = numQtyAccepted_Overall.Visible
        numQtyRejected_Overall.Visible = numQtyAccepted_Overall.Visible
        lblQtyReplaced_Overall.Visible = numQtyAccepted_Overall.Visible
        numQtyReplaced_Overall.Visible = numQtyAccepted_Overall.Visible
    End Sub

    ''' <summary>
    ''' Moves the user from the assessment to the comments tab.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        tbcAssessment.SelectedTab = tabComments
    End Sub

    ''' <summary>
    ''' Runs the toolbar Complete button's handler, so both buttons complete the assessment the same
    ''' way.
    ''' </summary>
    Private Sub btnComplete_Overall_Click(sender As Object, e As EventArgs) Handles btnComplete_Overall.Click
        tbtnComplete.PerformClick()
    End Sub

    ''' <summary>
    ''' Returns an empty table that pairs a referenced cell (grid, row, column) with the row and
    ''' column it updates. No rows are added here.
    ''' </summary>
    Private Function BuildFormulaReferenceDataTable() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("ReferenceGrid", GetType(String))
        dt.Columns.Add("ReferenceRow", GetType(Integer))
        dt.Columns.Add("ReferenceColumn", GetType(String))
        dt.Columns.Add("UpdateRow", GetType(Integer))
        dt.Columns.Add("UpdateColumn", GetType(String))
        Return dt
    End Function

End Class
