' Evaluates the constraints a response has met on an assessment grid row, then drives the
' follow-up UI through standard forms and UltraGrid events. VerifyRowConstraints first picks one
' constraint, asking the user when the met constraints disagree. It then applies that constraint's
' flag, score and sub-question visibility, and may open a failure warning and a corrective-action
' dialog. The event handlers build the shelf-life guidance panel, refresh the assessment list
' after header edits, and redirect clicks on label columns to the Response cell. They also attach
' a stored-comments dropdown, colour previous-result rows and route editor-button keys to popups.
Imports System.Data.SqlClient
Imports System.Text
Imports Lanvalor.QC.Common
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves one constraint row from metConstraints and applies its effects to row. The
    ''' Collection must hold at least one DataRow, or the first Item access throws and the catch
    ''' only logs it. ShowFailurePopup gates both the failure warning and the corrective-action
    ''' dialog, so passing False applies flag, visibility and score silently.
    ''' </summary>
    Private Sub VerifyRowConstraints(grid As UltraGrid, metConstraints As Collection, row As UltraGridRow, ShowFailurePopup As Boolean)
        'TELL THE QUESTION WHAT RESPONSE HAS OCCURRED, GET BACK WHAT WILL BE DISPLAYED
        'IF RESPONSE IS FAIL THEN SEE FOR REQUIRED CA INPUT
        Try
            ' The column keys differ by grid, so every later cell access goes through these
            ' variables rather than literal names.
            Dim ResponseColumnKey As String
            Dim ScoreColumnKey As String
            Dim QuestionIDColumnKey As String
            Dim QAFlagIDColumnKey As String
            Dim QuestionColumnKey As String
            Dim ResponseQuestionIDColumnKey As String
            Dim QuestionCommentColumnKey As String
            Dim ResponseDisplayColumnKey As String
            ' The bracketed name is an escaped keyword used as a variable; it is only read for the
            ' failure popup's title.
            Dim [with] As UltraGrid

            ' On the multi-check grid most keys carry the current check suffix, so a suffix of "2"
            ' reads "Response_2" and "Score_2", while the question ID and text columns are shared
            ' by all checks.
            If grid.Name = gridMultiCheck.Name Then
                ResponseColumnKey = "Response_" & _currentCheckSuffix
                ScoreColumnKey = "Score_" & _currentCheckSuffix
                QuestionIDColumnKey = "AssessmentSourceID" 'constant for columns on all three checks
                QAFlagIDColumnKey = "QAFlagID_" & _currentCheckSuffix
                QuestionColumnKey = "AttributeText"
                ResponseQuestionIDColumnKey = "ResponseSourceID_" & _currentCheckSuffix
                QuestionCommentColumnKey = "Comments_" & _currentCheckSuffix
                ResponseDisplayColumnKey = "Response_SourceID_" & _currentCheckSuffix
                [with] = gridMultiCheck
            Else
                ResponseColumnKey = "Response"
                ScoreColumnKey = "Score"
                QuestionIDColumnKey = "AssessmentQuestionID"
                QAFlagIDColumnKey = "Recommended_QAFlagID"
                QuestionColumnKey = "Question"
                ResponseQuestionIDColumnKey = "ResponseQuestionID"
                QuestionCommentColumnKey = "QuestionComment"
                ResponseDisplayColumnKey = "Response"
                [with] = gridAssessment
            End If

            ' A VB Collection is 1-based, so Item(1) is the first met constraint, and it is the
            ' one used when there is only one or when all agree.
            Dim row2 As DataRow = DirectCast(metConstraints.Item(1), DataRow)

            ' The constraints are compared against the first on flag and score only, with nulls
            ' treated as zero by NullToZero. For example, two Fail constraints scoring 0 and 5 are
            ' not all the same, so the user must choose.
            If metConstraints.Count > 1 Then 'there is more than one constraint, so first check if they are the same flag and score
                Dim allSame As Boolean = True
                For Each row0 As DataRow In metConstraints
                    If (NullToZero(row0.Item("QAFlagID")) = NullToZero(row2.Item("QAFlagID"))) = False Or (NullToZero(row0.Item("Score")) = NullToZero(row2.Item("Score"))) = False Then
                        allSame = False
                        Exit For
                    End If
                Next
                If allSame = False Then
                    ' The chooser is modal; cancelling or confirming with no selection returns
                    ' before any cell is written. Its title uses grid.ActiveRow rather than row.
                    Using frm As New frmMultipleConstraints
                    With frm
                        .Text &= " [" & grid.ActiveRow.Cells(QuestionColumnKey).Text & "]"
                        .dtConstraints = _questionConstraints
                        .colConstraints = metConstraints
                        .intDataTypeID = row.Cells("DataTypeID").Value
                        If frm.ShowDialog() = DialogResult.OK Then
                            If frm.SelectedRow Is Nothing Then
                                row2 = Nothing
                                Return
                            End If
                            ' The chosen grid row is matched back to a met constraint by
                            ' QuestionConstraintID; if none matches, row2 stays the first
                            ' constraint.
                            For Each row0 As DataRow In metConstraints
                                If row0.Item("QuestionConstraintID") = frm.SelectedRow.Cells("QuestionConstraintID").Value Then
                                    row2 = row0
                                    Exit For
                                End If
                            Next
                        Else
                            row2 = Nothing
                            Return
                        End If
                    End With
                    End Using
                End If


            End If
            'END OF FINDING BEST CONSTRAINT

            If IsNull(row.Cells(ResponseColumnKey).Value) = False Then
                ' The flag is only stored when a response exists, so clearing a response does not
                ' leave a stale flag written here.
                row.Cells(QAFlagIDColumnKey).Value = row2.Item("QAFlagID")
            End If

            ' Child rows whose ParentQuestionID equals this row's question ID are revealed. Their
            ' Hide cell is also cleared so the visibility is kept in the bound data, not only in
            ' the grid.
            If row2.Item("ShowHiddenSubQuestions") = True Then
                For Each subRow As UltraGridRow In grid.Rows
                    If subRow.Hidden = True And NullToZero(subRow.Cells("ParentQuestionID").Value) = row.Cells(QuestionIDColumnKey).Value Then
                        subRow.Hidden = False
                        subRow.Cells("Hide").Value = False
                    End If
                Next
            End If

            ' Spreadsheet assessments skip scoring. Elsewhere the constraint's score is copied
            ' only when the row has no ScoreCalculationID and a response exists.
            Select Case _assessmentFormat
                Case SystemGlobals.eAssessmentFormat.SpreadSheet
                    'FORGET IT, OTHER SCORES NOT SUITABLE FOR A SPREADSHEET
                Case Else
                    If IsNull(row.Cells("ScoreCalculationID").Value) And (IsNull(row.Cells(ResponseColumnKey).Value) = False) Then
                        row.Cells(ScoreColumnKey).Value = row2.Item("Score")
                    End If
            End Select
            'END OF SCORED ROW LOGIC

            'WARNING MESSAGE
            'check response behaviour
            If IsNull(row2.Item("QAFlagID")) = False And ShowFailurePopup = True Then
                ' The warning appears only when all three hold: the flag is Fail, the row is a
                ' sub-question, and DisplayWarning is true.
                If CInt(row2.Item("QAFlagID")) = SystemGlobals.eQAFlag.Fail And NullToZero(row.Cells("QuestionLevelID").Value) = SystemGlobals.eQuestionLevel.subQuestion And NullToZero(row.Cells("DisplayWarning").Value) = True Then
                    Using frm As New frmResponseFailure
                    With frm
                        .Text &= " [" & [with].ActiveRow.Cells(QuestionColumnKey).Text & "]"
                        Dim GuidanceID As Integer = NullToZero(row2.Item("GuidanceID"))
                        If GuidanceID > 0 Then
                            ' The guidance is looked up in the cached _guidance table by ID; when
                            ' no row matches, the dialog opens without guidance.
                            Dim dataRows As DataRow() = _guidance.Select("GuidanceID = " & GuidanceID)
                            If dataRows.Length > 0 Then
                                .GuidanceDataRow = dataRows(0)
                            End If
                        End If
                        .ShowDialog()
                    End With
                    End Using
                End If
            End If
            'end of warning message

            'CORRECTIVE ACTION
            'check for corrective action
            Dim assessmentTypeID As Integer = _response.AssessmentTypeID
            ' A null constraint flag becomes 0 here before being used to look up the assessment
            ' type's default corrective action.
            Dim QAFlagID As Integer = NullToZero(row2.Item("QAFlagID"))
            ' The dialog opens when the constraint names a corrective-action type or the
            ' assessment type has a default for this flag. The constraint's own type wins, and the
            ' default fills in only when it is null or zero.
            If (IsNull(row2.Item("CorrectiveActionTypeID")) = False Or DoesAssessmentTypeHaveDefaultCorrectiveAction(assessmentTypeID, QAFlagID)) And ShowFailurePopup = True Then
                Dim correctiveActionTypeID As Integer = NullToZero(row2.Item("CorrectiveActionTypeID"))
                If correctiveActionTypeID = 0 Then
                    correctiveActionTypeID = NullToZero(AssessmentTypeCorrectiveActionTypeId(assessmentTypeID, QAFlagID))
                End If
                Dim CAForm As New frmLogCorrectiveAction
                CAForm.CorrectiveActionDataTable = _assessmentCas
                CAForm.CorrectiveActionAttachments = _correctiveActionAttachments
                CAForm.CASource = SystemGlobals.eCorrectiveActionSource.Assessment
                ' These values come from grid.ActiveCell, not row, so an unset active cell raises
                ' an exception that the catch block logs.
                CAForm.CASourceObjectID = NullToZero(grid.ActiveCell.Row.Cells(ResponseQuestionIDColumnKey).Value)
                CAForm.AssessmentQuestionID = grid.ActiveCell.Row.Cells(QuestionIDColumnKey).Value
                CAForm.CATypeID = correctiveActionTypeID
                ' CUR-check and out-of-spec formats take the title from the top combo; all other
                ' formats use cboAssessment.
                Select Case _assessmentFormat
                    Case SystemGlobals.eAssessmentFormat.CURCheck, SystemGlobals.eAssessmentFormat.OutOfSpec
                        CAForm.txtTitle.Text = cboAssessmentTop.Text
                    Case Else
                        CAForm.txtTitle.Text = cboAssessment.Text
                End Select
                ' Removes leading font markup from the question text. InStr is 1-based, so the
                ' position of "</font>" plus 6 is the 0-based index just past it. For
                ' "<font>A</font>Q", "</font>" is found at 8, the substring starts at 14 with
                ' length 15-14=1, giving "Q".
                If InStr(grid.ActiveCell.Row.Cells(QuestionColumnKey).Value, "<font") > 0 Then
                    CAForm.txtSubTitle.Text = (grid.ActiveCell.Row.Cells(QuestionColumnKey).Value).Substring(InStr(grid.ActiveCell.Row.Cells(QuestionColumnKey).Value, "</font>") + 6, Len(grid.ActiveCell.Row.Cells(QuestionColumnKey).Value.ToString) - (InStr(grid.ActiveCell.Row.Cells(QuestionColumnKey).Value, "</font>") + 6))
                Else
                    CAForm.txtSubTitle.Text = grid.ActiveCell.Row.Cells(QuestionColumnKey).Value
                End If
                ' The header row with this DataLookupID supplies the corrective action location
                ' from its Response value.
                Dim dataRows As DataRow() = gridHeader.DataSource.select("DataLookupID = 4")
                If dataRows.Length > 0 Then
                    Dim locationRow = dataRows(0)
                    CAForm.CALocation = NullToZero(locationRow.Item("Response"))
                End If
                ' These formats tag corrective actions with the current check suffix. The Postfix
                ' column is added to the shared table only once, because adding an existing column
                ' would throw.
                Select Case _assessmentFormat
                    Case SystemGlobals.eAssessmentFormat.ApprovedSupplier, SystemGlobals.eAssessmentFormat.Complaint, SystemGlobals.eAssessmentFormat.CollatedCheck
                        CAForm.Postfix = _currentCheckSuffix
                        If CAForm.CorrectiveActionDataTable.Columns.Contains("Postfix") = False Then
                            CAForm.CorrectiveActionDataTable.Columns.Add("Postfix")
                        End If
                End Select
                ' The default reason is the response text followed by the comment, each on its own
                ' line; an empty comment adds nothing.
                Dim ReasonSB As New StringBuilder()
                ReasonSB.AppendLine(grid.ActiveCell.Row.Cells(ResponseColumnKey).Text)
                Dim QuestionComment As String = grid.ActiveCell.Row.Cells(QuestionCommentColumnKey).Text
                If String.IsNullOrEmpty(QuestionComment) = False Then ReasonSB.AppendLine(QuestionComment)
                CAForm.DefaultReasonAppendText = ReasonSB.ToString
                ' On the multi-check grid only header-sourced rows are considered, and the
                ' response column is suffixed. In both branches the last matching row wins if
                ' several have DataLookupID 1.
                If grid.Name = gridMultiCheck.Name Then
                    For Each row3 As DataRow In gridMultiCheck.DataSource.Rows
                        If NullToZero(row3.Item("DataLookupID")) = 1 And row3.Item("DataSource") = "QMS_AssessmentHeader" Then
                            CAForm.SupplierID = NullToZero(row3.Item(ResponseColumnKey)) 'part name or supplier name
                        End If
                    Next
                Else
                    For Each row3 As DataRow In gridHeader.DataSource.Rows
                        If NullToZero(row3.Item("DataLookupID")) = 1 Then
                            CAForm.SupplierID = NullToZero(row3.Item(ResponseDisplayColumnKey)) 'part name or supplier name
                        End If
                    Next
                End If
                ' The dialog is owned by the MDI form and is disposed explicitly, since it is not
                ' created in a Using block.
                CAForm.ShowDialog(SystemGlobals.myForms.AppMDIForm)
                CAForm.Dispose()
            End If
            'end of corrective action

        Catch ex As Exception
            ' Any exception is logged and swallowed, so cell changes made before the failure stay
            ' in place.
            ErrLog.WriteToErrLog(ex, "frmAssessment VerifyRowConstraints")
        End Try

    End Sub


    ''' <summary>
    ''' Builds the shelf-life guidance panel for the active row from three sources, joined by new
    ''' lines: ShortGuidance, the linked guidance string, and constraint guidance from
    ''' LookupConstraintGuidance. The button's Tag holds the guidance URL and decides whether the
    ''' button is enabled.
    ''' </summary>
    Private Sub gridShelfLife_AfterCellActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridShelfLife.AfterCellActivate
        Try
            txtShelfLifeGuidance.Text = gridShelfLife.ActiveRow.Cells("ShortGuidance").Text & ""
            ' The Tag is cleared first so a URL from the previously active row cannot carry over.
            btnShelfLifeGuidance.Tag = Nothing

            'GuidanceID = first source of guidance for the Shelf-Life Question
            Dim GuidanceID As Integer = NullToZero(gridShelfLife.ActiveRow.Cells("GuidanceID").Value)
            If GuidanceID > 0 Then
                Dim dataRows As DataRow() = _guidance.Select("GuidanceID = " & GuidanceID)
                If dataRows.Length > 0 Then
                    Dim guidanceRow = dataRows(0)
                    If IsNull(guidanceRow.Item("GuidanceString")) = False Then
                        If txtShelfLifeGuidance.TextLength > 0 Then
                            txtShelfLifeGuidance.Text &= vbNewLine & guidanceRow.Item("GuidanceString").ToString
                        Else
                            txtShelfLifeGuidance.Text = guidanceRow.Item("GuidanceString").ToString
                        End If
                    End If
                    ' The URL is stored even when the guidance string is null, so a row can have a
                    ' link without text.
                    btnShelfLifeGuidance.Tag = guidanceRow.Item("GuidanceURL").ToString
                End If
            End If

            'now lookup to see if there is more guidance
            Dim intDataTypeID As Integer = NullToZero(gridShelfLife.ActiveRow.Cells("DataTypeID").Value)
            Dim intDataLookupID As Integer = NullToZero(gridShelfLife.ActiveRow.Cells("DataLookupID").Value)
            ' Plain combos keep the row's DataLookupID, while conditional combos use
            ' CustomLookupID instead; other data types pass the DataLookupID unchanged.
            If intDataTypeID = SystemGlobals.eDataType.QC_Combo_Conditional Or intDataTypeID = SystemGlobals.eDataType.QC_Combo Then
                If intDataTypeID = SystemGlobals.eDataType.QC_Combo Then
                    intDataLookupID = NullToZero(gridShelfLife.ActiveRow.Cells("DataLookupID").Value)
                Else
                    intDataLookupID = NullToZero(gridShelfLife.ActiveRow.Cells("CustomLookupID").Value)
                End If
            End If
            Dim guidanceAttachmentCount As Integer = 0
            Dim otherGuidance As String = LookupConstraintGuidance(gridShelfLife.ActiveRow.Cells("AssessmentQuestionID").Value, intDataTypeID, intDataLookupID, guidanceAttachmentCount)
            If otherGuidance.Length > 0 Then
                If txtShelfLifeGuidance.TextLength > 0 Then
                    txtShelfLifeGuidance.Text &= vbNewLine & otherGuidance
                Else
                    txtShelfLifeGuidance.Text = otherGuidance
                End If
            End If

            With btnShelfLifeGuidance
                If IsNull(.Tag) = False Then
                    .Enabled = True
                    .Image = SystemGlobals.myImages.LoadImage("preview_16")
                    .ForeColor = SystemColors.WindowText
                Else
                    .Enabled = False
                    .Image = Nothing
                End If
                ' The panel and button are shown when there is text or a link. Text over 100
                ' characters turns the button red and enables it even without a URL.
                If txtShelfLifeGuidance.TextLength > 0 Or .Enabled Then
                    .Visible = True
                    txtShelfLifeGuidance.Visible = True
                    If txtShelfLifeGuidance.TextLength > 100 Then
                        .ForeColor = Color.Red
                        .Enabled = True
                    End If
                Else
                    .Visible = False
                    txtShelfLifeGuidance.Visible = False
                End If
            End With

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridShelfLife_AfterCellActivate")
        End Try

    End Sub

    ''' <summary>
    ''' After a header edit that set _headerIsUpdated, the available assessments are reloaded and
    ''' the prior selection is restored when its ID is positive. With no selection, selectedId stays
    ''' 0 and nothing is restored.
    ''' </summary>
    Private Sub gridHeader_AfterExitEditMode(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridHeader.AfterExitEditMode
        If _headerIsUpdated Then
            Dim selectedId As Integer
            If cboAssessment.SelectedItem IsNot Nothing Then
                selectedId = CInt(cboAssessment.SelectedItem.DataValue)
            End If
            If cboAssessment.Enabled Then
                GetAvailableAssessments(False)
                If selectedId > 0 Then
                    cboAssessment.Value = selectedId
                End If
            End If
            ' The flag is reset so later edit-mode exits do not reload the list again until the
            ' header changes.
            _headerIsUpdated = False
        End If
    End Sub

    ''' <summary>
    ''' Clicking a label column moves focus into the row's Response cell instead, cancelling
    ''' activation of the label. Previous_Response redirects to the next row's Response, except on
    ''' the last row, which uses its own row.
    ''' </summary>
    Private Sub grid_BeforeCellActivate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CancelableCellEventArgs) Handles gridHeader.BeforeCellActivate, gridAssessment.BeforeCellActivate, gridLabelCheck.BeforeCellActivate, gridShelfLife.BeforeCellActivate, gridFooter.BeforeCellActivate
        Select Case e.Cell.Column.Key
            Case "SortNumber", "Question", "HeaderText", "Previous_Response", "FooterText"
                Dim ResponseGrid As UltraGrid = DirectCast(sender, UltraGrid)
                Dim ResponseCell As UltraGridCell = e.Cell.Row.Cells("Response")
                If e.Cell.Column.Key = "Previous_Response" Then
                    If e.Cell.Row.Index < ResponseGrid.Rows.Count - 1 Then
                        ResponseCell = ResponseGrid.Rows(e.Cell.Row.Index + 1).Cells("Response")
                    End If
                End If
                ' When the Response cell cannot be edited, activation proceeds normally on the
                ' clicked cell.
                If ResponseCell.CanEnterEditMode Then
                    e.Cancel = True
                    ResponseGrid.ActiveCell = ResponseCell
                    ResponseGrid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.EnterEditMode)
                    Exit Sub 'no use showing popups when we are entering stuff in the Response Cell
                End If

            ' Each activation builds a new dropdown of stored comments for the question. When the
            ' query returns no items the combo is disposed and the cell keeps its current editor.
            Case "QuestionComment"

                Dim cmd As SqlCommand = _response.GetQuestionCommentsCommand(NullToZero(e.Cell.Row.Cells("AssessmentQuestionID").Value))
                Dim QuestionCommentCombo As UltraComboEditor = CreateUltraComboEditor()
                SystemGlobals.FillUltraComboCmd(QuestionCommentCombo, cmd)
                If QuestionCommentCombo.Items.Count > 0 Then
                    Dim btn As New Infragistics.Win.UltraWinEditors.EditorButton
                    btn.Appearance.ThemedElementAlpha = Infragistics.Win.Alpha.Transparent
                    btn.Appearance.BackColor = _lanvalorGreen
                    btn.Appearance.Image = SystemGlobals.myImages.LoadImage("inline_comments")
                    btn.ButtonStyle = Infragistics.Win.UIElementButtonStyle.Flat
                    btn.Key = "CommentsPopup"
                    QuestionCommentCombo.ButtonsRight.Add(btn)
                    ' The button's key "CommentsPopup" is dispatched by
                    ' ComboButtonAction_Assessment to the text dialog for QuestionComment.
                    AddHandler QuestionCommentCombo.EditorButtonClick, AddressOf ComboButtonAction_Assessment
                    SetEditorComponent(e.Cell, QuestionCommentCombo)
                    e.Cell.Style = ColumnStyle.DropDown
                Else
                    QuestionCommentCombo.Dispose()
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Previous-result rows take their background colour from the actual flag, and Pass or Fail
    ''' rows also get white text. Rows with a null flag keep the default appearance.
    ''' </summary>
    Private Sub gridPrevious_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles gridPrevious.InitializeRow
        Try
            With e.Row
                If IsNull(.Cells("Actual_QAFlagID").Value) = False Then
                    .Appearance.BackColor = SystemGlobals.QAFlagColour(.Cells("Actual_QAFlagID").Value)
                    Select Case .Cells("Actual_QAFlagID").Value
                        Case SystemGlobals.eQAFlag.Pass, SystemGlobals.eQAFlag.Fail
                            .Appearance.ForeColor = Color.White
                    End Select
                End If

            End With
        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment gridPrevious_InitializeRow")
        End Try
    End Sub

    ''' <summary>
    ''' Routes header editor buttons by key to the popup, full-list or profile views; unknown keys
    ''' are ignored.
    ''' </summary>
    Private Sub ComboButtonAction_Header(sender As Object, e As EditorButtonEventArgs)
        Select Case e.Button.Key
            Case "ComboPopup"
                ShowComboPopup(gridHeader)
            Case "SupplierProfile"
                ShowSupplierProfile()
            Case "ComboFullList"
                ShowComboFullList(gridHeader)
            Case "ProductProfile"
                ShowProductProfile()
        End Select

    End Sub

    ''' <summary>
    ''' Routes assessment editor buttons by key. ComboPopup targets the grid of the selected tab,
    ''' CommentsPopup edits QuestionComment on gridAssessment, and QuestionComment edits the
    ''' suffixed comments column on the multi-check grid.
    ''' </summary>
    Private Sub ComboButtonAction_Assessment(sender As Object, e As EditorButtonEventArgs)
        Select Case e.Button.Key
            Case "ComboPopup"
                'sender could be gridAssessmentRow.Cells("Response").EditorComponent
                If tbcAssessment.SelectedTab.Name = tabMultiCheck.Name Then
                    ShowComboPopup(gridMultiCheck)
                Else
                    ShowComboPopup(gridAssessment)
                End If
            Case "Samples"
                ShowAssessmentNumberPad(sender, e)

            Case "CommentsPopup"
                ShowTextDialog(gridAssessment, "QuestionComment")
            Case "QuestionComment"
                ShowTextDialog(gridMultiCheck, "Comments_" & _currentCheckSuffix)

            ' The full list is always opened for the multi-check grid, whichever tab is selected.
            Case "ComboFullList"

                ShowComboFullList(gridMultiCheck)
        End Select
    End Sub
End Class
