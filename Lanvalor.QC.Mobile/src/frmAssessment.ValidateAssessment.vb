' Checks an assessment form before it is saved or completed and stops at the first failure. It
' works through the header grid, the assessment combos, the footer grid, and then a branch chosen
' by _assessmentFormat: label check, shelf life, or a default branch for the standard and
' multi-check grids. Each failure shows a message, usually switches to the tab that holds the
' problem and focuses the control, then returns False. blnComplete turns on the stricter checks:
' footer rows, grid rows, QA flags, attachments and quantities. Exceptions are written to the
' error log and the function returns False.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinSpellChecker
Imports Infragistics.Win.UltraWinCalcManager
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region " Private Methods "

    ''' <summary>
    ''' Returns True only when every check on the path taken passes. With blnComplete False, it
    ''' still checks the header rows, the header validation command, the visible combos and that an
    ''' assessment exists. Calls between stages log timing events when myPerformance is set.
    ''' </summary>
    Private Function ValidateAssessment(ByVal blnComplete As Boolean) As Boolean
        Try
            ' These default to the standard assessment grid and tab. The multi-check formats
            ' redirect them, so the shared checks in the Case Else branch below work on whichever
            ' grid the format displays.
            Dim lgrid As UltraGrid = gridAssessment
            Dim lPage As TabPage = tabAssessment
            Select Case _assessmentFormat
                Case SystemGlobals.eAssessmentFormat.MultiCheck, SystemGlobals.eAssessmentFormat.MultiCheck_SamplingCount, SystemGlobals.eAssessmentFormat.MultiCheck_SamplingCount_Reject
                    lgrid = gridMultiCheck
                    lPage = tabMultiCheck
                Case Else
                    'do nothing
            End Select

            'Header
            Dim thisRow As Infragistics.Win.UltraWinGrid.UltraGridRow

            ' Each header row goes through ValidateGridRow. The first row that fails moves the
            ' user to the header tab.
            For Each thisRow In gridHeader.Rows
                If Not ValidateGridRow(gridHeader, thisRow, True, blnComplete) Then
                    tbcAssessment.SelectedTab = tabHeader
                    gridHeader.Focus()
                    Return False
                End If


                'Header Extra Validation 
                '***********************************************************************************
                If _response.GetHeaderValidationSP IsNot Nothing Then

                    ' The header data is saved to a temporary response header before the
                    ' validation command runs, so the command runs only after the current grid
                    ' values are stored. This block sits inside the row loop, so it runs once per
                    ' header row.
                    _response.SaveTempResponseHeader(gridHeader.DataSource)

                    ' ExecuteScalar returns the first column of the first row. A database null is
                    ' turned into an empty string before it is passed to GetValidationResults.
                    Dim value = _response.GetHeaderValidationSP.ExecuteScalar

                    If IsDBNull(value) Then value = ""

                    ' GetValidationResults is called twice with the same arguments: once for the
                    ' accepted flag and once for the message.
                    Dim accepted As Boolean = _response.GetValidationResults(value, blnComplete).blnAccepted
                    Dim message As String = _response.GetValidationResults(value, blnComplete).strMessage

                    If Not accepted Then

                        ' The message comes from the validation results, and the user stays on the
                        ' current tab.
                        CustomMessageBox(message, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                        Return False

                    End If

                End If
                '***********************************************************************************
            Next

            If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Validate header and save to temp table")

            ' Returns early when the assessment type allows completion without an assessment, a
            ' combo item is chosen, and no assessment ID is set yet. The combo value becomes the
            ' assessment ID, and the combo, footer and format checks are skipped. For example, a
            ' combo value of 12 with AssessmentID 0 sets AssessmentID to 12 and returns True.
            ' Plain And evaluates all three conditions.
            If _response.GetAllowCompletionWithNoAssessment(_response.AssessmentTypeID) And NullToZero(cboAssessment.Value) > 0 And _response.AssessmentID = 0 Then
                _response.AssessmentID = cboAssessment.Value
                'no assessment has been ticked and we have been allowed to save the assessment anyway
                Return True
            End If

            ' NullToZero makes an empty combo count as 0, so nothing selected fails here. A hidden
            ' combo is not enforced.
            If NullToZero(cboAssessment.Value) = 0 And cboAssessment.Visible = True Then
                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                tbcAssessment.SelectedTab = tabHeader
                cboAssessment.Focus()
                Return False
            End If

            ' Applies the same rule to the top combo when it is visible.
            If NullToZero(cboAssessmentTop.Value) = 0 And cboAssessmentTop.Visible = True Then
                CustomMessageBox(myResources.LookupResource("MSG_SelectComboItem"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                tbcAssessment.SelectedTab = tabHeader
                cboAssessmentTop.Focus()
                Return False
            End If

            'FOOTER
            If blnComplete Then  'check mandatory validation on footer comments
                ' Footer rows are checked only when completing, so a plain save can leave
                ' mandatory footer comments empty.
                For Each thisRow In gridFooter.Rows
                    If Not ValidateGridRow(gridFooter, thisRow, True, blnComplete) Then
                        tbcAssessment.SelectedTab = tabComments
                        gridFooter.Focus()
                        Return False
                    End If
                Next

            End If

            If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Validate footer")

            Select Case _assessmentFormat
                ' For label checks, an assessment ID and a bound grid are required even when only
                ' saving.
                Case SystemGlobals.eAssessmentFormat.LabelCheck  'label check
                    If _response.AssessmentID = 0 Or gridLabelCheck.DataSource Is Nothing Then
                        CustomMessageBox(myResources.LookupResource("MSG_NoAssessment"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        tbcAssessment.SelectedTab = tabHeader
                        btnStartAssessment.Focus()
                        Return False
                    End If

                    ' When saving without completing, the label-check branch ends here and the
                    ' function returns True.
                    If Not blnComplete Then Exit Select

                    'don't check grids if assessment is empty. Needed fof uncontrolledmilk (time half)
                    If CInt(lblLabelCheckStatus.Tag) = 3 Then Exit Select

                    ' Every label-check row must pass ValidateGridRow, and the first failure
                    ' selects the label-check tab.
                    For Each thisRow In gridLabelCheck.Rows
                        If Not ValidateGridRow(gridLabelCheck, thisRow, True, blnComplete) Then
                            tbcAssessment.SelectedTab = tabLabelCheck
                            gridLabelCheck.Focus()
                            Return False
                        End If
                    Next

                ' Shelf-life branch. Like the label check, it needs an assessment ID and a bound
                ' grid before anything else.
                Case SystemGlobals.eAssessmentFormat.ShelfLife
                    If _response.AssessmentID = 0 Or gridShelfLife.DataSource Is Nothing Then
                        CustomMessageBox(myResources.LookupResource("MSG_NoAssessment"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        tbcAssessment.SelectedTab = tabHeader
                        btnStartAssessment.Focus()
                        ' Exit Function leaves the Boolean return value unassigned, so the caller
                        ' gets False, just as with Return False elsewhere.
                        Exit Function
                    End If

                    ' When saving without completing, the shelf-life branch ends here and the
                    ' function returns True.
                    If Not blnComplete Then Exit Select

                    ' Attachments are checked before the flag and rows, so a missing attachment is
                    ' reported first.
                    If Not ValidateAssessmentAttachment() Then Return False ' check attachments

                    ' One of the three shelf-life flags must be chosen. The Else path runs only
                    ' when one of them is.
                    If Not radShelfLifeGreen.Checked And Not radShelfLifeAmber.Checked And Not radShelfLifeRed.Checked Then
                        CustomMessageBox(myResources.LookupResource("MSG_SelectQAFlag"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        tbcAssessment.SelectedTab = tabShelfLife
                        Return False

                    Else
                        ' Rows are skipped when the red shelf-life flag is checked.
                        If Not radShelfLifeRed.Checked Then
                            ' With green or amber checked, every shelf-life row must pass. A
                            ' failure focuses the tab page itself rather than the grid.
                            For Each thisRow In gridShelfLife.Rows ' ValidateGridRow calls Validate Cell which perform validation
                                If Not ValidateGridRow(gridShelfLife, thisRow, True, blnComplete) Then
                                    tbcAssessment.SelectedTab = tabShelfLife
                                    tabShelfLife.Focus()
                                    Return False
                                End If
                            Next
                        End If

                        If Not radShelfLifeRed.Checked Then ' Only check shelf life date if line isn't red
                            Dim intExceedanceInDays As Integer = 0

                            ' Finds the first day item whose display text contains an asterisk and
                            ' takes its data value as the threshold. If no item is marked, the
                            ' threshold stays 0.
                            For Each item As ValueListItem In cboShelfLifeDay.Items
                                If item.DisplayText.Contains("*") Then
                                    'item is the max acceptable day value
                                    intExceedanceInDays = CInt(item.DataValue)
                                    Exit For
                                End If
                            Next

                            ' Compares the previous sample number against the threshold, using the
                            ' day item count as the lookup argument; NullToZero turns a null
                            ' result into 0. For example, a starred value of 5 with a previous
                            ' sample number of 3 fails, because 3 < 5. With a threshold of 0, a
                            ' result of 0 or more passes.
                            If NullToZero(_response.GetPreviousSampleNo(cboShelfLifeDay.Items.Count)) < intExceedanceInDays Then
                                CustomMessageBox(myResources.LookupResource("MSG_NoDUDateCheck"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                tbcAssessment.SelectedTab = tabShelfLife
                                Return False
                            End If

                        End If

                    End If

                Case Else
                    ' Covers the standard and multi-check formats. The error fires only when the
                    ' response has no GUID and either the assessment ID is 0 or the grid is
                    ' unbound. A response that already has a GUID passes even without an
                    ' assessment.
                    If (_response.AQCResponseGUID = Guid.Empty) AndAlso (_response.AssessmentID = 0 Or lgrid.DataSource Is Nothing) Then
                        'ensure they have entered an assessment type or add attachment
                        CustomMessageBox(myResources.LookupResource("MSG_NoAssessment"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        tbcAssessment.SelectedTab = tabHeader
                        btnStartAssessment.Focus()
                        Return False
                    End If

                    ' The remaining checks in this branch run only on completion. A plain save
                    ' that reaches this point returns True.
                    If blnComplete Then

                        If Not ValidateAssessmentAttachment() Then Return False ' check attachments

                        If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Validate attachments")

                        ' The configured setting defaults to 0. Its value decides which quantity
                        ' checks below apply: -1, 0, 1, 2 and 3 are tested.
                        Dim qimp = _config.GetIntegerSetting(clsConfig.eOptionID.QuantityImprovementNo, 0)

                        ' Built from the ordered and received quantities. Accepted plus rejected
                        ' is compared against it further down, and the error message shows it
                        ' after the tolerance percentage.
                        Dim intMaxAllowedToProcess As Integer = CalculateMaxAllowedToProcess(_Response.QuantityOrdered, _Response.QuantityReceived)

                        'check system questions are captured and quantity processed is populated.
                        For Each thisRow In lgrid.Rows
                            ' System questions are checked on every row before any QA flag is
                            ' looked at, whatever flag is chosen later.
                            Dim blnRowValidated As Boolean = CheckRowSystemQuestion(thisRow, lgrid, True)
                            If Not blnRowValidated Then
                                tbcAssessment.SelectedTab = lPage
                                lgrid.Focus()
                                Return False
                            End If
                        Next

                        If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Row system questions")

                        ' Without a comment section, the flags and quantities come from the
                        ' assessment page controls. With one, they come from the _Overall
                        ' controls.
                        If Not _includeCommentSection Then

                            ' Non-multi-check formats must have a QA flag, and what else is
                            ' checked depends on that flag. Multi-check formats skip the flag and
                            ' validate every row.
                            If _assessmentFormat <> SystemGlobals.eAssessmentFormat.MultiCheck AndAlso _assessmentFormat <> SystemGlobals.eAssessmentFormat.MultiCheck_SamplingCount AndAlso _assessmentFormat <> SystemGlobals.eAssessmentFormat.MultiCheck_SamplingCount_Reject Then
                                If Not radQAGreen.Checked And Not radQAAmber.Checked And Not radQARed.Checked Then
                                    CustomMessageBox(myResources.LookupResource("MSG_SelectQAFlag"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    tbcAssessment.SelectedTab = lPage
                                    Return False
                                End If

                                ' Green requires every row to pass ValidateGridRow.
                                If radQAGreen.Checked Then
                                    'check rows are completed and quantity processed is populated.
                                    For Each thisRow In lgrid.Rows 'validategridrow calls Validate Cell which changes value on checkbox reason
                                        If Not ValidateGridRow(lgrid, thisRow, True, blnComplete) Then
                                            tbcAssessment.SelectedTab = lPage
                                            lgrid.Focus()
                                            Return False
                                        End If
                                    Next

                                ElseIf radQAAmber.Checked Then
                                    ' Amber with a rejection-type flag skips row validation. If
                                    ' the rejected quantity is 0, the user is asked to confirm:
                                    ' Yes continues and No returns to the field. Amber without a
                                    ' rejection flag validates rows as green does.
                                    If _lookup.GetQAFlag_IsRejection(_qaFlagId) Then
                                        If numQuantityRejected.Value = 0 Then
                                            If CustomMessageBox(myResources.LookupResource("MSG_CheckQuantityRejected"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                                                tbcAssessment.SelectedTab = lPage
                                                numQuantityRejected.Focus()
                                                Return False
                                            End If
                                        End If
                                    Else
                                        'check rows are completed and quantity processed is populated.
                                        For Each thisRow In lgrid.Rows
                                            If Not ValidateGridRow(lgrid, thisRow, True, blnComplete) Then
                                                tbcAssessment.SelectedTab = lPage
                                                lgrid.Focus()
                                                Return False
                                            End If
                                        Next

                                    End If

                                Else
                                    ' Red needs a nonzero rejected quantity when qimp is 0, 1 or 3
                                    ' and the order or receipt has a quantity. qimp 2 or -1 skips
                                    ' this.
                                    If (qimp = 0 Or qimp = 1 Or qimp = 3) AndAlso (_Response.QuantityReceived > 0 Or _Response.QuantityOrdered > 0) AndAlso numQuantityRejected.Value = 0 Then
                                        CustomMessageBox(myResources.LookupResource("MSG_NoQuantityRejected"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        tbcAssessment.SelectedTab = lPage
                                        numQuantityRejected.Focus()
                                        Return False
                                    End If
                                End If

                                If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Row validation")
                            Else
                                'no comments section and Multicheck

                                For Each thisRow In lgrid.Rows
                                    If Not ValidateGridRow(lgrid, thisRow, True, blnComplete) Then
                                        ' Multi-check failures do not switch tabs. The section
                                        ' combo is reset to its first entry, then the failing row
                                        ' is scrolled into view in both the row and column scroll
                                        ' regions.
                                        cboQuestionSection.SelectedIndex = 0
                                        lgrid.ActiveRowScrollRegion.ScrollRowIntoView(thisRow)
                                        lgrid.ActiveColScrollRegion.ScrollRowIntoView(thisRow, lgrid.ActiveRowScrollRegion)
                                        Return False
                                    End If
                                Next

                                If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Multi Check row validation")

                            End If

                            ' Plain MultiCheck ends here with no quantity checks. The
                            ' sampling-count variants go on to the quantity rules.
                            If _assessmentFormat = SystemGlobals.eAssessmentFormat.MultiCheck Then Exit Select 'don't validate quantities if uncontrolled milk template

                            ' The total processed is accepted plus rejected, kept as Decimal to
                            ' match the numeric editors.
                            Dim intQtyProcessed As Decimal = numQuantityAccepted.Value + numQuantityRejected.Value

                            ' qimp -1 turns off the upper-limit check.
                            If intQtyProcessed > intMaxAllowedToProcess And Not qimp = -1 Then
                                Dim msg, inc As String
                                ' Whichever quantity is larger picks the message, and a tie uses
                                ' the received message. For example, ordered 100, received 80 and
                                ' a 10 percent tolerance give "100 +10% = " followed by the
                                ' computed maximum.
                                If _Response.QuantityOrdered > _Response.QuantityReceived Then
                                    msg = myResources.LookupResource("MSG_QuantityOrderedExceeded")
                                    inc = _Response.QuantityOrdered.ToString
                                    If PercentRejectTolerance > 0 Then inc &= " +" & CStr(PercentRejectTolerance) & "%" & " = " & CStr(intMaxAllowedToProcess)
                                Else
                                    msg = myResources.LookupResource("MSG_QuantityReceivedExceeded")
                                    inc = _Response.QuantityReceived.ToString
                                    If PercentRejectTolerance > 0 Then inc &= " +" & CStr(PercentRejectTolerance) & "%" & " = " & CStr(intMaxAllowedToProcess)
                                End If

                                ' Both placeholders are filled with the same text, so either
                                ' template gets the figure whatever placeholder it uses.
                                msg = msg.Replace("{QTYRECEIVED}", inc)
                                msg = msg.Replace("{QTYORDERED}", inc)
                                msg = msg.Replace("{QTYRECORDED}", CStr(intQtyProcessed))

                                CustomMessageBox(msg, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                tbcAssessment.SelectedTab = lPage
                                Return False
                            Else

                                If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Total Processed qty validation")

                                ' For qimp 0 or 2, the total must also reach the received
                                ' quantity. For example, received 50 with accepted 30 and rejected
                                ' 10 fails, since 40 < 50. The numbers are converted implicitly
                                ' into the message.
                                If (qimp = 0 Or qimp = 2) AndAlso numQuantityAccepted.Value + numQuantityRejected.Value < _Response.QuantityReceived Then
                                    'quantity received not met
                                    CustomMessageBox(myResources.LookupResource("MSG_QuantityReceivedNoMet").Replace("{QTYRECORDED}", numQuantityAccepted.Value + numQuantityRejected.Value).Replace("{QTYRECEIVED}", _Response.QuantityReceived), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    tbcAssessment.SelectedTab = lPage
                                    Return False
                                End If

                            End If

                        Else

                            ' Comment-section path. The same flag rules apply here, but they read
                            ' the overall flags and overall quantities.
                            If _assessmentFormat <> SystemGlobals.eAssessmentFormat.MultiCheck AndAlso _assessmentFormat <> SystemGlobals.eAssessmentFormat.MultiCheck_SamplingCount AndAlso _assessmentFormat <> SystemGlobals.eAssessmentFormat.MultiCheck_SamplingCount_Reject Then
                                'include comments section and not Multicheck

                                If Not radGreen_Overall.Checked And Not radAmber_Overall.Checked And Not radRed_Overall.Checked Then
                                    CustomMessageBox(myResources.LookupResource("MSG_SelectQAFlag"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    tbcAssessment.SelectedTab = lPage
                                    Return False
                                End If

                                ' An overall green flag requires every row to pass.
                                If radGreen_Overall.Checked Then
                                    'check rows are completed and quantity processed is populated.
                                    For Each thisRow In lgrid.Rows
                                        If Not ValidateGridRow(lgrid, thisRow, True, blnComplete) Then
                                            tbcAssessment.SelectedTab = lPage
                                            lgrid.Focus()
                                            Return False
                                        End If
                                    Next

                                ElseIf radAmber_Overall.Checked Then
                                    If _lookup.GetQAFlag_IsRejection(_qaFlagId) Then
                                        ' Proceeds when no quantity exists, when a rejected
                                        ' quantity is entered, or when the user answers Yes.
                                        ' OrElse means the prompt appears only when quantities
                                        ' exist and rejected is 0. On No, the field is focused
                                        ' without changing tabs.
                                        If Not ((_Response.QuantityReceived > 0 Or _Response.QuantityOrdered > 0) AndAlso numQtyRejected_Overall.Value = 0) OrElse CustomMessageBox(myResources.LookupResource("MSG_CheckQuantityRejected"), ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> Windows.Forms.DialogResult.No Then
                                            'all ok to proceed
                                        Else
                                            numQtyRejected_Overall.Focus()
                                            Return False
                                        End If
                                    Else
                                        'check rows are completed and quantity processed is populated.
                                        For Each thisRow In lgrid.Rows
                                            ' Here a row failure also shows the
                                            ' no-quantity-rejected message before focusing the
                                            ' grid.
                                            If Not ValidateGridRow(lgrid, thisRow, True, blnComplete) Then
                                                tbcAssessment.SelectedTab = lPage
                                                CustomMessageBox(myResources.LookupResource("MSG_NoQuantityRejected"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                                lgrid.Focus()
                                                Return False
                                            End If
                                        Next

                                    End If

                                Else
                                    ' Red with qimp 1 always needs a rejected quantity when the
                                    ' response has any ordered or received quantity.
                                    If qimp = 1 AndAlso (_Response.QuantityReceived > 0 Or _Response.QuantityOrdered > 0) AndAlso numQtyRejected_Overall.Value = 0 Then
                                        CustomMessageBox(myResources.LookupResource("MSG_NoQuantityRejected"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        tbcAssessment.SelectedTab = tabComments
                                        numQtyRejected_Overall.Focus()
                                        Return False

                                    ElseIf (qimp = 0 Or qimp = 3) AndAlso (_Response.QuantityReceived > 0 Or _Response.QuantityOrdered > 0) AndAlso numQtyRejected_Overall.Value = 0 Then
                                        ' Starts at -1, so the error is raised unless an action is
                                        ' shown and the lookup returns 0 for the chosen action.
                                        ' When no action is shown, the missing rejection is never
                                        ' excused.
                                        Dim intChoice As Integer = -1

                                        If _response.ShowAssessmentAction Then
                                            intChoice = _lookup.GetQAAction_QtyRejectedValidation(CInt(NullToZero(cboAction.Value)))
                                        End If

                                        If intChoice <> 0 Then
                                            CustomMessageBox(myResources.LookupResource("MSG_NoQuantityRejected"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                            ' The tab is selected and the field focused only if
                                            ' the tab control still contains the comments tab. The
                                            ' error message and the False result happen either
                                            ' way.
                                            If tbcAssessment.Contains(tabComments) Then
                                                tbcAssessment.SelectedTab = tabComments
                                                numQtyRejected_Overall.Focus()
                                            End If
                                            Return False
                                        End If

                                    End If

                                End If

                                If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Row validation")

                            Else
                                'include comments section and Multicheck

                                For Each thisRow In lgrid.Rows
                                    If Not ValidateGridRow(lgrid, thisRow, True, blnComplete) Then
                                        cboQuestionSection.SelectedIndex = 0
                                        lgrid.ActiveRowScrollRegion.ScrollRowIntoView(thisRow)
                                        lgrid.ActiveColScrollRegion.ScrollRowIntoView(thisRow, lgrid.ActiveRowScrollRegion)
                                        Return False
                                    End If
                                Next

                                If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Multi Check row validation")

                            End If

                            ' Plain MultiCheck skips the quantity rules on this path too.
                            If _assessmentFormat <> SystemGlobals.eAssessmentFormat.MultiCheck Then 'don't validate quantities if uncontrolled milk template
                                Dim intQtyProcessed As Decimal = numQtyAccepted_Overall.Value + numQtyRejected_Overall.Value

                                ' With qimp 3, the replaced quantity counts toward the total. For
                                ' example, accepted 60, rejected 20 and replaced 30 give 110 to
                                ' compare against the maximum.
                                If qimp = 3 Then intQtyProcessed += numQtyReplaced_Overall.Value 'add replaced quantity if quantity improvement = 3 and entering comments on the assessment form

                                If intQtyProcessed > intMaxAllowedToProcess And Not qimp = -1 Then
                                    Dim msg, inc As String
                                    If _Response.QuantityOrdered > _Response.QuantityReceived Then
                                        ' qimp 3 uses the improvement-specific message texts.
                                        ' Other values use the ordinary exceeded messages.
                                        If qimp = 3 Then
                                            msg = myResources.LookupResource("MSG_QuantityImprovementNeededOrderedExceeded")
                                        Else
                                            msg = myResources.LookupResource("MSG_QuantityOrderedExceeded")
                                        End If

                                        inc = _Response.QuantityOrdered.ToString
                                        If PercentRejectTolerance > 0 Then inc &= " +" & CStr(PercentRejectTolerance) & "%" & " = " & CStr(intMaxAllowedToProcess)
                                    Else
                                        If qimp = 3 Then
                                            msg = myResources.LookupResource("MSG_QuantityImprovementNeededReceivedExceeded")
                                        Else
                                            msg = myResources.LookupResource("MSG_QuantityReceivedExceeded")
                                        End If

                                        inc = _Response.QuantityReceived.ToString
                                        If PercentRejectTolerance > 0 Then inc &= " +" & CStr(PercentRejectTolerance) & "%" & " = " & CStr(intMaxAllowedToProcess)
                                    End If

                                    msg = msg.Replace("{QTYRECEIVED}", inc)
                                    msg = msg.Replace("{QTYORDERED}", inc)
                                    msg = msg.Replace("{QTYRECORDED}", CStr(intQtyProcessed))

                                    CustomMessageBox(msg, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                    tbcAssessment.SelectedTab = tabComments
                                    Return False
                                Else

                                    If myPerformance IsNot Nothing Then myPerformance.LogEvent("VALIDATE ASSESSMENT: Total Processed qty validation")

                                    ' These are tried in order. qimp 0 or 2 compares accepted plus
                                    ' rejected with received. qimp 3 adds replaced to that total.
                                    ' Any other value of qimp, or 0 or 2 once the received
                                    ' quantity is met, requires replaced to be no more than
                                    ' rejected; for example, rejected 5 with replaced 8 fails.
                                    If ((qimp = 0 Or qimp = 2) AndAlso numQtyAccepted_Overall.Value + numQtyRejected_Overall.Value < _Response.QuantityReceived) Then
                                        'quantity received not met
                                        CustomMessageBox(myResources.LookupResource("MSG_QuantityReceivedNoMet").Replace("{QTYRECORDED}", numQtyAccepted_Overall.Value + numQtyRejected_Overall.Value).Replace("{QTYRECEIVED}", _Response.QuantityReceived), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        tbcAssessment.SelectedTab = tabComments
                                        Return False
                                    ElseIf qimp = 3 AndAlso numQtyAccepted_Overall.Value + numQtyRejected_Overall.Value + numQtyReplaced_Overall.Value < _Response.QuantityReceived Then
                                        'quantity received not met including replaced quantity
                                        CustomMessageBox(myResources.LookupResource("MSG_QuantityImprovementNeededReceivedNoMet").Replace("{QTYRECORDED}", numQtyAccepted_Overall.Value + numQtyRejected_Overall.Value + numQtyReplaced_Overall.Value).Replace("{QTYRECEIVED}", _Response.QuantityReceived), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        ' The qimp 3 shortfall switches to the assessment page,
                                        ' while the other quantity failures here switch to the
                                        ' comments tab.
                                        tbcAssessment.SelectedTab = lPage
                                        Return False
                                    ElseIf qimp <> 3 AndAlso numQtyReplaced_Overall.Value > numQtyRejected_Overall.Value Then
                                        'Replaced quantity cannot exceed quantity rejected
                                        CustomMessageBox(myResources.LookupResource("MSG_QuantityRejectedExceeded"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                        tbcAssessment.SelectedTab = tabComments
                                        numQtyReplaced_Overall.Focus()
                                        Return False
                                    End If

                                End If
                            End If

                        End If

                    End If

            End Select

            ' Reached by every branch whose applicable checks all passed, including a plain save
            ' that stopped early in its format branch.
            Return True

        Catch ex As Exception
            ' After logging, no value is returned, so the caller gets False, and no message is
            ' shown to the user.
            ErrLog.WriteToErrLog(ex, "frmAssessment ValidateAssessment")
        End Try
    End Function

#End Region

End Class
