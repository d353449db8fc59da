' Derives the recommended score and QA flag (red, amber, green) for the current response from the
' answered grid rows and the assessment's constraint rows. It writes them back into the grid or
' onto the form. When the assessment is being completed, it opens a corrective-action form for the
' first matched constraint. Checking a flag radio button, whether from that calculation or by the
' user, runs radQA_CheckedChanged, which refuses a choice that differs from the recommendation
' unless overrides are allowed, then updates colours, quantities, the action list and _qaFlagId.
' AssessmentSelected reloads guidance text, help URLs and any temporary-specification notice
' whenever the assessment combo changes.
Imports System.Data.SqlClient
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common.DataFunctions
Imports Infragistics.Win.UltraWinGrid

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region " Class Level Properties "

#End Region

#Region " Properties "

    ' Public ReadOnly Property SupplierApprovalMobileAction As Integer  (declared in full in frmAssessment.CachedSettingsAndFormClosing.vb)

#End Region

#Region " Validation "
    ''' <summary>
    ''' Recalculates _response.RecommendedScore and RecommendedFlag. Passing gridMultiCheck scores
    ''' the current check column; any other grid is replaced by gridAssessment. When checkCompleting
    ''' is True, the corrective-action dialog may open and the flag radio buttons are left alone.
    ''' </summary>
    Private Sub CheckAssessmentConstraints(ByVal checkCompleting As Boolean, grid As UltraGrid)

        Try
            ' Both values are reset first so a recalculation never keeps a flag from an earlier
            ' pass; flag 0 means no constraint has set one yet.
            _response.RecommendedFlag = 0
            _response.RecommendedScore = 0

            ' The highest question level id sizes the per-level totals; an empty result gives 0
            ' and so a one-element array holding only the overall total.
            Dim constraintTypes As Integer = NullToZero(New SqlCommand() With {
                            .Connection = myDb.cnn,
                            .CommandType = CommandType.StoredProcedure,
                            .CommandText = "QRY_QuestionLevel_GetMax"}.ExecuteScalar)

            'Arrays to hold the score for each constraint type
            Dim type(constraintTypes) As Single

            Dim row As UltraGridRow
            Dim violatedConstraints As New Collection
            Dim scoreCol As String

            'Work out the score for each constraint type
            If grid.Name = gridMultiCheck.Name Then
                ' Multi-check grids hold one score column per check, so suffix 3 reads Score_3.
                scoreCol = "Score_" & _currentCheckSuffix
            Else
                grid = gridAssessment
                scoreCol = "Score"
            End If
            ' type(0) sums every row, and rows with a positive QuestionLevelID also add to
            ' type(level). Example: a row scoring 10 at level 2 and a row scoring 5 with no level
            ' give type(0)=15 and type(2)=10.
            For Each row In grid.Rows
                type(0) += NullToZero(row.Cells(scoreCol).Value)
                If NullToZero(row.Cells("QuestionLevelID").Value) > 0 Then
                    type(row.Cells("QuestionLevelID").Value) += NullToZero(row.Cells(scoreCol).Value)
                End If
            Next
            'Can't score less than zero
            If type(0) > 100 Then type(0) = 100
            ' Row scores are deductions from 100: a total of 15 gives 85, and a total of 130 is
            ' capped first so the result is 0 rather than -30.
            _response.RecommendedScore = 100 - type(0)

            If grid.Name = gridMultiCheck.Name Then
                For Each row In grid.Rows
                    If row.Cells("Sys_Question").Value.ToString = "Actual_Score" Then
                        ' The multi-check grid stores the result in the row whose Sys_Question is
                        ' Actual_Score, under the current check's Response column.
                        row.Cells("Response_" & _currentCheckSuffix).Value = _response.RecommendedScore
                    End If
                Next
            Else
                txtQAScore.Text = _response.RecommendedScore
                txtScore_Overall.Text = _response.RecommendedScore
            End If

            ' Only constraints for this response's assessment apply; the filter text is built from
            ' the numeric id.
            Dim constraints() As DataRow = _assessmentConstraints.Select("AssessmentID = " & _response.AssessmentID)
            If constraints.Length > 0 Then
                For Each constraint In constraints
                    ' execute stays -1 when both limits are null, so such a constraint never
                    ' matches.
                    Dim execute As Integer = -1
                    Dim score As Single
                    ' Type ids above 1 test the matching level total; type 1, 0 or null tests the
                    ' overall total type(0).
                    If NullToZero(constraint("AssessmentConstraintTypeID")) > 1 Then
                        score = type(constraint("AssessmentConstraintTypeID"))
                    Else
                        score = type(0)
                    End If
                    ' A constraint matches when the score lies inside its inclusive min-max range,
                    ' with either limit optional. Example with min 20 and max 40: score 30 gives
                    ' 1; score 45 fails the max test and gives 0; score 10 gives 0 at the min test
                    ' and skips the max test.
                    If Not IsNull(constraint("Constraint_Score_Min")) Then
                        If score < CType(constraint("Constraint_Score_Min"), Single) Then
                            execute = 0
                        Else
                            execute = 1
                        End If
                    End If
                    If Not execute = 0 Then
                        If Not IsNull(constraint("Constraint_Score_Max")) Then
                            If score > constraint("Constraint_Score_Max") Then
                                execute = 0
                            Else
                                execute = 1
                            End If
                        End If
                    End If
                    If execute = 1 Then
                        violatedConstraints.Add(constraint)
                        ' The highest QAFlagID among matched constraints wins. Once Red is reached
                        ' the loop stops, so later constraints are not added to
                        ' violatedConstraints.
                        If constraint("QAFlagID") > CType(_response.RecommendedFlag, Integer) Then
                            _response.RecommendedFlag = constraint("QAFlagID")
                            If _response.RecommendedFlag = eQAFlag.Red Then
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If

            If checkCompleting AndAlso violatedConstraints.Count > 0 Then

                ' Collection indexes from 1, so this is the first matched constraint in the order
                ' Select returned; only that one can raise a corrective action.
                Dim constraint As DataRow = violatedConstraints(1)

                If Not IsNull(constraint("CorrectiveActionTypeID")) Then
                    Dim correctiveActionTypeID As Integer = NullToZero(constraint("CorrectiveActionTypeID"))

                    ' The dialog receives the form's corrective-action table and attachments, with
                    ' this response as its source object.
                    Dim correctiveAction As New frmLogCorrectiveAction
                    correctiveAction.CorrectiveActionDataTable = _assessmentCas
                    correctiveAction.CorrectiveActionAttachments = _correctiveActionAttachments
                    correctiveAction.CASource = eCorrectiveActionSource.Response
                    correctiveAction.CASourceObjectID = _response.ResponseID
                    correctiveAction.CATypeID = correctiveActionTypeID

                    ' The header row with DataLookupID 1 supplies the supplier; if several rows
                    ' match, the last one wins.
                    For Each dr As DataRow In gridHeader.DataSource.Rows
                        If NullToZero(dr("DataLookupID")) = 1 Then correctiveAction.SupplierID = NullToZero(dr("Response"))
                    Next

                    ' The title comes from whichever assessment combo the current format displays.
                    Select Case _assessmentFormat
                        Case eAssessmentFormat.SingleSelection_DropdownList, eAssessmentFormat.SingleSelection_MenuTabs
                            correctiveAction.txtTitle.Text = cboAssessmentTop.Text
                        Case Else
                            correctiveAction.txtTitle.Text = cboAssessment.Text
                    End Select
                    Dim foundAt As DataRow() = gridHeader.DataSource.select("DataLookupID = 4")
                    If foundAt.Length > 0 Then
                        Dim foundRow As DataRow = foundAt(0)
                        correctiveAction.CALocation = NullToZero(foundRow("Response"))
                    End If
                    ' Shown modally over the MDI form, so the calculation resumes only after the
                    ' dialog closes.
                    correctiveAction.ShowDialog(myForms.AppMDIForm)
                    correctiveAction.Dispose()
                End If

            End If

            ' With no matched constraint the flag is still 0 and becomes Green.
            If _response.RecommendedFlag = 0 Then
                _response.RecommendedFlag = eQAFlag.Green
            End If

            ' When this setting is 2, the supplier-approval header answer is combined with the
            ' constraint flag through WorstFlag.
            If SupplierApprovalMobileAction = 2 Then
                Dim result As Integer = IntHeaderLookup(clsDataLookup.eDataLookupID.SupplierApproval)
                _response.RecommendedFlag = WorstFlag(_response.RecommendedFlag, result)
            End If

            ' Multi-check formats store the flag in the Actual_QAFlagID row of the current check
            ' column.
            Select Case _assessmentFormat
                Case eAssessmentFormat.PlanningCheckList, eAssessmentFormat.MultiCheckList
                    For Each row In grid.Rows
                        If row.Cells("Sys_Question").Value.ToString = "Actual_QAFlagID" Then
                            row.Cells("Response_" & _currentCheckSuffix).Value = _response.RecommendedFlag
                        End If
                    Next
                Case eAssessmentFormat.AQCMultiCheck
                    For Each row In grid.Rows
                        If row.Cells("Sys_Question").Value.ToString = "Actual_QAFlagID" Then
                            ' The AQC format also records pass or fail in the data row whose
                            ' DataSource is 'AQCMulti': Green or Amber gives 1 and True, any other
                            ' flag gives 0 and False.
                            Dim rows As DataRow() = grid.DataSource.select("DataSource = 'AQCMulti'")
                            If rows.Length > 0 Then
                                Dim row1 As DataRow = rows(0)
                                Select Case _response.RecommendedFlag
                                    Case eQAFlag.Green, eQAFlag.Amber
                                        row1("Response_" & _currentCheckSuffix) = 1
                                        row1("Response_Boolean_" & _currentCheckSuffix) = True
                                    Case Else
                                        row1("Response_" & _currentCheckSuffix) = 0
                                        row1("Response_Boolean_" & _currentCheckSuffix) = False
                                End Select
                            End If
                            row.Cells("Response_" & _currentCheckSuffix).Value = _response.RecommendedFlag
                        End If
                    Next
                Case Else
                    ' Checking a radio fires radQA_CheckedChanged, which colours it and sets
                    ' _qaFlagId; this is skipped while completing. The radio set used depends on
                    ' whether the comment section is shown.
                    If Not checkCompleting Then
                        Select Case _response.RecommendedFlag
                            Case eQAFlag.Green
                                If Not _includeCommentSection Then radQAGreen.Checked = True Else radGreen_Overall.Checked = True
                            Case eQAFlag.Amber
                                If Not _includeCommentSection Then radQAAmber.Checked = True Else radAmber_Overall.Checked = True
                            Case eQAFlag.Red
                                If Not _includeCommentSection Then radQARed.Checked = True Else radRed_Overall.Checked = True
                        End Select
                    End If
            End Select


            ' After the current check is updated, the overall score becomes the average across
            ' checks, with True passed for the AQC format, and the overall constraints are then
            ' applied.
            Select Case _assessmentFormat
                Case eAssessmentFormat.MultiCheckList
                    txtScore_Overall.Text = _response.MultiCheckAverage(gridMultiCheck.DataSource, False)
                    MultiCheckOverallConstraints()
                Case eAssessmentFormat.AQCMultiCheck
                    txtScore_Overall.Text = _response.MultiCheckAverage(gridMultiCheck.DataSource, True)
                    MultiCheckOverallConstraints()
            End Select
        Catch ex As Exception
            ' Errors are logged and swallowed, so the response keeps whatever values were set
            ' before the failure, such as a flag of 0.
            ErrLog.WriteToErrLog(ex, "frmAssessment gridAssessment_AfterCellActivate")
        End Try

    End Sub

#End Region

#Region " Respond "

#Region " Controls (Rags, Selections, etc...) "

    ''' <summary>
    ''' Handles all nine flag radios; each Tag holds its flag id, which is compared with the
    ''' recommendation and also picks colours and actions. An unchecked event only resets the
    ''' radio's colours.
    ''' </summary>
    Private Sub radQA_CheckedChanged(sender As Object, e As EventArgs) Handles radQARed.CheckedChanged, radQAAmber.CheckedChanged, radQAGreen.CheckedChanged, radShelfLifeRed.CheckedChanged, radShelfLifeAmber.CheckedChanged, radShelfLifeGreen.CheckedChanged, radRed_Overall.CheckedChanged, radAmber_Overall.CheckedChanged, radGreen_Overall.CheckedChanged
        Dim rad As RadioButton = sender
        If rad.Checked Then

            ' Blocking applies only when overrides are off, a recommendation exists and the format
            ' is not Boolean_Discrepancy.
            If Not _allowRagOverride AndAlso (_response.RecommendedFlag <> 0 And Not _assessmentFormat = eAssessmentFormat.Boolean_Discrepancy) Then
                Select Case _assessmentFormat
                    ' For multi-check formats a different choice is refused only while the
                    ' comments tab is showing. The Overall radio for the recommendation is then
                    ' re-checked, which re-enters this handler with a matching Tag.
                    Case eAssessmentFormat.PlanningCheckList, eAssessmentFormat.MultiCheckList, eAssessmentFormat.AQCMultiCheck
                        ' this one is only allowed if user completes the assessment (override comes from flag and comments supplied
                        ' it can't come from the dropdown so disabled
                        If Not CType(_response.RecommendedFlag, Integer) = rad.Tag And tbcAssessment.SelectedTab.Name = tabComments.Name Then
                            CustomMessageBox(myResources.LookupResource("MSG_QAFlagOverrideDisabled"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
                            Select Case _response.RecommendedFlag
                                Case eQAFlag.Green
                                    radGreen_Overall.Checked = True
                                Case eQAFlag.Amber
                                    radAmber_Overall.Checked = True
                                Case eQAFlag.Red
                                    radRed_Overall.Checked = True
                            End Select
                            ' Leaving here stops the refused radio's colours, quantities and flag
                            ' from being applied; the re-entrant call for the restored radio does
                            ' that work.
                            Exit Sub
                        End If
                    Case Else
                        ' Other formats refuse any choice other than the recommendation and
                        ' restore the radio from the same set CheckAssessmentConstraints uses.
                        If CType(_response.RecommendedFlag, Integer) <> CType(rad.Tag, Integer) Then
                            CustomMessageBox(myResources.LookupResource("MSG_QAFlagOverrideDisabled"), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
                            Select Case _response.RecommendedFlag
                                Case eQAFlag.Green
                                    If Not _includeCommentSection Then radQAGreen.Checked = True Else radGreen_Overall.Checked = True
                                Case eQAFlag.Amber
                                    If Not _includeCommentSection Then radQAAmber.Checked = True Else radAmber_Overall.Checked = True
                                Case eQAFlag.Red
                                    If Not _includeCommentSection Then radQARed.Checked = True Else radRed_Overall.Checked = True
                            End Select
                            Exit Sub
                        End If
                End Select
            End If

            rad.ForeColor = QAFlagForeColour(rad.Tag)
            rad.BackColor = QAFlagColour(rad.Tag)

            ' Quantities follow the flag. Green or Amber fills accepted to its maximum only when
            ' it is zero, and clears rejected only when it equals its maximum, so partial entries
            ' survive; for example, accepted 0 with maximum 50 becomes 50. Red zeros both.
            ' Shelf-life radios change no quantities.
            If rad Is radQAGreen Or rad Is radQAAmber Then
                If numQuantityAccepted.Value = 0 Then numQuantityAccepted.Value = numQuantityAccepted.Maximum
                If numQuantityRejected.Value = numQuantityRejected.Maximum Then numQuantityRejected.Value = 0
            ElseIf rad Is radQARed Then
                numQuantityAccepted.Value = 0
                numQuantityRejected.Value = 0
            ElseIf rad Is radGreen_Overall Or rad Is radAmber_Overall Then
                If numQtyAccepted_Overall.Value = 0 Then numQtyAccepted_Overall.Value = numQtyAccepted_Overall.Maximum
                If numQtyRejected_Overall.Value = numQtyRejected_Overall.Maximum Then numQtyRejected_Overall.Value = 0
            ElseIf rad Is radRed_Overall Then
                numQtyAccepted_Overall.Value = 0
                numQtyRejected_Overall.Value = 0
            End If

            lblQAFlag_Status.Text = rad.Text
            lblQAFlag_Status.BackColor = rad.BackColor

            ' The action list is reloaded for the chosen flag except while _isBinding is set. A
            ' positive default action is preselected; otherwise the selection is cleared.
            If _response.ShowAssessmentAction And Not _isBinding Then
                Dim cmd As SqlCommand = _lookup.GetQAActionCommand(rad.Tag)
                FillUltraComboCmd(cboAction, ResultOfCommandDT(cmd))
                Dim defaultAction As Integer = QAFlagDefaultAction(rad.Tag)
                If defaultAction > 0 Then cboAction.Value = defaultAction Else cboAction.SelectedItem = Nothing
            End If
            ' Only QA and Overall radios set _qaFlagId; shelf-life radios leave it unchanged.
            Select Case rad.Name
                Case radQAGreen.Name, radGreen_Overall.Name
                    _qaFlagId = eQAFlag.Green
                Case radQAAmber.Name, radAmber_Overall.Name
                    _qaFlagId = eQAFlag.Amber
                Case radQARed.Name, radRed_Overall.Name
                    _qaFlagId = eQAFlag.Red
            End Select
        Else
            ' An unchecked radio shows its flag colour as text on a transparent background, so the
            ' Red radio keeps red text.
            rad.ForeColor = QAFlagColour(rad.Tag)
            rad.BackColor = Color.Transparent
        End If
    End Sub

    ''' <summary>
    ''' NullToZero turns an empty combo value into 0, so clearing the combo runs
    ''' AssessmentSelected(0).
    ''' </summary>
    Private Sub cboAssessment_ValueChanged(sender As Object, e As EventArgs) Handles cboAssessment.ValueChanged
        AssessmentSelected(NullToZero(cboAssessment.Value))
    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the guidance panel for an assessment. It clears it, fills it from the guidance
    ''' chosen for this assessment and the header stock code, falls back to the assessment type's
    ''' procedure URL, and puts any temporary-specification notice first.
    ''' </summary>
    Private Sub AssessmentSelected(pAssessmentId As Integer)
        Try

            '' Put Assessment Guidance in place
            Dim stockCode = IdTextPairHeaderLookup(clsDataLookup.eDataLookupID.Stockcode)
            ' The filter checkbox shows only for a real assessment when filtering by assessment is
            ' permitted.
            Me.chkFilterByAssessment.Visible = pAssessmentId > 0 And _canFilterByAssessment
            With txtAssessmentGuidance
                .Text = ""
            End With
            ' The Tags carry the URLs for these controls and are cleared so a previous
            ' assessment's links are not kept.
            btnAssessmentGuidance.Tag = Nothing
            btnAssessmentProcedure.Tag = Nothing
            webSpec.Tag = Nothing

            Dim cmd As SqlCommand = New SqlCommand
            cmd.Connection = myDb.cnn
            cmd.CommandType = CommandType.StoredProcedure
            cmd.CommandText = "QRY_Assessment_GetGuidanceID"
            cmd.Parameters.AddWithValue("@AssessmentID", pAssessmentId)
            cmd.Parameters.AddWithValue("@StockCodeID", stockCode.Key)
            ' The stored procedure picks the guidance id, while text and URLs come from the loaded
            ' _guidance table. _specificationGuidanceId stays 0 unless that id is found there.
            Dim result As Object = cmd.ExecuteScalar
            _specificationGuidanceId = 0
            If IsNumeric(result) Then
                Dim row As DataRow() = _guidance.Select("GuidanceID = " & result)
                If row.Length > 0 Then
                    Dim rw As DataRow = row(0)
                    With txtAssessmentGuidance
                        .Text = rw("GuidanceString").ToString()
                    End With
                    btnAssessmentGuidance.Tag = rw("GuidanceURL").ToString
                    btnAssessmentProcedure.Tag = rw("ProcedureURL").ToString
                    webSpec.Tag = rw("SpecificationURL").ToString
                    _specificationGuidanceId = NullToZero(result)
                End If
            End If
            ' Each button is enabled from whether its Tag holds a value.
            btnAssessmentGuidance.Enabled = Not IsNull(btnAssessmentGuidance.Tag)
            btnAssessmentProcedure.Enabled = Not IsNull(btnAssessmentProcedure.Tag)
            ' When guidance gives no procedure link, the assessment type's procedure URL is tried.
            ' A failure is logged as fatal but does not stop the temporary-specification check.
            If Not btnAssessmentProcedure.Enabled Then
                Try
                    Dim cmdProc As New SqlCommand
                    cmdProc.Connection = myDb.cnn
                    cmdProc.CommandType = CommandType.StoredProcedure
                    cmdProc.CommandText = "QRY_AssessmentType_GetProcedureURL"
                    cmdProc.Parameters.AddWithValue("@AssessmentTypeID", _response.AssessmentTypeID)
                    btnAssessmentProcedure.Tag = cmdProc.ExecuteScalar
                    cmdProc = Nothing
                    btnAssessmentProcedure.Enabled = Not IsNull(btnAssessmentProcedure.Tag)
                Catch ex As Exception
                    ErrLog.WriteToErrLog(ex, "frmAssessment AssessmentSelected GetProcedureURL", eErrorLevel.Fatal)
                End Try
            End If

            Dim cmdTempSpec As New SqlCommand
            cmdTempSpec.Connection = myDb.cnn
            cmdTempSpec.CommandType = CommandType.StoredProcedure
            cmdTempSpec.CommandText = "QRY_Assessment_GetTempSpec"
            cmdTempSpec.Parameters.AddWithValue("@AssessmentID", pAssessmentId)
            cmdTempSpec.Parameters.AddWithValue("@UserID", myUser.UserID)
            ' The temporary-specification query is run per assessment and current user, and only
            ' its first row is used.
            Dim dt As DataTable = OpenDataTable(cmdTempSpec)
            If dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                If row("TempSpec") = True Then
                    Dim temporarySpec As String = myResources.LookupResource("CAP_TempSpec")
                    ' The resource template's {VALIDTO} takes the short date. {SUPPLIERNAME} takes
                    ' the supplier name, or "All suppliers" when ShowAllSuppliersText is 1;
                    ' otherwise the exact phrase "for {SUPPLIERNAME}" is removed.
                    temporarySpec = temporarySpec.Replace("{VALIDTO}", CDate(row("ValidTo")).ToShortDateString)
                    If Not IsNull(row("SupplierName")) Then
                        temporarySpec = temporarySpec.Replace("{SUPPLIERNAME}", row("SupplierName"))
                    Else
                        If row("ShowAllSuppliersText") = 1 Then
                            temporarySpec = temporarySpec.Replace("{SUPPLIERNAME}", "All suppliers")
                        Else
                            temporarySpec = temporarySpec.Replace("for {SUPPLIERNAME}", "")
                        End If
                    End If
                    If Not IsNull(row("QuestionText")) Then
                        ' Any changed question text is added as a separate "Changes:" line.
                        temporarySpec &= vbCrLf & "Changes: " & row("QuestionText")
                    End If
                    ' The notice goes above whatever guidance text was already loaded.
                    txtAssessmentGuidance.Text = temporarySpec & vbCrLf & txtAssessmentGuidance.Text
                End If
            End If

        Catch ex As Exception
            ' Errors are logged, and the panel keeps whatever was filled before the failure.
            ErrLog.WriteToErrLog(ex, "frmAssessment AssessmentSelected")
        End Try
    End Sub


#End Region

End Class
