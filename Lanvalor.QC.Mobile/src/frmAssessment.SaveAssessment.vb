' Moves assessment results between the form's controls and the response object, and writes a whole
' check to storage. The Ui getters and setters choose which controls are live from the response's
' assessment format and _includeCommentSection, so SaveAssessment can read one flag, comment and
' quantity whatever layout is shown. SaveAssessment runs a fixed sequence: optional quantity
' autocalculation, validation, a status update, the format-specific response save, then header,
' questions, footer, corrective actions, attachments, corrective-action attachments, assessment
' action and completion steps. The steps after the response save run only once the response has a
' positive ResponseID, and a failed step stops the sequence with a False result.
Imports Lanvalor.QC.Common
Imports Lanvalor.QC.Common.SystemGlobals

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    ' ___ ____ _  _ _    ____ _ ____ _  _ _  _ ____ _    ____ ____ 
    ' |__] |__/ |  | |    |___ | |  | |\ | |\/| |  | |    |___ [__  
    ' |    |  \ |__| |___ |    | |__| | \| |  | |__| |___ |___ ___]
    ' ___ _  _ _ ___ _ ____ _    _ ____ ____ ___    ____ _    ____ ____ 
    ' |__] |  | |  |  | |__| |    | |__| |___ |  \   |    |    |    [__  
    ' |    |__| |  |  | |  | |___ | |  | |___ |__/   |___ |___ |___ ___]

    Private Function GetUiCommentField() As TextBox
        Dim retval As TextBox

        ' Shelf life and label checks have their own comment boxes. Every other format uses the
        ' overall comments box when the comment section is included and the plain box otherwise,
        ' so GetUiComments and SetUiComments always touch the same control.
        Select Case _response.GetAssessmentFormat()
            Case eAssessmentFormat.ShelfLifeCheck
                retval = txtShelfLifeComments
            Case eAssessmentFormat.LabelCheck
                retval = txtLabelCheckComments
            Case Else
                If _includeCommentSection = True Then
                    retval = txtComments_Overall
                Else
                    retval = txtComments
                End If
        End Select

        Return retval
    End Function

    ''' <summary>
    ''' Reads through GetUiCommentField, so the text comes from whichever box the current format
    ''' shows.
    ''' </summary>
    Private Function GetUiComments() As String
        Return GetUiCommentField.Text
    End Function

    Private Sub SetUiComments(ByVal comments As String)
        GetUiCommentField.Text = comments
    End Sub

    ''' <summary>
    ''' All three radio buttons are assigned from comparisons, so Green, Amber or Red leaves exactly
    ''' one checked and any other value, such as None, clears all three. Label checks have no
    ''' radios; the flag is kept as an integer in the status label's Tag.
    ''' </summary>
    Private Sub SetUiQaFlag(ByVal flag As eQAFlag)
        Select Case _response.GetAssessmentFormat
            Case eAssessmentFormat.LabelCheck
                lblLabelCheckStatus.Tag = CInt(flag)
            Case eAssessmentFormat.ShelfLifeCheck
                radShelfLifeGreen.Checked = (flag = eQAFlag.Green)
                radShelfLifeAmber.Checked = (flag = eQAFlag.Amber)
                radShelfLifeRed.Checked = (flag = eQAFlag.Red)
            ' All three multi-check formats share the overall radio group, whatever
            ' _includeCommentSection says.
            Case eAssessmentFormat.Multi,  eAssessmentFormat.MultiPlusCriticalChild, eAssessmentFormat.MultiPlusMinMax
                radGreen_Overall.Checked = (flag = eQAFlag.Green)
                radAmber_Overall.Checked = (flag = eQAFlag.Amber)
                radRed_Overall.Checked = (flag = eQAFlag.Red)
            Case Else
                If _includeCommentSection = True Then
                    radGreen_Overall.Checked = (flag = eQAFlag.Green)
                    radAmber_Overall.Checked = (flag = eQAFlag.Amber)
                    radRed_Overall.Checked = (flag = eQAFlag.Red)
                Else
                    radQAGreen.Checked = (flag = eQAFlag.Green)
                    radQAAmber.Checked = (flag = eQAFlag.Amber)
                    radQARed.Checked = (flag = eQAFlag.Red)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Mirrors SetUiQaFlag control for control, so a flag written with it reads back unchanged.
    ''' When no radio in the live group is checked, the result stays None.
    ''' </summary>
    Private Function GetUiQaFlag() As eQAFlag
        Dim retval As eQAFlag = eQAFlag.None
        Select Case _response.GetAssessmentFormat
            Case eAssessmentFormat.LabelCheck
                ' The Tag holds the integer written by SetUiQaFlag and is converted back to the
                ' flag.
                retval = CInt(lblLabelCheckStatus.Tag)
            Case eAssessmentFormat.ShelfLifeCheck
                If radShelfLifeGreen.Checked Then
                    retval = eQAFlag.Green
                ElseIf radShelfLifeAmber.Checked Then
                    retval = eQAFlag.Amber
                ElseIf radShelfLifeRed.Checked Then
                    retval = eQAFlag.Red
                End If
            Case eAssessmentFormat.Multi, eAssessmentFormat.MultiPlusCriticalChild, eAssessmentFormat.MultiPlusMinMax
                If radGreen_Overall.Checked Then
                    retval = eQAFlag.Green
                ElseIf radAmber_Overall.Checked Then
                    retval = eQAFlag.Amber
                ElseIf radRed_Overall.Checked Then
                    retval = eQAFlag.Red
                End If
            Case Else
                If _includeCommentSection = True Then
                    If radGreen_Overall.Checked Then
                        retval = eQAFlag.Green
                    ElseIf radAmber_Overall.Checked Then
                        retval = eQAFlag.Amber
                    ElseIf radRed_Overall.Checked Then
                        retval = eQAFlag.Red
                    End If
                Else
                    If radQAGreen.Checked Then
                        retval = eQAFlag.Green
                    ElseIf radQAAmber.Checked Then
                        retval = eQAFlag.Amber
                    ElseIf radQARed.Checked Then
                        retval = eQAFlag.Red
                    End If
                End If
        End Select

        Return retval
    End Function

    ''' <summary>
    ''' Writes to the overall quantity box when the comment section is included and to the plain one
    ''' otherwise. GetUiQuantityRejected makes the same choice, so the autocalculation in
    ''' SaveAssessment reads and writes one layout.
    ''' </summary>
    Private Sub SetUiQuantityAccepted(ByVal value As Integer)
        If _includeCommentSection = True Then
            numQtyAccepted_Overall.Value = value
        Else
            numQuantityAccepted.Value = value
        End If
    End Sub

    Private Function GetUiQuantityRejected() As Integer
        Dim retval As Integer
        If _includeCommentSection = True Then
            retval = numQtyRejected_Overall.Value
        Else
            retval = numQuantityRejected.Value
        End If
        Return retval
    End Function

    Private Function IsQuantityAcceptedAutocalculated() As Boolean
        ' True when this response's assessment type ID appears in the integer list held by the
        ' AQC_31 option. For example, a list of 3 and 7 makes only types 3 and 7 autocalculate.
        Dim thisAssessmentType As Integer = _response.AssessmentTypeID
        Return _config.GetIntegerListSetting(clsConfig.eOptionID.AQC_31_AutocalculateQtyAccepted).Contains(thisAssessmentType)
    End Function

 
    Private Function GetParentQAFlag(ByVal dtMultiCheck As DataTable)
        ' A flag chosen in the UI wins. Only when none is selected is the flag derived from the
        ' child checks, and that step throws when the multi-check table lacks exactly one
        ' Actual_QAFlagID row.
        Dim uiFlag As eQAFlag = GetUiQaFlag()
        If uiFlag <> eQAFlag.None Then Return uiFlag
        Return GetParentCheckFlagFromChildChecks(dtMultiCheck)
    End Function


    '' This function returns QAFlag of Parent Check from child checks flag. If all child check have equal flag then it returns it, otherwise returns 0
    Private Function GetParentCheckFlagFromChildChecks(ByVal dtMultiCheck As DataTable) As eQAFlag

        ' Child flags sit in a single row of the multi-check table, with one Response_n column per
        ' child check. The row is found by its Sys_Question value; any other match count is logged
        ' and raised as an exception.
        Dim drChildCheck() As DataRow = _dtMultiCheck.Select("Sys_Question = 'Actual_QAFlagID'")
        If Not IsNull(drChildCheck) And drChildCheck.Length = 1 Then
            Dim ResponseID As eQAFlag
            ' With no Response_1 column there are no child responses to compare, and the result is
            ' None.
            If dtMultiCheck.Columns.Contains("Response_1") = False Then
                ResponseID = eQAFlag.None
            Else
                ' Starts from child 1's flag, treating DBNull as 0, and compares every child up to
                ' _totalChildChecks against it.
                ResponseID = If(IsDBNull(drChildCheck(0)("Response_1")), 0, CInt(drChildCheck(0)("Response_1")))
                ' For example, children Green, Green, Amber give None, while Green, Green, Green
                ' give Green.
                For i As Integer = 1 To _totalChildChecks
                    If ResponseID <> If(IsDBNull(drChildCheck(0)("Response_" & i)), 0, CInt(drChildCheck(0)("Response_" & i))) Then
                        ResponseID = eQAFlag.None
                        ' Setting i to _totalChildChecks makes the For loop end after the first
                        ' mismatch.
                        i = _totalChildChecks
                    End If
                Next
            End If

            Return ResponseID
        Else
            ErrLog.WriteToErrLog(New Exception("Multicheck datatable - " & drChildCheck?.Length & " items for SysQuestion (Actual_QAFlagID). There should be 1"), "frmAssessment GetParentCheckFlagFromChildChecks")
            Throw New Exception("Multicheck datatable - " & drChildCheck?.Length & " items for SysQuestion (Actual_QAFlagID). There should be 1")
        End If
    End Function

    Private Function SaveAssessment(ByVal isComplete As Boolean) As Boolean
        Dim retval As Boolean = False

        ' myPerformance is optional; every use below checks it for Nothing first.
        If Not (myPerformance Is Nothing) Then myPerformance.ResetStartTime()

        ' Runs before validation, so the computed value is already in the control when validation
        ' and saving read it. For example, 100 received with 7 rejected sets accepted to 93.
        If IsQuantityAcceptedAutocalculated() Then
            SetUiQuantityAccepted(_response.QuantityReceived - GetUiQuantityRejected())
        End If

        ' A failed validation skips the whole Try block and returns False without touching the
        ' response status.
        If ValidateAssessment(isComplete) = True Then
            If Not (myPerformance Is Nothing) Then myPerformance.LogEvent("SAVE CHECK: Validate responses")

            Try
                Hourglass(True)

                ' Completing always sets Complete. A plain save only moves Active to Incomplete
                ' and leaves any other status, including Complete, as it is.
                If isComplete Then
                    _response.ResponseStatus = clsResponse.eResponseStatus.Complete
                Else
                    If _response.ResponseStatus = clsResponse.eResponseStatus.Active Then
                        _response.ResponseStatus = clsResponse.eResponseStatus.Incomplete
                    End If
                End If

                ' MULTI-CHILD-CHECK
                ' We must wait to save the parent Check's overall score until AFTER each (or at least one) child check response.
                ' This is because the child check's flag and score are live-updated and affect the parent check's score. Think of it like 20% test score and 80% an essay (each response is the child check)

                ' SHELFLIFE-CHECK
                ' Shelf life's Accepted/Rejected fields are live updated by the grid.  Let the grid send the updated fields to clsResponse.

                If Not (myPerformance Is Nothing) Then myPerformance.LogEvent("SAVE CHECK: DetermineGridResponse")
                ' ------------------------------------------------------
                ' SAVE AND GET THE APPROPIATE GRID response for assessment type
                ' ------------------------------------------------------
                Dim assessmentGrid As Infragistics.Win.UltraWinGrid.UltraGrid

                ' The UI flag is read once and reused for the response save and later for
                ' SaveAssessmentAction. For plain Multi checks it is replaced below by the parent
                ' flag.
                Dim assessmentFLAG As eQAFlag = GetUiQaFlag()
                Select Case _assessmentFormat
                    Case eAssessmentFormat.LabelCheck
                        ' Label checks pass 0 for score and all three quantities; only the
                        ' comments and the flag come from the form.
                        _response.SaveResponse(txtLabelCheckComments.Text, 0, assessmentFLAG, 0, 0, 0)
                        assessmentGrid = gridLabelCheck
                    Case eAssessmentFormat.ShelfLifeCheck
                        ' Shelf life comments come from its own box unless the comment section is
                        ' included, in which case the overall box is used.
                        If Not _includeCommentSection Then
                            _response.SaveResponse(txtShelfLifeComments.Text, 0, assessmentFLAG, 0, 0, 0)
                        Else
                            _response.SaveResponse(txtComments_Overall.Text, 0, assessmentFLAG, 0, 0, 0)
                        End If
                        assessmentGrid = gridShelfLife
                    Case eAssessmentFormat.Multi, eAssessmentFormat.MultiPlusCriticalChild, eAssessmentFormat.MultiPlusMinMax
                        ' ParentQaFlag stays Nothing for the critical-child and min/max formats.
                        ' Only plain Multi derives it from the child checks; the flag it passes
                        ' becomes the UI flag or, with none selected, that same child-derived
                        ' flag. A malformed multi-check table throws here, and the Catch below
                        ' logs it, so the save returns False.
                        Dim ParentQaFlag As eQAFlag? = Nothing
                        If _assessmentFormat = eAssessmentFormat.Multi Then
                            assessmentFLAG = GetParentQAFlag(_dtMultiCheck)
                            ParentQaFlag = GetParentCheckFlagFromChildChecks(_dtMultiCheck)
                        End If
                        If Not _includeCommentSection Then
                            _response.SaveResponse_Multi(_dtMultiCheck, _assessmentAttachments, getUIcomments(), _totalChildChecks, assessmentFLAG,
                                    CInt(NullToZero(txtQAScore.Text)), numQuantityAccepted.Value, numQuantityRejected.Value, 0, _response.AQCResponseGUID, ParentQaFlag)
                        Else
                            ' An overall score of NaN is treated as having no child checks: a
                            ' message is shown and the function returns False at once. The Finally
                            ' still clears the hourglass, but the status already set on _response
                            ' remains.
                            If txtScore_Overall.Text = "NaN" Then
                                CustomMessageBox(myResources.LookupResource("MSG_NoChildChecks"))
                                Exit Function
                            Else
                                _response.SaveResponse_Multi(_dtMultiCheck, _assessmentAttachments, getUIcomments(), _totalChildChecks, assessmentFLAG,
                                        CInt(NullTozero(txtScore_Overall.Text)), numQtyAccepted_Overall.Value, numQtyRejected_Overall.Value, numQtyReplaced_Overall.Value, _response.AQCResponseGUID, ParentQaFlag)
                            End If

                            End If
                        ' Child-check header answers are saved after the parent response, in both
                        ' comment layouts.
                        _response.SaveResponseHeader_Multi(_dtMultiCheck, _totalChildChecks, gridHeader.DataSource)

                        assessmentGrid = gridMultiCheck

                        ' Tags each corrective action with the child-check number whose
                        ' ResponseSourceID_n matches its SourceObjectID. For example, a CA with
                        ' SourceObjectID 42 and a row whose ResponseSourceID_2 is 42 gets Postfix
                        ' 2. Because linkID counts upward, a CA matching several children keeps
                        ' the highest number.
                        If Not _assessmentCas.Columns.Contains("Postfix") Then _assessmentCas.Columns.Add("Postfix")
                        For linkID As Integer = 1 To _totalChildChecks
                            For Each CaRow In _assessmentCas.Rows
                                For Each ResponseRow In _dtMultiCheck.Rows
                                    ' Actions without a SourceObjectID are left untouched.
                                    If Not SystemGlobals.IsNull(CaRow("SourceObjectID")) Then
                                        If CaRow("SourceObjectID") = SystemGlobals.NullToZero(ResponseRow("ResponseSourceID_" & linkID)) Then
                                            CaRow("Postfix") = linkID
                                        End If
                                    End If
                                Next
                            Next
                        Next

                    Case Else
                        If Not _includeCommentSection Then
                            ' Other formats save score and quantities from whichever layout is
                            ' shown. The replaced quantity exists only in the overall layout, so 0
                            ' is passed otherwise.
                            _response.SaveResponse(txtComments.Text, CInt(NullToZero(txtQAScore.Text)), assessmentFLAG, numQuantityAccepted.Value, numQuantityRejected.Value, 0)
                        Else
                            _response.SaveResponse(txtComments_Overall.Text, CInt(NullToZero(txtScore_Overall.Text)), assessmentFLAG, numQtyAccepted_Overall.Value, numQtyRejected_Overall.Value, numQtyReplaced_Overall.Value)
                        End If
                        assessmentGrid = gridAssessment
                End Select
                If Not (myPerformance Is Nothing) Then myPerformance.LogEvent("SAVE CHECK: Response saved")
                ' ------------------------------------------------------\
                ' SWITCH INTO VIEW MODE FOR EDITABLE CELL
                ' ------------------------------------------------------
                If Not assessmentGrid.ActiveCell Is Nothing Then
                    ' Leaving edit mode commits the value being typed into the grid's bound table.
                    ' Without it, the last edited cell would be missing from the data read next.
                    If assessmentGrid.ActiveCell.IsInEditMode Then assessmentGrid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                End If

                ' The grid's bound table feeds SaveResponseQuestions and the log entries; the
                ' later Nothing checks cover a grid with no table bound.
                Dim dtResponses As DataTable = CType(assessmentGrid.DataSource, DataTable)

                ' Save dynamic field values, then the info box values
                If _response.ResponseID > 0 Then

                    'Following code is to update Multicheck child checks. As for Multichild Check, Question to generate response is active only when relevant value is selected, so in case, after copy,change value of parent check, this question is getting removed.
                    'By applying this work around, its not updating SourceObjectID on this question. So after saving this question, it is manually updating SourceObjectID

                    Dim drNoSourceObjectID() As DataRow = _assessmentCas.Select("CASourceID = 1 AND SourceObjectID IS NULL")
                    ' Corrective actions from source 1 that have no SourceObjectID yet are pointed
                    ' at this response's ID before they are saved.
                    If drNoSourceObjectID.Length > 0 Then
                        For Each drnso As DataRow In drNoSourceObjectID
                            drnso("SourceObjectID") = _response.ResponseID
                        Next
                    End If

                    'Following code is to update Multicheck child checks. As for Multichild Check, response is getting copied so value from operational table is not getting mapped with corrective action or attachment. By applying workaround on CorrectiveAction.cs and Attachment.cs at saving of attachment/corrective action, these tables sourceObjectID is updated. SO correcting over on this table for SourceObjectID
                    Dim drNoSourceObjectID1() As DataRow = _assessmentAttachments.Select("AttachmentSourceID = 1 AND (SourceObjectID IS NULL OR SourceObjectID = 0)")
                    ' Applies the same backfill to source-1 attachments, treating 0 as missing as
                    ' well as NULL; the row check repeats the filter's rule for each row.
                    If drNoSourceObjectID1.Length > 0 Then
                        For Each drnso As DataRow In drNoSourceObjectID1
                            If NullToZero(drnso("SourceObjectID")) = 0 Then
                                drnso("SourceObjectID") = _response.ResponseID
                            End If
                        Next
                    End If
                    ' ------------------------------------------------------
                    ' SWITCH INTO VIEW MODE FOR EDITABLE CELL
                    ' ------------------------------------------------------
                    If Not gridHeader.ActiveCell Is Nothing Then
                        ' Commits any pending header cell edit before the header table is saved.
                        If gridHeader.ActiveCell.IsInEditMode Then gridHeader.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                    End If

                    ' A False result here skips every remaining step without an explicit jump,
                    ' leaving retval False.
                    If _response.SaveResponseHeader(CType(gridHeader.DataSource, DataTable), _headerMultiple) = True Then
                        If Not (myPerformance Is Nothing) Then
                            Dim dtHeader As DataTable = CType(gridHeader.DataSource, DataTable)
                            myPerformance.LogEvent("SAVE CHECK: Save header responses", dtHeader.Rows.Count, DataFunctions.GetDataTableSize(dtHeader))
                        End If

                        ' Question responses are saved only when the response has no
                        ' AQCResponseGUID. Multi formats save from the multi-check table and the
                        ' child count; other formats save from the grid table.
                        If _response.AQCResponseGUID = Guid.Empty Then
                            If _assessmentFormat = eAssessmentFormat.Multi Or _assessmentFormat = eAssessmentFormat.MultiPlusCriticalChild Or _assessmentFormat = eAssessmentFormat.MultiPlusMinMax Then
                                ' The GoTo to END_OF_FUNCTION leaves the Try block, so Finally
                                ' still clears the hourglass. AcceptChanges on the multi-check
                                ' table is skipped and False is returned.
                                If Not _response.SaveResponseQuestions_Multi(_dtMultiCheck, _assessmentSamples, _assessmentCas, _totalChildChecks) Then GoTo END_OF_FUNCTION
                            Else
                                If Not _response.SaveResponseQuestions(dtResponses, _assessmentSamples, _assessmentCas) Then GoTo END_OF_FUNCTION
                            End If
                        End If

                        If Not dtResponses Is Nothing Then
                            If Not (myPerformance Is Nothing) Then
                                myPerformance.LogEvent("SAVE CHECK: Save question responses", dtResponses.Rows.Count, DataFunctions.GetDataTableSize(dtResponses))
                            End If
                        End If

                        Dim showFooter As Boolean = False
                        ' The footer is saved only when the tab control has a page named
                        ' tabComments.
                        For Each Page As Control In tbcAssessment.TabPages
                            If Page.Name = "tabComments" Then showFooter = True
                        Next

                        If showFooter Then
                            ' ------------------------------------------------------
                            ' SWITCH INTO VIEW MODE FOR EDITABLE CELL
                            ' ------------------------------------------------------
                            If Not gridFooter.ActiveCell Is Nothing Then
                                ' Commits any pending footer cell edit before the footer table is
                                ' saved.
                                If gridFooter.ActiveCell.IsInEditMode Then gridFooter.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)
                            End If

                            ' The footer uses the same GoTo path on failure as the question save.
                            If Not _response.SaveResponseFooter(CType(gridFooter.DataSource, DataTable), _footerMultiple) Then GoTo END_OF_FUNCTION

                            If Not dtResponses Is Nothing Then
                                If Not (myPerformance Is Nothing) Then
                                    myPerformance.LogEvent("SAVE CHECK: Save footer responses", dtResponses.Rows.Count, DataFunctions.GetDataTableSize(dtResponses))
                                End If
                            End If
                        End If

                        ' ------------------------------------------------------
                        ' SAVE CORRECTIVE ACTIONS
                        ' ------------------------------------------------------
                        If Not _correctiveAction.SaveCorrectiveActions(_assessmentCas, Nothing) Then GoTo END_OF_FUNCTION
                        ' Corrective actions are saved before any attachments, so the
                        ' corrective-action attachment step below can read the CorrectiveActionID
                        ' values.
                        If Not (myPerformance Is Nothing) Then
                            myPerformance.LogEvent("SAVE CHECK: Save corrective actions", _assessmentCas.Rows.Count, DataFunctions.GetDataTableSize(_assessmentCas))
                        End If
                        ' ------------------------------------------------------
                        ' SAVE ATTACHMENTS
                        ' ------------------------------------------------------
                        If Not _attachment.SaveAttachments(_assessmentAttachments) Then GoTo END_OF_FUNCTION
                        If Not (myPerformance Is Nothing) Then
                            myPerformance.LogEvent("SAVE CHECK: Save attachments", _assessmentAttachments.Rows.Count, DataFunctions.GetDataTableSize(_assessmentAttachments))
                        End If

                        ' ------------------------------------------------------
                        ' SAVE CORRECTIVE ACTION ATTACHMENTS
                        ' ------------------------------------------------------
                        Dim drNew() As DataRow = _correctiveActionAttachments.Select("SourceObjectID = 0 AND TempID IS NOT NULL")
                        ' Corrective-action attachments added before their action had an ID carry
                        ' a TempID. Each one is matched to the action row with the same TempID and
                        ' takes its CorrectiveActionID; rows without a match keep 0.
                        For Each r As DataRow In drNew
                            ' drNoSourceObjectID is reused here only as a scratch array for the
                            ' TempID lookup.
                            drNoSourceObjectID = _assessmentCas.Select("TempID='" & r("TempID") & "'")
                            If drNoSourceObjectID.Length > 0 Then
                                r("SourceObjectID") = drNoSourceObjectID(0)("CorrectiveActionID")
                            End If
                        Next
                        If Not _attachment.SaveAttachments(_correctiveActionAttachments) Then GoTo END_OF_FUNCTION
                        If Not (myPerformance Is Nothing) Then
                            myPerformance.LogEvent("SAVE CHECK: Save corrective action attachments", _correctiveActionAttachments.Rows.Count, DataFunctions.GetDataTableSize(_correctiveActionAttachments))
                        End If

                        ' ------------------------------------------------------
                        ' SAVE ASSESSMENT ACTION
                        ' ------------------------------------------------------
                        If _response.ShowAssessmentAction Then
                            ' The combo's value becomes QAActionID, with a null value treated as
                            ' 0. Only a positive ID is saved, using the same flag that was saved
                            ' with the response; when actions are hidden, the ID is reset to 0.
                            _response.QAActionID = NullToZero(cboAction.Value)
                            If _response.QAActionID > 0 Then
                                _response.SaveAssessmentAction(assessmentFLAG)
                            End If
                            If Not (myPerformance Is Nothing) Then
                                myPerformance.LogEvent("SAVE CHECK: Save response action")
                            End If
                        Else
                            _response.QAActionID = 0
                        End If

                        ' ------------------------------------------------------
                        ' COMPLETE SAVE
                        ' ------------------------------------------------------
                        If isComplete Then
                            ' 1 is passed when completing and 0 on a plain save.
                            _response.PostSaveCompleteAction(1)
                            If Not (myPerformance Is Nothing) Then
                                myPerformance.LogEvent("SAVE CHECK: Post-complete action")
                            End If
                            ' Alerts are raised here only when sync is off and the SYSTEM_12
                            ' setting equals 1.
                            If Not SyncEnabled() And
                               NullToZero(_config.GetSetting(clsConfig.eOptionID.SYSTEM_12_EnableResponseAlerting)) = 1 Then
                                _response.ResponseAlert(False)
                                If Not (myPerformance Is Nothing) Then
                                    myPerformance.LogEvent("SAVE CHECK: Response alert")
                                End If
                            End If
                        Else
                            ' This is a TEMP fix until the status can be formally added for scheduled based work flow
                            _response.PostSaveCompleteAction(0)
                        End If

                        ' Reached only after every step above succeeded; _isSaved marks the form's
                        ' data as saved.
                        retval = True
                        _isSaved = True
                        If Not (myPerformance Is Nothing) Then myPerformance.LogEvent("SAVE CHECK: Save check complete", True)
                    End If

                End If

                ' Clears the multi-check table's row states after any save attempt that gets this
                ' far, including one with no ResponseID. Early exits and exceptions skip it.
                If Not _dtMultiCheck Is Nothing Then
                    _dtMultiCheck.AcceptChanges()
                End If
            Catch ex As Exception
                ' Any exception, including the one from a malformed multi-check table, is logged
                ' and not rethrown, so the caller only sees False.
                ErrLog.WriteToErrLog(ex, "frmAssessment SaveAssessment")
            Finally
                Hourglass(False)
            End Try
        End If
' Every early jump lands here; retval is True only when the full save sequence finished.
END_OF_FUNCTION:

        Return retval
    End Function

    Private Sub btnFillPreviousGrid_Click(sender As Object, e As EventArgs) Handles btnFillPreviousGrid.Click

        ' Delegates to FillPreviousGrid.
        FillPreviousGrid()
    End Sub

End Class
