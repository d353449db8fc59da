Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinMaskedEdit
Imports Infragistics.Shared
Imports Infragistics.Win.UltraWinCalcManager
Imports System.Data.SqlClient
Imports Lanvalor.QC.Common.SystemGlobals
Imports Infragistics.Win.UltraWinSpellChecker
Imports System.Windows.Forms
Imports System.Math
Imports RentaRio.Lanvalor.QC.HelpersAndExtensions.Enumerators
Imports DataType = Lanvalor.QC.Common.Enumerators.DataType

Partial Public Class frmAssessment
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Events and Methods"

#Region "Row Formatting and Creation"

    ''' <summary>
    ''' This sets up each multi-check grid row for the response column "Response_" &amp;
    ''' intCheckPostfix. It is meant to be called once per check. Formula registration and header
    ''' painting depend on which check is being formatted.
    ''' </summary>
    Private Sub FormatMultiCheckGrid(ByVal intCheckPostfix As Integer)

        ''This routine will format the multi-check grid. The objects that dtMultiCheck is bound to will already have
        ''been added to the grid, this routine will (a) hide the rows that are marked hidden and have no response
        ''(b) format the editors for the response cells

        Try

            ''Look through the rows in turn
            For Each multiRow In gridMultiCheck.Rows

                ''Get the data type, and for lookups adjust it according to the lookup's own data type
                Dim intDataTypeID As Integer = CInt(NullToZero(multiRow.Cells("DataTypeID").Value))

                ' Only the values 9 and 10 enter the lookup adjustment. Every other row keeps its
                ' DataTypeID as read.
                Dim lngDataTypeID As Single = NullToZero(multiRow.Cells("DataTypeID").Value)
                If lngDataTypeID = 9 OrElse lngDataTypeID = 10 Then
                    ''Lookup based data types
                    Dim lngLookupID As Integer = CInt(NullToZero(multiRow.Cells("DataLookupID").Value))
                    ' A standard lookup takes the lookup's own data type only when IsCombo is
                    ' False. The Select below then gives it that type's editor instead of the
                    ' lookup combo. A null Lookup_DataTypeID keeps the lookup type.
                    If multiRow.Cells("DataTypeID").Value = DataType.tiLookup Then
                        ''Standard lookup - use the lookup's data type unless it is shown as a combo
                        Dim lngCustomLookupID As Integer = NullToZero(multiRow.Cells("DataLookupID").Value)
                        If Not IsNull(multiRow.Cells("Lookup_DataTypeID").Value) AndAlso multiRow.Cells("IsCombo").Value = False Then intDataTypeID = multiRow.Cells("Lookup_DataTypeID").Value
                    Else
                        ''Custom lookup
                        Dim lngCustomLookupID As Integer = NullToZero(multiRow.Cells("CustomLookupID").Value)
                        ' This writes back to the bound row. A custom lookup keeps its own data
                        ' type, so it always reaches the lookup case below.
                        If IsNull(multiRow.Cells("IsCombo").Value) Then multiRow.Cells("IsCombo").Value = True ''Editor will be UltraComboEditor
                    End If
                End If

                Select Case intDataTypeID

                    Case DataType.tiHeading
                        ''Heading rows - these take no response, so they're shown in a dark colour and can't be edited
                        multiRow.Cells("Response_" & intCheckPostfix).Activation = Activation.NoEdit
                        multiRow.Appearance.ForeColor = Color.WhiteSmoke
                        ' A null QuestionLevel counts as 0, so it gets the darkest background.
                        If NullToZero(multiRow.Cells("QuestionLevel").Value) < 2 Then
                            multiRow.Appearance.BackColor = SystemColors.ControlDarkDark
                        Else
                            multiRow.Appearance.BackColor = SystemColors.ControlDark
                        End If
                        If Not IsNull(multiRow.Cells("AttributeText").Value) Then
                            ' The later required-marker test looks for "*". Once it is replaced
                            ' here, that test no longer sees one in heading text.
                            If InStr(CType(multiRow.Cells("AttributeText").Value, String), "*") Then
                                ''Replace any "*" marker with ":"
                                multiRow.Cells("AttributeText").Value = Replace(CType(multiRow.Cells("AttributeText").Value, String), "*", ":")
                            End If
                        End If
                    Case DataType.tiBoolean
                        ''Boolean types - these draw a combo with Yes/No and (if the attribute has samples) an 'S' button
                        ''Value returned is Yes = 1, No = 0
                        Dim cboBoolean As UltraComboEditor = CreateUltraComboEditor()
                        cboBoolean.Items.Add(1, myResources.LookupResource("CAP_Yes"))
                        cboBoolean.Items.Add(0, myResources.LookupResource("CAP_No"))
                        cboBoolean.DropDownStyle = DropDownStyle.DropDown
                        ''If Samples exist add a sample button
                        If NullToZero(multiRow.Cells("HasSamples").Value) = -1 Then
                            Dim btnSamples As New EditorButton
                            btnSamples.Text = "S"
                            btnSamples.Key = "Samples"
                            btnSamples.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                            btnSamples.Appearance.BackColor = _lanvalorGreen
                            btnSamples.ButtonStyle = UIElementButtonStyle.Flat
                            btnSamples.Appearance = _buttonAppearance
                            cboBoolean.ButtonsRight.Add(btnSamples)
                        End If
                        If multiRow.Cells("DataSource").Value = "QMS_AssessmentQuestion" Then
                            ''For QMS_AssessmentQuestion records, add the inline comments button
                            Dim btnComment As New EditorButton
                            btnComment.Key = "QuestionComment"
                            btnComment.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                            btnComment.Appearance.BackColor = _lanvalorGreen
                            btnComment.Appearance.Image = myImages.LoadImage("inline_comments")
                            btnComment.ButtonStyle = UIElementButtonStyle.Flat
                            cboBoolean.ButtonsRight.Add(btnComment)
                            ''Add a comment indicator if required
                            If Not IsNull(multiRow.Cells("Comments_" & intCheckPostfix).Value) Then
                                ShowCommentIndicator(multiRow, intCheckPostfix)
                            End If
                        End If
                        ' Every button on this editor raises the same handler. Each button carries
                        ' a distinct Key.
                        AddHandler cboBoolean.EditorButtonClick, AddressOf ShowAssessmentNumberPad
                        SetEditorComponent(multiRow.Cells("Response_" & intCheckPostfix), cboBoolean)
                        ' The cell is restricted to the list, so only the 1 or 0 items can be
                        ' stored.
                        multiRow.Cells("Response_" & intCheckPostfix).Style = UltraWinGrid.ColumnStyle.DropDownList
                    Case DataType.tiDate
                        ''Date
                        multiRow.Cells("Response_" & intCheckPostfix).Style = UltraWinGrid.ColumnStyle.Date
                    Case DataType.tiDateTime
                        ''Date and time
                        multiRow.Cells("Response_" & intCheckPostfix).Style = UltraWinGrid.ColumnStyle.DateTime
                    Case DataType.tiTime
                        ''Time
                        multiRow.Cells("Response_" & intCheckPostfix).Style = UltraWinGrid.ColumnStyle.Time
                    Case DataType.tiString
                        ''Character based - manually set the 'Editor' object for the cell, so that we can set the MaxLength
                        ''property to 255 (not 50, as would otherwise be the case)
                        Dim editor As New EditorWithText()
                        editor.TextBox.MaxLength = 255
                        multiRow.Cells("Response_" & intCheckPostfix).Editor = editor
                        If multiRow.Cells("DataSource").Value = "QMS_AssessmentQuestion" Then
                            ''For QMS_AssessmentQuestion records, add the inline comments button
                            Dim btnNumberpad As New EditorButton
                            btnNumberpad.Key = "QuestionComment"
                            btnNumberpad.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                            btnNumberpad.Appearance.BackColor = _lanvalorGreen
                            btnNumberpad.Appearance.Image = myImages.LoadImage("inline_comments")
                            btnNumberpad.ButtonStyle = UIElementButtonStyle.Flat
                            editor.ButtonsRight.Add(btnNumberpad)
                            ''Add a comment indicator if required
                            If Not IsNull(multiRow.Cells("Comments_" & intCheckPostfix).Value) Then
                                ShowCommentIndicator(multiRow, intCheckPostfix)
                            End If
                            ' The handler is attached only with the comment button. Without it,
                            ' this editor has no buttons.
                            AddHandler editor.EditorButtonClick, AddressOf ShowAssessmentNumberPad
                        End If
                    Case DataType.tiInteger, DataType.tiDecimal
                        ''Numeric entries
                        ''Set up a numeric editor for the field
                        Dim numericEditor As New UltraNumericEditor
                        numericEditor.MaskDisplayMode = MaskMode.IncludeLiterals
                        ' This tests the adjusted intDataTypeID, so a lookup routed here by its
                        ' Lookup_DataTypeID gets the editor for that type.
                        If intDataTypeID = DataType.tiInteger Then
                            ''Integer Numeric
                            numericEditor.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Integer
                            ' A sign and up to five digits are allowed, giving -99999 to 99999.
                            numericEditor.MaskInput = "-nnnnn"
                        Else
                            ''Decimal numeric
                            numericEditor.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double
                            numericEditor.MaskInput = NumberDecimalFormat(2)
                        End If
                        Dim numberPad As New EditorButton
                        numberPad.Key = "NumberPad"
                        numberPad.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                        numberPad.Appearance.BackColor = _lanvalorGreen
                        numberPad.Appearance.Image = myImages.LoadImage("inline_numberpad")
                        numberPad.ButtonStyle = UIElementButtonStyle.Flat
                        ' Buttons are added in display order: number pad, +, -, then S, R and
                        ' comment when present.
                        numericEditor.ButtonsRight.Add(numberPad)
                        Dim btnUp As New EditorButton
                        btnUp.Text = "+"
                        btnUp.Key = "NumericUp"
                        btnUp.Appearance.TextHAlign = HAlign.Center
                        btnUp.ButtonStyle = UIElementButtonStyle.Flat
                        btnUp.Appearance = _buttonAppearance
                        numericEditor.ButtonsRight.Add(btnUp)
                        Dim btnDown As New EditorButton
                        btnDown.Text = "-"
                        btnDown.Key = "NumericDown"
                        btnDown.Appearance.TextHAlign = HAlign.Center
                        btnDown.ButtonStyle = UIElementButtonStyle.Flat
                        btnDown.Appearance = _buttonAppearance
                        numericEditor.ButtonsRight.Add(btnDown)
                        ''If Samples exist add a sample button
                        If NullToZero(multiRow.Cells("HasSamples").Value) = -1 Then
                            Dim btnSamples As New EditorButton
                            btnSamples.Text = "S"
                            btnSamples.Key = "Samples"
                            btnSamples.ButtonStyle = UIElementButtonStyle.Flat
                            btnSamples.Appearance = _buttonAppearance
                            numericEditor.ButtonsRight.Add(btnSamples)
                        End If
                        ''If an Instrument exists add an instrument button
                        If Not IsNull(multiRow.Cells("InstrumentID").Value) Then
                            Dim btnInstrument As New EditorButton
                            btnInstrument.Text = "R"
                            btnInstrument.Key = "Instrument"
                            btnInstrument.ButtonStyle = UIElementButtonStyle.Flat
                            btnInstrument.Appearance = _buttonAppearance
                            numericEditor.ButtonsRight.Add(btnInstrument)
                        End If
                        If multiRow.Cells("DataSource").Value = "QMS_AssessmentQuestion" Then
                            ''For QMS_AssessmentQuestion records, add the inline comments button
                            Dim btnNumberpad As New EditorButton
                            btnNumberpad.Key = "QuestionComment"
                            btnNumberpad.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                            btnNumberpad.Appearance.BackColor = _lanvalorGreen
                            btnNumberpad.Appearance.Image = myImages.LoadImage("inline_comments")
                            btnNumberpad.ButtonStyle = UIElementButtonStyle.Flat
                            numericEditor.ButtonsRight.Add(btnNumberpad)
                            ''Add a comment indicator if required
                            If Not IsNull(multiRow.Cells("Comments_" & intCheckPostfix).Value) Then
                                ShowCommentIndicator(multiRow, intCheckPostfix)
                            End If
                        End If

                        ''Give the numeric editor buttons click event
                        AddHandler numericEditor.EditorButtonClick, AddressOf ShowAssessmentNumberPad
                        SetEditorComponent(multiRow.Cells("Response_" & intCheckPostfix), numericEditor)

                    Case DataType.tiLookup, DataType.tiCustomLookup

                        ''Lookup based - a combo editor is added to the cell and filled with the lookup's options.
                        ''If the attribute can have only one response per multi-check, the options selected in the other
                        ''checks are disabled to avoid duplicate responses (the check's own selection stays available).
                        Dim intLookupID As Integer = NullToZero(multiRow.Cells("DataLookupID").Value)
                        If multiRow.Cells("DataTypeID").Value = DataType.tiLookup Then
                            intLookupID = CInt(NullToZero(multiRow.Cells("DataLookupID").Value))
                        Else
                            intLookupID = CInt(NullToZero(multiRow.Cells("CustomLookupID").Value))
                        End If
                        ' A zero or null lookup ID leaves the cell with its default editor.
                        If intLookupID > 0 Then

                            ' Date and date-time lookups get a plain date style, with no combo or
                            ' buttons.
                            Dim dataTypeChar As Single = NullToZero(multiRow.Cells("Lookup_DataTypeID").Value)
                            If dataTypeChar = DataType.tiDate Then
                                multiRow.Cells("Response_" & intCheckPostfix).Style = UltraWinGrid.ColumnStyle.Date
                            ElseIf dataTypeChar = DataType.tiDateTime Then
                                multiRow.Cells("Response_" & intCheckPostfix).Style = UltraWinGrid.ColumnStyle.DateTime
                            Else

                                Dim cboMultiCheck As UltraComboEditor = CreateUltraComboEditor()
                                ''Get a command to populate the combo
                                Dim cmdCB As New SqlCommand
                                ''_lookup.GetLookupCommand returns the command; the loop below goes through the parameters
                                ''of the command and adds a value to each where one can be found.
                                cmdCB = _lookup.GetLookupCommand(multiRow.Cells("DataTypeID").Value, intLookupID)
                                ' Header grid rows supply answers from earlier in the assessment,
                                ' which filter this lookup.
                                Dim headerRow As UltraGridRow

                                Dim responseColumn As String = "Response"

                                ''Some parameters may be the result of other responses, i.e. resource class etc. Use the source object to find
                                ''the appropriate response - the source column needs to be stripped back to the Lookup_x naming convention to enable this
                                Dim lookupString As String

                                Dim i As Integer
                                For i = 0 To cmdCB.Parameters.Count - 1
                                    If cmdCB.Parameters(i).Direction = ParameterDirection.Input Then
                                        ' For example "@LIST_X" becomes "X", which is the form
                                        ' compared against SourceObjectColumn in the header grid.
                                        lookupString = cmdCB.Parameters(i).ParameterName.Replace("@", "")
                                        If lookupString.StartsWith("LIST_") Then
                                            lookupString = lookupString.Substring(5)
                                        End If


                                        ''Search for a header row that sources a response to the current parameter
                                        For Each headerRow In gridHeader.Rows
                                            ' Only header rows with a non-null response can supply
                                            ' a value. The first match wins.
                                            If headerRow.Cells("SourceObjectColumn").Value.ToString = lookupString AndAlso Not IsNull(headerRow.Cells(responseColumn).Value) Then
                                                ''We've found a match. Assign the value of the response to the lookup command parameter,
                                                ''only if the lookup source is triggered
                                                If Not AssessmentHeaderSourceTriggers.ContainsKey(lookupString & "|" &
                                                        ConvString(multiRow.Cells("DataLookupID").Value)) Then Exit For
                                                ' DateTime parameters are converted with CDate. All
                                                ' other parameters get the header response exactly
                                                ' as stored.
                                                Select Case cmdCB.Parameters(i).DbType
                                                    Case DbType.DateTime
                                                        cmdCB.Parameters(i).Value = CDate(headerRow.Cells(responseColumn).Value)
                                                    Case Else
                                                        cmdCB.Parameters(i).Value = headerRow.Cells(responseColumn).Value
                                                End Select
                                                Exit For
                                            End If
                                        Next
                                        ''If we haven't got a value for a parameter, fill in any universal ones that are knowable
                                        If IsNull(cmdCB.Parameters(i).Value) Then
                                            Select Case cmdCB.Parameters(i).ParameterName
                                                Case "@AssessmentTypeID"
                                                    cmdCB.Parameters(i).Value = _response.AssessmentTypeID
                                                Case "@UserID"
                                                    cmdCB.Parameters(i).Value = myUser.UserID
                                                ' @FullList is left as the command returned it.
                                                Case "@FullList"
                                                    ''Do nothing
                                                Case Else
                                            End Select
                                        End If
                                    End If
                                Next
                                Dim disableList As New List(Of String)

                                ' The test is for 1, unlike the Boolean-style flags here, which
                                ' are tested for -1.
                                If NullToZero(multiRow.Cells("IsMultiCheckUnique").Value) = 1 Then ''Disables this option for all but own responses
                                    ''Check what options have been selected to disable them later in the current dropdown list
                                    ''Make a dictionary with all the selected options
                                    Dim selectedOptions As New Dictionary(Of Integer, String)
                                    ' Each Response_N column occurs once in the row, so Add never
                                    ' meets a duplicate key. The key N is compared with
                                    ' intCheckPostfix below. Empty cells are not collected.
                                    For Each gridCell In multiRow.Cells
                                        For myResCount = 1 To _totalChildChecks
                                            If gridCell.Column.Key = "Response_" & myResCount.ToString Then
                                                If gridCell.Text <> "" Then selectedOptions.Add(myResCount, gridCell.Text)
                                            End If
                                        Next
                                    Next
                                    For Each kvp As KeyValuePair(Of Integer, String) In selectedOptions
                                        If kvp.Key <> intCheckPostfix Then
                                            ' With checks 1 to 3 answered A, B and A, formatting
                                            ' check 2 disables A twice and keeps B. If check 2 has
                                            ' no answer yet, every other check's answer is
                                            ' disabled.
                                            If Not IsNull(multiRow.Cells("Response_" & intCheckPostfix.ToString).Value) Then
                                                ''Add those options excluding the one selected for current field
                                                If kvp.Value <> multiRow.Cells("Response_" & intCheckPostfix.ToString).Value Then disableList.Add(kvp.Value)
                                            Else
                                                ''Add those options excluding the one selected for current field
                                                disableList.Add(kvp.Value)
                                            End If
                                        End If
                                    Next
                                End If

                                ''Fill combo
                                FillUltraComboCmd(cboMultiCheck, ResultOfCommandDT(cmdCB), , , disableList)


                                ''Add a combo popup button to produce a search box
                                Dim btnPopup As New EditorButton
                                btnPopup.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                                btnPopup.Appearance.BackColor = _lanvalorGreen
                                btnPopup.Appearance.Image = myImages.LoadImage("inline_lookup")
                                btnPopup.ButtonStyle = UIElementButtonStyle.Flat
                                btnPopup.Key = "ComboPopup"
                                cboMultiCheck.ButtonsRight.Add(btnPopup)
                                ' btnPopup is reused for each new button. Each earlier instance is
                                ' already in ButtonsRight.
                                If NullToZero(multiRow.Cells("HasSamples").Value) = -1 Then
                                    ''If Samples exist add a sample button
                                    btnPopup = New EditorButton
                                    btnPopup.Text = "S"
                                    btnPopup.Key = "Samples"
                                    btnPopup.ButtonStyle = UIElementButtonStyle.Flat
                                    btnPopup.Appearance = _buttonAppearance
                                    cboMultiCheck.ButtonsRight.Add(btnPopup)

                                End If
                                If multiRow.Cells("DataSource").Value = "QMS_AssessmentQuestion" Then
                                    ''For QMS_AssessmentQuestion records, add the inline-comments
                                    btnPopup = New EditorButton
                                    btnPopup.Key = "QuestionComment"
                                    btnPopup.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                                    btnPopup.Appearance.BackColor = _lanvalorGreen
                                    btnPopup.Appearance.Image = myImages.LoadImage("inline_comments")
                                    btnPopup.ButtonStyle = UIElementButtonStyle.Flat
                                    cboMultiCheck.ButtonsRight.Add(btnPopup)
                                    ''Add a comment indicator if required
                                    If Not IsNull(multiRow.Cells("Comments_" & intCheckPostfix).Value) Then
                                        ShowCommentIndicator(multiRow, intCheckPostfix)
                                    End If
                                End If


                                ''Add the combobox to the cell and assign the click event. We want the combo editor to be visible
                                ''initially as this will facilitate faster population of the grid and data will be more likely to be entered
                                AddHandler cboMultiCheck.EditorButtonClick, AddressOf ComboButtonAction_Assessment
                                SetEditorComponent(multiRow.Cells("Response_" & intCheckPostfix), cboMultiCheck)
                                ' DropDownValidate allows typing but checks the entry against the
                                ' combo's list.
                                multiRow.Cells("Response_" & intCheckPostfix).Style = UltraWinGrid.ColumnStyle.DropDownValidate
                            End If
                        End If
                    Case Else
                        ''Any other data type is a free text response of up to 50 characters.
                        ''Add an Editor object to the grid field
                        Dim responseString As New EditorWithText()
                        ' This holds up to 50 characters, unlike tiString rows, which allow 255.
                        responseString.TextBox.MaxLength = 50
                        multiRow.Cells("Response_" & intCheckPostfix).Editor = responseString

                        ''Add a number pad button to the editor (always, as the keypad will show)
                        Dim btnNumberPad As New EditorButton
                        btnNumberPad.Key = "NumberPad"
                        btnNumberPad.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                        btnNumberPad.Appearance.BackColor = _lanvalorGreen
                        btnNumberPad.Appearance.Image = myImages.LoadImage("inline_numberpad")
                        btnNumberPad.ButtonStyle = UIElementButtonStyle.Flat
                        responseString.ButtonsRight.Add(btnNumberPad)

                        If multiRow.Cells("DataSource").Value = "QMS_AssessmentQuestion" Then
                            ''For QMS_AssessmentQuestion records, add the inline comments button
                            btnNumberPad = New EditorButton
                            btnNumberPad.Key = "QuestionComment"
                            btnNumberPad.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                            btnNumberPad.Appearance.BackColor = _lanvalorGreen
                            btnNumberPad.Appearance.Image = myImages.LoadImage("inline_comments")
                            btnNumberPad.ButtonStyle = UIElementButtonStyle.Flat
                            responseString.ButtonsRight.Add(btnNumberPad)
                            ''Add a comment indicator if required
                            If Not IsNull(multiRow.Cells("Comments_" & intCheckPostfix).Value) Then
                                ShowCommentIndicator(multiRow, intCheckPostfix)
                            End If
                        End If
                        ''Add the click event
                        AddHandler responseString.EditorButtonClick, AddressOf ShowAssessmentNumberPad

                End Select

                ''Now format other necessary elements of the grid
                If NullToZero(multiRow.Cells("ResponseRequired").Value) = -1 And
                        InStr(CType(NullToNothing(multiRow.Cells("AttributeText").Value), String), "*") = 0 Then
                    ''Response Required is true, mark this row with a red asterisk
                    multiRow.Cells("AttributeText").Value = AddColouredAsterisk(multiRow.Cells("AttributeText").Value)
                End If
                ' Text that already contains a "*" gets no extra marker, so repeated calls for
                ' other checks do not stack markers. The FormattedText style makes the cell render
                ' its text as formatted text rather than plain characters.
                multiRow.Cells("AttributeText").Style = UltraWinGrid.ColumnStyle.FormattedText

                ' Hiding depends only on this check's response column. A row hidden here is never
                ' unhidden by this routine.
                If NullToZero(multiRow.Cells("Hide").Value) = -1 And IsNull(multiRow.Cells("Response_" & intCheckPostfix).Value) Then
                    ''Hide is true and no response has been entered - make the whole row hidden
                    ''One feature of this is that 'no response entered' here is indicative of
                    ''There being no response **for that row** (a,b or c) - not a general no-response
                    multiRow.Hidden = True
                End If

                ''If the multiRow is responsible for its own evaluation formula, disable it
                If Not IsNull(multiRow.Cells("ResponseFormula").Value) Then
                    ''Set up a dependency if this is the first check being shown
                    multiRow.Cells("Response_" & intCheckPostfix).Activation = Activation.Disabled
                    ' A formula row is disabled and greyed because its response comes from the
                    ' formula, not the inspector.
                    multiRow.Appearance.BackColor = _lanvalorGrey
                    ' Formula references are registered only while _currentCheckSuffix is 1.
                    ' Formatting further checks therefore adds no second reference for the same
                    ' row.
                    If _currentCheckSuffix = 1 Then AddFormulaReference(multiRow.Index, "Response_", CType(multiRow.Cells("ResponseFormula").Value, String))
                End If

                ''If appropriate, add an index to the summary row looking for a formula evaluating this 'row'
                If Not IsNull(multiRow.Cells("ScoreFormula").Value) And _currentCheckSuffix = 1 Then
                    ' This has the same rule as the response formula: it is registered once, on
                    ' the first check only.
                    AddFormulaReference(multiRow.Index, "Score_", CType(multiRow.Cells("ScoreFormula").Value, String))
                End If

                ''Fill in any hard-wired formulae

                If Not IsNull(multiRow.Cells("Sys_Question").Value) Then
                    Select Case multiRow.Cells("Sys_Question").Value
                        Case "Actual_Score"
                            ''Disable the cell - must be calculated
                            multiRow.Cells("Response_" & intCheckPostfix).Activation = Activation.Disabled
                        Case "Actual_QAFlagID"
                            ''Disable the cell unless the RAG status may be overridden
                            If Not _allowRagOverride Then multiRow.Cells("Response_" & intCheckPostfix).Activation = Activation.Disabled
                    End Select

                    ''The 'actual' fields - score, QAFlagID, QAFlagName and condition are hard-wired because they're part of the
                    ''assessment record, not an attribute
                    If multiRow.Cells("Sys_Question").Value = "Actual_QAFlagID" Then
                        ''Make sure we show the combo by default for this field
                        Dim cboAGComboRAG As UltraComboEditor = CreateUltraComboEditor()
                        ' This replaces any editor the Select above gave the QA flag row, so the
                        ' row always shows the QA flag combo.
                        FillUltraComboCmd(cboAGComboRAG, ResultOfCommandDT(_lookup.GetQAFlagCommand))

                        ''Add the inline comment buttons and component for the option
                        Dim editorButt As New EditorButton
                        editorButt.Key = "QuestionComment"
                        editorButt.Appearance.ThemedElementAlpha = Alpha.UseAlphaLevel
                        editorButt.Appearance.BackColor = _lanvalorGreen
                        editorButt.Appearance.Image = myImages.LoadImage("inline_comments")
                        editorButt.ButtonStyle = UIElementButtonStyle.Flat
                        cboAGComboRAG.ButtonsRight.Add(editorButt)
                        ''Add a comment indicator if required
                        If Not IsNull(multiRow.Cells("Comments_" & intCheckPostfix).Value) Then
                            ShowCommentIndicator(multiRow, intCheckPostfix)
                        End If

                        AddHandler cboAGComboRAG.EditorButtonClick, AddressOf ComboButtonAction_Assessment
                        SetEditorComponent(multiRow.Cells("Response_" & intCheckPostfix), cboAGComboRAG)

                        ''Finally, if we've loaded a response for this field, paint it
                        If Not IsNull(multiRow.Cells("Response_" & intCheckPostfix).Value) Then
                            ''Paint the cell
                            multiRow.Cells("Response_" & intCheckPostfix).Appearance.BackColor = QAFlagColour(multiRow.Cells("Response_" & intCheckPostfix).Value)
                            ' The cell and header are painted only for a response present at
                            ' formatting time.
                            multiRow.Cells("Response_" & intCheckPostfix).Appearance.ForeColor = Color.White
                            ''Paint the column's header
                            For Each gridColumn As UltraGridColumn In gridMultiCheck.DisplayLayout.Bands(0).Columns
                                ' Only the column for this check has its header painted.
                                If gridColumn.Key = "Response_" & intCheckPostfix Then
                                    ' The gradient is turned off so the header shows the solid QA
                                    ' flag colour.
                                    gridColumn.Header.Appearance.BackGradientStyle = GradientStyle.None
                                    gridColumn.Header.Appearance.BackColor = QAFlagColour(multiRow.Cells("Response_" & intCheckPostfix).Value)
                                    gridColumn.Header.Appearance.ForeColor = Color.White
                                End If
                            Next
                        End If
                    End If
                End If


            Next


            ''This last formatting is specifically for SAG, where IncludeInSummary defaults to Yes
            If _assessmentFormat = eAssessmentFormat.SAG Then
                ''Fetch the IncludeInSummary row from the multi-check table, and set it to Yes
                ''if no response has been given
                Dim rows() As DataRow = _dtMultiCheck.Select("Sys_Question = 'IncludeInSummary'")
                ' Only the first IncludeInSummary row is set, and only when this check has no
                ' response. Response_N and Response_Boolean_N are written together so both hold
                ' Yes.
                If rows.Length > 0 AndAlso IsNull(rows(0).Item("Response_" & intCheckPostfix)) Then
                    rows(0).Item("Response_" & intCheckPostfix) = "Yes"
                    rows(0).Item("Response_Boolean_" & intCheckPostfix) = True
                End If
            End If

        Catch ex As Exception
            ' Exceptions are logged and not rethrown. Rows after the failing one are left
            ' unformatted.
            ErrLog.WriteToErrLog(ex, "frmAssessment FormatMultiCheckGrid", eErrorLevel.ErrorMsg)
        End Try

    End Sub

#End Region

#End Region

End Class
