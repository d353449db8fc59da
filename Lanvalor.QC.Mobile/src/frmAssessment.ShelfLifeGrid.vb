' Builds the shelf-life question grid for the day chosen in cboShelfLifeDay, giving each row's
' Response cell an editor that matches its data type. FillShelfLifeGrid loads the day's questions
' from _response, binds them to gridShelfLife, hides the bookkeeping columns, and then configures
' each row in turn. While doing so it records formula-driven cells through AddFormulaReference,
' into a _dtFormulaReference table that is rebuilt at the start of every fill. After the grid is
' set up, it caches assessment constraints, question constraints and samples in form fields, and
' finally recalculates header-based formulas on the main assessment grid.
Imports System.Data.SqlClient
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinEditors
Imports Lanvalor.QC.Common
Imports Enumerators = Lanvalor.QC.Common.Enumerators
Imports DataType = Lanvalor.QC.Common.Enumerators.DataType

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Module Level"

#End Region

    ''' <summary>
    ''' Any exception is logged and swallowed, so a failure leaves the grid configured only up to
    ''' the step that threw.
    ''' </summary>
    Private Sub FillShelfLifeGrid()
        'Populate shelf life grid
        Dim dt As DataTable

        Try
            Dim theBand As Infragistics.Win.UltraWinGrid.UltraGridBand

            Dim theRow As Infragistics.Win.UltraWinGrid.UltraGridRow

            Dim theCombo As UltraComboEditor
            Dim textEditor As EmbeddableEditorBase
            Dim theNumeric As UltraNumericEditor
            Dim theEditButton As EditorButton
            Dim numericPadButton As EditorButton

            Dim theLookup As Integer
            Dim theCMD As SqlCommand

            ' This table is reset on every fill, ahead of the AddFormulaReference calls in the row
            ' loop, so only formulas from the current day's rows are gathered.
            _dtFormulaReference = BuildFormulaReferenceDataTable()

            dt = Nothing

            ' With no day selected, dt stays Nothing. The grid is still handed to
            ' FillGridFromTable, and the method then stops before any column setup, because that
            ' setup needs the question columns to exist.
            If cboShelfLifeDay.SelectedItem IsNot Nothing Then
                dt = _response.GetAssessmentQuestions_ShelfLife(CInt(cboShelfLifeDay.Value))
            End If
            WinGridSettings.FillGridFromTable(gridShelfLife, dt)

            If dt Is Nothing Then
                Exit Sub
            End If

            theBand = gridShelfLife.DisplayLayout.Bands(0)

            ' Filters left over from an earlier fill are cleared so that every question row of the
            ' new day is visible before the per-row hide rules run.
            theBand.ColumnFilters.ClearAllFilters()

            gridShelfLife.DisplayLayout.UseFixedHeaders = True

            theBand.Columns("AssessmentQuestionID").Hidden = True
            theBand.Columns("Question").CellActivation = Activation.NoEdit

            theBand.Columns("Question").Header.Fixed = True

            theBand.Override.FixedHeaderIndicator = FixedHeaderIndicator.Button

            theBand.Columns("DataTypeID").Hidden = True
            theBand.Columns("DataLookupID").Hidden = True
            theBand.Columns("CustomLookupID").Hidden = True
            theBand.Columns("QuestionLevelID").Hidden = True
            theBand.Columns("GuidanceID").Hidden = True
            theBand.Columns("ShortGuidance").Hidden = True
            theBand.Columns("HasSamples").Hidden = True
            theBand.Columns("ResponseRequired").Hidden = True
            theBand.Columns("ScoreCalculationID").Hidden = True
            theBand.Columns("ResponseQuestionID").Hidden = True
            theBand.Columns("Hide").Hidden = True
            theBand.Columns("Sys_Question").Hidden = True
            ' These optional columns are checked with Exists first; every other column here is
            ' accessed directly, and if one is missing the lookup throws into the catch block
            ' below.
            If theBand.Columns.Exists("ResponseFormula") Then
                theBand.Columns("ResponseFormula").Hidden = True
            End If

            If theBand.Columns.Exists("ScoreFormula") Then
                theBand.Columns("ScoreFormula").Hidden = True
            End If

            If theBand.Columns.Exists("UpdateOverallQAFlag") Then
                theBand.Columns("UpdateOverallQAFlag").Hidden = True
            End If
            theBand.Columns("DisplayWarning").Hidden = True

            If theBand.Columns.Exists("DataLookupDataTypeID") Then
                theBand.Columns("DataLookupDataTypeID").Hidden = True
            End If
            If theBand.Columns.Exists("IsCombo") Then
                theBand.Columns("IsCombo").Hidden = True
            End If

            For Each theRow In gridShelfLife.Rows
                ' NullToZero turns a null DataTypeID into 0, so the Select always receives a
                ' number.
                Select Case SystemGlobals.NullToZero(theRow.Cells("DataTypeID").Value)
                    Case DataType.Unknown_Blank
                        theRow.Cells("Response").Activation = Activation.Disabled

                    ' Yes and No map to the values 1 and 0.
                    Case DataType.List
                        theCombo = CreateUltraComboEditor()
                        theCombo.Items.Add(1, SystemGlobals.myResources.LookupResource("CAP_Yes"))
                        theCombo.Items.Add(0, SystemGlobals.myResources.LookupResource("CAP_No"))
                        theCombo.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown

                        If theRow.Cells("HasSamples").Value = True Then
                            theEditButton = New EditorButton
                            theEditButton.Text = "+"
                            ' Buttons carry a Key because EditorButtonClick fires for every button
                            ' on the editor, so one shared handler has to tell them apart.
                            theEditButton.Key = "Samples"
                            theEditButton.ButtonStyle = UIElementButtonStyle.Flat
                            theEditButton.Appearance = _buttonAppearance
                            theCombo.ButtonsRight.Add(theEditButton)
                        End If

                        AddHandler theCombo.EditorButtonClick, AddressOf ShowShelfLifeNumberPad

                        SetEditorComponent(theRow.Cells("Response"), theCombo)
                        theRow.Cells("Response").Style = ColumnStyle.DropDownList

                    Case DataType.Date
                        theRow.Cells("Response").Style = ColumnStyle.Date

                    Case DataType.DateTime
                        theRow.Cells("Response").Style = ColumnStyle.DateTime

                    Case DataType.Time
                        theRow.Cells("Response").Style = ColumnStyle.Time


                    Case DataType.FreeText
                        textEditor = New EditorWithText()
                        DirectCast(textEditor, EditorWithText).TextBox.MaxLength = 255

                        theEditButton = New EditorButton()
                        theEditButton.Text = "+"
                        theEditButton.ButtonStyle = UIElementButtonStyle.Flat
                        theEditButton.Appearance = _buttonAppearance


                        AddHandler theEditButton.Click, AddressOf ShowShelfLifeTextDialog

                        DirectCast(textEditor, EmbeddableEditorButtonBase).ButtonsRight.Add(theEditButton)


                        theRow.Cells("Response").Editor = textEditor

                    Case DataType.Numeric, DataType.Currency

                        theNumeric = New UltraNumericEditor()
                        theNumeric.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals

                        ' Numeric gives an integer mask of up to five digits with an optional
                        ' sign. Currency gives a double with two decimal places.
                        If theRow.Cells("DataTypeID").Value = Enumerators.DataType.Numeric Then
                            theNumeric.NumericType = NumericType.Integer
                            theNumeric.MaskInput = "-nnnnn"
                        Else
                            theNumeric.NumericType = NumericType.Double
                            theNumeric.MaskInput = SystemGlobals.NumberDecimalFormat(2)
                        End If

                        'NumberPad button
                        numericPadButton = New EditorButton()
                        ' The number pad, up, down and optional Samples buttons all sit on the
                        ' same editor, and a single EditorButtonClick handler serves them, using
                        ' each button's Key to tell them apart.
                        numericPadButton.Key = "NumberPad"
                        numericPadButton.Appearance.ThemedElementAlpha = Alpha.Transparent
                        numericPadButton.Appearance.BackColor = _lanvalorGreen
                        numericPadButton.Appearance.Image = SystemGlobals.myImages.LoadImage("inline_numberpad")
                        numericPadButton.ButtonStyle = UIElementButtonStyle.Flat
                        theNumeric.ButtonsRight.Add(numericPadButton)


                        'NumericUp Button
                        theEditButton = New EditorButton()
                        theEditButton.Text = "+"
                        theEditButton.Key = "NumericUp"
                        theEditButton.ButtonStyle = UIElementButtonStyle.Flat
                        theEditButton.Appearance = _buttonAppearance
                        theEditButton.Appearance.TextHAlign = HAlign.Center
                        theNumeric.ButtonsRight.Add(theEditButton)

                        'NumericDown button

                        theEditButton = New EditorButton()
                        theEditButton.Text = "-"
                        theEditButton.Key = "NumericDown"
                        theEditButton.ButtonStyle = UIElementButtonStyle.Flat
                        theEditButton.Appearance = _buttonAppearance
                        theEditButton.Appearance.TextHAlign = HAlign.Center
                        theNumeric.ButtonsRight.Add(theEditButton)


                        If theRow.Cells("HasSamples").Value = True Then
                            theEditButton = New EditorButton()
                            theEditButton.Text = "S"
                            theEditButton.Key = "Samples"
                            theEditButton.ButtonStyle = UIElementButtonStyle.Flat
                            theEditButton.Appearance = _buttonAppearance

                            theNumeric.ButtonsRight.Add(theEditButton)
                        End If


                        AddHandler theNumeric.EditorButtonClick, AddressOf ShowShelfLifeNumberPad

                        SetEditorComponent(theRow.Cells("Response"), theNumeric)


                    ' Static drop-downs take their list from DataLookupID and dynamic ones from
                    ' CustomLookupID. If the chosen ID is 0 or null, no combo is attached and the
                    ' cell keeps its default editor.
                    Case DataType.DropDown_Static, DataType.DropDown_Dynamic
                        theLookup = SystemGlobals.NullToZero(theRow.Cells("DataLookupID").Value)

                        If theRow.Cells("DataTypeID").Value = Enumerators.DataType.DropDown_Static Then
                            theLookup = SystemGlobals.NullToZero(theRow.Cells("DataLookupID").Value)
                        Else
                            theLookup = SystemGlobals.NullToZero(theRow.Cells("CustomLookupID").Value)
                        End If


                        If theLookup > 0 Then
                            theCombo = CreateUltraComboEditor()
                            ' The lookup command depends on both the data type and the lookup ID.
                            ' Its result table fills the combo, and DropDownValidate then
                            ' restricts the cell to values from that list.
                            theCMD = _lookup.GetLookupCommand(CInt(theRow.Cells("DataTypeID").Value), theLookup)
                            SystemGlobals.FillUltraComboCmd(theCombo, ResultOfCommandDT(theCMD), "", Nothing, Nothing)


                            Dim numericBtn As EditorButton = New EditorButton
                            numericBtn.Appearance.ThemedElementAlpha = Alpha.Transparent
                            numericBtn.Appearance.BackColor = _lanvalorGreen
                            numericBtn.Appearance.Image = SystemGlobals.myImages.LoadImage("inline_lookup")
                            numericBtn.Key = "ComboPopup"
                            numericBtn.ButtonStyle = UIElementButtonStyle.Flat

                            theCombo.ButtonsRight.Add(numericBtn)
                            AddHandler theCombo.EditorButtonClick, AddressOf ComboButtonAction_ShelfLife

                            SetEditorComponent(theRow.Cells("Response"), theCombo)
                            theRow.Cells("Response").Style = ColumnStyle.DropDownValidate
                        End If


                    ' Any data type not listed above gets a plain text editor capped at 50
                    ' characters, with a number-pad button.
                    Case Else
                        textEditor = New EditorWithText()
                        DirectCast(textEditor, EditorWithText).TextBox.MaxLength = 50

                        theRow.Cells("Response").Editor = textEditor

                        Dim stringNumPad As EditorButton = New EditorButton
                        stringNumPad.Appearance.ThemedElementAlpha = Alpha.Transparent
                        stringNumPad.Appearance.BackColor = _lanvalorGreen
                        stringNumPad.Key = "NumberPad"
                        stringNumPad.Appearance.Image = SystemGlobals.myImages.LoadImage("inline_numberpad")
                        stringNumPad.ButtonStyle = UIElementButtonStyle.Flat

                        AddHandler DirectCast(textEditor, EmbeddableEditorButtonBase).EditorButtonClick, AddressOf ShowShelfLifeNumberPad

                        DirectCast(textEditor, EmbeddableEditorButtonBase).ButtonsRight.Add(stringNumPad)

                End Select

                ' The coloured asterisk is added to the question text itself, and FormattedText
                ' style is needed so the cell renders that markup rather than showing it as plain
                ' text.
                If theRow.Cells("ResponseRequired").Value = True Then
                    theRow.Cells("Question").Value = AddColouredAsterisk(CStr(theRow.Cells("Question").Value))
                    theRow.Cells("Question").Style = ColumnStyle.FormattedText
                End If

                ' A row flagged Hide is hidden only while it has no response, so a hidden question
                ' that already holds an answer stays visible.
                If theRow.Cells("Hide").Value = True And SystemGlobals.IsNull(theRow.Cells("Response").Value) = True Then
                    theRow.Hidden = True
                End If


                ' A response calculated by formula is locked and shaded grey, and its formula is
                ' recorded against the row index under the name "Response".
                If theBand.Columns.Exists("ResponseFormula") AndAlso Not SystemGlobals.IsNull(theRow.Cells("ResponseFormula").Value) Then
                    theRow.Cells("Response").Activation = Activation.NoEdit
                    theRow.Appearance.BackColor = _lanvalorGrey

                    AddFormulaReference(theRow.Index, "Response", CStr(theRow.Cells("ResponseFormula").Value))
                End If

                ' Score formulas are recorded under "Score", but unlike response formulas they
                ' leave the row editable and uncoloured.
                If theBand.Columns.Exists("ScoreFormula") AndAlso Not SystemGlobals.IsNull(theRow.Cells("ScoreFormula").Value) Then
                    AddFormulaReference(theRow.Index, "Score", CStr(theRow.Cells("ScoreFormula").Value))
                End If
            Next


            theBand.Columns("Previous_Response").CellActivation = Activation.NoEdit

            ' The previous-response column is shown only when the selected day has a previous
            ' sample number.
            theBand.Columns("Previous_Response").Hidden = SystemGlobals.IsNull(_response.GetPreviousSampleNo(CInt(cboShelfLifeDay.Value)))
            theBand.Columns("Previous_QAFlagID").Hidden = True
            theBand.Columns("SampleNo").Hidden = True
            theBand.Columns("Response").AutoSizeEdit = DefaultableBoolean.True
            theBand.Columns("Response").AutoSizeMode = ColumnAutoSizeMode.AllRowsInBand

            ' Response gets a wider minimum when there is no previous column. For example, a
            ' header 1000 pixels wide gives CInt(1000 / 2.5) = 400 without the previous column and
            ' CInt(1000 / 3.5) = 286 with it.
            If theBand.Columns("Previous_Response").Hidden = True Then
                theBand.Columns("Response").MinWidth = CInt(gridHeader.Width / 2.5)
            Else
                theBand.Columns("Response").MinWidth = CInt(gridHeader.Width / 3.5)
            End If
            theBand.Columns("Response").Width = 0

            theBand.Columns("ResponseText").Hidden = True

            textEditor = New EditorWithText()
            DirectCast(textEditor, EditorWithText).TextBox.MaxLength = 255

            theEditButton = New EditorButton()
            theEditButton.Key = "QuestionComment"
            theEditButton.Appearance.ThemedElementAlpha = Alpha.Transparent
            theEditButton.Appearance.BackColor = _lanvalorGreen
            theEditButton.Appearance.Image = SystemGlobals.myImages.LoadImage("inline_comments")
            theEditButton.ButtonStyle = UIElementButtonStyle.Flat

            AddHandler theEditButton.Click, AddressOf ShowShelfLifeCommentDialog
            DirectCast(textEditor, EmbeddableEditorButtonBase).ButtonsRight.Add(theEditButton)


            ' The comment column can grow no wider than the Response minimum and no narrower than
            ' a quarter of the header width; for a 1000-pixel header that is 250 to 286 or 400.
            theBand.Columns("QuestionComment").Editor = textEditor
            theBand.Columns("QuestionComment").MaxWidth = theBand.Columns("Response").MinWidth
            theBand.Columns("QuestionComment").MinWidth = CInt(gridHeader.Width / 4)
            theBand.Columns("QuestionComment").Width = 0
            theBand.Columns("QuestionComment").SpellChecker = spellChecker

            ' The option defaults to 0 when unset. A value of 1 hides the Score column entirely;
            ' any other value shows it read-only.
            If _config.GetIntegerSetting(clsConfig.eOptionID.IsCommenting, 0) = 1 Then
                theBand.Columns("Score").Hidden = True
            Else
                theBand.Columns("Score").CellActivation = Activation.Disabled
            End If

            theBand.Columns("Recommended_QAFlagID").Hidden = True

            ' Colouring runs as a second pass, after every row has been configured. Recommended
            ' and previous QA flags map to background colours, with white text on top.
            For Each theRow In gridShelfLife.Rows
                If SystemGlobals.IsNull(theRow.Cells("Recommended_QAFlagID").Value) = False Then
                    theRow.Cells("Response").Appearance.BackColor = SystemGlobals.QAFlagColour(CType(theRow.Cells("Recommended_QAFlagID").Value, SystemGlobals.eQAFlag))

                    theRow.Cells("Response").Appearance.ForeColor = Color.White
                End If

                If SystemGlobals.IsNull(theRow.Cells("Previous_QAFlagID").Value) = False Then
                    theRow.Cells("Previous_Response").Appearance.BackColor = SystemGlobals.QAFlagColour(CType(theRow.Cells("Previous_QAFlagID").Value, SystemGlobals.eQAFlag))
                    theRow.Cells("Previous_Response").Appearance.ForeColor = Color.White
                End If
            Next

            ' These tables are fetched only after the grid has been built and are held in form
            ' fields for use outside this method.
            _assessmentConstraints = _response.GetAssessmentConstraints()

            _questionConstraints = _response.GetAssessmentQuestionConstraints()

            _assessmentSamples = _response.GetResponseQuestionSamples()


            ' This loop walks gridAssessment rather than the shelf-life grid. It recalculates the
            ' Response of each row whose formula text contains "Header".
            For Each theRow In gridAssessment.Rows
                If theRow.Cells("ResponseFormula").Value.ToString.Contains("Header") Then
                    theRow.Cells("Response").Value = CalculateFormula(CStr(theRow.Cells("ResponseFormula").Value))
                End If
            Next

        Catch ex As Exception
            ' The error is written to the log at medium level and not rethrown, so the caller
            ' receives no indication that the fill stopped part way.
            SystemGlobals.ErrLog.WriteToErrLog(ex, "frmAssessment FillShelfLifeGrid", eErrorLevel.Medium, "", False, 0)
        End Try
    End Sub

End Class
