' Builds the label-check grid and handles the toolbar buttons that open the corrective-action and
' attachment dialogs. For a corrective action, the supplier and location are read from the header
' grid's data source. The source is then chosen: the active question when the current tab's grid
' has an active cell, otherwise the whole assessment when either assessment combo has a value.
' FillLabelCheckGrid gives each row's Response cell an editor matched to its DataTypeID and
' registers response and score formulas. It then computes header-dependent formulas and runs the
' label-check constraint check. The text and number-pad editor buttons call back into
' ShowLabelCheckTextDialog and ShowLabelCheckNumberPad.
Imports Lanvalor.QC.Common
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports DataType = Lanvalor.QC.Common.Enumerators.DataType

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills a corrective-action dialog from the form's shared tables and the current selection,
    ''' then shows it modally; if nothing is selected it exits without showing the dialog.
    ''' </summary>
    Private Sub tbtnLogCorrectiveAction_Click(sender As Object, e As EventArgs) Handles tbtnLogCorrectiveAction.Click
        ' Starts as Nothing so the Finally block can test it even when the constructor throws.
        Dim objCorrectiveActionForm As frmLogCorrectiveAction = Nothing
        Try
            objCorrectiveActionForm = New frmLogCorrectiveAction

            ' The dialog receives the form-level corrective-action table and attachment table
            ' directly.
            objCorrectiveActionForm.CorrectiveActionDataTable = _assessmentCas
            objCorrectiveActionForm.CorrectiveActionAttachments = _correctiveActionAttachments

            ' Location comes from the first header row whose DataLookupID is 4; with no such row
            ' CALocation is left at its default.
            Dim rows As DataRow() = gridHeader.DataSource.select("DataLookupID = 4")

            If rows.Length > 0 Then

                Dim dr As DataRow = rows(0)

                objCorrectiveActionForm.CALocation = CInt(NullToZero(dr("Response")))

            End If

            ' Every header row with DataLookupID 1 overwrites SupplierID, so if several match, the
            ' last one in row order wins.
            For Each dr As DataRow In gridHeader.DataSource.Rows()
                If NullToZero(dr("DataLookupID")) = 1.0F Then
                    objCorrectiveActionForm.SupplierID = CInt(NullToZero(dr("Response")))
                End If
            Next

            ' A question-level action needs the visible tab's grid to hold an active cell; the
            ' operators are non-short-circuit And/Or, so every operand is evaluated.
            If (tbcAssessment.SelectedTab Is tabAssessment And gridAssessment.ActiveCell IsNot Nothing) _
            Or (tbcAssessment.SelectedTab Is tabMultiCheck And gridMultiCheck.ActiveCell IsNot Nothing) Then

                objCorrectiveActionForm.CASource = eCorrectiveActionSource.AssessmentQuestion
                Dim objGrid As UltraGrid

                ' The grid whose active row is read is picked by assessment format, not by the
                ' selected tab.
                Select Case _response.GetAssessmentFormat
                    Case eAssessmentFormat.LabelCheck
                        objGrid = gridLabelCheck
                    Case eAssessmentFormat.Shelflife
                        objGrid = gridShelfLife
                    Case eAssessmentFormat.MultiCheck,
                        eAssessmentFormat.EndMatch,
                        eAssessmentFormat.MeasuredSeal
                        objGrid = gridMultiCheck

                    Case Else
                        objGrid = gridAssessment

                End Select

                ' Each format keys the action to a different column: MultiCheck, EndMatch and
                ' MeasuredSeal use AssessmentSourceID; the others use ResponseQuestionID and also
                ' pass AssessmentQuestionID.
                Select Case _response.GetAssessmentFormat
                    Case eAssessmentFormat.MultiCheck,
                            eAssessmentFormat.EndMatch,
                            eAssessmentFormat.MeasuredSeal
                        'allow only one (but it seems hard to choose) -- defaults to first one selected.
                        objCorrectiveActionForm.CASourceObjectID = CInt(NullToZero(objGrid.ActiveCell.Row.Cells("AssessmentSourceID").Value))
                        objCorrectiveActionForm.txtTitle.Text = cboAssessment.Text
                        ' InStr is 1-based and Substring is 0-based, so InStr+6 is the index just
                        ' past the seven-character closing tag. Example: with "</font>" at index
                        ' 10, InStr gives 11, the cut starts at 17, and Len minus 17 characters
                        ' keeps the rest of the text.
                        If InStr(objGrid.ActiveCell.Row.Cells("AttributeText").Text, "</font>") > 0 Then
                            ' The start and length are measured on the same AttributeText text
                            ' that they are cut from.
                            objCorrectiveActionForm.txtSubTitle.Text =
                                (objGrid.ActiveCell.Row.Cells("AttributeText").Text.Substring(
                                 InStr(objGrid.ActiveCell.Row.Cells("AttributeText").Text, "</font>") + 6,
                                 Len(objGrid.ActiveCell.Row.Cells("AttributeText").Text) - (InStr(
                                 objGrid.ActiveCell.Row.Cells("AttributeText").Text, "</font>") + 6)))
                        Else
                            ' With no closing font tag, the whole attribute text becomes the
                            ' subtitle.
                            objCorrectiveActionForm.txtSubTitle.Text = objGrid.ActiveCell.Row.Cells("AttributeText").Text 'okay with option for leading zeros to be displayed
                        End If
                    Case eAssessmentFormat.ShortForm,
                        eAssessmentFormat.Traditional
                        ' ShortForm and Traditional take their title from cboAssessmentTop; other
                        ' formats use cboAssessment.
                        objCorrectiveActionForm.CASourceObjectID = CInt(NullToZero(objGrid.ActiveCell.Row.Cells("ResponseQuestionID").Value))
                        objCorrectiveActionForm.AssessmentQuestionID = CInt(objGrid.ActiveCell.Row.Cells("AssessmentQuestionID").Value)
                        objCorrectiveActionForm.txtTitle.Text = cboAssessmentTop.Text
                        ' The test looks for an opening "<font", while the cut position is taken
                        ' from the closing "</font>", using the same index arithmetic as the
                        ' attribute branch.
                        If InStr(objGrid.ActiveCell.Row.Cells("Question").Value, "<font") > 0 Then
                            objCorrectiveActionForm.txtSubTitle.Text = objGrid.ActiveCell.Row.Cells("Question").Value.SubString(
                                     InStr(CStr(objGrid.ActiveCell.Row.Cells("Question").Value), "</font>") + 6,
                                     Len(objGrid.ActiveCell.Row.Cells("Question").Value.ToString) - (InStr(
                                     CStr(objGrid.ActiveCell.Row.Cells("Question").Value), "</font>") + 6))
                        Else
                            objCorrectiveActionForm.txtSubTitle.Text = objGrid.ActiveCell.Row.Cells("Question").Value
                        End If

                    ' Formats not named above use the same question columns as ShortForm, but the
                    ' title comes from cboAssessment.
                    Case Else
                        objCorrectiveActionForm.CASourceObjectID = CInt(NullToZero(objGrid.ActiveCell.Row.Cells("ResponseQuestionID").Value))
                        objCorrectiveActionForm.AssessmentQuestionID = CInt(objGrid.ActiveCell.Row.Cells("AssessmentQuestionID").Value)
                        objCorrectiveActionForm.txtTitle.Text = cboAssessment.Text
                        If InStr(objGrid.ActiveCell.Row.Cells("Question").Value, "<font") > 0 Then
                            objCorrectiveActionForm.txtSubTitle.Text = objGrid.ActiveCell.Row.Cells("Question").Value.SubString(
                                     InStr(CStr(objGrid.ActiveCell.Row.Cells("Question").Value), "</font>") + 6,
                                     Len(objGrid.ActiveCell.Row.Cells("Question").Value.ToString) - (InStr(
                                     CStr(objGrid.ActiveCell.Row.Cells("Question").Value), "</font>") + 6))
                        Else
                            objCorrectiveActionForm.txtSubTitle.Text = objGrid.ActiveCell.Row.Cells("Question").Value
                        End If
                End Select

            ElseIf cboAssessment.Value > 0 _
            Or cboAssessmentTop.Value > 0 Then

                ' Assessment-level action: the response itself is the source object, so no
                ' question ID is set.
                objCorrectiveActionForm.CASource = eCorrectiveActionSource.Assessment
                objCorrectiveActionForm.CASourceObjectID = _response.ResponseID
                ' The title combo is chosen by format, as in the question branch.
                Dim objFormat = _response.GetAssessmentFormat
                Select Case objFormat
                    Case eAssessmentFormat.ShortForm, eAssessmentFormat.Traditional
                        objCorrectiveActionForm.txtTitle.Text = cboAssessmentTop.Text
                    Case Else
                        objCorrectiveActionForm.txtTitle.Text = cboAssessment.Text
                End Select
            Else
                ' With neither an active cell nor a selected assessment there is nothing to log;
                ' Exit Sub still runs the Finally block.
                objCorrectiveActionForm.Dispose()
                Exit Sub
            End If

            ' Shown modally over the application's MDI form, so the code below runs only after the
            ' dialog closes.
            objCorrectiveActionForm.ShowDialog(SystemGlobals.myForms.AppMDIForm)
            objCorrectiveActionForm.Dispose()

        Catch ex As Exception
            ' Errors are logged and swallowed so the toolbar click never propagates an exception;
            ' the Finally block still disposes the dialog.
            ErrLog.WriteToErrLog(ex, "frmAssessment tbtnLogCorrectiveAction_Click", eErrorLevel.Error, "", False, 0)
        Finally
            If objCorrectiveActionForm IsNot Nothing Then objCorrectiveActionForm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Opens the attachments dialog, adopts the table it returns, and recolours the button to show
    ''' whether any attachments exist.
    ''' </summary>
    Private Sub tbtnAttachment_Click(sender As Object, e As EventArgs) Handles tbtnAttachment.Click
        Try
            Dim objAttachmentForm As New frmAttachments

            Select Case _response.GetAssessmentFormat
                ' Only the multi-check style formats tag attachments with a check suffix.
                Case eAssessmentFormat.MultiCheck, eAssessmentFormat.EndMatch, eAssessmentFormat.MeasuredSeal
                    objAttachmentForm.Postfix = _currentCheckSuffix
                    ' The Postfix column is added and back-filled only once. After that, rows
                    ' already in the table are not re-tagged here.
                    If Not _assessmentAttachments.Columns.Contains("Postfix") Then
                        _assessmentAttachments.Columns.Add("Postfix")
                        For Each dr As DataRow In _assessmentAttachments.Rows
                            For Each item In _response.ChildChecks
                                ' An attachment gets the ChildChecks key whose value equals its
                                ' SourceObjectID; rows with no match keep an empty Postfix.
                                If NullToZero(item.Value) = dr.Item("SourceObjectID") Then
                                    dr.Item("PostFix") = item.Key
                                End If
                            Next
                        Next
                    End If
            End Select

            objAttachmentForm.AttachmentDataTable = _assessmentAttachments

            objAttachmentForm.ShowDialog(SystemGlobals.myForms.AppMDIForm)

            ' After the dialog closes, the form keeps whatever table the dialog exposes.
            _assessmentAttachments = objAttachmentForm.AttachmentDataTable

            objAttachmentForm.Dispose()

            ' Red marks that at least one attachment row exists; an empty table resets the button
            ' to black.
            If _assessmentAttachments.Rows.Count > 0 Then
                tbtnAttachment.ForeColor = Color.Red
            Else
                tbtnAttachment.ForeColor = Color.Black
            End If

        Catch ex As Exception
            ErrLog.WriteToErrLog(ex, "frmAssessment tbtnAttachment_Click", eErrorLevel.Error, "", False, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Loads label-check questions into gridLabelCheck and sets up a per-row Response editor from
    ''' DataTypeID. It records formula references, colours rows by recommended QA flag, computes
    ''' header formulas and checks constraints.
    ''' </summary>
    Private Sub FillLabelCheckGrid()

        Try
            'load formula references
            _dtFormulaReference = BuildFormulaReferenceDataTable()
            ' BuildFormulaReferenceDataTable runs just before this, so AddFormulaReference calls
            ' in the row loop write to a fresh table.
            Dim dt As DataTable = _response.GetAssessmentQuestions_LabelCheck
            FillGridFromTable(gridLabelCheck, dt)
            With gridLabelCheck.DisplayLayout.Bands(0)
                ' Filters left over from an earlier fill are cleared so every question row stays
                ' visible.
                .ColumnFilters.ClearAllFilters()

                ' Hidden columns stay in the band because the row loop below still reads
                ' DataTypeID, the lookup IDs, ResponseRequired and both formula columns.
                .Columns("AssessmentQuestionID").Hidden = True
                .Columns("Question").CellActivation = Activation.Disabled
                .Columns("Sys_Question").Hidden = True
                .Columns("DataTypeID").Hidden = True
                .Columns("DataLookupID").Hidden = True
                .Columns("CustomLookupID").Hidden = True
                .Columns("QuestionLevelID").Hidden = True
                .Columns("GuidanceID").Hidden = True
                .Columns("ShortGuidance").Hidden = True
                .Columns("ResponseRequired").Hidden = True
                .Columns("ResponseQuestionID").Hidden = True
                .Columns("QuestionComment").Hidden = True
                .Columns("ResponseFormula").Hidden = True
                .Columns("ScoreFormula").Hidden = True
                .Columns("DataLookupDataTypeID").Hidden = True

                ' IsCombo is optional in the result set, so it is hidden only when present.
                If .Columns.Exists("IsCombo") Then
                    .Columns("IsCombo").Hidden = True
                End If

                Dim dr As UltraGridRow
                For Each dr In gridLabelCheck.Rows

                    ' The cases below match DataTypeID by numeric value; null becomes 0.
                    Dim dtResponse As DataType = NullToZero(dr.Cells("DataTypeID").Value)
                    Select Case dtResponse
                        ' Type 0 rows show a response but cannot be edited.
                        Case 0
                            dr.Cells("Response").Activation = Activation.NoEdit
                        ' Yes is stored as 1 and No as 0; the DropDownList cell style limits input
                        ' to those two items.
                        Case 2 'Radio
                            Dim objRadioCombo As UltraComboEditor = CreateUltraComboEditor()
                            objRadioCombo.Items.Add(1, myResources.LookupResource("CAP_Yes"))
                            objRadioCombo.Items.Add(0, myResources.LookupResource("CAP_No"))
                            objRadioCombo.DropDownStyle = DropDownStyle.DropDown
                            SetEditorComponent(dr.Cells("Response"), objRadioCombo)
                            dr.Cells("Response").Style = ColumnStyle.DropDownList
                        Case 3 'Date
                            dr.Cells("Response").Style = ColumnStyle.Date
                        Case 5 'Time
                            dr.Cells("Response").Style = ColumnStyle.TimeWithSpin
                        Case 4 'Date Time
                            dr.Cells("Response").Style = ColumnStyle.DateTime
                        Case 6 'text
                            ' Free text is capped at 255 characters; the "+" button opens the
                            ' larger text dialog for the Response column.
                            Dim objEditor As New EditorWithText
                            objEditor.TextBox.MaxLength = 255

                            Dim objButton As EditorButton = New EditorButton
                            objButton.Text = "+"
                            objButton.ButtonStyle = UIElementButtonStyle.Button3D
                            objButton.Appearance = _buttonAppearance
                            AddHandler objButton.Click, AddressOf ShowLabelCheckTextDialog

                            objEditor.ButtonsRight.Add(objButton)

                            dr.Cells("Response").Editor = objEditor
                        ' Integer and decimal types share one editor type; the integer mask allows
                        ' a sign and up to five digits, and decimals use a two-place format.
                        Case 7, 8 'numeric int, numeric deciaml
                            Dim objNumeric As New UltraNumericEditor

                            objNumeric.MaskDisplayMode = UltraWinMaskedEdit.MaskMode.IncludeLiterals
                            If dr.Cells("DataTypeID").Value = DataType.NumericInt Then
                                objNumeric.NumericType = NumericType.Integer
                                objNumeric.MaskInput = "-nnnnn"
                            Else
                                objNumeric.NumericType = NumericType.Double
                                objNumeric.MaskInput = SystemGlobals.NumberDecimalFormat(2)
                            End If

                            ' The number-pad, "+" and "-" buttons differ only by Key; all three
                            ' raise EditorButtonClick, which is wired to ShowLabelCheckNumberPad.
                            Dim objNumericButton As New EditorButton
                            With objNumericButton
                                .Key = "NumberPad"
                                .Appearance.ThemedElementAlpha = Alpha.Transparent
                                .Appearance.BackColor = _lanvalorGreen
                                .Appearance.Image = myImages.LoadImage("inline_numberpad")
                                .ButtonStyle = UIElementButtonStyle.Button3D
                                objNumeric.ButtonsRight.Add(objNumericButton)
                            End With

                            Dim objNumericUpButton As EditorButton = New EditorButton
                            objNumericUpButton.Text = "+"
                            objNumericUpButton.Key = "NumericUp"
                            objNumericUpButton.ButtonStyle = UIElementButtonStyle.Button3D
                            objNumericUpButton.Appearance = _buttonAppearance
                            objNumericUpButton.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                            objNumeric.ButtonsRight.Add(objNumericUpButton)

                            Dim objNumericDownButton As EditorButton = New EditorButton
                            objNumericDownButton.Text = "-"
                            objNumericDownButton.Key = "NumericDown"
                            objNumericDownButton.ButtonStyle = UIElementButtonStyle.Button3D
                            objNumericDownButton.Appearance = _buttonAppearance
                            objNumericDownButton.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                            objNumeric.ButtonsRight.Add(objNumericDownButton)

                            AddHandler objNumeric.EditorButtonClick, AddressOf ShowLabelCheckNumberPad
                            SetEditorComponent(dr.Cells("Response"), objNumeric)
                        Case 9, 10 'single look-up (or custom look-up)
                            ' The initial value is overwritten below: plain lookups use
                            ' DataLookupID, and custom lookups use CustomLookupID.
                            Dim intLookupTypeID As Integer = CInt(NullToZero(dr.Cells("DataLookupID").Value))
                            If dr.Cells("DataTypeID").Value = DataType.LookUp Then
                                intLookupTypeID = NullToZero(dr.Cells("DataLookupID").Value)
                            Else
                                intLookupTypeID = NullToZero(dr.Cells("CustomLookupID").Value)
                            End If
                            ' With a lookup ID of 0 no editor is attached, and the cell keeps the
                            ' column's default editing.
                            If intLookupTypeID > 0 Then
                                Dim dblLookupDataTypeID As Double = NullToZero(dr.Cells("DataLookupDataTypeID").Value)
                                ' Lookups whose own data type is a date or time get a date or
                                ' date-time cell style instead of a combo.
                                If dblLookupDataTypeID = DataType.Date Then
                                    dr.Cells("Response").Style = ColumnStyle.Date
                                ElseIf dblLookupDataTypeID = DataType.Time Then
                                    dr.Cells("Response").Style = ColumnStyle.DateTime
                                Else
                                    Dim objCombo As UltraComboEditor = CreateUltraComboEditor
                                    ' Combo items come from running the lookup command for this
                                    ' data type and lookup ID; DropDownValidate rejects text that
                                    ' matches no item.
                                    Dim objCommand As SqlClient.SqlCommand = _lookup.GetLookupCommand(CInt(dr.Cells("DataTypeID").Value), intLookupTypeID)
                                    FillUltraComboCmd(objCombo, ResultOfCommandDT(objCommand), "", Nothing, Nothing)
                                    SetEditorComponent(dr.Cells("Response"), objCombo)
                                    dr.Cells("Response").Style = ColumnStyle.DropDownValidate
                                End If
                            End If
                        ' Unknown types get a 50-character text editor with a number-pad button
                        ' wired to the same handler.
                        Case Else 'should not happen
                            Dim objEditor As New EditorWithText
                            objEditor.TextBox.MaxLength = 50
                            dr.Cells("Response").Editor = objEditor

                            Dim objNumericButton As New EditorButton
                            With objNumericButton
                                .Key = "NumberPad"
                                .Appearance.ThemedElementAlpha = Alpha.Transparent
                                .Appearance.BackColor = _lanvalorGreen
                                .Appearance.Image = myImages.LoadImage("inline_numberpad")
                                .ButtonStyle = UIElementButtonStyle.Button3D
                            End With

                            AddHandler objEditor.EditorButtonClick, AddressOf ShowLabelCheckNumberPad

                            objEditor.ButtonsRight.Add(objNumericButton)

                    End Select


                    ' Required questions get a coloured asterisk added to their text;
                    ' FormattedText lets the grid render the markup in the value.
                    If dr.Cells("ResponseRequired").Value = True Then
                        dr.Cells("Question").Value = AddColouredAsterisk(dr.Cells("Question").Value)
                        dr.Cells("Question").Style = ColumnStyle.FormattedText
                    End If

                    ' Rows with a response formula are computed, so the cell is disabled and
                    ' greyed. The formula is registered under the row index and the Response
                    ' column.
                    If Not (IsNull((dr.Cells("ResponseFormula").Value))) Then
                        dr.Cells("Response").Activation = Activation.Disabled
                        dr.Appearance.BackColor = _lanvalorGrey
                        AddFormulaReference(dr.Index, "Response", CStr(dr.Cells("ResponseFormula").Value))
                    End If

                    ' Score formulas are registered without changing the row's editability or
                    ' colour.
                    If Not (IsNull(dr.Cells("ScoreFormula").Value)) Then
                        AddFormulaReference(dr.Index, "Score", CStr(dr.Cells("ScoreFormula").Value))
                    End If

                Next

                ' Multi-line questions plus AutoFree sizing let rows grow to fit long question
                ' text.
                .Columns("Question").CellMultiLine = DefaultableBoolean.True
                gridLabelCheck.DisplayLayout.Override.RowSizing = RowSizing.AutoFree

                .Columns("Response").AutoSizeEdit = DefaultableBoolean.True
                .Columns("Response").AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand
                ' Response is kept at least two-thirds of the header grid's width, whatever its
                ' auto-size gives.
                .Columns("Response").MinWidth = gridHeader.Width / 1.5

                .Columns("ResponseText").Hidden = True
                .Columns("Score").Hidden = True
                .Columns("Recommended_QAFlagID").Hidden = True

                ' Flag colouring runs in a second pass after every editor has been assigned; rows
                ' with no recommended flag keep their colours.
                For Each dr In gridLabelCheck.Rows
                    If Not (IsNull(dr.Cells("Recommended_QAFlagID").Value)) Then
                        dr.Cells("Response").Appearance.BackColor = QAFlagColour(dr.Cells("Recommended_QAFlagID").Value)
                        dr.Cells("Response").Appearance.ForeColor = Color.White
                    End If
                Next

            End With

            ' Constraints and samples are loaded before formulas are calculated.
            _assessmentConstraints = _response.GetAssessmentConstraints
            _questionConstraints = _response.GetAssessmentQuestionConstraints
            _assessmentSamples = _response.GetResponseQuestionSamples

            'calculate formulas where indicated (ie with Header questions
            For Each dr As UltraGridRow In gridLabelCheck.Rows
                ' Only formulas whose text mentions "Header" are evaluated now; rows whose formula
                ' text lacks that word keep their loaded response.
                If dr.Cells("ResponseFormula").Value.ToString.Contains("Header") Then
                    dr.Cells("Response").Value = CalculateFormula(dr.Cells("ResponseFormula").Value)
                End If
            Next

            'Constraint check
            _assessmentConstraints = _response.GetAssessmentConstraints
            ' Constraints are fetched again immediately before the check, so it uses the current
            ' tables.
            _questionConstraints = _response.GetAssessmentQuestionConstraints

            ' Runs after header formulas have filled their cells, so the check sees the computed
            ' values.
            CheckLabelCheckConstraints()

        Catch ex As Exception
            ' Any failure while building the grid is logged and swallowed, which can leave the
            ' grid partly configured.
            ErrLog.WriteToErrLog(ex, "frmAssessment FillLabelCheckGrid", eErrorLevel.Error, "", False, 0)
        End Try


    End Sub

    ''' <summary>
    ''' Handler for the "+" button on label-check text editors; opens the text dialog for the
    ''' Response column of gridLabelCheck.
    ''' </summary>
    Private Sub ShowLabelCheckTextDialog(sender As Object, e As EditorButtonEventArgs)
        ShowTextDialog(gridLabelCheck, "Response")
    End Sub

    ''' <summary>
    ''' Shared handler for every number-pad, "+" and "-" editor button in the label-check grid; it
    ''' opens the number pad for gridLabelCheck.
    ''' </summary>
    Private Sub ShowLabelCheckNumberPad(sender As Object, e As EditorButtonEventArgs)
        ShowNumberPad(gridLabelCheck)
    End Sub
End Class
