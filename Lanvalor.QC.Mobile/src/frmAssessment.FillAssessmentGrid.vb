' Builds the assessment question grid for every format except label, shelf-life and waybill
' checks, which branch to their own fill routines. Questions from _response fill gridAssessment,
' and the bookkeeping columns are hidden. Each row's Response cell then gets an editor chosen by
' its DataTypeID, and formula rows are registered through AddFormulaReference. After the row pass
' it colours flagged responses and builds or clears the question tree according to waterfall
' display mode. It then loads constraints and samples, evaluates formulas that mention "Header",
' and for repeat checks runs the constraint check and restores the overall comment.
Option Strict Off
Option Explicit On

Imports Lanvalor.QC.Common.SystemGlobals
Imports Lanvalor.QC.Common
Imports Infragistics.Win.UltraWinSpellChecker
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinCalcManager
Imports System.ComponentModel
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Enumerators = Lanvalor.QC.Common.Enumerators

Partial Public Class frmAssessment
    Inherits Form

#Region "Declarations"

    'indicates if this is a repeated check

#End Region


#Region "Subs"

    ''' <summary>
    ''' Reads _assessmentFormat, _response and _repeatCheck, so these must be set before it is
    ''' called; the grid contents and the per-row editors are rebuilt from scratch on each call.
    ''' </summary>
    Private Sub FillAssessmentGrid()

        ' The three special formats return early, so none of the grid, formula, constraint, sample
        ' or tab-text steps below run for them; every other format, through Case Else, falls
        ' through to the generic build.
        Select Case _assessmentFormat
            Case eAssessmentFormat.LabelCheck
                'treated exactly the same layout-wise
                FillLabelCheckGrid()
                Exit Sub
            Case eAssessmentFormat.ShelfLifeCheck
                'the combo, so no grid
                FillShelfLifeCombo()
                Exit Sub
            Case eAssessmentFormat.WaybillCheck, eAssessmentFormat.GrowerWaybillCheck, eAssessmentFormat.UniversalWaybillCheck
                ' All three waybill variants share one multi-check layout.
                FillMultiCheckGrid(True)
                Exit Sub
            Case Else
        End Select


        Try
            Dim dtQs As DataTable
            Dim waterfall As Boolean

            ' The formula reference table is rebuilt here, ahead of the row loop that calls
            ' AddFormulaReference for each formula row.
            RefreshQuantities()
            _dtFormulaReference = BuildFormulaReferenceDataTable()

            dtQs = _response.GetAssessmentQuestions(_repeatCheck)
            ' Computed once and reused for SortNumber visibility, the tree view and the splitter
            ' panel, so all three agree on the display mode.
            waterfall = (_response.GetAssessment_DisplayMode = WinGridSettings.eDisplayMode.Waterfall)
            ' The settings below index columns by name, so the question table must supply each
            ' unguarded column; the Exists checks cover columns the table may lack.
            WinGridSettings.FillGridFromTable(gridAssessment, dtQs)

            With gridAssessment.DisplayLayout.Bands(0)
                .ColumnFilters.ClearAllFilters()
                ' Fixed headers let SortNumber and Question stay pinned while the user scrolls the
                ' response columns sideways.
                gridAssessment.DisplayLayout.UseFixedHeaders = True
                .Columns("DataSource").Hidden = True
                .Columns("AssessmentQuestionID").Hidden = True
                'only make the sort column visible for a waterfall check in waterfall mode
                .Columns("SortNumber").CellActivation = Activation.NoEdit
                ' SortNumber is shown only when both the format is WaterfallCheck and the display
                ' mode is Waterfall; a WaterfallCheck shown in Training mode keeps it hidden.
                If _assessmentFormat = eAssessmentFormat.WaterfallCheck Then
                    .Columns("SortNumber").Hidden = Not waterfall
                Else
                    .Columns("SortNumber").Hidden = True
                End If
                .Columns("SortNumber").Header.Fixed = True
                .Columns("Question").CellActivation = Activation.NoEdit
                .Columns("Question").Header.Fixed = True
                .Override.FixedHeaderIndicator = FixedHeaderIndicator.Button
                ' Question is capped at 40% of the header width (divide by 2.5); with a 1000 px
                ' header that is 400 px, and Response's minimum width below uses the same figure.
                .Columns("Question").MaxWidth = gridHeader.Width / 2.5
                .Columns("ParentQuestionID").Hidden = True
                .Columns("QuestionLevel").Hidden = True
                .Columns("DataTypeID").Hidden = True
                .Columns("DataLookupID").Hidden = True
                .Columns("CustomLookupID").Hidden = True
                .Columns("QuestionLevelID").Hidden = True
                .Columns("GuidanceID").Hidden = True
                .Columns("ShortGuidance").Hidden = True
                .Columns("HasSamples").Hidden = True
                .Columns("ResponseRequired").Hidden = True
                .Columns("ScoreCalculationID").Hidden = True
                .Columns("ResponseQuestionID").Hidden = True
                .Columns("Hide").Hidden = True
                .Columns("Sys_Question").Hidden = True
                .Columns("ResponseFormula").Hidden = True
                .Columns("ScoreFormula").Hidden = True
                .Columns("Sample_DataTypeID").Hidden = True
                .Columns("DataLookupDataTypeID").Hidden = True
                .Columns("CopyRepeatCheck").Hidden = True
                If .Columns.Exists("InstrumentID") Then .Columns("InstrumentID").Hidden = True
                If .Columns.Exists("SampleSummaryID") Then .Columns("SampleSummaryID").Hidden = True
                If .Columns.Exists("LookupAssessmentQuestionID") Then .Columns("LookupAssessmentQuestionID").Hidden = True
                If .Columns.Exists("LookupSampleSet") Then .Columns("LookupSampleSet").Hidden = True
                If .Columns.Exists("Acceptable_Numeric_Min") Then .Columns("Acceptable_Numeric_Min").Hidden = True
                If .Columns.Exists("Acceptable_Numeric_Max") Then .Columns("Acceptable_Numeric_Max").Hidden = True
                If .Columns.Exists("IsCombo") Then .Columns("IsCombo").Hidden = True

                .Columns("OverallComment").Hidden = True
                .Columns("DisplayWarning").Hidden = True

                Dim iSampleQuestionID As Single
                Dim dg As Infragistics.Win.UltraWinGrid.UltraGridRow

                ' One pass per row chooses the Response editor from DataTypeID, then applies the
                ' required marker, hiding and formula registration that apply to every data type.
                For Each dg In gridAssessment.Rows
                    'this holds the top row (with colspan)
                    iSampleQuestionID = NullToZero(dg.Cells("DataTypeID").Value)
                    If iSampleQuestionID = 0 Then
                        'top element of sample set - can't be edited directly, so set to grey and no editing
                        dg.Cells("Response").Activation = Activation.Disabled
                        dg.Appearance.ForeColor = Color.WhiteSmoke
                        ' Header rows for the first level get the darker background and deeper
                        ' levels the lighter one, so nesting is visible.
                        If NullToZero(dg.Cells("QuestionLevel").Value) < 2 Then
                            dg.Appearance.BackColor = SystemColors.ControlDarkDark
                        Else
                            dg.Appearance.BackColor = SystemColors.ControlDark

                        End If
                        'check for a grid-level question that has it's own sample set - take that question out of the sample set and make it editable
                        If Not IsNull(dg.Cells("Question").Value) AndAlso (InStr(dg.Cells("Question").Value, "*") <> 0) Then
                            'if we've got a question at a higher level (QuestionLevel > 1) that has it's own sample set, strip out the *
                            dg.Cells("Question").Value = Replace(dg.Cells("Question").Value, "*", ":")
                        End If
                    ElseIf iSampleQuestionID = Enumerators.DataType.ValueList Then
                        'a valuelist - add the items you want to the combobox
                        Dim cboList As UltraComboEditor = CreateUltraComboEditor()

                        ' The stored Response is the numeric value, 1 for yes and 0 for no, while
                        ' the captions come from the resource lookup.
                        cboList.Items.Add(1, myResources.LookupResource("CAP_Yes"))
                        cboList.Items.Add(0, myResources.LookupResource("CAP_No"))

                        cboList.DropDownStyle = DropDownStyle.DropDown

                        'see if we need to have buttons
                        If dg.Cells("HasSamples").Value = True Then
                            'samples button
                            Dim cmdSamples As EditorButton = New EditorButton()

                            ' Only rows flagged HasSamples get the "S" button next to the combo.
                            cmdSamples.Text = "S"
                            cmdSamples.Key = "Samples"
                            cmdSamples.Appearance.ThemedElementAlpha = Alpha.Transparent
                            cmdSamples.Appearance.BackColor = _lanvalorGreen
                            cmdSamples.ButtonStyle = UIElementButtonStyle.Office2003Button
                            cmdSamples.Appearance = _buttonAppearance

                            cboList.ButtonsRight.Add(cmdSamples)
                        End If
                        ' Attached to the whole editor, so a click on any right-side button of
                        ' this combo goes to ShowAssessmentNumberPad.
                        AddHandler cboList.EditorButtonClick, AddressOf ShowAssessmentNumberPad

                        ' Each ValueList row receives its own combo instance, so buttons added for
                        ' one row never appear on another.
                        SetEditorComponent(dg.Cells("Response"), cboList)
                        dg.Cells("Response").Style = ColumnStyle.DropDownList

                    ElseIf iSampleQuestionID = Enumerators.DataType.Date Then
                        ' Date, DateTime and Time rows use the grid's built-in cell styles and get
                        ' no custom editor or buttons.
                        dg.Cells("Response").Style = ColumnStyle.Date
                    ElseIf iSampleQuestionID = Enumerators.DataType.DateTime Then
                        dg.Cells("Response").Style = ColumnStyle.DateTime
                    ElseIf iSampleQuestionID = Enumerators.DataType.Time Then
                        dg.Cells("Response").Style = ColumnStyle.TimeWithSpin
                    ElseIf iSampleQuestionID = Enumerators.DataType.String Then

                        ' Free text is limited to 255 characters; the "+" button's own Click
                        ' event, not the editor's button event, opens ShowAssessmentTextDialog.
                        Dim editor As New EditorWithText()
                        editor.TextBox.MaxLength = 255
                        Dim button As New EditorButton()
                        button.Text = "+"
                        button.Key = "QuestionComment"
                        button.Appearance = _buttonAppearance
                        button.ButtonStyle = UIElementButtonStyle.Office2003Button
                        editor.ButtonsRight.Add(button)
                        AddHandler button.Click, AddressOf ShowAssessmentTextDialog
                        dg.Cells("Response").Editor = editor
                    ElseIf iSampleQuestionID = Enumerators.DataType.LookupInteger OrElse iSampleQuestionID = Enumerators.DataType.LookupString Then
                        'numeric fields
                        Dim editor As New UltraNumericEditor()
                        ' Both lookup numeric types share this editor; DataTypeID is read again to
                        ' choose an integer mask or a two-decimal double mask.
                        editor.MaskDisplayMode = MaskMode.IncludeLiterals
                        If dg.Cells("DataTypeID").Value = Enumerators.DataType.LookupInteger Then
                            editor.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer
                            ' The sign placeholder plus five digit placeholders allow whole
                            ' numbers from -99999 to 99999.
                            editor.MaskInput = "-nnnnn"
                        Else
                            editor.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
                            editor.MaskInput = NumberDecimalFormat(2)
                        End If

                        'number pad
                        Dim button As New EditorButton()
                        ' NumberPad, NumericUp, NumericDown and the optional Samples and
                        ' Instrument buttons all go to ShowAssessmentNumberPad through the single
                        ' EditorButtonClick handler added below.
                        button.Key = "NumberPad"
                        button.Appearance.ThemedElementAlpha = Alpha.Transparent
                        button.Appearance.BackColor = _lanvalorGreen
                        button.Appearance.Image = myImages.LoadImage("inline_numberpad")
                        button.ButtonStyle = UIElementButtonStyle.Office2003Button
                        editor.ButtonsRight.Add(button)

                        Dim buttonIncrement As New EditorButton()
                        buttonIncrement.Text = "+"
                        buttonIncrement.Key = "NumericUp"
                        buttonIncrement.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                        buttonIncrement.ButtonStyle = UIElementButtonStyle.Office2003Button
                        buttonIncrement.Appearance = _buttonAppearance
                        editor.ButtonsRight.Add(buttonIncrement)
                        Dim buttondecrement As New EditorButton()
                        buttondecrement.Text = "-"
                        buttondecrement.Key = "NumericDown"
                        buttondecrement.Appearance.TextHAlign = Infragistics.Win.HAlign.Center
                        buttondecrement.ButtonStyle = UIElementButtonStyle.Office2003Button
                        buttondecrement.Appearance = _buttonAppearance
                        editor.ButtonsRight.Add(buttondecrement)

                        'see if we need to have buttons
                        If dg.Cells("HasSamples").Value = True Then
                            'samples button
                            Dim cmdSamples As New EditorButton()
                            cmdSamples.Text = "S"
                            cmdSamples.Key = "Samples"
                            cmdSamples.ButtonStyle = UIElementButtonStyle.Office2003Button
                            cmdSamples.Appearance = _buttonAppearance
                            editor.ButtonsRight.Add(cmdSamples)
                        End If

                        'see if we need to have buttons
                        If .Columns.Exists("InstrumentID") AndAlso Not IsNull(dg.Cells("InstrumentID").Value) Then
                            Dim cmdInstrument As New EditorButton()
                            cmdInstrument.Text = "R"
                            cmdInstrument.Key = "Instrument"
                            cmdInstrument.ButtonStyle = UIElementButtonStyle.Office2003Button
                            cmdInstrument.Appearance = _buttonAppearance
                            editor.ButtonsRight.Add(cmdInstrument)
                        End If


                        AddHandler editor.EditorButtonClick, AddressOf ShowAssessmentNumberPad

                        ' The editor is attached per cell, so the button set depends on this row's
                        ' HasSamples and InstrumentID values.
                        SetEditorComponent(dg.Cells("Response"), editor)

                    ElseIf iSampleQuestionID = Enumerators.DataType.LookupListInteger OrElse iSampleQuestionID = Enumerators.DataType.LookupListString Then
                        'combo box fields
                        Dim lookupDataID As Integer
                        ' Integer lookup lists take their id from DataLookupID and string lookup
                        ' lists from CustomLookupID; an id that yields 0 leaves the cell with the
                        ' grid's default editor.
                        If dg.Cells("DataTypeID").Value = Enumerators.DataType.LookupListInteger Then
                            lookupDataID = NullToZero(dg.Cells("DataLookupID").Value)
                        Else
                            lookupDataID = NullToZero(dg.Cells("CustomLookupID").Value)
                        End If
                        If lookupDataID > 0 Then
                            'needs a look-up to get the values (on this occasion)
                            Dim lookupDataTypeID As Single
                            lookupDataTypeID = NullToZero(dg.Cells("DataLookupDataTypeID").Value)

                            ' Lookups whose data type is Date or DateTime switch to a date picker
                            ' style instead of running the lookup query.
                            If (lookupDataTypeID = Enumerators.DataType.Date) Then
                                dg.Cells("Response").Style = ColumnStyle.Date
                            ElseIf (lookupDataTypeID = Enumerators.DataType.DateTime) Then
                                dg.Cells("Response").Style = ColumnStyle.DateTime
                            Else
                                Dim dt As UltraComboEditor = CreateUltraComboEditor()
                                Dim cmd As SqlClient.SqlCommand
                                ' The lookup command is built and executed once for each such row,
                                ' so every lookup-list row costs its own database query while the
                                ' grid fills.
                                cmd = _lookup.GetLookupCommand(CInt(dg.Cells("DataTypeID").Value), lookupDataID)
                                FillUltraComboCmd(dt, ResultOfCommandDT(cmd), "", Nothing, Nothing)

                                Dim cmdLookup As New EditorButton()
                                cmdLookup.Appearance.ThemedElementAlpha = Alpha.Transparent
                                cmdLookup.Appearance.BackColor = _lanvalorGreen
                                cmdLookup.Appearance.Image = myImages.LoadImage("inline_lookup")
                                cmdLookup.ButtonStyle = UIElementButtonStyle.Office2003Button
                                cmdLookup.Key = "ComboPopup"
                                cmdLookup.ButtonStyle = UIElementButtonStyle.Office2003Button
                                cmdLookup.Appearance = _buttonAppearance
                                dt.ButtonsRight.Add(cmdLookup)

                                'see if we need to have buttons
                                If dg.Cells("HasSamples").Value = True Then
                                    'samples button
                                    Dim cmdSamples As New EditorButton()
                                    cmdSamples.Text = "S"
                                    cmdSamples.Key = "Samples"
                                    cmdSamples.ButtonStyle = UIElementButtonStyle.Office2003Button
                                    cmdSamples.Appearance = _buttonAppearance
                                    dt.ButtonsRight.Add(cmdSamples)
                                End If
                                ' Clicks on both the ComboPopup and Samples buttons go to
                                ' ComboButtonAction_Assessment rather than the number pad handler.
                                AddHandler dt.EditorButtonClick, AddressOf ComboButtonAction_Assessment

                                SetEditorComponent(dg.Cells("Response"), dt)
                                ' DropDownValidate makes the grid check typed text against the
                                ' items loaded into this row's combo.
                                dg.Cells("Response").Style = ColumnStyle.DropDownValidate
                            End If
                        End If
                    Else
                        ' Any other data type falls back to a 50-character text box with a number
                        ' pad button.
                        Dim editor As New EditorWithText()
                        editor.TextBox.MaxLength = 50
                        dg.Cells("Response").Editor = editor
                        Dim button As New EditorButton()
                        button.Appearance.ThemedElementAlpha = Alpha.Transparent
                        button.Appearance.BackColor = _lanvalorGreen
                        button.Appearance.Image = myImages.LoadImage("inline_numberpad")
                        button.ButtonStyle = UIElementButtonStyle.Office2003Button
                        button.Key = "NumberPad"
                        AddHandler editor.EditorButtonClick, AddressOf ShowAssessmentNumberPad
                        editor.ButtonsRight.Add(button)
                    End If

                    ' The asterisk is added to the Question text itself, and FormattedText style
                    ' is needed for the grid to render the colour markup that AddColouredAsterisk
                    ' returns.
                    If dg.Cells("ResponseRequired").Value = True Then
                        dg.Cells("Question").Value = AddColouredAsterisk(CStr(dg.Cells("Question").Value))
                        dg.Cells("Question").Style = ColumnStyle.FormattedText
                    End If

                    'If hide is switched on, collapse the row - but only when the response is blank!
                    If dg.Cells("Hide").Value = True And IsNull(dg.Cells("Response").Value) Then
                        ' Only blank rows are collapsed, so a Hide question that already holds a
                        ' response, for example on a repeat check, stays visible.
                        dg.Hidden = True
                    End If

                    'check for managed calculated field...
                    If Not IsNull(dg.Cells("ResponseFormula").Value) Then
                        'make response uneditable 
                        dg.Cells("Response").Activation = Activation.NoEdit
                        ' Formula-driven rows are read-only and greyed, then registered by row
                        ' index with "Response" as the target column.
                        dg.Appearance.BackColor = _lanvalorGrey
                        AddFormulaReference(dg.Index, "Response", CStr(dg.Cells("ResponseFormula").Value))
                    End If
                    If Not IsNull(dg.Cells("ScoreFormula").Value) Then
                        ' A score formula is registered separately against the Score column and
                        ' does not lock the Response cell.
                        AddFormulaReference(dg.Index, "Score", CStr(dg.Cells("ScoreFormula").Value))
                    End If
                Next

                'miscellaneous
                .Columns("Question").CellMultiLine = DefaultableBoolean.True
                ' AutoFree row sizing lets each row grow to fit its multiline question text.
                gridAssessment.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.AutoFree

                'allow response to expand
                .Columns("Response").AutoSizeEdit = DefaultableBoolean.True
                ' AllRowsInBand sizes Response from the widest value across all rows, never
                ' narrower than 40% of the header width.
                .Columns("Response").AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand
                .Columns("Response").MinWidth = gridHeader.Width / 2.5
                .Columns("ResponseText").Hidden = True

                'add the comments button..
                Dim commentEditor As New EditorWithText()
                ' Unlike the per-cell Response editors, this editor is set on the column, so every
                ' row shares one comment editor and its button.
                commentEditor.TextBox.MaxLength = 255
                Dim commentButton As New EditorButton()
                commentButton.Appearance.ThemedElementAlpha = Alpha.Transparent
                commentButton.Appearance.BackColor = _lanvalorGreen
                commentButton.Appearance.Image = myImages.LoadImage("inline_comments")
                commentButton.ButtonStyle = UIElementButtonStyle.Office2003Button
                commentButton.Appearance = _buttonAppearance
                AddHandler commentButton.Click, AddressOf ShowAssessmentCommentDialog
                commentEditor.ButtonsRight.Add(commentButton)
                .Columns("QuestionComment").Editor = commentEditor
                ' Comments range between 25% and 40% of the header width; an 800 px header gives
                ' 200 to 320 px.
                .Columns("QuestionComment").MinWidth = gridHeader.Width / 4
                .Columns("QuestionComment").MaxWidth = gridHeader.Width / 2.5
                .Columns("QuestionComment").SpellChecker = spellChecker

                ' Only a HideScores setting of 1 hides Score; any other value, including the
                ' default 0, leaves it visible but disabled so scores cannot be typed in.
                If _config.GetIntegerSetting(clsConfig.eOptionID.HideScores, 0) = 1 Then
                    .Columns("Score").Hidden = True
                Else
                    .Columns("Score").CellActivation = Activation.Disabled
                End If

                .Columns("Recommended_QAFlagID").Hidden = True

                ' Training mode shows ShortGuidance as a read-only column capped at a quarter of
                ' the header width.
                If _response.GetAssessment_DisplayMode = WinGridSettings.eDisplayMode.Training Then
                    With .Columns("ShortGuidance")
                        .Hidden = False
                        .CellActivation = Activation.NoEdit
                        .MaxWidth = gridHeader.Width / 4
                    End With
                End If

            End With

            'any colours required - do this after populating comments and scores
            Dim flagRow As Infragistics.Win.UltraWinGrid.UltraGridRow
            ' Colour is set on the Response cell's appearance, not the row's, so the flag colour
            ' shows over any row background set earlier.
            For Each flagRow In gridAssessment.Rows
                If Not IsNull(flagRow.Cells("Recommended_QAFlagID").Value) Then
                    flagRow.Cells("Response").Appearance.BackColor = QAFlagColour(CInt(flagRow.Cells("Recommended_QAFlagID").Value))
                    flagRow.Cells("Response").Appearance.ForeColor = Color.White
                End If
            Next


            'build the treeview too...
            If waterfall Then
                ' Outside waterfall mode the old nodes are cleared and the tree panel is
                ' collapsed, so no stale tree from a previous fill remains visible.
                FillAssessmentTreeView()
            Else
                tvQuestions.Nodes.Clear()
            End If
            splAssessment.Panel1Collapsed = Not waterfall

            ' Constraints and samples are loaded into form fields here, after the grid is filled
            ' and before the repeat-check constraint check.
            _assessmentConstraints = _response.GetAssessmentConstraints()
            _questionConstraints = _response.GetAssessmentQuestionConstraints()

            _assessmentSamples = _response.GetResponseQuestionSamples()

            'and sort out formula fields...
            Dim dr As Infragistics.Win.UltraWinGrid.UltraGridRow
            ' Only formulas containing "Header" are calculated at load time; a null
            ' ResponseFormula converts to an empty string and is skipped.
            For Each dr In gridAssessment.Rows
                'check for managed calculated field...
                If dr.Cells("ResponseFormula").Value.ToString.Contains("Header") Then
                    dr.Cells("Response").Value = CalculateFormula(CStr(dr.Cells("ResponseFormula").Value))
                End If
            Next

            'check constraints - actually may have to wait?
            If _repeatCheck Then
                ' Constraints are checked at load only for repeat checks, whose grid already
                ' carries earlier answers.
                CheckAssessmentConstraints(False, gridAssessment)

                'sort out repeated overall comments
                For Each overallRow As DataRow In dtQs.Rows
                    ' Each non-empty OverallComment overwrites the last, so the final non-empty
                    ' row wins: comments "A", "", "B" leave both text boxes showing "B".
                    If overallRow("OverallComment").ToString() <> "" Then
                        txtComments_Overall.Text = overallRow("OverallComment").ToString()
                        txtComments.Text = overallRow("OverallComment").ToString()
                    End If
                Next
            End If

            'finally sort out the tab text
            Select Case _assessmentFormat
                ' Waterfall and summary checks take the tab text from cboAssessmentTop; all other
                ' formats use cboAssessment.
                Case eAssessmentFormat.WaterfallCheck, eAssessmentFormat.SummaryCheck
                    SetAssessmentTabText(cboAssessmentTop.Text)

                Case Else
                    SetAssessmentTabText(cboAssessment.Text)
            End Select


        Catch ex As Exception
            ' The exception is logged and not rethrown, so the caller carries on with whatever
            ' part of the grid had been built.
            ErrLog.WriteToErrLog(ex, "frmAssessment FillAssessmentGrid", eErrorLevel.Error, "", False, 0)
        End Try

    End Sub

#End Region

End Class
